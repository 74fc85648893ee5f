' Stand-in for AutoCAD's ActiveX object model: the entities (AcadLine, AcadArc, AcadLWPolyline,
' AcadBlockReference). AutoCAD is a CAD host that can't be had here; this plain stand-in lets the
' project's code run. Points are Double() arrays, as AutoCAD gives them.

Namespace AutoCAD

    Public MustInherit Class AcadEntity
        ' Handles are hex strings, unique and increasing for the whole process.
        Private Shared NextHandle As Integer = &H20
        Private Owner As List(Of AcadEntity)
        Private Listed As Boolean

        Public ReadOnly Property Handle As String
        Public MustOverride ReadOnly Property ObjectName As String
        ''' <summary>
        ''' Any layer name is accepted here, unlike AutoCAD, which raises an error when the layer is
        ''' not in the drawing's layer table.
        ''' </summary>
        Public Property Layer As String = "0"
        ' 256 and -1 are ByLayer.
        Public Property Color As Integer = 256
        Public Property Linetype As String = "ByLayer"
        Public Property LineWeight As Integer = -1
        Public Property LinetypeScale As Double = 1

        ''' <summary>The DXF code 0 name that a selection filter compares.</summary>
        Friend MustOverride ReadOnly Property DxfName As String

        ''' <summary>The entity's points as the console listing shows them.</summary>
        Protected MustOverride Function Points() As String

        ''' <summary>Gives the entity its handle and puts it into its owner; a model space entity is listed.</summary>
        Friend Sub Attach(entities As List(Of AcadEntity), listOnConsole As Boolean)
            _Handle = Hex(NextHandle)
            NextHandle += 1
            Owner = entities
            Listed = listOnConsole
            Owner.Add(Me)
        End Sub

        Friend Function Describe() As String
            Return Handle & " " & ObjectName & " " & Points()
        End Function

        ''' <summary>
        ''' In AutoCAD, Delete erases the object and later use of it raises an error; here it only
        ''' leaves the owner list, and the object stays readable.
        ''' </summary>
        Public Sub Delete()
            If Owner.Remove(Me) AndAlso Listed Then Console.WriteLine("- " & Describe())
        End Sub

        Protected Shared Function Pt(p As Double()) As String
            Dim text As String = "(" & Num(p(0)) & "," & Num(p(1))
            If p.Length > 2 AndAlso p(2) <> 0 Then text &= "," & Num(p(2))
            Return text & ")"
        End Function

        Protected Shared Function Num(v As Double) As String
            Return Math.Round(v, 4).ToString(Globalization.CultureInfo.InvariantCulture)
        End Function

        Protected Shared Function Copy(p As Double()) As Double()
            Return CType(p.Clone(), Double())
        End Function
    End Class

    Public Class AcadLine
        Inherits AcadEntity

        Private ReadOnly P1 As Double(), P2 As Double()

        Friend Sub New(startPt As Double(), endPt As Double())
            P1 = Copy(startPt)
            P2 = Copy(endPt)
        End Sub

        Public Overrides ReadOnly Property ObjectName As String = "AcDbLine"
        Friend Overrides ReadOnly Property DxfName As String = "LINE"

        ''' <summary>
        ''' StartPoint and EndPoint are read-only in this stub, while AutoCAD also lets them be set
        ''' to move the line.
        ''' </summary>
        Public ReadOnly Property StartPoint As Double()
            Get
                Return Copy(P1)
            End Get
        End Property

        Public ReadOnly Property EndPoint As Double()
            Get
                Return Copy(P2)
            End Get
        End Property

        Protected Overrides Function Points() As String
            Return Pt(P1) & "-" & Pt(P2)
        End Function
    End Class

    ''' <summary>An arc counter-clockwise from StartAngle to EndAngle (radians, kept within 0 to 2π).</summary>
    Public Class AcadArc
        Inherits AcadEntity

        Private ReadOnly C As Double()

        ''' <summary>
        ''' Radius and both angles cannot be set here, unlike AutoCAD's AcadArc, where they are
        ''' writable.
        ''' </summary>
        Public ReadOnly Property Radius As Double
        Public ReadOnly Property StartAngle As Double
        Public ReadOnly Property EndAngle As Double

        Friend Sub New(centre As Double(), r As Double, angle1 As Double, angle2 As Double)
            C = Copy(centre)
            Radius = r
            StartAngle = Normalize(angle1)
            EndAngle = Normalize(angle2)
        End Sub

        Private Shared Function Normalize(a As Double) As Double
            a = a Mod (2 * Math.PI)
            Return If(a < 0, a + 2 * Math.PI, a)
        End Function

        Public Overrides ReadOnly Property ObjectName As String = "AcDbArc"
        Friend Overrides ReadOnly Property DxfName As String = "ARC"

        Public ReadOnly Property Center As Double()
            Get
                Return Copy(C)
            End Get
        End Property

        Public ReadOnly Property StartPoint As Double()
            Get
                Return New Double() {C(0) + Radius * Math.Cos(StartAngle), C(1) + Radius * Math.Sin(StartAngle), C(2)}
            End Get
        End Property

        Public ReadOnly Property EndPoint As Double()
            Get
                Return New Double() {C(0) + Radius * Math.Cos(EndAngle), C(1) + Radius * Math.Sin(EndAngle), C(2)}
            End Get
        End Property

        Public ReadOnly Property TotalAngle As Double
            Get
                Return Normalize(EndAngle - StartAngle)
            End Get
        End Property

        Protected Overrides Function Points() As String
            Return Pt(StartPoint) & "-" & Pt(EndPoint) & " center " & Pt(C) & " radius " & Num(Radius)
        End Function
    End Class

    ''' <summary>
    ''' A lightweight polyline: flat X,Y vertices in its own coordinate system (Normal, Elevation);
    ''' the bulge and widths of vertex i belong to the segment that starts there.
    ''' </summary>
    Public Class AcadLWPolyline
        Inherits AcadEntity

        Private ReadOnly XY As Double()
        Friend ReadOnly Bulges As Double()
        Private ReadOnly StartWidths As Double(), EndWidths As Double()

        Public Property Closed As Boolean
        Public Property Elevation As Double
        Public Property Normal As Double() = {0, 0, 1}

        Friend Sub New(vertices As Double())
            XY = Copy(vertices)
            Dim n As Integer = vertices.Length \ 2
            Bulges = New Double(n - 1) {}
            StartWidths = New Double(n - 1) {}
            EndWidths = New Double(n - 1) {}
        End Sub

        Public Overrides ReadOnly Property ObjectName As String = "AcDbPolyline"
        Friend Overrides ReadOnly Property DxfName As String = "LWPOLYLINE"

        ''' <summary>
        ''' Coordinates is read-only here; in AutoCAD it can also be assigned to replace the
        ''' vertices.
        ''' </summary>
        Public ReadOnly Property Coordinates As Double()
            Get
                Return Copy(XY)
            End Get
        End Property

        Public ReadOnly Property Coordinate(Index As Integer) As Double()
            Get
                Return New Double() {XY(2 * Index), XY(2 * Index + 1)}
            End Get
        End Property

        Public Function GetBulge(Index As Integer) As Double
            Return Bulges(Index)
        End Function

        Public Sub SetWidth(SegmentIndex As Integer, StartWidth As Double, EndWidth As Double)
            StartWidths(SegmentIndex) = StartWidth
            EndWidths(SegmentIndex) = EndWidth
        End Sub

        ' "-" joins the ends of a straight segment, "~" those of an arc segment.
        Protected Overrides Function Points() As String
            Dim text As String = ""
            For i As Integer = 0 To Bulges.Length - 1
                If i > 0 Then text &= If(Bulges(i - 1) = 0, "-", "~")
                text &= Pt(Coordinate(i))
            Next
            Return If(Closed, text & " closed", text)
        End Function
    End Class

    Public Class AcadBlockReference
        Inherits AcadEntity

        Private ReadOnly P As Double()

        Public ReadOnly Property Name As String
        Public ReadOnly Property XScaleFactor As Double
        Public ReadOnly Property YScaleFactor As Double
        Public ReadOnly Property Rotation As Double

        Friend Sub New(point As Double(), blockName As String, xs As Double, ys As Double, angle As Double)
            P = Copy(point)
            Name = blockName
            XScaleFactor = xs
            YScaleFactor = ys
            Rotation = angle
        End Sub

        Public Overrides ReadOnly Property ObjectName As String = "AcDbBlockReference"
        Friend Overrides ReadOnly Property DxfName As String = "INSERT"

        Public ReadOnly Property InsertionPoint As Double()
            Get
                Return Copy(P)
            End Get
        End Property

        Protected Overrides Function Points() As String
            Return Name & " " & Pt(P)
        End Function
    End Class

End Namespace
