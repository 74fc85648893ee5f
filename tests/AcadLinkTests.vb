' GetAutoVBA / Acad_ctl / Acad_Vba_Tool のルールテスト（issue 4）。
' AutoCAD には stubs/ の代替が CreateObject で応じ、ピックは標準入力（Console.SetIn）から与える。
' 代替の図面とコンソール入力はプロセス共通なので、同じ Collection で順に走らせる。
<Collection("AutoCAD")>
Public Class AcadLinkTests

    ''' <summary>
    ''' Absolute tolerance for computed coordinates and arc values, where the tilted-normal cases
    ''' pass through normalisation and products that need not be exact.
    ''' </summary>
    Private Const Tol As Double = 0.000000001

    ' ---- 行列（AutoCAD 不要） ----

    <Fact>
    Public Sub WorldAndZNormalOcsAreExactIdentity()
        ' The comparison has no tolerance, so any rounding in the world or +Z normal matrix fails
        ' the test.
        Dim w(,) As Double = slope_velnenix_REG.GetAutoVBA.MyGetWcsMatrix()
        Dim o(,) As Double = slope_velnenix_REG.GetAutoVBA.MyGetOcsMatrix(New Double() {0, 0, 1})
        For i = 0 To 3
            For j = 0 To 3
                Assert.Equal(If(i = j, 1.0, 0.0), w(i, j))
                Assert.Equal(If(i = j, 1.0, 0.0), o(i, j))
            Next
        Next
    End Sub

    ' OCS の点 (2, 3, 高度 5) を WCS へ: x·Ax + y·Ay + z·N
    <Theory>
    <InlineData(0, 0, -1, -2, 3, -5)>       ' |Nx|,|Ny| < 1/64: Ax = Wy × N
    <InlineData(1, 0, 0, 5, 2, 3)>          ' Ax = Wz × N
    <InlineData(0, -0.6, 0.8, 2, -0.6, 5.8)> ' Wz × N の長さ 0.6 を正規化
    Public Sub TiltedNormalTurnsOcsPointToWorld(nx As Double, ny As Double, nz As Double, ex As Double, ey As Double, ez As Double)
        ' The expected values follow the DXF arbitrary axis rule. For example, with N
        ' (0,-0.6,0.8), Wz × N is (0.6,0,0), which normalises to Ax (1,0,0), and Ay = N × Ax is
        ' (0,0.8,0.6). So 2·Ax + 3·Ay + 5·N gives (2,-0.6,5.8).
        Dim n() As Double = {nx, ny, nz}
        Dim w() As Double = slope_velnenix_REG.GetAutoVBA.ChgWCS_from_Ocs(New Double() {2, 3, 5}, n)
        Assert.Equal(ex, w(0), Tol)
        Assert.Equal(ey, w(1), Tol)
        Assert.Equal(ez, w(2), Tol)
        ' No normal in the data is +Z, so its OCS matrix must not compare equal to the world
        ' matrix.
        Assert.False(slope_velnenix_REG.GetAutoVBA.EqMatrix_4to4(slope_velnenix_REG.GetAutoVBA.MyGetWcsMatrix(), slope_velnenix_REG.GetAutoVBA.MyGetOcsMatrix(n)))
    End Sub

    <Fact>
    Public Sub EqMatrixAndNEqualWithinAndPastTolerance()
        ' A gap of 1e-10 must count as equal and one of 1e-6 as unequal, so the tolerance lies
        ' between the two.
        Assert.True(slope_velnenix_REG.GetAutoVBA.NEqual(1, 1.0000000001))
        Assert.False(slope_velnenix_REG.GetAutoVBA.NEqual(1, 1.000001))
        Dim a(,) As Double = slope_velnenix_REG.GetAutoVBA.MyGetWcsMatrix()
        Dim b(,) As Double = slope_velnenix_REG.GetAutoVBA.MyGetWcsMatrix()
        b(1, 2) = 0.0000000001
        Assert.True(slope_velnenix_REG.GetAutoVBA.EqMatrix_4to4(a, b))
        b(3, 3) = 1.000001      ' 最後の要素まで比べる
        Assert.False(slope_velnenix_REG.GetAutoVBA.EqMatrix_4to4(a, b))
    End Sub

    ' ---- AutoCAD（代替）経由 ----

    Private Shared Function Connect() As Object
        slope_velnenix_REG.GetAutoVBA.GetAcad()
        Return slope_velnenix_REG.GetAutoVBA.GetActiveDocument()
    End Function

    <Fact>
    Public Sub SelectionKeepsFilteredTypesAndEmptyPickGivesZero()
        Dim doc As Object = Connect()
        Dim org() As Double = {0, 0, 0}
        Dim ln As Object = doc.ModelSpace.AddLine(org, New Double() {10, 0, 0})
        Dim ar As Object = doc.ModelSpace.AddArc(org, 5.0, 0.0, 1.0)
        Dim pl As Object = doc.ModelSpace.AddLightWeightPolyline(New Double() {0, 0, 10, 0})
        doc.Blocks.Add(org, "T_SEL")
        Dim br As Object = doc.ModelSpace.InsertBlock(org, "T_SEL", 1.0, 1.0, 1.0, 0.0)
        ' INSERT is not in this list, so the block reference picked below is expected to be
        ' filtered out.
        slope_velnenix_REG.GetAutoVBA.FilterName = "LINE,LWPOLYLINE,ARC"
        Dim sset As Object = Nothing

        Console.SetIn(New IO.StringReader(vbLf))        ' 空のピック＝Esc（選択セットは残る）
        Assert.Equal(0, slope_velnenix_REG.GetAutoVBA.Select_SelectionSet(sset))

        ' 残った同名の選択セットを消してから選び直す。ブロック参照はフィルターで外れる
        Console.SetIn(New IO.StringReader(ln.Handle & " " & br.Handle & " " & ar.Handle & " " & pl.Handle & vbLf))
        ' Four handles are given and one is INSERT, so 3 are selected. The set keeps the order of
        ' the handles in the input line, which is why Item(0) to Item(2) are checked in that
        ' order.
        Assert.Equal(3, slope_velnenix_REG.GetAutoVBA.Select_SelectionSet(sset))
        Assert.Equal("AcDbLine", CStr(sset.Item(0).ObjectName))
        Assert.Equal("AcDbArc", CStr(sset.Item(1).ObjectName))
        Assert.Equal("AcDbPolyline", CStr(sset.Item(2).ObjectName))
        ' Leaves no named set behind for later tests in the shared drawing.
        sset.Delete()
    End Sub

    <Fact>
    Public Sub DistancePickReconnectsFillsP2DistAndCancelSetsCancel1()
        slope_velnenix_REG.GetAutoVBA.ACAD_Kaiho(True)
        slope_velnenix_REG.GetAutoVBA.ACAD_Kaiho(True)  ' 何も持たない時も安全
        Assert.Null(slope_velnenix_REG.GetAutoVBA.Acad)
        Assert.Null(slope_velnenix_REG.GetAutoVBA.Adoc)

        ' Both Get_DIST_VBA calls below read from this one reader, so the first gets "12.5" and
        ' the second gets the empty line.
        Console.SetIn(New IO.StringReader("12.5" & vbLf & vbLf))
        slope_velnenix_REG.Acad_ctl.Get_DIST_VBA()      ' 解放後でも自分で接続する
        Assert.Equal(0, slope_velnenix_REG.main_Drw_VBA.cancel1)
        ' A single number typed at the prompt is taken as the distance itself, not as two points.
        Assert.Equal("12.5", slope_velnenix_REG.Acad_ctl.P2_DIST)

        slope_velnenix_REG.Acad_ctl.Get_DIST_VBA()      ' 空行＝Esc
        Assert.Equal(1, slope_velnenix_REG.main_Drw_VBA.cancel1)
        ' A cancelled pick leaves the previous distance in P2_DIST.
        Assert.Equal("12.5", slope_velnenix_REG.Acad_ctl.P2_DIST)

        slope_velnenix_REG.GetAutoVBA.ACAD_Kaiho(False)  ' ドキュメントのみ解放
        Assert.Null(slope_velnenix_REG.GetAutoVBA.Adoc)
        Assert.NotNull(slope_velnenix_REG.GetAutoVBA.Acad)
    End Sub

    <Fact>
    Public Sub EachDrawLeavesOneEntityWithItsGeometry()
        Dim doc As Object = Connect()
        Dim ms As Object = doc.ModelSpace
        ' The count is taken first because the drawing is shared, so each draw is checked as one
        ' more than the count before it.
        Dim n As Integer = ms.Count
        Dim p() As Double

        ' 画層 "" は現在の設定のまま、線の太さ "" は文字列のまま渡る
        Dim e As Object = slope_velnenix_REG.Acad_Vba_Tool.AcadLine(1, 2, 3, 4, "", 0, "ByLayer", "", 1, 0)
        Assert.Equal(n + 1, CInt(ms.Count))
        Assert.Equal("AcDbLine", CStr(e.ObjectName))
        p = e.StartPoint : Assert.Equal(New Double() {1, 2, 0}, p)
        p = e.EndPoint : Assert.Equal(New Double() {3, 4, 0}, p)
        Assert.Equal(CStr(doc.GetVariable("CLAYER")), CStr(e.Layer))

        ' Both angles are already within 0 to 2π, so the stored StartAngle and EndAngle must come
        ' back unchanged.
        e = slope_velnenix_REG.Acad_Vba_Tool.AcadArc(5, 6, 2, 0, Math.PI / 2, "KUI", 3, "ByLayer", "", 1, 0)
        Assert.Equal(n + 2, CInt(ms.Count))
        p = e.Center : Assert.Equal(New Double() {5, 6, 0}, p)
        Assert.Equal(2, CDbl(e.Radius), Tol)
        Assert.Equal(0, CDbl(e.StartAngle), Tol)
        Assert.Equal(Math.PI / 2, CDbl(e.EndAngle), Tol)
        Assert.Equal("KUI", CStr(e.Layer))
        Assert.Equal(3, CInt(e.Color))

        ' The block is defined first because InsertBlock raises an error for a name that is not
        ' defined.
        doc.Blocks.Add(New Double() {0, 0, 0}, "T_DRW")
        e = slope_velnenix_REG.Acad_Vba_Tool.AcadBlockReference(New Double() {7, 8, 0}, "T_DRW", "", 2, 3, 1, 0.5, 0)
        Assert.Equal(n + 3, CInt(ms.Count))
        Assert.Equal("T_DRW", CStr(e.Name))
        p = e.InsertionPoint : Assert.Equal(New Double() {7, 8, 0}, p)
        Assert.Equal(2, CDbl(e.XScaleFactor), Tol)
        Assert.Equal(3, CDbl(e.YScaleFactor), Tol)
        Assert.Equal(0.5, CDbl(e.Rotation), Tol)

        ' Three vertices with the closed flag set; Coordinates must return them in the same flat
        ' X,Y order.
        e = slope_velnenix_REG.Acad_Vba_Tool.LwPlinePlot(New Double() {0, 0, 10, 0, 10, 5}, "", 0, "ByLayer", "", 1, True, 1)
        Assert.Equal(n + 4, CInt(ms.Count))
        ' Item is zero-based, so n+3 is the fourth entity added in this test; matching handles
        ' shows that the function returns the entity it drew.
        Assert.Equal(CStr(ms.Item(n + 3).Handle), CStr(e.Handle))   ' 作図した図形を返す
        p = e.Coordinates : Assert.Equal(New Double() {0, 0, 10, 0, 10, 5}, p)
        Assert.True(CBool(e.Closed))
    End Sub

End Class
