' Class_coord のルールテスト（issue 3 の計算例）。P1 (5,0)、P2 (0,5) の円弧は 90° / 270°、半径 5。
Public Class ClassCoordTests

    Private Const Tol As Double = 0.00001
    ''' <summary>
    ''' xUnit builds a new instance of the test class for each test, so this Class_coord and its
    ''' ClasErr1 text start fresh in every test.
    ''' </summary>
    Private ReadOnly coord As New slope_velnenix_REG.Class_coord

    <Fact>
    Public Sub DistanceAndAngleInZeroTo360()
        ' The 3-4-5 triangle gives distance 5. line_Angl answers in degrees in the range 0 to 360,
        ' so the direction (-1,-1) comes back as 225 and not -135.
        Assert.Equal(5, coord.line_dist(0, 0, 3, 4), Tol)
        Assert.Equal(45, coord.line_Angl(0, 0, 1, 1), Tol)
        Assert.Equal(270, coord.line_Angl(0, 0, 0, -1), Tol)
        Assert.Equal(225, coord.line_Angl(0, 0, -1, -1), Tol)
    End Sub

    <Fact>
    Public Sub LinePointNormalAndClasErr1()
        ' line_p modes 1 and 2 return the x and y of the point at the given distance from the
        ' first point, and mode 3 returns the normal angle in radians. For (0,0)-(3,4) the segment
        ' is 5 long, so 2.5 is the midpoint (1.5,2), and the angle is atan2(4,3)+π/2 ≈
        ' 0.927295+1.570796 = 2.498092.
        Assert.Equal(3, coord.line_p(0, 0, 10, 0, 3, 1), Tol)
        Assert.Equal(0, coord.line_p(0, 0, 10, 0, 3, 2), Tol)
        Assert.Equal(1.570796, coord.line_p(0, 0, 10, 0, 3, 3), Tol)
        Assert.Equal(1.5, coord.line_p(0, 0, 3, 4, 2.5, 1), Tol)
        Assert.Equal(2, coord.line_p(0, 0, 3, 4, 2.5, 2), Tol)
        Assert.Equal(2.498092, coord.line_p(0, 0, 3, 4, 2.5, 3), Tol)
        ' 線分長を超えると延長上の点を返しエラー文字列を立て、次の呼び出しで消す
        Assert.Equal(12, coord.line_p(0, 0, 10, 0, 12, 1), Tol)
        ' Distance 12 on a 10-long segment still yields the extended point x=12 but sets ClasErr1;
        ' the next in-range call clears it, so the field reflects only the latest call.
        Assert.Equal("計測エラーが発生", coord.ClasErr1)
        coord.line_p(0, 0, 10, 0, 3, 1)
        Assert.Equal("", coord.ClasErr1)
    End Sub

    <Theory>
    <InlineData(0, 0, 10, 0, 3, 5, 3, -5, 3, 0)>
    <InlineData(0, 0, 10, 10, 0, 10, 10, 0, 5, 5)>
    <InlineData(0, 0, 10, 0, 0, 1, 10, 1, Double.NaN, Double.NaN)>
    Public Sub TwoLineCrossingOrNaNWhenParallel(ax1 As Double, ay1 As Double, ax2 As Double, ay2 As Double, bx1 As Double, by1 As Double, bx2 As Double, by2 As Double, ex As Double, ey As Double)
        ' Mode 1 gives x and mode 2 gives y. In the first case the x-axis meets the vertical x=3
        ' at (3,0), and in the second the two diagonals cross at (5,5). The parallel pair y=0 and
        ' y=1 returns NaN for both coordinates rather than a point.
        Assert.Equal(ex, coord.twoline_p(ax1, ay1, ax2, ay2, bx1, by1, bx2, by2, 1), Tol)
        Assert.Equal(ey, coord.twoline_p(ax1, ay1, ax2, ay2, bx1, by1, bx2, by2, 2), Tol)
    End Sub

    <Theory>
    <InlineData(0, 5, 0, 0, Math.PI / 2, 5, 0)>
    <InlineData(5, 0, 0, 0, Math.PI / 2, 0, -5)>
    <InlineData(3, 4, 1, 1, 0, 2, 3)>
    Public Sub ChgAxisRotatesAndShifts(x As Double, y As Double, ox As Double, oy As Double, ang As Double, ex As Double, ey As Double)
        ' The result is (x,y) in axes moved to (ox,oy) and turned by ang: x' = dx·cos+dy·sin and
        ' y' = −dx·sin+dy·cos. So (0,5) turned by π/2 becomes (5,0), and (3,4) shifted by (1,1)
        ' becomes (2,3).
        Assert.Equal(ex, coord.ChgAxis(x, y, ox, oy, ang, 1), Tol)
        Assert.Equal(ey, coord.ChgAxis(x, y, ox, oy, ang, 2), Tol)
    End Sub

    ' 半径・中心・弧長（小弧と大弧、バルジの正負）、中心は (b,P,Q) = (-b,Q,P)
    <Theory>
    <InlineData(0.41421356, 0, 0, 7.853982)>
    <InlineData(-0.41421356, 5, 5, 7.853982)>
    <InlineData(2.41421356, 5, 5, 23.561945)>
    <InlineData(-2.41421356, 0, 0, 23.561945)>
    Public Sub ArcRadiusCentreLength(b As Double, cx As Double, cy As Double, len As Double)
        ' The bulge 0.41421356 is tan(22.5°), an included angle of 4·atan(b) = 90°. The chord from
        ' (5,0) to (0,5) is 7.0711, so R = 3.5355/sin45° = 5. The arc lengths are 5·π/2 = 7.853982
        ' and, for tan(67.5°) with 270°, 5·3π/2 = 23.561945.
        Dim R As Double = coord.Arc_CV_R(b, 5, 0, 0, 5)
        Assert.Equal(5, R, Tol)
        Assert.Equal(cx, coord.Arc_Mxy(b, 5, 0, 0, 5, 1), Tol)
        Assert.Equal(cy, coord.Arc_Mxy(b, 5, 0, 0, 5, 2), Tol)
        ' Reversing the endpoints and negating the bulge describes the same arc, so the centre
        ' must not change.
        Assert.Equal(cx, coord.Arc_Mxy(-b, 0, 5, 5, 0, 1), Tol)
        Assert.Equal(cy, coord.Arc_Mxy(-b, 0, 5, 5, 0, 2), Tol)
        Assert.Equal(len, coord.Arc_dist(R, 5, 0, 0, 5, b), Tol)
    End Sub

    <Fact>
    Public Sub ArcHalfCircleAndDegenerateBulge()
        ' A bulge of 1 is a half circle: the radius is half the chord, 3.535534, and the centre is
        ' the chord midpoint (2.5,2.5).
        Assert.Equal(3.535534, coord.Arc_CV_R(1, 5, 0, 0, 5), Tol)
        Assert.Equal(2.5, coord.Arc_Mxy(1, 5, 0, 0, 5, 1), Tol)
        Assert.Equal(2.5, coord.Arc_Mxy(1, 5, 0, 0, 5, 2), Tol)
        ' b = 0 は半径が無限大で弧長は NaN（弦にしない）、同一点は 0
        Assert.Equal(Double.PositiveInfinity, coord.Arc_CV_R(0, 5, 0, 0, 5))
        Assert.True(Double.IsNaN(coord.Arc_dist(coord.Arc_CV_R(0, 5, 0, 0, 5), 5, 0, 0, 5, 0)))
        Assert.Equal(0, coord.Arc_dist(5, 5, 0, 5, 0, 0), Tol)
    End Sub

    ' 呼び出し側の規則（|b| ≤ 1 は pt_a = -sign(b)、|b| > 1 は pt_a = sign(b) で L を負に）で P1 から P2 へ進む
    <Theory>
    <InlineData(0.41421356, -1, 1, 3.535534, 3.535534)>
    <InlineData(-0.41421356, 1, 1, 1.464466, 1.464466)>
    <InlineData(2.41421356, 1, -1, 8.535534, 8.535534)>
    <InlineData(-2.41421356, -1, -1, -3.535534, -3.535534)>
    Public Sub ArcPointStepsFromP1ToP2(b As Double, pt_a As Double, ii As Double, mx As Double, my As Double)
        ' D is the arc length signed by ii, so D/2 is the arc midpoint. With b=0.414 about (0,0)
        ' that is (5cos45°,5sin45°) = (3.535534,3.535534); the major arc about (5,5) reaches
        ' 5+3.535534 = 8.535534.
        Dim R As Double = coord.Arc_CV_R(b, 5, 0, 0, 5)
        Dim D As Double = coord.Arc_dist(R, 5, 0, 0, 5, b) * ii
        ' Distance 0 must give P1 and distance D must give P2, which proves that each pt_a/ii
        ' pairing walks from P1 toward P2.
        Assert.Equal(5, coord.arc_p2(5, 0, 0, 5, R, pt_a, 0, b, 1), Tol)
        Assert.Equal(0, coord.arc_p2(5, 0, 0, 5, R, pt_a, 0, b, 2), Tol)
        Assert.Equal(mx, coord.arc_p2(5, 0, 0, 5, R, pt_a, D / 2, b, 1), Tol)
        Assert.Equal(my, coord.arc_p2(5, 0, 0, 5, R, pt_a, D / 2, b, 2), Tol)
        Assert.Equal(0, coord.arc_p2(5, 0, 0, 5, R, pt_a, D, b, 1), Tol)
        Assert.Equal(5, coord.arc_p2(5, 0, 0, 5, R, pt_a, D, b, 2), Tol)
        ' 中間点の法線は 225°（進行方向の左）
        Dim A As Double = coord.arc_p2(5, 0, 0, 5, R, pt_a, D / 2, b, 3)
        Assert.Equal(Math.Cos(Math.PI * 1.25), Math.Cos(A), Tol)
        Assert.Equal(Math.Sin(Math.PI * 1.25), Math.Sin(A), Tol)
    End Sub

    ' L1 に近い交点が先（直線の向きによらない）、交点なし・L1 = L2 はすべて 0
    <Theory>
    <InlineData(0, 10, 0, 9, 0, 5, 0, -5)>
    <InlineData(0, 10, 0, 11, 0, 5, 0, -5)>
    <InlineData(0, -10, 0, -9, 0, -5, 0, 5)>
    <InlineData(0, 10, 1, 10, 0, 0, 0, 0)>
    <InlineData(1, 1, 1, 1, 0, 0, 0, 0)>
    Public Sub ArcLineNearerFirstOrZeros(lx1 As Double, ly1 As Double, lx2 As Double, ly2 As Double, e1 As Double, e2 As Double, e3 As Double, e4 As Double)
        ' The circle is centred at (0,0) with radius 5, and modes 1 to 4 are x1, y1, x2, y2. On
        ' x=0, starting at (0,10) gives (0,5) first whether the line points toward 9 or 11, while
        ' starting at (0,-10) gives (0,-5) first.
        Assert.Equal(e1, coord.arc_line_p(lx1, ly1, lx2, ly2, 0, 0, 5, 1), Tol)
        Assert.Equal(e2, coord.arc_line_p(lx1, ly1, lx2, ly2, 0, 0, 5, 2), Tol)
        Assert.Equal(e3, coord.arc_line_p(lx1, ly1, lx2, ly2, 0, 0, 5, 3), Tol)
        Assert.Equal(e4, coord.arc_line_p(lx1, ly1, lx2, ly2, 0, 0, 5, 4), Tol)
    End Sub

    <Theory>
    <InlineData(4, 0, True)>
    <InlineData(12, 0, False)>
    <InlineData(4, 3, False)>
    Public Sub VerticalPointOnSegment(px As Double, py As Double, expected As Boolean)
        Dim vx As Double, vy As Double
        ' The result is True only for a point lying on the segment. The foot of the perpendicular
        ' still comes back through vx and vy when it is False: (12,0) is off the end and (4,3) is
        ' off the line, giving feet (12,0) and (4,0).
        Assert.Equal(expected, coord.Vertical_Point_OnLine(0, 0, 10, 0, px, py, vx, vy))
        Assert.Equal(px, vx, Tol)
        Assert.Equal(0, vy, Tol)
    End Sub

    <Fact>
    Public Sub ABC_10ReadsBaseNEitherCase()
        ' Digits are read in the given base in either letter case: "1F" = 16+15 = 31 and "2c" =
        ' 32+12 = 44. An invalid digit such as G throws.
        Assert.Equal(31, coord.ABC_10("1F", 16), Tol)
        Assert.Equal(44, coord.ABC_10("2c", 16), Tol)
        Assert.ThrowsAny(Of Exception)(Function() coord.ABC_10("1G", 16))
    End Sub

End Class
