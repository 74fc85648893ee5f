' Finds where the line through each pair of current start and end points meets a polyline made of
' line and arc segments. It filters those hits by distance and by whether the path back to the
' start crosses a second polyline, then collects the surviving pairs into start-point and
' bottom-edge lists. Plan_LWcal_kai walks every LwPoint segment and, for each pair, keeps the
' nearest accepted hit in per-pair arrays. It calls Norikata_Cross_Line for the crossing test,
' which hands arc segments to Norikata_arc_Cross_pt_Count, and both of these use PtOnLine for
' tolerance-based on-segment checks. The crossing-direction state carries from one pair to the
' next, so pair order matters. CAD_setei_VBA separately caches ten drawing settings read through
' GetAutoVBA.Adoc.
Partial Module main_Drw_VBA


    ''' <summary>
    ''' Rebuilds StartPointX/Y and BottomEdgeX/Y from scratch and remaps BaseCnt. Err7 is 0 on
    ''' success and holds the message box result after any exception. TpCurrentYs, LwCurrentXs,
    ''' LwCurrentYs and TpCurrentIndices are indexed in step with TpCurrentXs, so each must have at
    ''' least as many entries. The LwPoint X, Y, type and distance lists are read as parallel lists.
    ''' </summary>
    Public Sub Plan_LWcal_kai()
        Dim j As Integer
        Dim TP_PX As Double
        Dim TP_PY As Double
        Dim LW_PX As Double
        Dim LW_PY As Double
        Dim TP_OX As Double
        Dim TP_OY As Double
        Dim LWarcD As Double
        Dim NorArcR As Double
        Dim NorArcL As Double
        ' Running length along the LW polyline; LwDis_b keeps the value from before the current
        ' segment is added.
        Dim LwDis As Double = 0
        Dim LwDis_b As Double = 0
        Dim LWPtDis_a As Double
        ' Per pair: 1 once a hit has been stored for that pair, otherwise 0. Only pairs marked 1
        ' are copied into the output lists at the end.
        Dim Ary_LWDis() As Integer
        ' Per pair: distance from the pair's start to its stored hit, or -1 when none is stored. A
        ' later hit that is farther away is rejected, so the nearest hit over all segments wins.
        Dim Ary_idoh() As Double
        Dim i As Integer

        Dim hen_min As Double
        Dim hen_max As Double

        Dim HENSU_OBJ As Integer
        Dim base_num As Integer

        Dim LwCalChk_MyCrosLw As Boolean
        Dim PLT1_X1, PLT1_Y1, PLT1_X2, PLT1_Y2 As Double
        Dim LW_XB, LW_YB As Double
        Dim LW_DH, LW_DAB As Double
        Dim Ary_X_LwX_Len, Ary_Y_LwY_Len As Double

        i = 0
        Err7 = 0
        Try


            hen_min = Val(Form_main.Cbo_henka.Text)
            ' The lower bound on hen_min is 1, so an empty or non-numeric entry (Val gives 0)
            ' becomes 1.
            If hen_min < 1 Then
                hen_min = 1
            Else
                hen_min = hen_min
            End If

            hen_max = Val(Form_main.Cbo_henka2.Text)
            ' hen_max is forced to be no greater than hen_min. For example, hen_min 5 with hen_max
            ' 10 gives hen_max 5, while hen_min 5 with hen_max 2 keeps 2.
            If hen_max >= hen_min Then
                hen_max = hen_min
            Else
                hen_max = hen_max
            End If

            ' All per-pair arrays share TpCurrentXs indices. ReDim zero-fills them, which the
            ' loops below turn into the "no hit" markers.
            ReDim TpIntersectXArray(TpCurrentXs.Count - 1)
            ReDim TpIntersectYArray(TpCurrentXs.Count - 1)
            ReDim LwIntersectXArray(TpCurrentXs.Count - 1)
            ReDim LwIntersectYArray(TpCurrentXs.Count - 1)
            ReDim Ary_LWDis(TpCurrentXs.Count - 1)
            ReDim Ary_idoh(TpCurrentXs.Count - 1)

            ' The output lists are cleared first, so each call replaces the previous result
            ' instead of appending to it.
            StartPointX.Clear()
            StartPointY.Clear()
            BottomEdgeX.Clear()
            BottomEdgeY.Clear()


            ' Cros_cnt1_sig holds the direction sign of the last checked hit: 1 means forward, -1
            ' means reverse and 0 means reset. It persists across pairs and segments. Cros_cnt2 is
            ' its previous value, and Cros_cnt1 = 0 means the crossing check must be run again.
            Dim Cros_cnt1 As Integer = 0
            Dim Cros_cnt1_sig As Integer = 0
            Dim Cros_cnt2 As Integer = 0
            Dim HENSU_VAL As Integer
            Dim VALX As Integer
            Dim VALY As Integer
            ' Set when the TpCurrentIndices value changes between consecutive pairs; it is cleared
            ' only when a hit is stored. While it is set, every hit found resets the direction
            ' sign.
            Dim LWPass3_flg As Boolean = False
            Dim kikei_S As Integer = 0

            ' Tolerance used to snap angles within 1e-6 of 0 or 2π to exactly 0.
            Dim epsilon As Double = 0.000001

            ' 2π is rounded to 8 places, the same rounding applied to every computed angle, so the
            ' equality and near-2π tests compare like with like.
            Dim twoPI As Double = System.Math.Round(2.0 * Math.PI, 8, MidpointRounding.AwayFromZero)
            Dim fuxyn As Double
            Dim TP_NorAngS As Double
            Dim LW_AngS As Double
            Dim LW_AngE As Double
            Dim aw As Double
            Dim bw As Double
            Dim LwaxX2 As Double
            Dim LwaxY2 As Double
            Dim LwDh_sita As Double
            Dim LwDh_ue As Double

            Dim Swap As Double
            Dim Swap_y As Double
            Dim Llin_dis_b As Double
            Dim Z2 As Boolean

            ' Visits each consecutive point pair of the LW polyline as one segment. With fewer
            ' than two points nothing is stored and the output lists stay empty.
            For j = 0 To LwPointXList.Count - 2
                LwDis_b = LwDis

                TP_PX = LwPointXList(j)
                TP_PY = LwPointYList(j)
                LW_PX = LwPointXList(j + 1)
                LW_PY = LwPointYList(j + 1)

                ' Only "ARC" is handled as an arc; any other type string is handled as a straight
                ' segment.
                If LwPointTypeList(j) = "ARC" Then

                    LWarcD = LwPointDistanceList(j)
                    ' Radius, arc length and centre all come from the segment's distance value
                    ' LWarcD together with its two endpoints.
                    NorArcR = coord.Arc_CV_R(LWarcD, TP_PX, TP_PY, LW_PX, LW_PY)
                    NorArcL = coord.Arc_dist(NorArcR, TP_PX, TP_PY, LW_PX, LW_PY, LWarcD)
                    TP_OX = coord.Arc_Mxy(LWarcD, TP_PX, TP_PY, LW_PX, LW_PY, 1) 'ArcCenterX
                    TP_OY = coord.Arc_Mxy(LWarcD, TP_PX, TP_PY, LW_PX, LW_PY, 2) 'ArcCenterY

                    ' If the arc length is NaN, the whole segment is skipped for every pair.
                    If Not Double.IsNaN(NorArcL) Then

                        LwDis = LwDis_b + NorArcL

                        For i = 0 To TpCurrentXs.Count - 1

                            ' These two lines keep each flag at 0 or 1 and turn the zero-filled
                            ' ReDim value of Ary_idoh into -1 on first use. Stored distances are
                            ' left untouched.
                            If Ary_LWDis(i) < 1 Then
                                Ary_LWDis(i) = 0
                            End If

                            If Ary_idoh(i) <= 0 Then
                                Ary_idoh(i) = -1
                            End If

                            '同一の高さのＬＷ座標を反復して使っている場合があるための対処（ハイドロの高さ変わり対応）
                            If i > 0 Then
                                ' A change of TpCurrentIndices between neighbouring pairs marks
                                ' the start of a new group, which forces a fresh direction history
                                ' below.
                                If TpCurrentIndices(i) <> TpCurrentIndices(i - 1) Then
                                    LWPass3_flg = True
                                End If
                            End If

                            PLT1_X1 = TpCurrentXs(i)
                            PLT1_Y1 = TpCurrentYs(i)
                            PLT1_X2 = LwCurrentXs(i)
                            PLT1_Y2 = LwCurrentYs(i)
                            ' Modes 1-2 return one point where the line through the pair meets the
                            ' arc's circle, and modes 3-4 return the other point.
                            LwIntersectX = coord.arc_line_p(PLT1_X1, PLT1_Y1, PLT1_X2, PLT1_Y2, TP_OX, TP_OY, NorArcR, 1)
                            LwIntersectY = coord.arc_line_p(PLT1_X1, PLT1_Y1, PLT1_X2, PLT1_Y2, TP_OX, TP_OY, NorArcR, 2)
                            LW_XB = coord.arc_line_p(PLT1_X1, PLT1_Y1, PLT1_X2, PLT1_Y2, TP_OX, TP_OY, NorArcR, 3)
                            LW_YB = coord.arc_line_p(PLT1_X1, PLT1_Y1, PLT1_X2, PLT1_Y2, TP_OX, TP_OY, NorArcR, 4)

                            ' If both intersection points coincide (LW_DAB = 0), this arc yields
                            ' no hit for the pair, because Z2 stays False.
                            LW_DAB = coord.line_dist(LW_XB, LW_YB, LwIntersectX, LwIntersectY)

                            Z2 = False

                            If LW_DAB <> 0 Then

                                LwDh_sita = coord.line_dist(PLT1_X1, PLT1_Y1, LwIntersectX, LwIntersectY)
                                LwDh_ue = coord.line_dist(PLT1_X1, PLT1_Y1, LW_XB, LW_YB)
                                ' Swaps the two points so that LwIntersect is the one nearer the
                                ' pair's start. For example, points at distances 8 and 3 swap,
                                ' leaving the 3-unit point first.
                                If LwDh_sita > LwDh_ue Then
                                    Swap = LwIntersectX
                                    Swap_y = LwIntersectY
                                    LwIntersectX = LW_XB
                                    LwIntersectY = LW_YB
                                    LW_XB = Swap
                                    LW_YB = Swap_y
                                End If

                                ' Rotates about the centre so that one arc end lies at angle 0. A
                                ' positive LWarcD puts the first point there and a non-positive
                                ' one puts the second point there, so the arc always spans angles
                                ' 0..TP_NorAngS in one rotational sense.
                                If LWarcD > 0 Then
                                    fuxyn = System.Math.Round(coord.line_Angl(TP_OX, TP_OY, TP_PX, TP_PY) * π / 180, 8, MidpointRounding.AwayFromZero)
                                    LwaxX2 = coord.ChgAxis(LW_PX, LW_PY, TP_OX, TP_OY, fuxyn, 1)
                                    LwaxY2 = coord.ChgAxis(LW_PX, LW_PY, TP_OX, TP_OY, fuxyn, 2)
                                Else
                                    fuxyn = System.Math.Round(coord.line_Angl(TP_OX, TP_OY, LW_PX, LW_PY) * π / 180, 8, MidpointRounding.AwayFromZero)
                                    LwaxX2 = coord.ChgAxis(TP_PX, TP_PY, TP_OX, TP_OY, fuxyn, 1)
                                    LwaxY2 = coord.ChgAxis(TP_PX, TP_PY, TP_OX, TP_OY, fuxyn, 2)
                                End If


                                'arc計算用基準座標上のarc角度算出処理
                                TP_NorAngS = System.Math.Round((coord.line_Angl(0, 0, LwaxX2, LwaxY2) * π / 180), 8, MidpointRounding.AwayFromZero)
                                ' An end angle of exactly 0 is read as a full turn, so the range
                                ' test below does not collapse to a single angle.
                                If TP_NorAngS = 0 Then TP_NorAngS = twoPI

                                aw = coord.ChgAxis(LwIntersectX, LwIntersectY, TP_OX, TP_OY, fuxyn, 1)
                                bw = coord.ChgAxis(LwIntersectX, LwIntersectY, TP_OX, TP_OY, fuxyn, 2)


                                LW_AngS = System.Math.Round(coord.line_Angl(0, 0, aw, bw) * π / 180, 8, MidpointRounding.AwayFromZero)

                                ' Snaps start angles that sit next to 0 or 2π to 0, so a point
                                ' lying on the arc's zero end still passes the range test.
                                If LW_AngS < epsilon Then
                                    LW_AngS = 0
                                End If

                                If System.Math.Abs(LW_AngS - twoPI) < epsilon Then
                                    LW_AngS = 0
                                End If

                                aw = coord.ChgAxis(LW_XB, LW_YB, TP_OX, TP_OY, fuxyn, 1)
                                bw = coord.ChgAxis(LW_XB, LW_YB, TP_OX, TP_OY, fuxyn, 2)

                                LW_AngE = System.Math.Round(coord.line_Angl(0, 0, aw, bw) * π / 180, 8, MidpointRounding.AwayFromZero)

                                If LW_AngE < epsilon Then
                                    LW_AngE = 0
                                End If

                                If System.Math.Abs(LW_AngE - twoPI) < epsilon Then
                                    LW_AngE = 0
                                End If

                                ' The nearer point is chosen if its angle lies within the arc
                                ' span; otherwise the farther point is chosen if it does. If
                                ' neither does, Z2 stays False and the pair has no hit on this
                                ' arc.
                                If 0 <= LW_AngS And TP_NorAngS >= LW_AngS Then
                                    LwIntersectX = LwIntersectX
                                    LwIntersectY = LwIntersectY
                                    Z2 = True
                                ElseIf 0 <= LW_AngE And TP_NorAngS >= LW_AngE Then
                                    LwIntersectX = LW_XB
                                    LwIntersectY = LW_YB
                                    Z2 = True
                                End If

                                ' Distance from the pair's start to the chosen point. It is used
                                ' for the nearest-hit rule and for the range filter.
                                LW_DH = coord.line_dist(PLT1_X1, PLT1_Y1, LwIntersectX, LwIntersectY)

                                If Z2 Then
                                    ' A hit found just after a group change starts a new direction
                                    ' history.
                                    If LWPass3_flg Then
                                        Cros_cnt1_sig = 0 '貫通対象切り替わり時リセット 20200630
                                    End If
                                    Cros_cnt2 = Cros_cnt1_sig
                                    ' These are sign vectors of the pair direction and of
                                    ' start-to-hit. For example, a pair running (+,−) with a hit
                                    ' at (+,−) from the start gives 1, while a hit at (−,+) gives
                                    ' -1.
                                    HENSU_OBJ = Math.Sign(PLT1_X2 - PLT1_X1) 'BASE値 (比較値1ー比較値0)
                                    HENSU_VAL = Math.Sign(PLT1_Y2 - PLT1_Y1) '(同上)
                                    VALX = Math.Sign(LwIntersectX - PLT1_X1)
                                    VALY = Math.Sign(LwIntersectY - PLT1_Y1)

                                    If HENSU_OBJ = VALX And HENSU_VAL = VALY Then
                                        Cros_cnt1_sig = 1 '正挿入部（下がりの地盤は下側で計算）
                                    Else
                                        Cros_cnt1_sig = -1 '逆挿入部（上がりの地盤の場合は上側で計算）
                                    End If


                                    ' The crossing check is rerun for the first hit after a reset
                                    ' and whenever the direction sign flips. Consecutive hits with
                                    ' the same sign reuse the last result.
                                    If Cros_cnt2 = 0 Then
                                        '同一部分最初
                                        Cros_cnt1 = 0
                                    ElseIf Cros_cnt1_sig <> Cros_cnt2 Then
                                        '逆挿入
                                        Cros_cnt1 = 0
                                    Else
                                        '同一部分
                                        Cros_cnt1 = 1
                                    End If

                                    ' The crossing test covers the path from the pair's start to
                                    ' the hit. kikei_S counts how many times it has run.
                                    If Cros_cnt1 = 0 Then
                                        LwCalChk_MyCrosLw = Norikata_Cross_Line(PLT1_X1, PLT1_Y1, LwIntersectX, LwIntersectY)
                                        kikei_S = kikei_S + 1

                                    End If


                                    ' When the check was skipped, this still holds the previous
                                    ' result, so an earlier "crosses" verdict also rejects this
                                    ' hit. Rejection resets the sign, so the next hit is checked
                                    ' afresh.
                                    If LwCalChk_MyCrosLw = True Then
                                        Z2 = False
                                        Cros_cnt1_sig = 0
                                    End If

                                    ' Keeps only the nearest hit per pair: a hit farther than one
                                    ' already stored is dropped.
                                    If Ary_idoh(i) > 0 And LW_DH > Ary_idoh(i) Then
                                        Z2 = False
                                    End If

                                End If


                            End If


                            If Z2 Then
                                If LW_DAB <> 0 Then
                                    ' The two check boxes choose the distance filter. With either
                                    ' box Indeterminate, no branch matches and nothing is stored.
                                    If Form_main.Chk_henka.CheckState = CheckState.Checked And Form_main.Chk_henka2.CheckState = CheckState.Checked Then
                                        ' Keeps hen_max < LW_DH <= hen_min. For example, hen_min 5
                                        ' and hen_max 2 accept 2.5 and 5 but reject 2. If hen_max
                                        ' was clamped to equal hen_min, nothing can pass.
                                        If hen_min >= LW_DH And hen_max < LW_DH Then
                                            TpIntersectXArray(i) = PLT1_X1
                                            TpIntersectYArray(i) = PLT1_Y1
                                            LwIntersectXArray(i) = LwIntersectX
                                            LwIntersectYArray(i) = LwIntersectY

                                            ' Storing a hit marks the pair, records its distance
                                            ' for the nearest rule and clears the group-change
                                            ' flag.
                                            Ary_LWDis(i) = 1
                                            Ary_idoh(i) = LW_DH
                                            LWPass3_flg = False
                                        End If

                                    ElseIf Form_main.Chk_henka.CheckState = CheckState.Checked And Form_main.Chk_henka2.CheckState = CheckState.Unchecked Then
                                        If hen_min >= LW_DH Then
                                            TpIntersectXArray(i) = PLT1_X1
                                            TpIntersectYArray(i) = PLT1_Y1
                                            LwIntersectXArray(i) = LwIntersectX
                                            LwIntersectYArray(i) = LwIntersectY

                                            Ary_LWDis(i) = 1
                                            Ary_idoh(i) = LW_DH
                                            LWPass3_flg = False
                                        End If

                                    ElseIf Form_main.Chk_henka.CheckState = CheckState.Unchecked And Form_main.Chk_henka2.CheckState = CheckState.Checked Then
                                        If hen_max < LW_DH Then
                                            TpIntersectXArray(i) = PLT1_X1
                                            TpIntersectYArray(i) = PLT1_Y1
                                            LwIntersectXArray(i) = LwIntersectX
                                            LwIntersectYArray(i) = LwIntersectY

                                            Ary_LWDis(i) = 1
                                            Ary_idoh(i) = LW_DH
                                            LWPass3_flg = False
                                        End If

                                    ElseIf Form_main.Chk_henka.CheckState = CheckState.Unchecked And Form_main.Chk_henka2.CheckState = CheckState.Unchecked Then
                                        ' With both boxes unchecked, every hit that survived the
                                        ' checks above is stored without a distance limit.
                                        TpIntersectXArray(i) = PLT1_X1
                                        TpIntersectYArray(i) = PLT1_Y1
                                        LwIntersectXArray(i) = LwIntersectX
                                        LwIntersectYArray(i) = LwIntersectY

                                        Ary_LWDis(i) = 1
                                        Ary_idoh(i) = LW_DH
                                        LWPass3_flg = False
                                    End If
                                End If

                            End If

                        Next

                    End If


                Else 'j番目が線（直線）の時

                    ' The segment's straight length is added to the running length and used below
                    ' to test whether the hit lies on the segment.
                    LWPtDis_a = coord.line_dist(TP_PX, TP_PY, LW_PX, LW_PY)

                    LwDis = LwDis_b + LWPtDis_a


                    For i = 0 To TpCurrentXs.Count - 1

                        If Ary_LWDis(i) < 1 Then
                            Ary_LWDis(i) = 0
                        End If

                        If Ary_idoh(i) <= 0 Then
                            Ary_idoh(i) = -1
                        End If

                        '同一の高さのＬＷ座標を反復して使っている場合があるための対処（ハイドロの高さ変わり対応）
                        If i > 0 Then
                            If TpCurrentIndices(i) <> TpCurrentIndices(i - 1) Then
                                LWPass3_flg = True
                            End If
                        End If


                        PLT1_X1 = TpCurrentXs(i)
                        PLT1_Y1 = TpCurrentYs(i)
                        PLT1_X2 = LwCurrentXs(i)
                        PLT1_Y2 = LwCurrentYs(i)
                        ' Intersection of the line through this LW segment with the line through
                        ' the pair's start and end points.
                        LwIntersectX = coord.twoline_p(TP_PX, TP_PY, LW_PX, LW_PY, PLT1_X1, PLT1_Y1, PLT1_X2, PLT1_Y2, 1)
                        LwIntersectY = coord.twoline_p(TP_PX, TP_PY, LW_PX, LW_PY, PLT1_X1, PLT1_Y1, PLT1_X2, PLT1_Y2, 2)

                        '直線平行時のLW線上交点X,Y値の決定（Ary_X_LwX_Len,Ary_Y_LwY_Len値を利用）
                        Ary_X_LwX_Len = System.Math.Round(coord.line_dist(TP_PX, TP_PY, LwIntersectX, LwIntersectY), 8, MidpointRounding.AwayFromZero)
                        Ary_Y_LwY_Len = System.Math.Round(coord.line_dist(LW_PX, LW_PY, LwIntersectX, LwIntersectY), 8, MidpointRounding.AwayFromZero)

                        LW_DH = coord.line_dist(PLT1_X1, PLT1_Y1, LwIntersectX, LwIntersectY)

                        Z2 = False
                        Llin_dis_b = System.Math.Round(LWPtDis_a, 8, MidpointRounding.AwayFromZero)


                        ' A point on the segment's line is between the ends only if neither end is
                        ' farther from it than the segment length. For example, with length 10, a
                        ' hit 3 from the start is 7 from the end and is accepted, while a hit 12
                        ' from the start is rejected.
                        If Llin_dis_b >= Ary_X_LwX_Len And Llin_dis_b >= Ary_Y_LwY_Len Then
                            Z2 = True
                        End If


                        ' Runs the same direction-sign and crossing-check sequence as the arc
                        ' branch on the same shared state. Arc and line segments therefore feed
                        ' one continuous sign history.
                        If Z2 Then
                            If LWPass3_flg Then
                                Cros_cnt1_sig = 0 '貫通対象切り替わり時リセット 20200630
                            End If
                            Cros_cnt2 = Cros_cnt1_sig
                            HENSU_OBJ = Math.Sign(PLT1_X2 - PLT1_X1) 'BASE値 (比較値1ー比較値0)
                            HENSU_VAL = Math.Sign(PLT1_Y2 - PLT1_Y1) '(同上)
                            VALX = Math.Sign(LwIntersectX - PLT1_X1)
                            VALY = Math.Sign(LwIntersectY - PLT1_Y1)

                            If HENSU_OBJ = VALX And HENSU_VAL = VALY Then
                                Cros_cnt1_sig = 1 '正挿入部（下がりの地盤は下側で計算）
                            Else
                                Cros_cnt1_sig = -1 '逆挿入部（上がりの地盤の場合は上側で計算）
                            End If


                            If Cros_cnt2 = 0 Then
                                '同一部分最初
                                Cros_cnt1 = 0
                            ElseIf Cros_cnt1_sig <> Cros_cnt2 Then
                                '逆挿入
                                Cros_cnt1 = 0
                            Else
                                '同一部分
                                Cros_cnt1 = 1
                            End If

                            If Cros_cnt1 = 0 Then
                                LwCalChk_MyCrosLw = Norikata_Cross_Line(PLT1_X1, PLT1_Y1, LwIntersectX, LwIntersectY)
                                kikei_S = kikei_S + 1
                            End If


                            If LwCalChk_MyCrosLw = True Then
                                Z2 = False
                                Cros_cnt1_sig = 0
                            End If

                            If Ary_idoh(i) > 0 And LW_DH > Ary_idoh(i) Then
                                Z2 = False
                            End If

                        End If


                        If Z2 Then

                            ' Same distance filter as the arc branch. No coincident-point guard is
                            ' needed here because a straight segment gives a single intersection.
                            If Form_main.Chk_henka.CheckState = CheckState.Checked And Form_main.Chk_henka2.CheckState = CheckState.Checked Then
                                If hen_min >= LW_DH And hen_max < LW_DH Then
                                    TpIntersectXArray(i) = PLT1_X1
                                    TpIntersectYArray(i) = PLT1_Y1
                                    LwIntersectXArray(i) = LwIntersectX
                                    LwIntersectYArray(i) = LwIntersectY

                                    Ary_LWDis(i) = 1
                                    Ary_idoh(i) = LW_DH
                                    LWPass3_flg = False
                                End If

                            ElseIf Form_main.Chk_henka.CheckState = CheckState.Checked And Form_main.Chk_henka2.CheckState = CheckState.Unchecked Then
                                If hen_min >= LW_DH Then
                                    TpIntersectXArray(i) = PLT1_X1
                                    TpIntersectYArray(i) = PLT1_Y1
                                    LwIntersectXArray(i) = LwIntersectX
                                    LwIntersectYArray(i) = LwIntersectY

                                    Ary_LWDis(i) = 1
                                    Ary_idoh(i) = LW_DH
                                    LWPass3_flg = False
                                End If

                            ElseIf Form_main.Chk_henka.CheckState = CheckState.Unchecked And Form_main.Chk_henka2.CheckState = CheckState.Checked Then
                                If hen_max < LW_DH Then
                                    TpIntersectXArray(i) = PLT1_X1
                                    TpIntersectYArray(i) = PLT1_Y1
                                    LwIntersectXArray(i) = LwIntersectX
                                    LwIntersectYArray(i) = LwIntersectY

                                    Ary_LWDis(i) = 1
                                    Ary_idoh(i) = LW_DH
                                    LWPass3_flg = False
                                End If

                            ElseIf Form_main.Chk_henka.CheckState = CheckState.Unchecked And Form_main.Chk_henka2.CheckState = CheckState.Unchecked Then
                                TpIntersectXArray(i) = PLT1_X1
                                TpIntersectYArray(i) = PLT1_Y1
                                LwIntersectXArray(i) = LwIntersectX
                                LwIntersectYArray(i) = LwIntersectY

                                Ary_LWDis(i) = 1
                                Ary_idoh(i) = LW_DH
                                LWPass3_flg = False
                            End If
                        End If


                    Next

                End If

            Next

            ' base_num counts stored pairs, which gives each pair's index within the compacted
            ' output lists.
            base_num = 0

            For i = 0 To TpCurrentXs.Count - 1
                ' Remaps BaseCnt from a pair index to the number of stored pairs before it. For
                ' example, with BaseCnt 4 and flags 1,0,1,1,1 it becomes 3. The new value is never
                ' above i, so it cannot match again later.
                If i = BaseCnt Then
                    BaseCnt = base_num
                End If

                ' Only pairs with a stored hit are copied, in pair order.
                If Ary_LWDis(i) = 1 Then
                    StartPointX.Add(TpIntersectXArray(i))
                    StartPointY.Add(TpIntersectYArray(i))
                    BottomEdgeX.Add(LwIntersectXArray(i))
                    BottomEdgeY.Add(LwIntersectYArray(i))
                    base_num = base_num + 1
                End If

            Next
            ' Only the parity of the remapped index is kept. An index at or beyond the pair count
            ' is not remapped and is reduced directly.
            BaseCnt = BaseCnt Mod 2

        Catch ex As Exception
            ' Any exception abandons the work: the output lists may be empty, and Err7 receives
            ' the nonzero message box result.
            Beep()
            Err7 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「7」", vbQuestion, "エラーが発生しました")
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the path from (x1,y1) to (x2,y2) crosses the TpPoint polyline at least
    ''' twice. A single crossing is tolerated. Line segments count one crossing when the
    ''' intersection lies on both segments, and arc segments add their own count. With fewer than
    ''' two polyline points the result is False.
    ''' </summary>
    Public Function Norikata_Cross_Line(x1 As Double, y1 As Double, x2 As Double, y2 As Double)
        Dim cnt As Integer
        Dim x_bar, y_bar, x_baz, y_baz As Double
        Dim LWCC1_x As Double
        Dim LWCC1_y As Double


        cnt = 0

        ' Walks each consecutive TpPoint pair as a segment; types other than "LINE" and "ARC" add
        ' nothing.
        For i = 0 To TpPointXList.Count - 2 '2020/3/14 LWが水平移動の場合の対処
            x_bar = TpPointXList(i)
            y_bar = TpPointYList(i)
            x_baz = TpPointXList(i + 1)
            y_baz = TpPointYList(i + 1)

            If TpPointTypeList(i) = "LINE" Then
                ' Intersection of the two infinite lines. It counts only if PtOnLine places it
                ' within both the path and the polyline segment.
                LWCC1_x = coord.twoline_p(x_bar, y_bar, x_baz, y_baz, x1, y1, x2, y2, 1)
                LWCC1_y = coord.twoline_p(x_bar, y_bar, x_baz, y_baz, x1, y1, x2, y2, 2)

                If PtOnLine(x1, y1, x2, y2, LWCC1_x, LWCC1_y) = True And PtOnLine(x_bar, y_bar, x_baz, y_baz, LWCC1_x, LWCC1_y) = True Then
                    cnt = cnt + 1
                End If

            ElseIf TpPointTypeList(i) = "ARC" Then
                Dim cnt_arc_in As Integer
                Dim WW_BB As Double
                ' BB is 1 for the first segment or when the previous segment's distance value is
                ' nonzero. In that case a hit exactly on this segment's first point is also
                ' counted by the arc routine; otherwise it is left out.
                If i = 0 Then
                    WW_BB = 1.0
                Else
                    If TpPointDistanceList(i - 1) = 0 Then
                        WW_BB = 0.0
                    Else
                        WW_BB = 1.0
                    End If
                End If

                cnt_arc_in = Norikata_arc_Cross_pt_Count(x1, y1, x2, y2, i, TpPointDistanceList(i), WW_BB)
                cnt = cnt + cnt_arc_in
            End If

            ' Two crossings already decide the answer, so the loop stops early.
            If cnt > 1 Then
                Exit For
            End If

        Next


        If cnt > 1 Then
            Norikata_Cross_Line = True
        Else
            Norikata_Cross_Line = False
        End If

    End Function

    ''' <summary>
    ''' Counts where the path (X1,Y1)-(X2,Y2) crosses arc segment i of the TpPoint polyline. B0 is
    ''' that segment's distance value, and its sign gives the arc direction. The routine finds both
    ''' points where the path's line meets the arc's circle, keeps those lying on the path and
    ''' strictly inside the arc's span, and, when BB is 1, also counts a hit sitting on point i.
    ''' </summary>
    Public Function Norikata_arc_Cross_pt_Count(X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, i As Integer, B0 As Double, BB As Integer) As Integer
        Dim A_X3 As Double
        Dim A_Y3 As Double
        Dim A_R As Double
        Dim epsilon As Double
        Dim twoPI As Double
        epsilon = 0.000001
        twoPI = System.Math.Round(2.0 * Math.PI, 8, MidpointRounding.AwayFromZero)
        Norikata_arc_Cross_pt_Count = 0
        Dim XX2 As Double
        Dim YY2 As Double
        Dim XX3 As Double
        Dim YY3 As Double

        ' A positive B0 starts the arc at point i; otherwise the ends swap. The arc then always
        ' runs from XX2 towards XX3 in the same rotational sense, and the centre and radius use
        ' Abs(B0).
        If B0 > 0 Then
            XX2 = TpPointXList(i)
            YY2 = TpPointYList(i)
            XX3 = TpPointXList(i + 1)
            YY3 = TpPointYList(i + 1)
        Else
            XX2 = TpPointXList(i + 1)
            YY2 = TpPointYList(i + 1)
            XX3 = TpPointXList(i)
            YY3 = TpPointYList(i)
        End If


        A_X3 = coord.Arc_Mxy(System.Math.Abs(B0), XX2, YY2, XX3, YY3, 1)
        A_Y3 = coord.Arc_Mxy(System.Math.Abs(B0), XX2, YY2, XX3, YY3, 2)
        A_R = coord.Arc_CV_R(System.Math.Abs(B0), XX2, YY2, XX3, YY3)

        Dim aa2_noru As Double
        Dim bb2_noru As Double
        Dim cc2_noru As Double
        Dim LWarctpAngE As Double
        ' Rotates about the centre so that XX2 lies at angle 0. The angle of XX3 in that frame,
        ' LWarctpAngE, is then the arc's sweep.
        aa2_noru = System.Math.Round(coord.line_Angl(A_X3, A_Y3, XX2, YY2) * π / 180, 8, MidpointRounding.AwayFromZero)
        bb2_noru = coord.ChgAxis(XX3, YY3, A_X3, A_Y3, aa2_noru, 1)
        cc2_noru = coord.ChgAxis(XX3, YY3, A_X3, A_Y3, aa2_noru, 2)

        LWarctpAngE = System.Math.Round(coord.line_Angl(0, 0, bb2_noru, cc2_noru) * π / 180, 8, MidpointRounding.AwayFromZero)

        ' Only a sweep next to 0 is snapped; a sweep next to 2π is kept.
        If LWarctpAngE < epsilon Then
            LWarctpAngE = 0
        End If

        Dim LenH_X2X1 As Double
        ' SthetaB and CthetaB form the unit vector along the path, with SthetaB as the x part.
        LenH_X2X1 = System.Math.Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2)

        Dim SthetaB As Double
        Dim CthetaB As Double
        SthetaB = (X2 - X1) / LenH_X2X1
        CthetaB = (Y2 - Y1) / LenH_X2X1

        Dim PtLength_X As Double

        Dim sub_bun As Double
        ' Perpendicular distance from the circle's centre to the path's line. For example, a path
        ' from (0,0) to (10,0) and centre (5,3) give 3, so a radius of 5 intersects while a radius
        ' of 2 returns 0.
        PtLength_X = System.Math.Abs(-(A_X3 - X1) * CthetaB + (A_Y3 - Y1) * SthetaB)
        '円弧の中心点と直線始端までの長さが半径より大きい場合

        If PtLength_X > A_R Then
            Norikata_arc_Cross_pt_Count = 0
        Else

            ' Half the chord between the two circle intersections; in the example above, √(25−9) =
            ' 4.
            sub_bun = System.Math.Sqrt(A_R ^ 2 - PtLength_X ^ 2) '=＝交点間の長さの１／２

            Dim vt_angl_step90 As Double
            ' Projection of the centre onto the path's line, measured from (X1,Y1). In the example
            ' it is 5, so the foot A4 is (5,0) and the intersections are (1,0) and (9,0).
            vt_angl_step90 = (A_X3 - X1) * SthetaB + (A_Y3 - Y1) * CthetaB

            Dim A_X4 As Double
            Dim A_Y4 As Double

            Dim A_X5 As Double
            Dim A_Y5 As Double
            Dim A_X6 As Double
            Dim A_Y6 As Double

            A_X4 = vt_angl_step90 * SthetaB + X1
            A_Y4 = vt_angl_step90 * CthetaB + Y1

            ' A line that only touches the circle counts as no crossing.
            If sub_bun = 0 Then
                Norikata_arc_Cross_pt_Count = 0
            Else

                '円弧の始点座標を求める
                A_X5 = A_X4 - sub_bun * SthetaB
                A_Y5 = A_Y4 - sub_bun * CthetaB

                '円弧の終点座標を求める
                A_X6 = A_X4 + sub_bun * SthetaB
                A_Y6 = A_Y4 + sub_bun * CthetaB

                Dim PS_X As Double
                Dim PS_Y As Double
                Dim PE_X As Double
                Dim PE_Y As Double
                Dim Starc1_noru As Double
                Dim Endarc1_noru As Double

                ' Both intersection points are moved into the same rotated frame as the arc, so
                ' their angles can be compared with the sweep.
                PS_X = coord.ChgAxis(A_X5, A_Y5, A_X3, A_Y3, aa2_noru, 1)
                PS_Y = coord.ChgAxis(A_X5, A_Y5, A_X3, A_Y3, aa2_noru, 2)
                PE_X = coord.ChgAxis(A_X6, A_Y6, A_X3, A_Y3, aa2_noru, 1)
                PE_Y = coord.ChgAxis(A_X6, A_Y6, A_X3, A_Y3, aa2_noru, 2)

                '線の傾き角度
                Starc1_noru = System.Math.Round(coord.line_Angl(0, 0, PS_X, PS_Y) * π / 180, 8, MidpointRounding.AwayFromZero)
                Endarc1_noru = System.Math.Round(coord.line_Angl(0, 0, PE_X, PE_Y) * π / 180, 8, MidpointRounding.AwayFromZero)

                ' Angles next to 0 or 2π are snapped to 0, which makes a point at the arc's start
                ' fail the strict test below.
                If Starc1_noru < epsilon Then
                    Starc1_noru = 0
                End If

                If System.Math.Abs(Starc1_noru - twoPI) < epsilon Then
                    Starc1_noru = 0
                End If

                If Endarc1_noru < epsilon Then
                    Endarc1_noru = 0
                End If

                If System.Math.Abs(Endarc1_noru - twoPI) < epsilon Then
                    Endarc1_noru = 0
                End If

                '始端側と終端側から線の角度を検討後、正しい交点を返す（今上で求めた交点は偶然線上に無いだけで、
                ' XXから伸ばした線の角度そのものは正しい物である。（ゆえに、求めた交点が線上に乗る場合もある))
                Dim AAA_diff1 As Double
                Dim AAA_diff2 As Double
                ' A positive difference means the point's angle is still before the arc's end.
                AAA_diff1 = LWarctpAngE - Starc1_noru
                AAA_diff2 = LWarctpAngE - Endarc1_noru

                Dim TEST_YN As Boolean
                Dim TEST_YN2 As Boolean
                TEST_YN = False
                TEST_YN2 = False


                ' Counted only if the point lies on the path and its angle is strictly between 0
                ' and the sweep, with epsilon margins. Both arc ends are therefore excluded.
                If PtOnLine(X1, Y1, X2, Y2, A_X5, A_Y5) = True Then
                    If Starc1_noru > epsilon And epsilon < AAA_diff1 Then
                        Norikata_arc_Cross_pt_Count = Norikata_arc_Cross_pt_Count + 1
                    End If
                    TEST_YN = True
                End If

                If PtOnLine(X1, Y1, X2, Y2, A_X6, A_Y6) = True Then
                    If Endarc1_noru > epsilon And epsilon < AAA_diff2 Then
                        Norikata_arc_Cross_pt_Count = Norikata_arc_Cross_pt_Count + 1
                    End If
                    TEST_YN2 = True
                End If

                ' Adds a hit that coincides, within epsilon, with list point i, which the strict
                ' angle test excluded. This runs only when BB is 1 and fewer than two hits have
                ' been counted. With a non-positive B0, point i is the arc's end rather than its
                ' start.
                If BB = 1 And Norikata_arc_Cross_pt_Count < 2 Then
                    Dim y_hen_X As Double
                    Dim y_hen As Double

                    y_hen_X = System.Math.Sqrt((TpPointXList(i) - A_X5) ^ 2 + (TpPointYList(i) - A_Y5) ^ 2)
                    y_hen = System.Math.Sqrt((TpPointXList(i) - A_X6) ^ 2 + (TpPointYList(i) - A_Y6) ^ 2)

                    If TEST_YN And y_hen_X < epsilon Then
                        Norikata_arc_Cross_pt_Count = Norikata_arc_Cross_pt_Count + 1
                    End If

                    If TEST_YN2 And y_hen < epsilon Then
                        Norikata_arc_Cross_pt_Count = Norikata_arc_Cross_pt_Count + 1
                    End If

                End If

            End If

        End If

    End Function

    ''' <summary>
    ''' True when (OX,OY) lies on the segment from (FX,FY) to (SX,SY), with all values rounded to 8
    ''' places. Vertical segments get a 0.001 tolerance on x. Other segments get a 0.001 tolerance
    ''' on the line's y at OX, and OX must fall inside the x range exactly.
    ''' </summary>
    Function PtOnLine(FX, FY, SX, SY, OX, OY) As Boolean
        Dim A, B, C, D As Double
        Dim OX_r, OY_r As Double
        OX_r = System.Math.Round(OX, 8, MidpointRounding.AwayFromZero)
        OY_r = System.Math.Round(OY, 8, MidpointRounding.AwayFromZero)

        ' Ordering the ends by x lets the non-vertical test use a single A <= OX <= C range check.
        If FX <= SX Then
            A = FX 'X1
            B = FY 'Y1
            C = SX 'X2
            D = SY 'Y2
        Else
            A = SX 'X1
            B = SY 'Y1
            C = FX 'X2
            D = FY 'Y2
        End If

        A = System.Math.Round(A, 8, MidpointRounding.AwayFromZero)
        B = System.Math.Round(B, 8, MidpointRounding.AwayFromZero)
        C = System.Math.Round(C, 8, MidpointRounding.AwayFromZero)
        D = System.Math.Round(D, 8, MidpointRounding.AwayFromZero)


        Dim KouSaiy As Double

        ' Vertical segment. For example, with ends (2,0) and (2,10), the point (2.0008,5) is
        ' accepted because it is within the y range and 0.0008 from x.
        If C - A = 0 Then
            If B >= D Then
                If D <= OY_r And B >= OY_r Then
                    If System.Math.Abs(OX_r - A) <= 0.001 Then
                        PtOnLine = True
                    Else
                        PtOnLine = False
                    End If
                Else
                    PtOnLine = False
                End If
            Else
                If B <= OY_r And D >= OY_r Then
                    If System.Math.Abs(OX_r - A) <= 0.001 Then
                        PtOnLine = True
                    Else
                        PtOnLine = False
                    End If
                Else
                    PtOnLine = False
                End If
            End If
        Else
            ' The line's y at OX is compared with OY. For example, with ends (0,0) and (10,5) and
            ' the point (4,2.0005), the line's y is 2, which is within 0.001, so the result is
            ' True.
            KouSaiy = (D - B) / (C - A) * (OX_r - A) + B
            If A <= OX_r And C >= OX_r Then
                If System.Math.Abs(KouSaiy - OY_r) <= 0.001 Then
                    PtOnLine = True
                Else
                    PtOnLine = False
                End If
            Else
                PtOnLine = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Copies ten current drawing settings into module fields. Err4 is 0 on success and holds the
    ''' nonzero message box result if any read fails.
    ''' </summary>
    Public Sub CAD_setei_VBA()
        Err4 = 0
        Try
            ' Reads run in order, so after a failure the fields already read hold new values and
            ' the rest keep their old ones.
            CLAYER = GetAutoVBA.Adoc.GetVariable("CLAYER")
            CELTYPE = GetAutoVBA.Adoc.GetVariable("CELTYPE")
            CECOLOR = GetAutoVBA.Adoc.GetVariable("CECOLOR")
            LUNITS = GetAutoVBA.Adoc.GetVariable("LUNITS")
            LUPREC = GetAutoVBA.Adoc.GetVariable("LUPREC")
            ANGBASE = GetAutoVBA.Adoc.GetVariable("ANGBASE")
            ANGDIR = GetAutoVBA.Adoc.GetVariable("ANGDIR")
            AUNITS = GetAutoVBA.Adoc.GetVariable("AUNITS")
            AUPREC = GetAutoVBA.Adoc.GetVariable("AUPREC")
            CELWEIGHT = GetAutoVBA.Adoc.GetVariable("CELWEIGHT")
        Catch ex As Exception
            Beep()
            Err4 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「4」", vbQuestion, "エラーが発生しました")
            Exit Sub
        End Try

    End Sub

End Module
