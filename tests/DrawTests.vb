' 作図（issue 6）: Form_main の既定インスタンスから、代替 AutoCAD の図面に法肩・法尻を置き、
' ピックを標準入力から与えて「作図」を押し、描かれた図形を ModelSpace から読む。
' 既定の法肩 (0,5000)-(20000,5000)、法尻 (0,0)-(20000,0)、初期値（配置間隔 2000）で測る。
<Collection("AutoCAD")>
Public Class DrawTests

    ''' <summary>
    ''' The tolerance is in drawing units, so it is coarse next to coordinates in the thousands.
    ''' </summary>
    Private Const Tol As Double = 0.001

    Private Shared Function Lines(ms As Object) As Object()
        ' The crest comes first and the toe second, the order that the default picks and every
        ' expectation below rely on.
        Return {ms.AddLine(New Double() {0, 5000, 0}, New Double() {20000, 5000, 0}), ms.AddLine(New Double() {0, 0, 0}, New Double() {20000, 0, 0})}
    End Function

    ''' <summary>
    ''' Empties the drawing, adds the crest and toe (edges), resets the form to 初期値, applies
    ''' setup, feeds the picks (default: the crest's handle, then the toe's) and presses 作図.
    ''' Returns what is in model space afterwards, the edges excepted.
    ''' </summary>
    Private Shared Function Draw(setup As Action(Of Form_main), Optional edges As Func(Of Object, Object()) = Nothing, Optional picks As Func(Of Object(), String) = Nothing) As List(Of Object)
        ' drawn is filled inside the Ui.Run delegate and returned afterwards, so the delegate must
        ' have finished by the time Run returns.
        Dim drawn As New List(Of Object)
        ' Shown is cleared both here and just before 作図 is pressed. Messages raised by the reset
        ' or by setup are therefore dropped, and callers see only what drawing produced.
        Ui.Shown.Clear()
        Ui.Run(Sub()
                   Dim f = Ui.Main()
                   f.Cmd_syoki.PerformClick()
                   f.Chk_ObjDEL.Checked = False       ' 初期値に戻らない二つ
                   f.SwapEndsCheck.Checked = False
                   ' Combo_Ti holds the wait time that ends up in main_Drw_VBA.SleepMilliseconds,
                   ' as the save/load test shows, so zero here removes that wait from each draw.
                   f.Combo_Ti.Text = "0"
                   GetAutoVBA.GetAcad()
                   Dim ms As Object = GetAutoVBA.GetActiveDocument().ModelSpace
                   ' Item 0 is deleted repeatedly until the count reaches zero, because every
                   ' deletion shifts the indices that a counted loop would rely on.
                   Do While ms.Count > 0 : ms.Item(0).Delete() : Loop
                   Dim given = If(edges, AddressOf Lines)(ms)
                   setup(f)
                   ' The drawing code reads its picks from standard input one line at a time, so
                   ' input is redirected before the click. By default it gets the crest handle,
                   ' then the toe handle, each ending in a line feed.
                   Console.SetIn(New IO.StringReader(If(picks IsNot Nothing, picks(given), given(0).Handle & vbLf & given(1).Handle & vbLf)))
                   Ui.Shown.Clear()
                   f.Cmd_OK.PerformClick()
                   ' Anything that is not one of the given edges counts as drawn. If the edges
                   ' were deleted during drawing, they are simply absent here.
                   For i = 0 To ms.Count - 1
                       If Not given.Contains(ms.Item(i)) Then drawn.Add(ms.Item(i))
                   Next
               End Sub)
        Return drawn
    End Function

    Private Shared Function Ctl(f As Form_main, name As String) As Object
        ' Controls are fetched by name through their non-public instance property, which lets
        ' theory data name a button or combo as a string.
        Return GetType(Form_main).GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
    End Function

    Private Shared Function OfType(drawn As List(Of Object), name As String) As List(Of Object)
        Return drawn.Where(Function(e) e.ObjectName = name).ToList()
    End Function

    Private Shared Sub AssertPoint(x As Double, y As Double, p As Double())
        Assert.Equal(x, p(0), Tol)
        Assert.Equal(y, p(1), Tol)
    End Sub

    Private Shared Sub AssertLine(x1 As Double, y1 As Double, x2 As Double, y2 As Double, ln As Object)
        AssertPoint(x1, y1, ln.StartPoint)
        AssertPoint(x2, y2, ln.EndPoint)
    End Sub

    ' 現況法: 1 行おき（1000, 3000, … 19000）に記号ブロックと、記号の下（法肩から TPH 500）から法尻までの線
    <Theory>
    <InlineData(1)>
    <InlineData(2)>
    <InlineData(3)>
    Public Sub GenDrawsBlockAndLinePerRow(n As Integer)
        ' n picks one of the three radio buttons. The 20 objects are 10 blocks plus 10 lines, one
        ' per symbol row at 1000, 3000, … 19000, and the blocks are rotated 1.5π (270°), facing
        ' the toe.
        Dim d = Draw(Sub(f) CType({f.Opt_gen1, f.Opt_gen2, f.Opt_gen3}(n - 1), System.Windows.Forms.RadioButton).Checked = True)
        Dim blocks = OfType(d, "AcDbBlockReference"), lns = OfType(d, "AcDbLine")
        Assert.Equal(20, d.Count)
        Assert.Equal(10, blocks.Count)
        Assert.All(blocks, Sub(b) Assert.Equal("sibgen_" & n, b.Name))
        AssertPoint(1000, 5000, blocks(0).InsertionPoint)
        AssertPoint(19000, 5000, blocks(9).InsertionPoint)
        Assert.Equal(1.5 * Math.PI, blocks(0).Rotation, Tol)
        ' The line starts 500 below the crest (5000 − TPH 500) and ends on the toe.
        AssertLine(3000, 4500, 3000, 0, lns(1))
    End Sub

    <Fact>
    Public Sub Keba1DrawsTaperedPolylinePerRow()
        Dim d = Draw(Sub(f) f.Opt_keba1.Checked = True)
        Assert.Equal(10, d.Count)
        Assert.All(d, Sub(e) Assert.Equal("AcDbPolyline", e.ObjectName))
        ' The polyline's Coordinates are flat x,y pairs. The first vertex sits on the crest and
        ' the second on the toe at the same x.
        Dim c() As Double = d(0).Coordinates
        AssertPoint(1000, 5000, c)
        AssertPoint(1000, 0, {c(2), c(3)})
    End Sub

    <Fact>
    Public Sub Keba2DrawsBlockPerRow()
        Dim d = Draw(Sub(f) f.Opt_keba2.Checked = True)
        Assert.Equal(10, d.Count)
        Assert.All(d, Sub(b) Assert.Equal("sibkeba_2", b.Name))
        ' The third row lies at 1000 + 2·2000 = 5000.
        AssertPoint(5000, 5000, d(2).InsertionPoint)
    End Sub

    ' 計画法: 記号幅 TPB 1000 の半分ごとに、全長の線と TPH 500 の短い線を交互に
    <Fact>
    Public Sub KeikakuDrawsFullAndShortLinesByTurns()
        Dim d = Draw(Sub(f) f.Opt_keikaku.Checked = True)
        ' Rows every 500 from 0 to 20000 inclusive give 20000/500 + 1 = 41 lines. Even rows run
        ' full length to the toe, and odd rows stop at 4500.
        Assert.Equal(41, d.Count)
        AssertLine(0, 5000, 0, 0, d(0))
        AssertLine(500, 5000, 500, 4500, d(1))
        AssertLine(20000, 5000, 20000, 0, d(40))
    End Sub

    ' 法幅に応じ: 間隔は法幅×BWritu 0.6 の半分（1500）、短い線は法幅×HWritu 0.4（2000）
    <Fact>
    Public Sub KeikakuByRatioFollowsSlopeWidth()
        Dim d = Draw(Sub(f)
                         f.Opt_keikaku.Checked = True
                         f.Opt_hiritu.Checked = True
                     End Sub)
        ' The slope width is 5000. The spacing is 5000·0.6/2 = 1500, so rows run 0, 1500, … 19500,
        ' which is 14. Short lines are 5000·0.4 = 2000 long and end at y = 3000.
        Assert.Equal(14, d.Count)
        AssertLine(1500, 5000, 1500, 3000, d(1))
        AssertLine(3000, 5000, 3000, 0, d(2))
        ' 記号幅が空: 法尻の始まる x 10000 までは法線が法尻に届かないが、探索は進む
        d = Draw(Sub(f)
                     f.Opt_keikaku.Checked = True
                     f.Opt_hiritu.Checked = True
                     f.Cbo_TPB.Text = ""
                 End Sub, Function(ms) New Object() {ms.AddLine(New Double() {0, 5000, 0}, New Double() {20000, 5000, 0}), ms.AddLine(New Double() {10000, 0, 0}, New Double() {20000, 0, 0})})
        AssertLine(10000, 5000, 10000, 0, d(0))
    End Sub

    ' 崩土: 各行の線と、次の行までの円弧（高さ TPH 500 は弦の半分で頭打ち）。最後の行の後に円弧はない
    <Fact>
    Public Sub HoudoDrawsLinesAndArcsBetweenRows()
        Dim d = Draw(Sub(f) f.Opt_Houdo1.Checked = True)
        Dim arcs = OfType(d, "AcDbArc"), lns = OfType(d, "AcDbLine")
        ' There are 21 lines at 0, 1000, … 20000 and one arc per gap, 20 in all. The first arc
        ' spans a 1000 chord, so its height is capped at 500, making a half circle centred on the
        ' crest at (500,5000).
        Assert.Equal(21, lns.Count)
        Assert.Equal(20, arcs.Count)
        AssertLine(1000, 5000, 1000, 0, lns(1))
        AssertPoint(500, 5000, arcs(0).Center)
        Assert.Equal(500, arcs(0).Radius, Tol)
        ' 高さが空（0）: 半径が無限大になる円弧は描かない
        d = Draw(Sub(f)
                     f.Opt_Houdo1.Checked = True
                     f.Cbo_TPH.Text = ""
                 End Sub)
        ' With TPH empty the lines are unchanged and no arcs are drawn at all.
        Assert.Equal(21, OfType(d, "AcDbLine").Count)
        Assert.Empty(OfType(d, "AcDbArc"))
    End Sub

    ' 境界作成: 法肩・法尻の頂点を点で指定（空行で終わり）、それぞれポリラインになって作図される
    <Fact>
    Public Sub Draw4PMakesPolylinesFromPickedVertices()
        ' No edges are added. The input gives each vertex as an "x,y" line and ends each edge with
        ' a blank line, crest first, then toe. The resulting polylines are drawn like picked
        ' edges, giving the 10 default blocks.
        Dim d = Draw(Sub(f) f.Opt_Draw4P.Checked = True, Function(ms) New Object() {}, Function(g) "0,5000" & vbLf & "20000,5000" & vbLf & vbLf & "0,0" & vbLf & "20000,0" & vbLf & vbLf)
        Dim plines = OfType(d, "AcDbPolyline")
        Assert.Equal(2, plines.Count)
        Assert.Equal(New Double() {0, 5000, 20000, 5000}, CType(plines(0).Coordinates, Double()))
        Assert.Equal(New Double() {0, 0, 20000, 0}, CType(plines(1).Coordinates, Double()))
        Assert.Equal(10, OfType(d, "AcDbBlockReference").Count)
    End Sub

    ' 距離ボタン: 指示した距離が隣のコンボへ。キャンセル（空行）ならそのまま
    <Theory>
    <InlineData("Cmd_pit", "Cbo_pit")>
    <InlineData("Cmd_henka", "Cbo_henka")>
    <InlineData("Cmd_henka2", "Cbo_henka2")>
    <InlineData("Cmd_TPB", "Cbo_TPB")>
    <InlineData("Cmd_TPH", "Cbo_TPH")>
    <InlineData("Cmd_kataW", "Cbo_kataW")>
    <InlineData("Cmd_siriW", "Cbo_siriW")>
    Public Sub DistanceButtonFillsItsComboAndCancelKeepsIt(button As String, combo As String)
        Ui.Run(Sub()
                   Dim f = Ui.Main()
                   f.Cmd_syoki.PerformClick()
                   ' Both offset boxes are ticked so that the kataW and siriW buttons work like
                   ' the other distance buttons.
                   f.Chk_kataW.CheckState = System.Windows.Forms.CheckState.Checked   ' クリックと同じ（Mono は Checked では CheckStateChanged を出さない）
                   f.Chk_siriW.CheckState = System.Windows.Forms.CheckState.Checked
                   Dim cmd As System.Windows.Forms.Button = Ctl(f, button)
                   Dim cbo As System.Windows.Forms.ComboBox = Ctl(f, combo)
                   ' The button's parents are walked up to its TabPage, and that page is selected
                   ' before the click.
                   Dim page As System.Windows.Forms.Control = cmd       ' ボタンのあるタブを開く
                   Do Until TypeOf page Is System.Windows.Forms.TabPage : page = page.Parent : Loop
                   f.SSTab1.SelectedTab = page
                   ' The first click reads two points on one line; (0,0) to (3,4) is 5 apart. The
                   ' second click reads the blank line as a cancel and leaves 5 in the combo. The
                   ' form must be TopMost again afterwards.
                   Console.SetIn(New IO.StringReader("0,0 3,4" & vbLf & vbLf))
                   cmd.PerformClick()
                   Assert.Equal("5", cbo.Text)
                   cmd.PerformClick()
                   Assert.Equal("5", cbo.Text)
                   Assert.True(f.TopMost)
               End Sub)
    End Sub

    ' 配置間隔と分割配置: 分割数 5 なら法肩 20000 を 4000 ずつ、記号は 1 行おきで 5 個
    <Fact>
    Public Sub DivisionCountSetsThePitch()
        Dim d = Draw(Sub(f)
                         f.Opt_bunkatu.Checked = True
                         f.Cbo_bunkatu.Text = "5"
                     End Sub)
        Dim blocks = OfType(d, "AcDbBlockReference")
        ' The blocks come out 4000 apart, starting at 2000, five in total along the 20000 crest.
        Assert.Equal(5, blocks.Count)
        AssertPoint(2000, 5000, blocks(0).InsertionPoint)
        AssertPoint(6000, 5000, blocks(1).InsertionPoint)
    End Sub

    ' 最大・最小法幅: 法幅 (300, 最大] の行だけが残る。法尻が上がって法幅が 5000 から 1000 へ狭まる
    <Theory>
    <InlineData("8000", "300", 10)>
    <InlineData("4000", "300", 8)>
    <InlineData("8000", "3000", 5)>
    Public Sub WidthFiltersDropRows(widest As String, narrowest As String, rows As Integer)
        Dim d = Draw(Sub(f)
                         f.Cbo_henka.Text = widest
                         f.Cbo_henka2.Text = narrowest
                     End Sub, Function(ms) New Object() {ms.AddLine(New Double() {0, 5000, 0}, New Double() {20000, 5000, 0}), ms.AddLine(New Double() {0, 0, 0}, New Double() {20000, 4000, 0})})
        Dim lns = OfType(d, "AcDbLine")
        Assert.Equal(rows, lns.Count)
        ' Each line is its width minus TPH 500, so its length must fall between narrowest − 500
        ' and widest − 500.
        Assert.All(lns, Sub(ln) Assert.InRange(CDbl(ln.StartPoint(1) - ln.EndPoint(1)), CDbl(narrowest) - 500, CDbl(widest) - 500))
    End Sub

    ' 法肩・法尻より離して配置: 記号は法肩から 100 下がり、線は法尻の 200 手前で止まる。
    ' 記号の X 尺度は (TPH) / 縦線の離れ（0.5、チェックで 0.4）
    <Fact>
    Public Sub OffsetsShortenEachRowAndTatelineScalesTheBlock()
        ' The block sits at 5000 − 100 = 4900, and the line starts 500 lower at 4400 and stops at
        ' 200 above the toe. The X scale is 500/0.5 = 1000, or 500/0.4 = 1250 with the box ticked.
        For Each tate In {False, True}
            Dim d = Draw(Sub(f)
                             f.Chk_kataW.CheckState = System.Windows.Forms.CheckState.Checked
                             f.Chk_siriW.CheckState = System.Windows.Forms.CheckState.Checked
                             f.Cbo_kataW.Text = "100"
                             f.Cbo_siriW.Text = "200"
                             f.Chk_tateline.Checked = tate
                         End Sub)
            Dim b = OfType(d, "AcDbBlockReference")(0)
            AssertPoint(1000, 4900, b.InsertionPoint)
            Assert.Equal(If(tate, 1250, 1000), b.XScaleFactor, Tol)
            AssertLine(1000, 4400, 1000, 200, OfType(d, "AcDbLine")(0))
        Next
    End Sub

    ' 記号サイズ: 幅指定は TPH、固定・比率は法幅×HWritu で記号の下端が決まる。比率では Y 尺度も法幅×BWritu
    <Theory>
    <InlineData("Opt_haba", 4500, 1000)>
    <InlineData("Opt_habakotei", 3000, 1000)>
    <InlineData("Opt_hiritu", 3000, 3000)>
    Public Sub SizeModesSetSymbolLengthAndHeight(mode As String, lineTop As Double, yScale As Double)
        ' In width mode the line top is 5000 − 500 = 4500. In the fixed and ratio modes it is 5000
        ' − 5000·0.4 = 3000, and the ratio mode's Y scale is 5000·0.6 = 3000.
        Dim d = Draw(Sub(f) CType(Ctl(f, mode), System.Windows.Forms.RadioButton).Checked = True)
        Assert.Equal(yScale, OfType(d, "AcDbBlockReference")(0).YScaleFactor, Tol)
        AssertLine(1000, lineTop, 1000, 0, OfType(d, "AcDbLine")(0))
    End Sub

    ' 削除する: 指示した法肩・法尻は作図後に消える
    <Fact>
    Public Sub ObjDelRemovesThePickedEdges()
        Dim edges As Object() = Nothing
        Dim d = Draw(Sub(f) f.Chk_ObjDEL.Checked = True, Function(ms)
                                                           edges = Lines(ms)
                                                           Return edges
                                                       End Function)
        ' 20 objects are drawn, and model space, read again in a separate run, also holds just 20,
        ' so the two picked edges are gone.
        Assert.Equal(20, d.Count)
        Ui.Run(Sub()
                   Dim ms As Object = GetAutoVBA.GetActiveDocument().ModelSpace
                   Assert.Equal(20, ms.Count)
               End Sub)
    End Sub

    ' 端部配置: チェックすると両端を含む偶数行（0, 2000, … 20000）に 11 個
    <Fact>
    Public Sub TanbuPutsSymbolsOnTheEndRows()
        Dim blocks = OfType(Draw(Sub(f) f.Chk_tanbu.Checked = True), "AcDbBlockReference")
        ' The rows 0, 2000, … 20000 give 11 symbols, both ends included.
        Assert.Equal(11, blocks.Count)
        AssertPoint(0, 5000, blocks(0).InsertionPoint)
        AssertPoint(20000, 5000, blocks(10).InsertionPoint)
    End Sub

    ' 法尻に垂直: 行は法尻に垂直（縦）に、記号は法肩側のまま。法肩は 5000 から 9000 へ上がる（x 1000 で 5200）
    <Fact>
    Public Sub SwapEndsLaysRowsSquareToTheToe()
        ' The crest rises from 5000 to 9000, so at x 1000 it is at 5000 + 4000·1000/20000 = 5200.
        Dim sloped As Func(Of Object, Object()) = Function(ms) New Object() {ms.AddLine(New Double() {0, 5000, 0}, New Double() {20000, 9000, 0}), ms.AddLine(New Double() {0, 0, 0}, New Double() {20000, 0, 0})}
        Dim plain = OfType(Draw(Sub(f)
                                End Sub, sloped), "AcDbLine")
        Dim swapped = Draw(Sub(f) f.SwapEndsCheck.Checked = True, sloped)
        Dim lns = OfType(swapped, "AcDbLine")
        ' Without the box the rows are not vertical on this crest. With it every line is vertical,
        ' square to the horizontal toe, and runs from 5200 − 500 = 4700 down to 0.
        Assert.NotEqual(plain(0).StartPoint(0), plain(0).EndPoint(0), 3)
        Assert.All(lns, Sub(ln) Assert.Equal(ln.StartPoint(0), ln.EndPoint(0), 3))
        AssertLine(1000, 4700, 1000, 0, lns(0))
        AssertPoint(1000, 5200, OfType(swapped, "AcDbBlockReference")(0).InsertionPoint)
    End Sub

    ' 円弧の法肩・法尻（中心 (0,0)、半径 20000 と 25000 の四分円）: 行は中心を通る放射方向。
    ' 法肩は円弧と、法線が -Z のポリライン（OCS では x が反転し、バルジは負）の二通り
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub ArcCrestGivesRadialRows(mirroredPolyline As Boolean)
        Dim d = Draw(Sub(f)
                     End Sub, Function(ms)
                                  Dim crest As Object
                                  If mirroredPolyline Then
                                      ' With normal −Z the OCS x is mirrored, so the OCS vertices
                                      ' (−20000,0) and (0,20000) lie at (20000,0) and (0,20000) in
                                      ' world coordinates. −tan(π/8) is a quarter-circle bulge,
                                      ' negative because of the mirror; it is written into the
                                      ' private Bulges array because the polyline is created
                                      ' without bulges.
                                      crest = ms.AddLightWeightPolyline(New Double() {-20000, 0, 0, 20000})
                                      crest.Normal = New Double() {0, 0, -1}
                                      CType(crest.GetType().GetField("Bulges", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(crest), Double())(0) = -Math.Tan(Math.PI / 8)
                                  Else
                                      crest = ms.AddArc(New Double() {0, 0, 0}, 20000.0, 0.0, Math.PI / 2)
                                  End If
                                  Return New Object() {crest, ms.AddArc(New Double() {0, 0, 0}, 25000.0, 0.0, Math.PI / 2)}
                              End Function)
        Dim lns = OfType(d, "AcDbLine")
        Assert.Equal(16, lns.Count)
        Assert.All(lns, Sub(ln)
                            Dim s() As Double = ln.StartPoint, e() As Double = ln.EndPoint
                            ' Each line starts 500 (TPH) outside the 20000 crest and ends on the
                            ' 25000 toe. A cross product s×e of 0 shows that both ends lie on one
                            ' ray from the centre.
                            Assert.Equal(20500, Math.Sqrt(s(0) ^ 2 + s(1) ^ 2), 1)
                            Assert.Equal(25000, Math.Sqrt(e(0) ^ 2 + e(1) ^ 2), 1)
                            Assert.Equal(0, s(0) * e(1) - s(1) * e(0), 1)
                        End Sub)
    End Sub

    ' エラー: 2 個選ぶとメッセージで中止、キャンセル（空行）は黙って中止、行が無ければ「図形の作成に失敗しました」
    <Fact>
    Public Sub ErrorPathsDrawNothing()
        ' Two handles on one line stop drawing with a select-one message. A blank line cancels
        ' with no message. A narrowest width of 5000 on a slope that is 5000 wide everywhere
        ' leaves no row and reports failure.
        Assert.Empty(Draw(Sub(f)
                          End Sub, picks:=Function(g) g(0).Handle & " " & g(1).Handle & vbLf))
        Assert.Contains(Ui.Shown, Function(m) m.Contains("法肩オブジェクトを1個選択して下さい。"))
        Assert.Empty(Draw(Sub(f)
                          End Sub, picks:=Function(g) vbLf))
        Assert.Empty(Ui.Shown)
        Assert.Empty(Draw(Sub(f) f.Cbo_henka2.Text = "5000"))
        Assert.Contains(Ui.Shown, Function(m) m.Contains("図形の作成に失敗しました"))
    End Sub

End Class
