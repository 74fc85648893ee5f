' Works on a shared polyline of line and arc segments held in the TpPoint lists. TP_GetDistAtPoint
' walks it from the first segment to find where the base point BasePtX/BasePtY lies. It stores the
' running length to that spot in BaseSumL, the length within its segment in BaseL and the segment
' index in Basei. Plan_TPcal2_mai starts at segment SetCnti, distance SetLiip, and steps backward,
' making stations and offset points spaced by NoriL results. It then inserts them in forward order
' at the front of the TpCurrent and LwCurrent lists. Each routine zeroes its error flag on entry
' and sets it to a message box result on failure.
Partial Module main_Drw_VBA

''' <summary>
''' Turns the degree angles returned by coord.line_Angl into radians (× π/180) before they are
''' rounded to 8 places.
''' </summary>
Private Const π As Double = 3.14159265358979

Public Sub TP_GetDistAtPoint()

    ' Zeroed first so a caller can treat any nonzero value as failure; only the message boxes
    ' below set it again.
    Err7_1 = 0
    On Error GoTo L0
    
    Dim i As Int32
    Dim TPPtX As Double '元となる点列
    Dim TPPtY As Double
    Dim TPPt2X As Double
    Dim TPPt2Y As Double
    
    Dim BasePt As Boolean = False 'Baseとの交点が見つかった場合真
    Dim Chk As Double = 0.00000001   '/*(誤差による違いとみなす許容範囲) */
    Dim End_ang As Double
    
    ' Rounded to 8 places like every angle below, so an angle that rounds to a full turn can be
    ' matched against it exactly or within Chk.
    End_ang = System.Math.Round(2 * System.Math.PI, 8, MidpointRounding.AwayFromZero)
    
    Dim Arc_O_X As Double  '円弧の中心
    Dim Arc_O_Y As Double
    Dim Arc_R As Double 'arc半径
    Dim CV_Arc_Angl As Double
    Dim BasePtX1_ As Double
    Dim BasePtY1_ As Double
    Dim BasePtX2 As Double
    Dim BasePtY2 As Double
    Dim PL_PT_P1_X As Double  '線交点１X
    Dim PL_PT_P1_Y As Double  '線交点１Y
    Dim PL_PT_P2_X As Double  '線交点２X
    Dim PL_PT_P2_Y As Double  '線交点２Y
    Dim lByyPt_X As Double
    Dim lByyPt_Y As Double
    Dim VP_X As Double
    Dim VP_Y As Double
    
    Dim Sum_Dist As Double = 0
    Dim Sum_Dist_zen As Double = 0
    
    ' Segments are visited in order, and Sum_Dist adds each processed segment's length, so on a
    ' hit Sum_Dist_zen holds the length of all earlier segments. A list of fewer than two points
    ' skips the loop and falls through to the not-found message.
    For i = 0 To TpPointXList.Count - 2
        TPPtX = TpPointXList(i)
        TPPtY = TpPointYList(i)
        TPPt2X = TpPointXList(i + 1)
        TPPt2Y = TpPointYList(i + 1)
        
        BasePtX1_ = BasePtX
        BasePtY1_ = BasePtY
        ' The length before this segment is kept separately because Sum_Dist is advanced before
        ' the hit test.
        Sum_Dist_zen = Sum_Dist
        
        Dim RR As Double
        If TpPointTypeList(i) = "ARC" Then
            RR = TpPointDistanceList(i)
            ' For an arc, TpPointDistanceList holds RR, whose sign decides below which end the
            ' angles are measured from. coord turns RR and the two ends into a radius, an arc
            ' length and the centre.
            Arc_R = coord.Arc_CV_R(RR, TPPtX, TPPtY, TPPt2X, TPPt2Y)
            CV_Arc_Angl = coord.Arc_dist(Arc_R, TPPtX, TPPtY, TPPt2X, TPPt2Y, RR)
            '円弧の中心点を求める
            Arc_O_X = coord.Arc_Mxy(RR, TPPtX, TPPtY, TPPt2X, TPPt2Y, 1)
            Arc_O_Y = coord.Arc_Mxy(RR, TPPtX, TPPtY, TPPt2X, TPPt2Y, 2)
            
            ' A NaN length skips the segment before Sum_Dist is advanced, so it adds nothing to
            ' later running lengths.
            If Double.IsNaN(CV_Arc_Angl) = True Then
                GoTo 1
            End If
            
            ' The line through the base point and the centre is the one used to cut the circle.
            PL_PT_P1_X = Arc_O_X
            PL_PT_P1_Y = Arc_O_Y
            Sum_Dist = Sum_Dist_zen + CV_Arc_Angl

            Dim B0B As Double = coord.line_dist(Arc_O_X, Arc_O_Y, BasePtX1_, BasePtY1_)
            ' The base point must lie on this arc's circle to within Chk (1e-8); otherwise the
            ' segment is passed over, with its length already counted.
            If Not (Math.Abs(Arc_R - B0B) < Chk) Then GoTo 2
            
            ' arc_line_p gives the two crossings of that line with the circle: modes 1 and 2 give
            ' the first, modes 3 and 4 the second.
            PL_PT_P2_X = coord.arc_line_p(BasePtX1_, BasePtY1_, PL_PT_P1_X, PL_PT_P1_Y, _
                Arc_O_X, Arc_O_Y, Arc_R, 1)
                
            PL_PT_P2_Y = coord.arc_line_p(BasePtX1_, BasePtY1_, PL_PT_P1_X, PL_PT_P1_Y, _
                Arc_O_X, Arc_O_Y, Arc_R, 2)
                
            lByyPt_X = coord.arc_line_p(BasePtX1_, BasePtY1_, PL_PT_P1_X, PL_PT_P1_Y, Arc_O_X, Arc_O_Y, Arc_R, 3)
            lByyPt_Y = coord.arc_line_p(BasePtX1_, BasePtY1_, PL_PT_P1_X, PL_PT_P1_Y, Arc_O_X, Arc_O_Y, Arc_R, 4)
 
            Dim pangl As Double
            Dim Angl_1 As Double
            Dim Angl_2 As Double
            Dim zz_rot_p2 As Double
            Dim zz_rot_X As Double
            Dim zz_rot_Y As Double
            
            '角度Theta計算
            '線pの角度計算（軸変換１ａ）
            If RR > 0 Then
                ' For RR > 0 the axes are turned about the centre so the start point lies at angle
                ' 0 and the end point is measured. Otherwise the end point is put at 0 and the
                ' start is measured, so Angl_1 is the arc's span from 0 in the turned frame.
                pangl = System.Math.Round(coord.line_Angl(Arc_O_X, Arc_O_Y, TPPtX, TPPtY) * π / 180, 8, MidpointRounding.AwayFromZero)
                zz_rot_X = coord.ChgAxis(TPPt2X, TPPt2Y, Arc_O_X, Arc_O_Y, pangl, 1)
                zz_rot_Y = coord.ChgAxis(TPPt2X, TPPt2Y, Arc_O_X, Arc_O_Y, pangl, 2)
            Else
                pangl = System.Math.Round(coord.line_Angl(Arc_O_X, Arc_O_Y, TPPt2X, TPPt2Y) * π / 180, 8, MidpointRounding.AwayFromZero)
                zz_rot_X = coord.ChgAxis(TPPtX, TPPtY, Arc_O_X, Arc_O_Y, pangl, 1)
                zz_rot_Y = coord.ChgAxis(TPPtX, TPPtY, Arc_O_X, Arc_O_Y, pangl, 2)
            End If
            Angl_1 = System.Math.Round(coord.line_Angl(0, 0, zz_rot_X, zz_rot_Y) * π / 180, 8, MidpointRounding.AwayFromZero)
            ' A rounded angle of 0 means both ends fall at the same angle, and this is read as a
            ' full turn, so any crossing then passes the range test.
            If Angl_1 = 0 Then Angl_1 = End_ang
            '交点１の軸変換
            Dim CV_PT_P1_Xr As Double = coord.ChgAxis(PL_PT_P2_X, PL_PT_P2_Y, Arc_O_X, Arc_O_Y, pangl, 1)
            Dim CV_PT_P1_Yr As Double = coord.ChgAxis(PL_PT_P2_X, PL_PT_P2_Y, Arc_O_X, Arc_O_Y, pangl, 2)
            Angl_2 = System.Math.Round(coord.line_Angl(0, 0, CV_PT_P1_Xr, CV_PT_P1_Yr) * π / 180, 8, MidpointRounding.AwayFromZero)
            ' Crossing angles within Chk of 0 or of a full turn are snapped to 0, so a crossing at
            ' the reference end is taken as the start.
            If Angl_2 < Chk Then Angl_2 = 0
            If Math.Abs(Angl_2 - End_ang) < Chk Then Angl_2 = 0
            '交点２の軸変換
            Dim CV_PT_P2_Xr As Double = coord.ChgAxis(lByyPt_X, lByyPt_Y, Arc_O_X, Arc_O_Y, pangl, 1)
            Dim CV_PT_P2_Yr As Double = coord.ChgAxis(lByyPt_X, lByyPt_Y, Arc_O_X, Arc_O_Y, pangl, 2)
            zz_rot_p2 = System.Math.Round(coord.line_Angl(0, 0, CV_PT_P2_Xr, CV_PT_P2_Yr) * π / 180, 8, MidpointRounding.AwayFromZero)
            If zz_rot_p2 < Chk Then zz_rot_p2 = 0
            If Math.Abs(zz_rot_p2 - End_ang) < Chk Then zz_rot_p2 = 0
            
            '交点判定用
            '交点直線振り分け
            '線が点の場合抜ける
            If coord.line_dist(lByyPt_X, lByyPt_Y, PL_PT_P2_X, PL_PT_P2_Y) = 0 Then GoTo 2
            ' The first crossing is tried first and accepted when its angle lies in [0, Angl_1].
            ' For example, Angl_1 = π/2 with Angl_2 = π/4 accepts it, while Angl_2 = π moves on to
            ' the second crossing.
            If 0 <= Angl_2 And Angl_1 >= Angl_2 Then
                BasePtX2 = PL_PT_P2_X
                BasePtY2 = PL_PT_P2_Y
                ' The sub-arc from the segment start to the crossing is measured by giving
                ' Arc_dist tan(θ/4) where RR normally goes, negated when RR is negative. For θ =
                ' π/4 that value is tan(π/16) ≈ 0.199.
                Dim tanθ As Double = Math.Tan(Angl_2 / 4)
                If RR > 0 Then
                    CV_Arc_Angl = coord.Arc_dist(Arc_R, TPPtX, TPPtY, BasePtX2, BasePtY2, tanθ)
                Else
                    CV_Arc_Angl = coord.Arc_dist(Arc_R, TPPtX, TPPtY, BasePtX2, BasePtY2, -tanθ)
                End If
                ' The hit is stored as the running length to the base point, its length within
                ' segment i, and i itself. Exit For keeps the first hit in segment order.
                BaseSumL = (Sum_Dist_zen + CV_Arc_Angl)
                BaseL = CV_Arc_Angl
                Basei = i
                BasePt = True
                Exit For
            ElseIf 0 <= zz_rot_p2 And Angl_1 >= zz_rot_p2 Then
                BasePtX2 = lByyPt_X
                BasePtY2 = lByyPt_Y
                Dim tanθ As Double = Math.Tan(zz_rot_p2 / 4)
                If RR > 0 Then
                    CV_Arc_Angl = coord.Arc_dist(Arc_R, TPPtX, TPPtY, BasePtX2, BasePtY2, tanθ)
                Else
                    CV_Arc_Angl = coord.Arc_dist(Arc_R, TPPtX, TPPtY, BasePtX2, BasePtY2, -tanθ)
                End If
                BaseSumL = (Sum_Dist_zen + CV_Arc_Angl)
                BaseL = CV_Arc_Angl
                Basei = i
                BasePt = True
                Exit For
            Else
                'なし
            End If
        Else 'line
            ' For a line segment, the full length is counted first. Vertical_Point_OnLine then
            ' gives the foot of the perpendicular from the base point in VP_X/VP_Y when it returns
            ' True.
            Dim pd_ As Double = coord.line_dist(TPPtX, TPPtY, TPPt2X, TPPt2Y)
            Sum_Dist = Sum_Dist_zen + pd_
            
            If coord.Vertical_Point_OnLine(TPPtX, TPPtY, TPPt2X, TPPt2Y, BasePtX1_, BasePtY1_, VP_X, VP_Y) = True Then
                BasePtX2 = VP_X
                BasePtY2 = VP_Y
                ' The in-segment length runs from the segment start to that foot. For example, a
                ' segment from (0,0) to (10,0) with a base point at (4,3) gives a foot at (4,0),
                ' BaseL 4, and BaseSumL 4 plus the earlier lengths.
                pd_ = coord.line_dist(TPPtX, TPPtY, BasePtX2, BasePtY2)
                BaseSumL = (Sum_Dist_zen + pd_)
                BaseL = pd_
                Basei = i
                BasePt = True
                Exit For
            Else
                'なし
            End If

        End If
