' Stand-in for AutoCAD's ActiveX object model (AcadApplication, AcadDocument, ...). AutoCAD is a
' CAD host that can't be had here; this plain stand-in lets the project's code run. It holds one
' drawing per process, loaded on first use from the DXF file named by ACAD_DRAWING (else empty),
' uses the console as AutoCAD's command line and reads picks from standard input.
' CreateObject("AutoCAD.Application") finds AcadApplication by its ProgId.

Namespace AutoCAD

    <ProgId("AutoCAD.Application")>
    Public Class AcadApplication
        ' Every CreateObject gets a new application object, but all of them show the same drawing.
        Private Shared ReadOnly Drawing As New AcadDocument(Environment.GetEnvironmentVariable("ACAD_DRAWING"))

        Public ReadOnly Property ActiveDocument As AcadDocument
            Get
                Return Drawing
            End Get
        End Property

        Public ReadOnly Property Caption As String
            Get
                Return "AutoCAD - [" & Drawing.Name & "]"
            End Get
        End Property

        Public Property Visible As Boolean = True
    End Class

    Public Class AcadDocument
        Private ReadOnly DrawingName As String

        Public ReadOnly Property Utility As New AcadUtility
        Public ReadOnly Property Blocks As New AcadBlocks
        Public ReadOnly Property ModelSpace As AcadModelSpace
        Public ReadOnly Property SelectionSets As AcadSelectionSets

        Friend Sub New(dxfPath As String)
            ModelSpace = New AcadModelSpace(Blocks)
            SelectionSets = New AcadSelectionSets(ModelSpace)
            If String.IsNullOrEmpty(dxfPath) Then
                DrawingName = "Drawing1.dwg"
            Else
                DrawingName = IO.Path.GetFileName(dxfPath)
                ModelSpace.LoadDxf(dxfPath)
            End If
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return DrawingName
            End Get
        End Property

        ''' <summary>
        ''' The drawing's settings: current layer, linetype, colour and lineweight, units, and the
        ''' current UCS, which is the world.
        ''' </summary>
        Public Function GetVariable(Name As String) As Object
            Select Case UCase(Name)
                Case "CLAYER" : Return "0"
                Case "CELTYPE" : Return "ByLayer"
                Case "CECOLOR" : Return "BYLAYER"
                Case "LUNITS" : Return CShort(2)
                Case "LUPREC" : Return CShort(4)
                Case "ANGBASE" : Return 0.0#
                Case "ANGDIR" : Return CShort(0)
                Case "AUNITS" : Return CShort(0)
                Case "AUPREC" : Return CShort(0)
                Case "CELWEIGHT" : Return -1
                Case "UCSORG" : Return New Double() {0, 0, 0}
                Case "UCSXDIR" : Return New Double() {1, 0, 0}
                Case "UCSYDIR" : Return New Double() {0, 1, 0}
            End Select
            Throw New COMException("Error getting system variable " & Name)
        End Function

        ' The stand-in has no undo command, so an undo group needs no bookkeeping: the marks,
        ' nested or not, are only accepted.
        Public Sub StartUndoMark()
        End Sub

        Public Sub EndUndoMark()
        End Sub
    End Class

    ''' <summary>
    ''' The command line: prompts go to the console, and each input is one line of standard input.
    ''' Console.In is read at every call, so a redirected input is followed.
    ''' </summary>
    Public Class AcadUtility
        Private Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

        Public Sub Prompt(Message As String)
            Console.Write(Message)
        End Sub

        ''' <summary>
        ''' "x,y" or "x,y,z" in world coordinates. An empty line or the end of input is Esc. The base
        ''' point only draws AutoCAD's rubber band, so it changes nothing here.
        ''' </summary>
        Public Function GetPoint(Optional Point As Object = Nothing, Optional Prompt As Object = Nothing) As Double()
            Return ToPoint(ReadInput(Prompt))
        End Function

        ''' <summary>A number, or two points "x,y x,y" whose distance is given.</summary>
        Public Function GetDistance(Optional Point As Object = Nothing, Optional Prompt As Object = Nothing) As Double
            Dim words() As String = ReadInput(Prompt).Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If words.Length = 1 Then Return Double.Parse(words(0), Inv)
            Dim p1() As Double = ToPoint(words(0)), p2() As Double = ToPoint(words(1))
            Return Math.Sqrt((p2(0) - p1(0)) ^ 2 + (p2(1) - p1(1)) ^ 2 + (p2(2) - p1(2)) ^ 2)
        End Function

        Private Function ReadInput(Prompt As Object) As String
            If Prompt IsNot Nothing Then Console.Write(Prompt)
            Dim line As String = Console.In.ReadLine()
            If line Is Nothing OrElse line.Trim() = "" Then Throw New COMException("User input cancelled")
            Return line.Trim()
        End Function

        Private Function ToPoint(text As String) As Double()
            Dim parts() As String = text.Split(","c)
            Dim pt(2) As Double
            For i As Integer = 0 To parts.Length - 1
                pt(i) = Double.Parse(parts(i), Inv)
            Next
            Return pt
        End Function
    End Class

    Public Class AcadSelectionSets
        Implements IEnumerable

        Private ReadOnly Sets As New List(Of AcadSelectionSet)
        Private ReadOnly Drawing As AcadModelSpace

        Friend Sub New(modelSpace As AcadModelSpace)
            Drawing = modelSpace
        End Sub

        Public Function Add(Name As String) As AcadSelectionSet
            If Sets.Exists(Function(s) String.Equals(s.Name, Name, StringComparison.OrdinalIgnoreCase)) Then
                Throw New COMException("Duplicate selection set name " & Name)
            End If
            Dim sset As New AcadSelectionSet(Name, Sets, Drawing)
            Sets.Add(sset)
            Return sset
        End Function

        Public Function Item(Name As String) As AcadSelectionSet
            Dim sset As AcadSelectionSet = Sets.Find(Function(s) String.Equals(s.Name, Name, StringComparison.OrdinalIgnoreCase))
            If sset Is Nothing Then Throw New COMException("Key not found " & Name)
            Return sset
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Sets.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class AcadSelectionSet
        Private ReadOnly Picked As New List(Of AcadEntity)
        Private ReadOnly Owner As List(Of AcadSelectionSet)
        Private ReadOnly Drawing As AcadModelSpace

        Public ReadOnly Property Name As String

        Friend Sub New(setName As String, sets As List(Of AcadSelectionSet), modelSpace As AcadModelSpace)
            Name = setName
            Owner = sets
            Drawing = modelSpace
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Picked.Count
            End Get
        End Property

        Public Function Item(Index As Integer) As AcadEntity
            Return Picked(Index)
        End Function

        ''' <summary>
        ''' Reads one line of handles (separated by spaces or commas) and adds the drawing's entities
        ''' that pass the DXF code 0 filter, e.g. FilterType {0}, FilterData {"LINE,LWPOLYLINE,ARC"}.
        ''' An empty line or the end of input selects nothing.
        ''' </summary>
        Public Sub SelectOnScreen(Optional FilterType As Object = Nothing, Optional FilterData As Object = Nothing)
            Dim types As List(Of String) = Nothing
            If FilterType IsNot Nothing Then
                For i As Integer = 0 To UBound(FilterType)
                    If FilterType(i) = 0 Then
                        If types Is Nothing Then types = New List(Of String)
                        types.AddRange(UCase(CStr(FilterData(i))).Split(","c))
                    End If
                Next
            End If
            Console.Write("Select objects: ")
            Dim line As String = Console.In.ReadLine()
            If line Is Nothing Then Exit Sub
            For Each handle As String In line.Split({" "c, ","c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                Dim ent As AcadEntity = Drawing.FindHandle(handle)
                If ent IsNot Nothing AndAlso Not Picked.Contains(ent) AndAlso (types Is Nothing OrElse types.Contains(ent.DxfName)) Then
                    Picked.Add(ent)
                End If
            Next
        End Sub

        ''' <summary>Removes the set; the selected entities stay in the drawing.</summary>
        Public Sub Delete()
            Owner.Remove(Me)
        End Sub
    End Class

    ''' <summary>
    ''' The drawn entities. Each one added or deleted is listed on the console with its handle, type
    ''' and points, so a user sees what was drawn and which handles to pick.
    ''' </summary>
    Public Class AcadModelSpace
        Private ReadOnly Entities As New List(Of AcadEntity)
        Private ReadOnly Blocks As AcadBlocks

        Friend Sub New(blockTable As AcadBlocks)
            Blocks = blockTable
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Entities.Count
            End Get
        End Property

        Public Function Item(Index As Integer) As AcadEntity
            Return Entities(Index)
        End Function

        Public Function AddLine(StartPoint As Double(), EndPoint As Double()) As AcadLine
            Return Append(New AcadLine(StartPoint, EndPoint))
        End Function

        ''' <summary>Angles in radians, counter-clockwise from StartAngle to EndAngle.</summary>
        Public Function AddArc(Center As Double(), Radius As Double, StartAngle As Double, EndAngle As Double) As AcadArc
            Return Append(New AcadArc(Center, Radius, StartAngle, EndAngle))
        End Function

        ''' <summary>VerticesList is flat X,Y: x0, y0, x1, y1, ...</summary>
        Public Function AddLightWeightPolyline(VerticesList As Double()) As AcadLWPolyline
            If VerticesList.Length < 4 Then Throw New COMException("Invalid input: a polyline needs two vertices")
            Return Append(New AcadLWPolyline(VerticesList))
        End Function

        Public Function InsertBlock(InsertionPoint As Double(), Name As String, Xscale As Double, Yscale As Double, Zscale As Double, Rotation As Double) As AcadBlockReference
            Dim blk As AcadBlock = Blocks.Find(Name)
            If blk Is Nothing Then Throw New COMException("Block not found " & Name)
            Return Append(New AcadBlockReference(InsertionPoint, blk.Name, Xscale, Yscale, Rotation))
        End Function

        Private Function Append(Of T As AcadEntity)(ent As T) As T
            ent.Attach(Entities, True)
            Console.WriteLine("+ " & ent.Describe())
            Return ent
        End Function

        Friend Function FindHandle(handle As String) As AcadEntity
            Return Entities.Find(Function(e) String.Equals(e.Handle, handle, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>
        ''' Reads the ENTITIES section of an ASCII DXF file: LINE, ARC and LWPOLYLINE. Other entity
        ''' types are passed over.
        ''' </summary>
        Friend Sub LoadDxf(path As String)
            Dim lines() As String = IO.File.ReadAllLines(path)
            Dim inEntities As Boolean = False
            Dim kind As String = Nothing
            Dim codes As New List(Of KeyValuePair(Of Integer, String))
            For i As Integer = 0 To lines.Length - 2 Step 2
                Dim code As Integer = CInt(lines(i).Trim())
                Dim value As String = lines(i + 1).Trim()
                If code = 0 Then
                    If kind IsNot Nothing Then AddFromDxf(kind, codes)
                    If value = "ENDSEC" Then inEntities = False
                    kind = If(inEntities, value, Nothing)
                    codes.Clear()
                ElseIf kind IsNot Nothing Then
                    codes.Add(New KeyValuePair(Of Integer, String)(code, value))
                ElseIf code = 2 AndAlso value = "ENTITIES" Then
                    inEntities = True
                End If
            Next
        End Sub

        Private Sub AddFromDxf(kind As String, codes As List(Of KeyValuePair(Of Integer, String)))
            Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            Dim p1(2) As Double, p2(2) As Double, normal() As Double = {0, 0, 1}
            Dim radius As Double, angle1 As Double, angle2 As Double, elevation As Double
            Dim closed As Boolean = False
            Dim xy As New List(Of Double), bulges As New List(Of Double)
            For Each pair As KeyValuePair(Of Integer, String) In codes
                Dim v As Double
                Double.TryParse(pair.Value, Globalization.NumberStyles.Float, inv, v)
                Select Case pair.Key
                    Case 10
                        p1(0) = v : xy.Add(v) : bulges.Add(0)
                    Case 20
                        p1(1) = v : xy.Add(v)
                    Case 30 : p1(2) = v
                    Case 11 : p2(0) = v
                    Case 21 : p2(1) = v
                    Case 31 : p2(2) = v
                    Case 40 : radius = v
                    Case 50 : angle1 = v * Math.PI / 180
                    Case 51 : angle2 = v * Math.PI / 180
                    Case 38 : elevation = v
                    Case 42 : If bulges.Count > 0 Then bulges(bulges.Count - 1) = v
                    Case 70 : closed = (CInt(v) And 1) = 1
                    Case 210 : normal(0) = v
                    Case 220 : normal(1) = v
                    Case 230 : normal(2) = v
                End Select
            Next
            Select Case kind
                Case "LINE"
                    AddLine(p1, p2)
                Case "ARC"
                    AddArc(p1, radius, angle1, angle2)
                Case "LWPOLYLINE"
                    Dim pl As New AcadLWPolyline(xy.ToArray())
                    pl.Closed = closed
                    pl.Elevation = elevation
                    pl.Normal = normal
                    For i As Integer = 0 To bulges.Count - 1
                        pl.Bulges(i) = bulges(i)
                    Next
                    Append(pl)
            End Select
        End Sub
    End Class

    Public Class AcadBlocks
        Implements IEnumerable

        Private ReadOnly Defined As New List(Of AcadBlock)

        ''' <summary>A new, empty block definition; its entities are not listed on the console.</summary>
        Public Function Add(InsertionPoint As Double(), Name As String) As AcadBlock
            Dim blk As New AcadBlock(Name)
            Defined.Add(blk)
            Return blk
        End Function

        Friend Function Find(name As String) As AcadBlock
            Return Defined.Find(Function(b) String.Equals(b.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Defined.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class AcadBlock
        Private ReadOnly Entities As New List(Of AcadEntity)

        Public ReadOnly Property Name As String

        Friend Sub New(blockName As String)
            Name = blockName
        End Sub

        Public Function AddLine(StartPoint As Double(), EndPoint As Double()) As AcadLine
            Dim ent As New AcadLine(StartPoint, EndPoint)
            ent.Attach(Entities, False)
            Return ent
        End Function
    End Class

End Namespace
