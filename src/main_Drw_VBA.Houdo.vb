' Draws one straight segment for each row of paired start and bottom-edge points, and links each
' row's start end to the next row's start end with a circular arc. The shared lists StartPointX/Y
' and BottomEdgeX/Y are read in parallel by index. The SwapEndsCheck box on the main form decides
' which list supplies the start end. Optional end offsets and the arc rise also come from the
' form. Lst_ENTITIE is cleared first, Err9 is reset and then set if anything fails, and all output
' goes through Acad_Vba_Tool.AcadLine and AcadArc.
Partial Module main_Drw_VBA
    'エラー識別
    '計算定数
    'ポリラインの構成データ

    Sub obj_ENTITIES_houdo1_VBA()
        Dim flg As Integer, Lst_cou As Integer

        Dim PTyi As Double, PTxi As Double
        Dim LWyi As Double, LWxi As Double

        Dim PTyi_next As Double, PTxi_next As Double
        Dim LWyi_next As Double, LWxi_next As Double

        Dim PT_view3 As Double
        Dim PT_view4 As Double

        Dim PT_table_h As Double
        Dim PT_table_l As Double

        Dim LW_view3 As Double
        Dim LW_view4 As Double
        Dim LW_view7 As Double
        Dim LW_view8 As Double

        Dim PT_Arc_X As Double
        Dim PT_Arc_Y As Double
        Dim PT_Arc_A1 As Double
        Dim PT_Arc_A2 As Double

        Dim PT_view1 As Double
        Dim PT_view2 As Double
        Dim LW_Arc_X As Double
        Dim LW_Arc_Y As Double

        Dim PT_table_a As Double

        Dim PT_table_x As Double
        Dim PT_table_x_h As Double

        Dim PT_Arc_A1p As Double

        Dim PT_Ang As Double

        Dim Layer_No As String
        Dim ColorNo As Integer
        Dim LType_No As String
        Dim Name_text As String
        Dim TextHight As Double

        Layer_No = ""
        ColorNo = 0
        LType_No = "ByLayer"
        Name_text = ""
        TextHight = 1
        ' End offsets for the start end and the bottom end. Val gives 0 for text that is not a
        ' number, so an unchecked box and an unreadable entry both mean no shortening.
        Dim kata_kousa As Double
        Dim siri_kousa As Double
        If Form_main.Chk_kataW.CheckState = CheckState.Checked Then
            kata_kousa = Val(Form_main.Cbo_kataW.Text)
        Else
            kata_kousa = 0
        End If
        If Form_main.Chk_siriW.CheckState = CheckState.Checked Then
            siri_kousa = Val(Form_main.Cbo_siriW.Text)
        Else
            siri_kousa = 0
        End If

        Err9 = 0
        Try
            'ポリラインデータ作成（用地ラインからの距離）
            Lst_ENTITIE.Clear()
            ' The bottom-edge lists must hold at least as many items as StartPointX, because both
            ' are read at the same index. On the last row the _next variables are not reloaded, so
            ' they keep the previous row's values (or 0 when there is only one row). They are
            ' still passed to line_p, but the arc that would use them is skipped.
            For Lst_cou = 0 To (StartPointX.Count) - 1
                flg = Lst_cou Mod 2

                If Form_main.SwapEndsCheck.CheckState = CheckState.Unchecked Then
                    PTxi = StartPointX.Item(Lst_cou)
                    PTyi = StartPointY.Item(Lst_cou)
                    LWxi = BottomEdgeX.Item(Lst_cou)
                    LWyi = BottomEdgeY.Item(Lst_cou)
                    If Lst_cou < (StartPointX.Count - 1) Then
                        PTxi_next = StartPointX.Item(Lst_cou + 1)
                        PTyi_next = StartPointY.Item(Lst_cou + 1)
                        LWxi_next = BottomEdgeX.Item(Lst_cou + 1)
                        LWyi_next = BottomEdgeY.Item(Lst_cou + 1)
                    End If
                Else
                    LWxi = StartPointX.Item(Lst_cou)
                    LWyi = StartPointY.Item(Lst_cou)
                    PTxi = BottomEdgeX.Item(Lst_cou)
                    PTyi = BottomEdgeY.Item(Lst_cou)
                    If Lst_cou < (StartPointX.Count - 1) Then
                        LWxi_next = StartPointX.Item(Lst_cou + 1)
                        LWyi_next = StartPointY.Item(Lst_cou + 1)
                        PTxi_next = BottomEdgeX.Item(Lst_cou + 1)
                        PTyi_next = BottomEdgeY.Item(Lst_cou + 1)
                    End If
                End If

                ' Rows whose segment is not strictly longer than the two offsets together are
                ' skipped completely, with no line and no arc. With both offsets at 0, only
                ' zero-length rows are dropped.
                If coord.line_dist(PTxi, PTyi, LWxi, LWyi) > (kata_kousa + siri_kousa) Then
                    If kata_kousa > 0 Or siri_kousa > 0 Then
                        ' The α and β branches compute identical values, so the even or odd
                        ' position of the row does not change the output.
                        If flg <> 1 Then
                            'α側
                            PT_view3 = coord.line_p(PTxi, PTyi, LWxi, LWyi, kata_kousa, 1)  'Ｘ
                            PT_view4 = coord.line_p(PTxi, PTyi, LWxi, LWyi, kata_kousa, 2)  'Ｙ
                            LW_view7 = coord.line_p(LWxi, LWyi, PTxi, PTyi, siri_kousa, 1)  'Ｘ
                            LW_view8 = coord.line_p(LWxi, LWyi, PTxi, PTyi, siri_kousa, 2)  'Ｙ

                            PT_view1 = coord.line_p(PTxi_next, PTyi_next, LWxi_next, LWyi_next, kata_kousa, 1)  'Ｘ
                            PT_view2 = coord.line_p(PTxi_next, PTyi_next, LWxi_next, LWyi_next, kata_kousa, 2)  'Ｙ
                            LW_Arc_X = coord.line_p(LWxi_next, LWyi_next, PTxi_next, PTyi_next, siri_kousa, 1)  'Ｘ
                            LW_Arc_Y = coord.line_p(LWxi_next, LWyi_next, PTxi_next, PTyi_next, siri_kousa, 2)  'Ｙ
                        Else
                            'β側
                            PT_view3 = coord.line_p(PTxi, PTyi, LWxi, LWyi, kata_kousa, 1)  'Ｘ
                            PT_view4 = coord.line_p(PTxi, PTyi, LWxi, LWyi, kata_kousa, 2)  'Ｙ
                            LW_view7 = coord.line_p(LWxi, LWyi, PTxi, PTyi, siri_kousa, 1)  'Ｘ
                            LW_view8 = coord.line_p(LWxi, LWyi, PTxi, PTyi, siri_kousa, 2)  'Ｙ

                            PT_view1 = coord.line_p(PTxi_next, PTyi_next, LWxi_next, LWyi_next, kata_kousa, 1)  'Ｘ
                            PT_view2 = coord.line_p(PTxi_next, PTyi_next, LWxi_next, LWyi_next, kata_kousa, 2)  'Ｙ
                            LW_Arc_X = coord.line_p(LWxi_next, LWyi_next, PTxi_next, PTyi_next, siri_kousa, 1)  'Ｘ
                            LW_Arc_Y = coord.line_p(LWxi_next, LWyi_next, PTxi_next, PTyi_next, siri_kousa, 2)  'Ｙ
                        End If
                    Else
                        If flg <> 1 Then
                            'α側
                            PT_view3 = PTxi
                            PT_view4 = PTyi
                            LW_view7 = LWxi
                            LW_view8 = LWyi

                            PT_view1 = PTxi_next
                            PT_view2 = PTyi_next
                            LW_Arc_X = LWxi_next
                            LW_Arc_Y = LWyi_next
                        Else
                            'β側
                            PT_view3 = PTxi
                            PT_view4 = PTyi
                            LW_view7 = LWxi
                            LW_view8 = LWyi

                            PT_view1 = PTxi_next
                            PT_view2 = PTyi_next
                            LW_Arc_X = LWxi_next
                            LW_Arc_Y = LWyi_next
                        End If
                    End If
                    'α
                    If Lst_cou < (StartPointX.Count - 1) Then
                        'アークの開始位置（角度）
                        PT_table_a = coord.line_Angl(PT_view3, PT_view4, PT_view1, PT_view2)
                        ' line_Angl results are in degrees, as the later π/180 conversions show.
                        ' The difference between the two angles, wrapped into 0–360, tells on
                        ' which side of the chord the next row's bottom point lies, and so on
                        ' which side the arc must bulge.
                        PT_Arc_A1p = coord.line_Angl(PT_view3, PT_view4, LW_Arc_X, LW_Arc_Y)
                        'アークの終了位置(角度)
                        PT_Ang = PT_table_a - PT_Arc_A1p
                        If PT_Ang < 0 Then
                            PT_Ang += 360
                        Else
                            PT_Ang = PT_Ang
                        End If

                        'アーク位置の算出
                        PT_table_h = Val(Form_main.Cbo_TPH.Text)
                        PT_table_l = coord.line_dist(PT_view3, PT_view4, PT_view1, PT_view2)
                        If PT_table_l / 2 > PT_table_h Then
                            PT_table_h = PT_table_h
                        Else
                            PT_table_h = PT_table_l / 2
                        End If
                        ' Half-angle x satisfies tan x = h/(L/2), and L/(2·sin 2x) reduces to
                        ' ((L/2)² + h²)/(2h), the radius of the arc through both ends with rise h.
                        ' Example: L = 10 and h = 2 give R = (25 + 4)/4 = 7.25. With h = L/2, R =
                        ' L/2, giving a semicircle centred on the chord midpoint.
                        PT_table_x = Math.Atan(PT_table_h / (PT_table_l / 2))
                        PT_table_x_h = PT_table_l / (2 * Math.Sin(PT_table_x * 2))

                        ' The centre sits R − h from the chord midpoint, perpendicular to the
                        ' chord: at chord angle −90° on one side and +90° on the other. In the
                        ' example it is 7.25 − 2 = 5.25 units away. The start and end angles are
                        ' swapped between the branches so that the drawn arc spans the short side
                        ' between the two points on that centre.
                        If PT_Ang < 180 Then
                            LW_view3 = (PT_table_x_h - PT_table_h) * Math.Cos((PT_table_a - 90) * π / 180)
                            LW_view4 = (PT_table_x_h - PT_table_h) * Math.Sin((PT_table_a - 90) * π / 180)
                            PT_Arc_X = (PT_view3 + PT_view1) / 2 + LW_view3
                            PT_Arc_Y = (PT_view4 + PT_view2) / 2 + LW_view4

                            PT_Arc_A2 = coord.line_Angl(PT_Arc_X, PT_Arc_Y, PT_view1, PT_view2)
                            PT_Arc_A1 = coord.line_Angl(PT_Arc_X, PT_Arc_Y, PT_view3, PT_view4)
                        Else
                            LW_view3 = (PT_table_x_h - PT_table_h) * Math.Cos((PT_table_a + 90) * π / 180)
                            LW_view4 = (PT_table_x_h - PT_table_h) * Math.Sin((PT_table_a + 90) * π / 180)
                            PT_Arc_X = (PT_view3 + PT_view1) / 2 + LW_view3
                            PT_Arc_Y = (PT_view4 + PT_view2) / 2 + LW_view4

                            PT_Arc_A2 = coord.line_Angl(PT_Arc_X, PT_Arc_Y, PT_view3, PT_view4)
                            PT_Arc_A1 = coord.line_Angl(PT_Arc_X, PT_Arc_Y, PT_view1, PT_view2)
                        End If
                        ' A zero height (an empty box, or two rows at one point) would give an
                        ' infinite or NaN radius, so no arc is drawn then.
                        If PT_table_h > 0 Then Call Acad_Vba_Tool.AcadArc(PT_Arc_X, PT_Arc_Y, PT_table_x_h, PT_Arc_A2 * Math.PI / 180, PT_Arc_A1 * Math.PI / 180, Layer_No, ColorNo, LType_No, Name_text, TextHight, 0)
                    End If
                    ' The segment joins the possibly shortened start end to the possibly shortened
                    ' bottom end. It is drawn for the last row too, which gets no arc.
                    Call Acad_Vba_Tool.AcadLine(PT_view3, PT_view4, LW_view7, LW_view8, Layer_No, ColorNo, LType_No, Name_text, TextHight, 0)

                End If

            Next Lst_cou

        Catch ex As Exception
            ' Any exception stops drawing the remaining rows. Err9 then holds the message box's
            ' answer instead of the 0 set before the loop.
            Beep()
            Err9 = MsgBox("予期せぬエラーが発生しました、データ作成を中断します。" + vbCr +
                          "ご迷惑をおかけして申し訳ございません。エラー「9」", MsgBoxStyle.Question, "エラーが発生しました")
        End Try


    End Sub


End Module
