Module Acad_Vba_Tool

    '   各作図関数の共通引数
    '   LayName  : 画層名　""の時は現在の設定のまま
    '   ColorNo  : 色番号　0の時は現在の設定のまま
    '   LTypeName: 線種名　""の時は現在の設定のまま
    '   LWeight  : 線の太さ　""の時は現在の設定のまま（文字列で渡されるためObject）
    '   LTScale  : 線種尺度
    '   RetFlg   : 0 / 1（戻り値を使用する場合 1）図形には影響しない

    '/*******************************************************************************************
    'Type   : Function
    'Name   : AcadLine
    'Data   : 線分作成（モデル空間）
    Public Function AcadLine(x1 As Double, y1 As Double, x2 As Double, y2 As Double,
                             LayName As String, ColorNo As Integer, LTypeName As String, LWeight As Object, LTScale As Double,
                             RetFlg As Integer) As Object
        Dim Pt1(2) As Double
        Dim Pt2(2) As Double

        Pt1(0) = x1 : Pt1(1) = y1 : Pt1(2) = 0
        Pt2(0) = x2 : Pt2(1) = y2 : Pt2(2) = 0

        AcadLine = GetAutoVBA.Adoc.ModelSpace.AddLine(Pt1, Pt2)
        Call SetEntityProps(AcadLine, LayName, ColorNo, LTypeName, LWeight, LTScale)
    End Function

    '/*******************************************************************************************
    'Type   : Function
    'Name   : AcadArc
    'Data   : 円弧作成（モデル空間）　角度はラジアン
    Public Function AcadArc(cx As Double, cy As Double, Radius As Double, StAngle As Double, EdAngle As Double,
                            LayName As String, ColorNo As Integer, LTypeName As String, LWeight As Object, LTScale As Double,
                            RetFlg As Integer) As Object
        Dim CenPt(2) As Double

        CenPt(0) = cx : CenPt(1) = cy : CenPt(2) = 0

        AcadArc = GetAutoVBA.Adoc.ModelSpace.AddArc(CenPt, Radius, StAngle, EdAngle)
        Call SetEntityProps(AcadArc, LayName, ColorNo, LTypeName, LWeight, LTScale)
    End Function

    '/*******************************************************************************************
    'Type   : Function
    'Name   : AcadBlockReference
    'Data   : ブロック挿入（モデル空間）　回転角はラジアン
    Public Function AcadBlockReference(InsPt() As Double, BlkName As String, LayName As String,
                                       XScale As Double, YScale As Double, ZScale As Double, Rotation As Double,
                                       RetFlg As Integer) As Object

        AcadBlockReference = GetAutoVBA.Adoc.ModelSpace.InsertBlock(InsPt, BlkName, XScale, YScale, ZScale, Rotation)
        If LayName <> "" Then AcadBlockReference.Layer = LayName
    End Function

    '/*******************************************************************************************
    'Type   : Function
    'Name   : LwPlinePlot
    'Data   : LWポリライン作成（モデル空間）　PlPoints = X,Y の並び
    Public Function LwPlinePlot(PlPoints() As Double,
                                LayName As String, ColorNo As Integer, LTypeName As String, LWeight As Object, LTScale As Double,
                                PlClosed As Boolean, RetFlg As Integer) As Object

        LwPlinePlot = GetAutoVBA.Adoc.ModelSpace.AddLightWeightPolyline(PlPoints)
        LwPlinePlot.Closed = PlClosed
        Call SetEntityProps(LwPlinePlot, LayName, ColorNo, LTypeName, LWeight, LTScale)
    End Function

    '/*******************************************************************************************
    'Type   : Sub
    'Name   : SetEntityProps
    'Data   : 図形の画層・色・線種・線の太さ・線種尺度を設定（""・0 は現在の設定のまま）
    Private Sub SetEntityProps(Ent As Object, LayName As String, ColorNo As Integer, LTypeName As String, LWeight As Object, LTScale As Double)
        With Ent
            If LayName <> "" Then .Layer = LayName
            If ColorNo <> 0 Then .Color = ColorNo
            If LTypeName <> "" Then .Linetype = LTypeName
            If CStr(LWeight) <> "" Then .LineWeight = LWeight
            .LinetypeScale = LTScale
        End With
    End Sub

End Module
