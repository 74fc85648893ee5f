' Samples points along the TP polyline, pairs each sample with a second point along a search
' direction, and then intersects those direction lines with the Lw polyline to build start and
' bottom-edge point lists. Plan_TPcal2 runs first. A coarse pass from point Basei finds the first
' sample whose direction line NoriL reports as crossing the Lw polyline. A second pass starts
' there and walks to the end, stepping by a size taken from each NoriL result and storing sample
' pairs in TpCurrentXs/Ys, LwCurrentXs/Ys and TpCurrentIndices. Plan_LWcal_VBA must run
' afterwards, because it sizes its arrays from those lists and then intersects every stored pair
' with every Lw segment. After the Form_main distance filters, it fills StartPointX/Y and
' BottomEdgeX/Y. Both methods read the point, type and distance lists in parallel by index, treat
' a segment as an arc when its type is "ARC" and as a straight line otherwise, and report failure
' through Err6 or Err7.
Imports System.Math

Partial Module main_Drw_VBA

    ' 無事完了をチェック

    Public Sub Plan_TPcal2()
        ' 2022.03.29 一旦固定して戻り回り込んで更新
        ' 2022.03.30 更新
        Err6 = 0

        ' Err6 is 0 here, and every failure path below, including the Catch at the end, overwrites
        ' it with the message box result, so a value still 0 after return marks a completed run.
        Try
            '------------------------------------------------------------------ 打ち込みデータの要素点ポイントを作成
            Dim i As Integer, i2 As Integer
            Dim TPX1 As Double, TPY1 As Double      ' 各打ち込みポイント中の土壌ラインとの法線を求めたい杭位置部分
            Dim TPX2 As Double, TPY2 As Double
            Dim LwX1 As Double, LwY1 As Double
            Dim LwX2 As Double, LwY2 As Double
            Dim TPD As Double
            Dim TPCV_R As Double
            Dim TPDist_Len As Double
            Dim OS1 As Double, OS2 As Integer
            Dim CrossPt As Double
            Dim TPcnt As Double, TPcnt_Pr As Double   ' サーチの打ち込みライン交点位置
            Dim LWPtD As Double
            Dim LWTyps As String
            Dim TPLiip As Double, LwPt As Double    ' サーチのLine長さ
            Dim CrossPt_L As Double   '交点が見つかった時点のTPLiip
            Dim KiterN_cnt As Double, KiterN_Step As Double, KjustRep As Double
            Dim KBasei As Integer   'K側TP線における交点の打ち込みナンバー
            ' TPcnt holds the running TP length up to the end of the current segment and TPcnt_Pr
            ' the length up to its start, both measured from the loop's first point, so a position
            ' along the polyline minus TPcnt_Pr gives the offset inside the segment.
            TPcnt = 0 : TPcnt_Pr = 0
            ' KiterN_cnt is half of Cbo_TPB. It is the step of the first pass and, when above 1,
            ' also the length KjustRep. Example: "6" gives step 3 and KjustRep 3, while "1" gives
            ' step 0.5 and KjustRep 1. An empty or zero box gives step 1, so the search still moves.
            KiterN_Step = Val(Form_main.Cbo_BWritu.Text)
            KiterN_cnt = Val(Form_main.Cbo_TPB.Text)
            KiterN_cnt = KiterN_cnt / 2
            If KiterN_cnt <= 1 Then KjustRep = 1 Else KjustRep = KiterN_cnt
            If KiterN_cnt <= 0 Then KiterN_cnt = KjustRep

            ' 最初の打ち込みのバルクだけは2回回す必要がある。まずは交点を始める位置を特定する
            TPLiip = BaseL   ' K側が最初の仮交点を求めるためにうごく幅
            ' 土壌ラインとの交点を探すために法線を降ろす打ち込みバルクの中で回す位置
            TpCurrentXs.Clear() : TpCurrentYs.Clear() : LwCurrentXs.Clear() : LwCurrentYs.Clear() : TpCurrentIndices.Clear()
            ' h3 marks that the coarse pass found a crossing, and CrossPt_L then holds that
            ' sample's offset inside segment KBasei.
            CrossPt_L = 0 : Dim h3 As Boolean = False
            Dim Val_henka As Double, Val_henka2 As Double
            Val_henka = Val(Form_main.Cbo_henka.Text)
            ' Val_henka is floored at 1 and Val_henka2 is capped at Val_henka, so "0.5" becomes 1,
            ' and a henka2 of 3 with a henka of 2 becomes 2.
            If Val_henka < 1 Then Val_henka = 1 Else Val_henka = Val_henka
            Val_henka2 = Val(Form_main.Cbo_henka2.Text)
            If Val_henka2 >= Val_henka Then Val_henka2 = Val_henka Else Val_henka2 = Val_henka2
            ' TPLiip is a position along the whole polyline, so a sample that runs past a
            ' segment's end carries into the next segment. Example: with segments of 10 and 8,
            ' BaseL 3 and step 3, the samples fall at offsets 3, 6 and 9 in the first segment,
            ' then 12 lands at offset 2 of the second.
            For i = Basei To TpPointXList.Count - 2
                TPcnt_Pr = TPcnt
                ' CrossPt is reset per segment, so when no sample hits it ends at 0 and the check
                ' after the loop aborts the run.
                TPX1 = TpPointXList(i) : TPY1 = TpPointYList(i) : TPX2 = TpPointXList(i + 1) : TPY2 = TpPointYList(i + 1) : CrossPt = 0
                If TpPointTypeList(i) = "ARC" Then
                    ' A NaN arc length skips the segment without adding to TPcnt, so the next
                    ' segment is measured as if the skipped one had length zero.
                    TPD = TpPointDistanceList(i) : TPCV_R = coord.Arc_CV_R(TPD, TPX1, TPY1, TPX2, TPY2)
                    TPDist_Len = coord.Arc_dist(TPCV_R, TPX1, TPY1, TPX2, TPY2, TPD)
                    If Double.IsNaN(TPDist_Len) Then
                        Continue For
                    Else
                        ' OS1 and OS2 are the signs handed to arc_p2. For |TPD| ≤ 1, OS1 is 1 when
                        ' TPD is negative and -1 otherwise, with OS2 = 1. Above 1 both flip, so
                        ' TPD -2 gives OS1 -1 and OS2 -1. The last Else is reached only when TPD
                        ' is NaN.
                        If Abs(TPD) <= 1 Then
                            If TPD < 0 Then OS1 = 1 Else OS1 = -1
                            OS2 = 1
                        ElseIf Abs(TPD) > 1 Then
                            If TPD < 0 Then OS1 = -1 Else OS1 = 1
                            OS2 = -1
                        Else
                            OS1 = 1 : OS2 = 1
                        End If
                        TPcnt = TPcnt_Pr + TPDist_Len
                        ' The loop keeps sampling while the position still lies inside this
                        ' segment, its end included. arc_p2 returns X, Y or the direction angle
                        ' for selectors 1, 2 and 3.
                        Do Until TPcnt < TPLiip
                            TpCurrentX = coord.arc_p2(TPX1, TPY1, TPX2, TPY2, TPCV_R, OS1, (TPLiip - TPcnt_Pr) * OS2, TPD, 1)
                            TpCurrentY = coord.arc_p2(TPX1, TPY1, TPX2, TPY2, TPCV_R, OS1, (TPLiip - TPcnt_Pr) * OS2, TPD, 2)
                            TpCurrentAngle = coord.arc_p2(TPX1, TPY1, TPX2, TPY2, TPCV_R, OS1, (TPLiip - TPcnt_Pr) * OS2, TPD, 3)
                            ' The direction point lies KjustRep along the sampled angle unless
                            ' Chk_Dire is checked, in which case the same offset Dire_dx, Dire_dy
                            ' is used for every sample.
                            LwCurrentX = Cos(TpCurrentAngle) * KjustRep + TpCurrentX : LwCurrentY = Sin(TpCurrentAngle) * KjustRep + TpCurrentY
                            If Form_main.Chk_Dire.Checked = True Then
                                LwCurrentX = TpCurrentX + Dire_dx : LwCurrentY = TpCurrentY + Dire_dy
                            End If
                            ' Lw segments are tried in list order and the first nonzero NoriL
                            ' result stops the scan. Here that value only means a crossing was
                            ' found.
                            For i2 = 0 To LwPointXList.Count - 2
                                LwX1 = LwPointXList(i2) : LwY1 = LwPointYList(i2) : LwX2 = LwPointXList(i2 + 1) : LwY2 = LwPointYList(i2 + 1)
                                LWPtD = LwPointDistanceList(i2) : LWTyps = LwPointTypeList(i2)
                                CrossPt = NoriL(TpCurrentX, TpCurrentY, LwCurrentX, LwCurrentY, LwX1, LwY1, LwX2, LwY2, LWPtD, LWTyps)
                                If CrossPt <> 0 Then Exit For
                            Next i2

                            If CrossPt <> 0 Then
                                ' The offset is stored relative to the segment start, which
                                ' matches the second pass because that pass restarts TPcnt at 0
                                ' from KBasei.
                                CrossPt_L = TPLiip - TPcnt_Pr
                                h3 = True
                                Exit Do
                            Else
                                ' With no crossing the sample moves by the coarse step. KiterN_cnt
                                ' is forced positive above, so the position always passes the
                                ' segment end eventually.
                                TPLiip += KiterN_cnt
                            End If
                        Loop
                    End If
                Else
                    ' Straight segments repeat the same search with line_dist and line_p, where
                    ' the offset needs no sign handling.
                    TPDist_Len = coord.line_dist(TPX1, TPY1, TPX2, TPY2)
                    TPcnt = TPcnt_Pr + TPDist_Len
                    Do Until TPcnt < TPLiip
                        TpCurrentX = coord.line_p(TPX1, TPY1, TPX2, TPY2, TPLiip - TPcnt_Pr, 1)
                        TpCurrentY = coord.line_p(TPX1, TPY1, TPX2, TPY2, TPLiip - TPcnt_Pr, 2)
                        TpCurrentAngle = coord.line_p(TPX1, TPY1, TPX2, TPY2, TPLiip - TPcnt_Pr, 3)
                        LwCurrentX = Cos(TpCurrentAngle) * KjustRep + TpCurrentX : LwCurrentY = Sin(TpCurrentAngle) * KjustRep + TpCurrentY
                        If Form_main.Chk_Dire.Checked = True Then
                            LwCurrentX = TpCurrentX + Dire_dx : LwCurrentY = TpCurrentY + Dire_dy
                        End If
                        For i2 = 0 To LwPointXList.Count - 2
                            LwX1 = LwPointXList(i2) : LwY1 = LwPointYList(i2) : LwX2 = LwPointXList(i2 + 1) : LwY2 = LwPointYList(i2 + 1)
                            LWPtD = LwPointDistanceList(i2) : LWTyps = LwPointTypeList(i2)
                            CrossPt = NoriL(TpCurrentX, TpCurrentY, LwCurrentX, LwCurrentY, LwX1, LwY1, LwX2, LwY2, LWPtD, LWTyps)
                            If CrossPt <> 0 Then Exit For
                        Next i2

                        If CrossPt <> 0 Then
                            CrossPt_L = TPLiip - TPcnt_Pr
                            h3 = True
                            Exit Do
                        Else
                            TPLiip += KiterN_cnt
                        End If
                    Loop
                End If

                ' KBasei records the segment holding the first crossing, and the main pass starts
                ' from it.
                If h3 = True Then
                    KBasei = i
                    Exit For
                End If

            Next i

            ' If there is no crossing at all, or Basei is past the last segment, the run ends with
            ' error 6 and the sample lists stay empty.
            If CrossPt = 0 Then
                Err6 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「6」", MsgBoxStyle.Question, "エラーが発生しました")
                Exit Sub
            End If

            ' 上の For ~ Next i ループでどの位置からトレースを始めるかが分かった。
            ' 次に本番のトレースループを始める。
            ' KカウンターをスタートさせたときのTP交点ナンバー・・KBasei
            ' 交点を求めた時のTO移動地点長さ・・CrossPt_L

            TPcnt = 0 : TPcnt_Pr = 0
            Dim TPLiip2 As Double
            Dim KCnt As Short

            ' The main pass resumes exactly at the first crossing. SetLiip and SetCnti also
            ' receive that start position and segment index.
            TPLiip2 = CrossPt_L

            CrossPt = 0 : KCnt = 0 : SetLiip = CrossPt_L : SetCnti = KBasei
            ' The main pass runs to the last TP segment with no early exit. KCnt counts samples
            ' across all segments and is a Short, so more than 32767 samples overflow into the
            ' Catch and error 6.
            For i = KBasei To TpPointXList.Count - 2
                TPcnt_Pr = TPcnt
                TPX1 = TpPointXList(i) : TPY1 = TpPointYList(i) : TPX2 = TpPointXList(i + 1) : TPY2 = TpPointYList(i + 1)
                If TpPointTypeList(i) = "ARC" Then
                    TPD = TpPointDistanceList(i) : TPCV_R = coord.Arc_CV_R(TPD, TPX1, TPY1, TPX2, TPY2)
                    TPDist_Len = coord.Arc_dist(TPCV_R, TPX1, TPY1, TPX2, TPY2, TPD)
                    If Double.IsNaN(TPDist_Len) Then
                        ' A NaN arc length jumps to NxtSet2, skipping the segment without adding
                        ' its length, as in the coarse pass.
                        GoTo NxtSet2
                    Else
                        If Abs(TPD) <= 1 Then
                            If TPD < 0 Then OS1 = 1 Else OS1 = -1
                            OS2 = 1
                        ElseIf Abs(TPD) > 1 Then
                            If TPD < 0 Then OS1 = -1 Else OS1 = 1
                            OS2 = -1
                        Else
                            OS1 = 1 : OS2 = 1
                        End If
                        TPcnt = TPcnt_Pr + TPDist_Len
                        Do Until TPcnt < TPLiip2
                            TpCurrentX = coord.arc_p2(TPX1, TPY1, TPX2, TPY2, TPCV_R, OS1, (TPLiip2 - TPcnt_Pr) * OS2, TPD, 1)
                            TpCurrentY = coord.arc_p2(TPX1, TPY1, TPX2, TPY2, TPCV_R, OS1, (TPLiip2 - TPcnt_Pr) * OS2, TPD, 2)
                            TpCurrentAngle = coord.arc_p2(TPX1, TPY1, TPX2, TPY2, TPCV_R, OS1, (TPLiip2 - TPcnt_Pr) * OS2, TPD, 3)
                            LwCurrentX = Cos(TpCurrentAngle) * KjustRep + TpCurrentX : LwCurrentY = Sin(TpCurrentAngle) * KjustRep + TpCurrentY
                            If Form_main.Chk_Dire.Checked = True Then
                                LwCurrentX = TpCurrentX + Dire_dx : LwCurrentY = TpCurrentY + Dire_dy
                            End If
                            ' Lw segments are searched only on even KCnt. On odd samples CrossPt
                            ' and LwPt keep the previous values, so each search sets the size of
                            ' two steps.
                            If KCnt Mod 2 = 0 Then
                                For i2 = 0 To LwPointXList.Count - 2
                                    LwX1 = LwPointXList(i2) : LwY1 = LwPointYList(i2) : LwX2 = LwPointXList(i2 + 1) : LwY2 = LwPointYList(i2 + 1)
                                    LWPtD = LwPointDistanceList(i2) : LWTyps = LwPointTypeList(i2)
                                    CrossPt = NoriL(TpCurrentX, TpCurrentY, LwCurrentX, LwCurrentY, LwX1, LwY1, LwX2, LwY2, LWPtD, LWTyps)
                                    If CrossPt <> 0 Then
                                        ' LwPt scales the NoriL result by KiterN_Step and is
                                        ' floored at 1, and Exit For runs either way, so the first
                                        ' Lw segment with a nonzero result decides. Example:
                                        ' CrossPt 4 and KiterN_Step 0.5 give LwPt 2, a step of 1,
                                        ' while CrossPt 0.3 gives LwPt 1, a step of 0.5.
                                        LwPt = CrossPt * KiterN_Step
                                        If LwPt < 1 Then LwPt = 1 : Exit For Else Exit For
                                    End If
                                Next i2
                            End If
                            ' LwPt is still 0 here only when the very first sample found no
                            ' crossing. That would make the step zero and repeat the same position
                            ' endlessly, so the run stops with error 6.
                            If KCnt = 0 And LwPt = 0 Then
                                Err6 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「6」", MsgBoxStyle.Question, "エラーが発生しました")
                                Exit Sub
                            End If

                            ' NEqual_D1 with Val_henka2 and the current CrossPt decides whether
                            ' this pair is stored, and each stored pair records its TP segment
                            ' index. After a search that finds nothing, CrossPt is 0 while LwPt
                            ' keeps its last value, so the walk continues at the old step.
                            If NEqual_D1(Val_henka2, CrossPt, -1) = True Then
                                TpCurrentXs.Add(TpCurrentX) : TpCurrentYs.Add(TpCurrentY) : LwCurrentXs.Add(LwCurrentX) : LwCurrentYs.Add(LwCurrentY) : TpCurrentIndices.Add(i)
                            End If
                            ' Half of LwPt per sample means two samples cover one LwPt. Positions
                            ' past the segment end carry into the next segment as in the coarse
                            ' pass.
                            TPLiip2 += LwPt / 2 : KCnt = KCnt + 1
                        Loop
                    End If
                Else
                    ' Straight segments use the same stepping, search cadence and storing, with
                    ' line_p.
                    TPDist_Len = coord.line_dist(TPX1, TPY1, TPX2, TPY2)
                    TPcnt = TPcnt_Pr + TPDist_Len
                    Do Until TPcnt < TPLiip2
                        TpCurrentX = coord.line_p(TPX1, TPY1, TPX2, TPY2, TPLiip2 - TPcnt_Pr, 1)
                        TpCurrentY = coord.line_p(TPX1, TPY1, TPX2, TPY2, TPLiip2 - TPcnt_Pr, 2)
                        TpCurrentAngle = coord.line_p(TPX1, TPY1, TPX2, TPY2, TPLiip2 - TPcnt_Pr, 3)
                        LwCurrentX = Cos(TpCurrentAngle) * KjustRep + TpCurrentX : LwCurrentY = Sin(TpCurrentAngle) * KjustRep + TpCurrentY
                        If Form_main.Chk_Dire.Checked = True Then
                            LwCurrentX = TpCurrentX + Dire_dx : LwCurrentY = TpCurrentY + Dire_dy
                        End If
                        If KCnt Mod 2 = 0 Then
                            For i2 = 0 To LwPointXList.Count - 2
                                LwX1 = LwPointXList(i2) : LwY1 = LwPointYList(i2) : LwX2 = LwPointXList(i2 + 1) : LwY2 = LwPointYList(i2 + 1)
                                LWPtD = LwPointDistanceList(i2) : LWTyps = LwPointTypeList(i2)
                                CrossPt = NoriL(TpCurrentX, TpCurrentY, LwCurrentX, LwCurrentY, LwX1, LwY1, LwX2, LwY2, LWPtD, LWTyps)
                                If CrossPt <> 0 Then
                                    LwPt = CrossPt * KiterN_Step
                                    If LwPt < 1 Then LwPt = 1 : Exit For Else Exit For
                                End If
                            Next i2
                        End If
                        If KCnt = 0 And LwPt = 0 Then
                            Err6 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「6」", MsgBoxStyle.Question, "エラーが発生しました")
                            Exit Sub
                        End If

                        If NEqual_D1(Val_henka2, CrossPt, -1) = True Then
                            TpCurrentXs.Add(TpCurrentX) : TpCurrentYs.Add(TpCurrentY) : LwCurrentXs.Add(LwCurrentX) : LwCurrentYs.Add(LwCurrentY) : TpCurrentIndices.Add(i)
                        End If
                        TPLiip2 += LwPt / 2 : KCnt = KCnt + 1
                    Loop
                End If