2:
1:
    Next
    
    If BasePt = True Then
        Exit Sub
    Else
        ' This is reached only when no segment produced a hit.
        Beep()
        ' The message names the toe line when SwapEndsCheck is checked, and the crest line otherwise.
        If Form_main.SwapEndsCheck.Checked = True Then
            Err7_1 = MsgBox("基点と法尻線との交点が見つかりません、データの取得を中断します。" + _
            vbCr + "ご迷惑をおかけして申し訳ございません。エラー「7.1」", MsgBoxStyle.Question, "エラーが発生しました")
        Else
            Err7_1 = MsgBox("基点と法肩線との交点が見つかりません、データの取得を中断します。" + _
            vbCr + "ご迷惑をおかけして申し訳ございません。エラー「7.1」", MsgBoxStyle.Question, "エラーが発生しました")
        End If
        Exit Sub
    End If
Exit Sub

L0:
    ' Any run-time error in the loop, including one raised inside the coord calls, lands here.
    Beep()
    Err7_1 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" + _
    vbCr + "ご迷惑をおかけして申し訳ございません。エラー「7」", MsgBoxStyle.Question, "エラーが発生しました")
End Sub

Public Sub Plan_TPcal2_mai()
    ' Zeroed on entry; only the message box at L1 sets it again.
    Err6 = 0
    On Error GoTo L1
    
    Dim i As Int32
    Dim k As Int32
    Dim Npt As Double = 0
    Dim Npt_zen As Double = 0
    Dim TPPtX As Double '元となる点列
    Dim TPPtY As Double
    Dim TPPt2X As Double
    Dim TPPt2Y As Double
    Dim kihon_ As Double
    Dim NoriL_S_ As Double 'SAタネ変数
    
    ' Val reads the leading number of the combo text and yields 0 for text that is not numeric.
    ' Btop_kui_ scales every spacing taken from NoriL.
    Dim Btop_kui_ As Double = Val(Form_main.Cbo_BWritu.Text) '幅員
    Dim Bw_ As Double = Val(Form_main.Cbo_TPB.Text) '標準幅員
    ' Half the standard width is the offset distance, with a floor of 1: a text of 1.5 gives 0.75
    ' and so 1, while 6 gives 3.
    Bw_ = Bw_ / 2
    Dim Bwd_half As Double '法尻巾
    Dim LwNoriL_ As Double
    
    '法尻巾値設定
    If Bw_ <= 1 Then
        Bwd_half = 1
    Else
        Bwd_half = Bw_
    End If
    
    ' Stations are gathered here in the backward order they are made, each with its segment index,
    ' and are copied into the shared lists only at the end.
    Dim Lst_TPXn_zen As New List(Of Double)
    Dim Lst_TPYn_zen As New List(Of Double)
    Dim Lst_LWXn_zen As New List(Of Double)
    Dim Lst_LWYn_zen As New List(Of Double)
    Dim Lst_TPXn_No_zen As New List(Of Integer)
    
    Npt = 0
    Npt_zen = 0
    ' kihon_ is the station's distance from the start of segment k, and Npt is the current
    ' segment's start measured from that same origin. So kihon_ - Npt is the distance into the
    ' current segment.
    kihon_ = SetLiip
    k = SetCnti
    LwNoriL_ = 0
    Dim Countk As Int16 = 0
    
    ' Segments are walked from k down to 0, and each one reads the following point at i + 1.
    For i = k To 0 Step -1
        Npt_zen = Npt
        '元となる点列
        TPPtX = TpPointXList.Item(i)
        TPPtY = TpPointYList.Item(i)
        TPPt2X = TpPointXList.Item(i + 1)
        TPPt2Y = TpPointYList.Item(i + 1)
        
        Dim RR As Double
        If TpPointTypeList.Item(i) = "ARC" Then
            RR = TpPointDistanceList.Item(i)
            Dim Arc_R As Double
            Dim DD_ As Double '円弧の弦原点からの距離
            Dim Arc_Dir As Int32 '弦上の空間移動方向
            Dim Plus_Or_Minus As Double '弦上の空間移動方向
            
            Arc_R = coord.Arc_CV_R(RR, TPPtX, TPPtY, TPPt2X, TPPt2Y)
            DD_ = coord.Arc_dist(Arc_R, TPPtX, TPPtY, TPPt2X, TPPt2Y, RR)
            
            ' An arc whose length is NaN makes no stations and leaves Npt unchanged.
            If Not Double.IsNaN(DD_) Then
                ' For |RR| ≤ 1 the side sign is the opposite of RR's sign (RR = 0 gives -1), and
                ' distances pass unchanged. For |RR| > 1 the sign follows RR and the distance is
                ' negated. The Else branch runs only when neither test holds, as for a NaN RR.
                If Math.Abs(RR) <= 1 Then
                    If RR < 0 Then
                        Plus_Or_Minus = 1
                    Else
                        Plus_Or_Minus = -1
                    End If
                    Arc_Dir = 1
                ElseIf Math.Abs(RR) > 1 Then
                    If RR < 0 Then
                        Plus_Or_Minus = -1
                    Else
                        Plus_Or_Minus = 1
                    End If
                    Arc_Dir = -1
                Else
                    Plus_Or_Minus = 1
                    Arc_Dir = 1
                End If
                ' On segment k the origin is its start, and each earlier segment's start lies its
                ' length further back. For example, kihon_ = 2 after leaving segment k, with
                ' segment k-1 of length 10, gives Npt = -10 and a point 12 into k-1.
                If i = k Then
                    Npt = Npt_zen
                Else
                    Npt = Npt_zen - DD_
                End If
                
                ' Stations are made while kihon_ has not fallen below the segment start, and each
                ' pass moves kihon_ back by half the spacing.
                Do Until Npt > kihon_
                    TpCurrentX = coord.arc_p2(TPPtX, TPPtY, TPPt2X, TPPt2Y, Arc_R, Plus_Or_Minus, (kihon_ - Npt) * Arc_Dir, RR, 1)
                    TpCurrentY = coord.arc_p2(TPPtX, TPPtY, TPPt2X, TPPt2Y, Arc_R, Plus_Or_Minus, (kihon_ - Npt) * Arc_Dir, RR, 2)
                    TpCurrentAngle = coord.arc_p2(TPPtX, TPPtY, TPPt2X, TPPt2Y, Arc_R, Plus_Or_Minus, (kihon_ - Npt) * Arc_Dir, RR, 3)
                    ' The offset point lies Bwd_half from the station along the angle that arc_p2
                    ' returns. With Chk_Dire checked, a fixed Dire_dx/Dire_dy shift replaces it.
                    LwCurrentX = Math.Cos(TpCurrentAngle) * Bwd_half + TpCurrentX
                    LwCurrentY = Math.Sin(TpCurrentAngle) * Bwd_half + TpCurrentY
                    If Form_main.Chk_Dire.Checked = True Then
                        LwCurrentX = TpCurrentX + Dire_dx
                        LwCurrentY = TpCurrentY + Dire_dy
                    End If
                    
                    Lst_TPXn_zen.Add(TpCurrentX)
                    Lst_TPYn_zen.Add(TpCurrentY)
                    Lst_LWXn_zen.Add(LwCurrentX)
                    Lst_LWYn_zen.Add(LwCurrentY)
                    Lst_TPXn_No_zen.Add(i)

                    Dim j As Int32
                    ' The spacing is looked up only on even steps, so each value serves two half
                    ' steps. The first Lw segment giving a nonzero NoriL result is used, scaled by
                    ' Btop_kui_ and raised to at least 1, so 0.4 × 2 = 0.8 becomes 1.
                    If Countk Mod 2 = 0 Then
                        For j = 0 To LwPointXList.Count - 2
                            Dim TPPt1X As Double = LwPointXList(j)
                            Dim TPPt1Y As Double = LwPointYList(j)
                            Dim TPPt2X2 As Double = LwPointXList(j + 1)
                            Dim TPPt2Y2 As Double = LwPointYList(j + 1)
                            Dim LwD_ As Double = LwPointDistanceList(j)
                            Dim LwSA_Na As String = LwPointTypeList(j)
                            LwNoriL_ = NoriL(TpCurrentX, TpCurrentY, LwCurrentX, LwCurrentY, TPPt1X, TPPt1Y, TPPt2X2, TPPt2Y2, LwD_, LwSA_Na)
                            
                            If LwNoriL_ <> 0 Then
                                NoriL_S_ = LwNoriL_ * Btop_kui_
                                If Not (NoriL_S_ < 1) Then
                                    Exit For
                                Else
                                    NoriL_S_ = 1
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    
                    ' NoriL_S_ starts at 0, so if the first lookup finds nothing the routine jumps
                    ' to the error message, because kihon_ would otherwise never move.
                    If Countk = 0 And NoriL_S_ = 0 Then
                        GoTo L1
                    End If
                    kihon_ = kihon_ - NoriL_S_ / 2
                    Countk = CShort(Countk + 1)
                Loop
            End If
            
        Else
            
            ' Straight segments use the same stepping as arcs, with line_p giving the point and
            ' direction at kihon_ - Npt along the segment.
            Dim pd_ As Double = coord.line_dist(TPPtX, TPPtY, TPPt2X, TPPt2Y)
            If i = k Then
                Npt = Npt_zen
            Else
                Npt = Npt_zen - pd_
            End If
            
            Do Until Npt > kihon_
                TpCurrentX = coord.line_p(TPPtX, TPPtY, TPPt2X, TPPt2Y, kihon_ - Npt, 1)
                TpCurrentY = coord.line_p(TPPtX, TPPtY, TPPt2X, TPPt2Y, kihon_ - Npt, 2)
                TpCurrentAngle = coord.line_p(TPPtX, TPPtY, TPPt2X, TPPt2Y, kihon_ - Npt, 3)
                LwCurrentX = Math.Cos(TpCurrentAngle) * Bwd_half + TpCurrentX
                LwCurrentY = Math.Sin(TpCurrentAngle) * Bwd_half + TpCurrentY
                If Form_main.Chk_Dire.Checked = True Then
                    LwCurrentX = TpCurrentX + Dire_dx
                    LwCurrentY = TpCurrentY + Dire_dy
                End If
                Lst_TPXn_zen.Add(TpCurrentX)
                Lst_TPYn_zen.Add(TpCurrentY)
                Lst_LWXn_zen.Add(LwCurrentX)
                Lst_LWYn_zen.Add(LwCurrentY)
                Lst_TPXn_No_zen.Add(i)

                Dim j As Int32
                If Countk Mod 2 = 0 Then
                    For j = 0 To LwPointXList.Count - 2
                        Dim TPPt1X As Double = LwPointXList(j)
                        Dim TPPt1Y As Double = LwPointYList(j)
                        Dim TPPt2X2 As Double = LwPointXList(j + 1)
                        Dim TPPt2Y2 As Double = LwPointYList(j + 1)
                        Dim LwD_ As Double = LwPointDistanceList(j)
                        Dim LwSA_Na As String = LwPointTypeList(j)
                        LwNoriL_ = NoriL(TpCurrentX, TpCurrentY, LwCurrentX, LwCurrentY, TPPt1X, TPPt1Y, TPPt2X2, TPPt2Y2, LwD_, LwSA_Na)
                        If LwNoriL_ <> 0 Then
                            NoriL_S_ = LwNoriL_ * Btop_kui_
                            If Not (NoriL_S_ < 1) Then
                                Exit For
                            Else
                                NoriL_S_ = 1
                                Exit For
                            End If
                        End If
                    Next
                End If
        
                If Countk = 0 And NoriL_S_ = 0 Then
                    GoTo L1
                End If
                kihon_ = kihon_ - NoriL_S_ / 2
                Countk = CShort(Countk + 1)
            Loop
            
        End If
        
    Next
    
    
    ' The first station, made at the starting distance itself, is dropped, and BaseCnt is the
    ' number of stations kept.
    If Lst_TPXn_zen.Count > 0 Then
        Lst_TPXn_zen.RemoveAt(0)
        Lst_TPYn_zen.RemoveAt(0)
        Lst_LWXn_zen.RemoveAt(0)
        Lst_LWYn_zen.RemoveAt(0)
        Lst_TPXn_No_zen.RemoveAt(0)
        BaseCnt = Lst_TPXn_zen.Count
        ' Reversing puts the stations in order from the polyline start toward the starting
        ' distance before they are inserted ahead of the existing entries.
        Lst_TPXn_zen.Reverse()
        Lst_TPYn_zen.Reverse()
        Lst_LWXn_zen.Reverse()
        Lst_LWYn_zen.Reverse()
        Lst_TPXn_No_zen.Reverse()
        
        TpCurrentXs.InsertRange(0, Lst_TPXn_zen)
        TpCurrentYs.InsertRange(0, Lst_TPYn_zen)
        LwCurrentXs.InsertRange(0, Lst_LWXn_zen)
        LwCurrentYs.InsertRange(0, Lst_LWYn_zen)
        TpCurrentIndices.InsertRange(0, Lst_TPXn_No_zen)
        
    Else
        BaseCnt = 0
    End If
    Exit Sub
    
' Reached by a run-time error or by the zero-spacing jump above, after which Err6 holds the
' message box result.
L1:
    Beep()
    Err6 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & _
    vbCr & "ご迷惑をおかけして申し訳ございません。エラー「6」", MsgBoxStyle.Question, "エラーが発生しました")
    
End Sub

''' <summary>
''' Acts as a tolerant v1 ≤ v2 test, returning True when the values differ by less than Chk or v1 is
''' smaller. Maru sets the tolerance to 10^-Maru: Maru = 3 gives 0.001, so 1.0005 against 1.0
''' returns True. The default -1 uses 1e-9.
''' </summary>
Public Function NEqual_D1(v1 As Double, v2 As Double, Optional Maru As Int32 = -1) As Boolean
    
    Dim Chk As Double
    
    If Maru = -1 Then
        Chk = 0.000000001
    Else
        ' Any other Maru, including 0 or a negative, is used as is: Maru = 0 gives a tolerance of
        ' 1.
        Chk = 1 / (10 ^ Maru)
    End If
    
    If System.Math.Abs(v1 - v2) < Chk Then
        NEqual_D1 = True
    ElseIf v1 < v2 Then
        NEqual_D1 = True
    Else
        NEqual_D1 = False
    End If

End Function

End Module