' NxtSet2 lets a skipped arc segment continue with the next index.
NxtSet2:
            Next i

        Catch ex As Exception
            ' Any exception, such as an index past the end of one of the parallel lists, ends the
            ' run with error 6, and pairs already stored stay in the lists.
            Beep()
            Err6 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「6」", MsgBoxStyle.Question, "エラーが発生しました")
        End Try

    End Sub


    ''' <summary>
    ''' Intersects each stored sample pair with the Lw polyline and keeps, per pair, one
    ''' intersection that passes the on-segment check and the distance filters, so it must run after
    ''' Plan_TPcal2 has filled TpCurrentXs and the related lists.
    ''' </summary>
    Public Sub Plan_LWcal_VBA()
        ' 2021.08.30 Chk_henka.Checked = True& Chk_henka2.Checked = True の時　& を使うのではなくて、And にすること
        ' 2022.03.29・・一旦固定して戻り回り込んで更新

        Dim i2 As Integer
        Dim i3 As Integer
        Dim TPXi1 As Double, TPYi1 As Double, TPXi2 As Double, TPYi2 As Double
        Dim LwXi1 As Double, LwYi1 As Double
        Dim TPDp As Double, TPCVp_R As Double
        Dim TPXi5 As Double, TPYi5 As Double, LwXi5 As Double, LwYi5 As Double, LenTPb As Double
        Dim LW1 As Double, LW2 As Double, LwD1 As Double, LwD2 As Double
        Dim HTydif As Double, HTydif_FU As Double
        Dim FULWX1 As Double, FULWY1 As Double     '土壌ラインとの交点を前打ち込み線と後打ち込み線とで足し算する時に使用する

        Dim SmPt As Double, Sm_Pr As Double

        SmPt = 0 : Sm_Pr = 0 : i3 = 0
        ' Err7 follows the same rule as Err6: a value still 0 on return marks a completed run.
        Err7 = 0
        Try
            Dim Val_henka As Double, Val_henka2 As Double
            Val_henka = Val(Form_main.Cbo_henka.Text)
            ' These are the same limits as in Plan_TPcal2: Val_henka is at least 1 and Val_henka2
            ' is no larger than it.
            If Val_henka < 1 Then Val_henka = 1 Else Val_henka = Val_henka
            Val_henka2 = Val(Form_main.Cbo_henka2.Text)
            If Val_henka2 >= Val_henka Then Val_henka2 = Val_henka Else Val_henka2 = Val_henka2

            ' Every work array has one slot per stored pair and shares its index i3. With no
            ' stored pairs they are empty and nothing is output. B_Lw flags the slots that
            ' accepted an intersection.
            ReDim TpIntersectXArray(0 To TpCurrentXs.Count - 1) : ReDim TpIntersectYArray(0 To TpCurrentXs.Count - 1)
            ReDim LwIntersectXArray(0 To TpCurrentXs.Count - 1) : ReDim LwIntersectYArray(0 To TpCurrentXs.Count - 1)
            Dim B_Lw(0 To TpCurrentXs.Count - 1) As Integer

            ' The output lists are filled only in the last loop, so after this clear an exception
            ' earlier on leaves them empty.
            StartPointX.Clear() : StartPointY.Clear() : BottomEdgeX.Clear() : BottomEdgeY.Clear()

            ' まず土壌ラインの数での外ループの中で打ち込みの数だけ内ループを回す
            For i2 = 0 To LwPointXList.Count - 2
                Sm_Pr = SmPt
                ' Each outer pass handles one Lw segment. An accepted intersection overwrites slot
                ' i3, so the last Lw segment in list order that accepts a pair wins.
                TPXi1 = Val(LwPointXList(i2)) : TPYi1 = Val(LwPointYList(i2))
                TPXi2 = Val(LwPointXList(i2 + 1)) : TPYi2 = Val(LwPointYList(i2 + 1))
                If LwPointTypeList(i2) = "ARC" Then
                    ' Arc segments use radius TPCVp_R, arc length LenTPb and the point Arc_Mxy
                    ' returns for selectors 1 and 2, and a NaN length skips the segment.
                    TPDp = LwPointDistanceList(i2) : TPCVp_R = coord.Arc_CV_R(TPDp, TPXi1, TPYi1, TPXi2, TPYi2)
                    LenTPb = coord.Arc_dist(TPCVp_R, TPXi1, TPYi1, TPXi2, TPYi2, TPDp)
                    LwXi1 = coord.Arc_Mxy(TPDp, TPXi1, TPYi1, TPXi2, TPYi2, 1) : LwYi1 = coord.Arc_Mxy(TPDp, TPXi1, TPYi1, TPXi2, TPYi2, 2)

                    If Not Double.IsNaN(LenTPb) Then
                        SmPt = Sm_Pr + LenTPb
                        For i3 = 0 To TpCurrentXs.Count - 1
                            If B_Lw(i3) < 1 Then B_Lw(i3) = 0

                            TPXi5 = TpCurrentXs(i3) : TPYi5 = TpCurrentYs(i3) : LwXi5 = LwCurrentXs(i3) : LwYi5 = LwCurrentYs(i3)

                            ' arc_line_p gives two candidate crossings of the pair's line with the
                            ' arc, through selectors 1–2 and 3–4. HTydif_FU is their separation,
                            ' and a 0 there makes the acceptance test below reject the pair.
                            LwIntersectX = coord.arc_line_p(TPXi5, TPYi5, LwXi5, LwYi5, LwXi1, LwYi1, TPCVp_R, 1)
                            LwIntersectY = coord.arc_line_p(TPXi5, TPYi5, LwXi5, LwYi5, LwXi1, LwYi1, TPCVp_R, 2)
                            FULWX1 = coord.arc_line_p(TPXi5, TPYi5, LwXi5, LwYi5, LwXi1, LwYi1, TPCVp_R, 3)
                            FULWY1 = coord.arc_line_p(TPXi5, TPYi5, LwXi5, LwYi5, LwXi1, LwYi1, TPCVp_R, 4)

                            HTydif_FU = coord.line_dist(FULWX1, FULWY1, LwIntersectX, LwIntersectY)

                            LW1 = coord.Arc_dist(TPCVp_R, TPXi1, TPYi1, LwIntersectX, LwIntersectY, TPDp)
                            LW2 = coord.Arc_dist(TPCVp_R, TPXi2, TPYi2, LwIntersectX, LwIntersectY, TPDp)
                            LwD1 = coord.Arc_dist(TPCVp_R, TPXi1, TPYi1, FULWX1, FULWY1, TPDp)
                            LwD2 = coord.Arc_dist(TPCVp_R, TPXi2, TPYi2, FULWX1, FULWY1, TPDp)

                            Dim LenA As Double, LenB As Double
                            LenA = Abs((LW1 + LW2) - LenTPb)
                            LenB = Abs((LwD1 + LwD2) - LenTPb)
                            ' The candidate whose arc distances to both ends add up to the arc
                            ' length within 0.1 lies between the ends and is chosen, with the
                            ' first candidate checked first. Example: for arc length 10, distances
                            ' 4 and 6 give LenA 0, while 4 and 14 give 8 and fall through. When
                            ' neither candidate fits, a positive TPDp keeps the first and any
                            ' other value the second.
                            If LenA < 0.1 Then
                                LwIntersectX = LwIntersectX
                                LwIntersectY = LwIntersectY
                                LW1 = LW1
                                LW2 = LW2
                            ElseIf LenB < 0.1 Then
                                LwIntersectX = FULWX1
                                LwIntersectY = FULWY1
                                LW1 = LwD1
                                LW2 = LwD2
                            Else
                                ' 打ち込みとの角度　左右
                                If TPDp > 0 Then
                                    LwIntersectX = LwIntersectX
                                    LwIntersectY = LwIntersectY
                                    LW1 = LW1
                                    LW2 = LW2
                                Else
                                    LwIntersectX = FULWX1
                                    LwIntersectY = FULWY1
                                    LW1 = LwD1
                                    LW2 = LwD2
                                End If
                            End If
                            HTydif = coord.line_dist(TPXi5, TPYi5, LwIntersectX, LwIntersectY) ' delthi 始点と土壌ラインとの長さ、HT

                            ' The chosen point counts as on the segment when neither end distance
                            ' exceeds the arc length, and then the checkbox filters decide.
                            If LenTPb >= LW1 And LenTPb >= LW2 Then
                                If HTydif_FU <> 0 Then

                                    ' delthiで変化させてOKの時、変化Minとの関係を処理する
                                    If Form_main.Chk_henka.CheckState = CheckState.Checked And Form_main.Chk_henka2.CheckState = CheckState.Checked Then
                                        ' With both boxes checked a pair passes when Val_henka2 <
                                        ' HTydif ≤ Val_henka, with only Chk_henka when HTydif ≤
                                        ' Val_henka, with only Chk_henka2 when HTydif >
                                        ' Val_henka2, and with neither it always passes. Example:
                                        ' limits 5 and 2 accept 3 and 5 but not 2 or 6. An
                                        ' indeterminate checkbox matches no branch, so nothing
                                        ' passes.
                                        If Val_henka >= HTydif And Val_henka2 < HTydif Then
                                            TpIntersectXArray(i3) = TPXi5 : TpIntersectYArray(i3) = TPYi5
                                            LwIntersectXArray(i3) = LwIntersectX : LwIntersectYArray(i3) = LwIntersectY
                                            B_Lw(i3) = 1
                                        End If
                                    ElseIf Form_main.Chk_henka.CheckState = CheckState.Checked And Form_main.Chk_henka2.CheckState = CheckState.Unchecked Then
                                        If Val_henka >= HTydif Then
                                            TpIntersectXArray(i3) = TPXi5 : TpIntersectYArray(i3) = TPYi5
                                            LwIntersectXArray(i3) = LwIntersectX : LwIntersectYArray(i3) = LwIntersectY
                                            B_Lw(i3) = 1
                                        End If
                                    ElseIf Form_main.Chk_henka.CheckState = CheckState.Unchecked And Form_main.Chk_henka2.CheckState = CheckState.Checked Then
                                        If Val_henka2 < HTydif Then
                                            TpIntersectXArray(i3) = TPXi5 : TpIntersectYArray(i3) = TPYi5
                                            LwIntersectXArray(i3) = LwIntersectX : LwIntersectYArray(i3) = LwIntersectY
                                            B_Lw(i3) = 1
                                        End If
                                    ElseIf Form_main.Chk_henka.CheckState = CheckState.Unchecked And Form_main.Chk_henka2.CheckState = CheckState.Unchecked Then
                                        TpIntersectXArray(i3) = TPXi5 : TpIntersectYArray(i3) = TPYi5
                                        LwIntersectXArray(i3) = LwIntersectX : LwIntersectYArray(i3) = LwIntersectY
                                        B_Lw(i3) = 1
                                    End If
                                End If
                            Else
                                ' When the end-distance test fails, an arc with |TPDp| > 1 still
                                ' goes through the same filters, so such pairs can be accepted
                                ' without the on-segment test.
                                If Abs(TPDp) > 1 Then
                                    If HTydif_FU <> 0 Then       ' delthiで変化させてOKの時、変化Minとの関係を処理する
                                        If Form_main.Chk_henka.CheckState = CheckState.Checked And Form_main.Chk_henka2.CheckState = CheckState.Checked Then
                                            If Val_henka >= HTydif And Val_henka2 < HTydif Then
                                                TpIntersectXArray(i3) = TPXi5 : TpIntersectYArray(i3) = TPYi5
                                                LwIntersectXArray(i3) = LwIntersectX : LwIntersectYArray(i3) = LwIntersectY
                                                B_Lw(i3) = 1
                                            End If
                                        ElseIf Form_main.Chk_henka.CheckState = CheckState.Checked And Form_main.Chk_henka2.CheckState = CheckState.Unchecked Then
                                            If Val_henka >= HTydif Then
                                                TpIntersectXArray(i3) = TPXi5 : TpIntersectYArray(i3) = TPYi5
                                                LwIntersectXArray(i3) = LwIntersectX : LwIntersectYArray(i3) = LwIntersectY
                                                B_Lw(i3) = 1
                                            End If
                                        ElseIf Form_main.Chk_henka.CheckState = CheckState.Unchecked And Form_main.Chk_henka2.CheckState = CheckState.Checked Then
                                            If Val_henka2 < HTydif Then
                                                TpIntersectXArray(i3) = TPXi5 : TpIntersectYArray(i3) = TPYi5
                                                LwIntersectXArray(i3) = LwIntersectX : LwIntersectYArray(i3) = LwIntersectY
                                                B_Lw(i3) = 1
                                            End If
                                        ElseIf Form_main.Chk_henka.CheckState = CheckState.Unchecked And Form_main.Chk_henka2.CheckState = CheckState.Unchecked Then
                                            TpIntersectXArray(i3) = TPXi5 : TpIntersectYArray(i3) = TPYi5
                                            LwIntersectXArray(i3) = LwIntersectX : LwIntersectYArray(i3) = LwIntersectY
                                            B_Lw(i3) = 1
                                        End If
                                    End If
                                End If
                            End If
                        Next i3
                    End If
                Else
                    ' Straight Lw segments use the single crossing from twoline_p. It is accepted
                    ' only when its distances to both ends are within the segment length, so
                    ' points on the extension beyond either end are dropped.
                    LenTPb = coord.line_dist(TPXi1, TPYi1, TPXi2, TPYi2)

                    SmPt = Sm_Pr + LenTPb
                    For i3 = 0 To TpCurrentXs.Count - 1

                        If B_Lw(i3) < 1 Then B_Lw(i3) = 0

                        TPXi5 = TpCurrentXs(i3) : TPYi5 = TpCurrentYs(i3) : LwXi5 = LwCurrentXs(i3) : LwYi5 = LwCurrentYs(i3)

                        LwIntersectX = coord.twoline_p(TPXi1, TPYi1, TPXi2, TPYi2, TPXi5, TPYi5, LwXi5, LwYi5, 1)
                        LwIntersectY = coord.twoline_p(TPXi1, TPYi1, TPXi2, TPYi2, TPXi5, TPYi5, LwXi5, LwYi5, 2)

                        LW1 = coord.line_dist(TPXi1, TPYi1, LwIntersectX, LwIntersectY)
                        LW2 = coord.line_dist(TPXi2, TPYi2, LwIntersectX, LwIntersectY)
                        HTydif = coord.line_dist(TPXi5, TPYi5, LwIntersectX, LwIntersectY) ' delthi 始点と土壌ラインとの長さ、HT

                        ' These are the same checkbox filters as for arcs, without the
                        ' candidate-separation check.
                        If LenTPb >= LW1 And LenTPb >= LW2 Then
                            If Form_main.Chk_henka.CheckState = CheckState.Checked And Form_main.Chk_henka2.CheckState = CheckState.Checked Then
                                If Val_henka >= HTydif And Val_henka2 < HTydif Then
                                    TpIntersectXArray(i3) = TPXi5 : TpIntersectYArray(i3) = TPYi5
                                    LwIntersectXArray(i3) = LwIntersectX : LwIntersectYArray(i3) = LwIntersectY
                                    B_Lw(i3) = 1
                                End If
                            ElseIf Form_main.Chk_henka.CheckState = CheckState.Checked And Form_main.Chk_henka2.CheckState = CheckState.Unchecked Then
                                If Val_henka >= HTydif Then
                                    TpIntersectXArray(i3) = TPXi5 : TpIntersectYArray(i3) = TPYi5
                                    LwIntersectXArray(i3) = LwIntersectX : LwIntersectYArray(i3) = LwIntersectY
                                    B_Lw(i3) = 1
                                End If
                            ElseIf Form_main.Chk_henka.CheckState = CheckState.Unchecked And Form_main.Chk_henka2.CheckState = CheckState.Checked Then
                                If Val_henka2 < HTydif Then
                                    TpIntersectXArray(i3) = TPXi5 : TpIntersectYArray(i3) = TPYi5
                                    LwIntersectXArray(i3) = LwIntersectX : LwIntersectYArray(i3) = LwIntersectY
                                    B_Lw(i3) = 1
                                End If
                            ElseIf Form_main.Chk_henka.CheckState = CheckState.Unchecked And Form_main.Chk_henka2.CheckState = CheckState.Unchecked Then
                                TpIntersectXArray(i3) = TPXi5 : TpIntersectYArray(i3) = TPYi5
                                LwIntersectXArray(i3) = LwIntersectX : LwIntersectYArray(i3) = LwIntersectY
                                B_Lw(i3) = 1

                            End If
                        End If

                    Next i3
                End If

            Next i2
            ' Accepted slots are copied in sample order, so StartPointX/Y and BottomEdgeX/Y stay
            ' parallel: each start is a TP sample and each bottom edge its chosen Lw intersection.
            For i3 = 0 To TpCurrentXs.Count - 1
                If B_Lw(i3) = 1 Then
                    StartPointX.Add(TpIntersectXArray(i3))
                    StartPointY.Add(TpIntersectYArray(i3))
                    BottomEdgeX.Add(LwIntersectXArray(i3))
                    BottomEdgeY.Add(LwIntersectYArray(i3))
                End If
            Next i3

        Catch ex As Exception
            ' Any exception ends with error 7. The output lists then stay empty unless this
            ' happens partway through the copy loop.
            Beep()
            Err7 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「7」", MsgBoxStyle.Question, "エラーが発生しました")
        End Try
    End Sub
End Module
