' Measures CAD outlines and places evenly spaced stations along the top one. TopOrLow_length_VBA
' reads a polyline, line or arc, and low_length reads a flat list of group codes and values. Both
' fill module-level parallel lists of vertex X, vertex Y, segment type and bulge, plus per-segment
' lengths and a total, for either the top ("T") or the low outline. Each list ends with the final
' end point tagged LINE, so there is one more point than segments. Plan_TPcal_VBA walks the top
' lists, so the top outline must be measured first; it writes station points, offset companion
' points and each station's segment index. Failures show a message box whose result goes into Err5
' or Err6, and each routine resets its flag to 0 when it starts.
Partial Module main_Drw_VBA

    ''' <summary>
    ''' Resets the chosen outline's lists and totals, then appends one entry per segment. Each entry
    ''' holds the segment's start point, "ARC" with its bulge or "LINE" with 0, and its length. The
    ''' length goes into Lst_TopLL/Lst_LowLL and is added to Ans_TPL/Ans_LWL.
    ''' </summary>
    Public Sub TopOrLow_length_VBA(PolyObj, WcsMatrix, TopOrLow)

        Dim i As Integer
        Dim pt_x As Double, pt_y As Double
        Dim ptxLast As Double, ptyLast As Double, bulge As Double
        Dim R As Double, D As Double
        Dim ptA(2) As Double, ptB(2) As Double
        Dim ptCal(1) As Double, ptCalEnd(1) As Double
        Dim Ocs_Flg As Boolean
        Dim FinalBlg As Boolean

        ' Err5 becomes nonzero only through the MsgBox result in the Catch, so a nonzero Err5
        ' after the call marks a failed run.
        Err5 = 0
        Try
            If TopOrLow = "T" Then
                ' The two-slot reset array is enough for the single segment of a line or arc; the
                ' polyline case resizes it below.
                ReDim Lst_TopLL(0 To 1)
                TopLLCnt = 0
                TpPointXList.Clear()
                TpPointYList.Clear()
                TpPointTypeList.Clear()
                TpPointDistanceList.Clear()
                Ans_TPL = 0.0#
            Else
                ReDim Lst_LowLL(0 To 1)
                LowLLCnt = 0
                LwPointXList.Clear()
                LwPointYList.Clear()
                LwPointTypeList.Clear()
                LwPointDistanceList.Clear()
                Ans_LWL = 0.0#
            End If

            Select Case PolyObj.ObjectName
            Case "AcDbPolyline"
                Dim PCOORD_COMB As Long
                FinalBlg = False
                ' Coordinates is a flat X,Y array, so for n vertices its upper bound is 2n-1 and
                ' this yields n-1, the index of the last vertex. For example, 4 vertices give an
                ' upper bound of 7 and then 3. The length array gets n slots, which leaves room
                ' for a closing segment.
                PCOORD_COMB = (UBound(PolyObj.Coordinates) - 1) / 2
                If TopOrLow = "T" Then
                    ReDim Lst_TopLL(0 To PCOORD_COMB)
                Else
                    ReDim Lst_LowLL(0 To PCOORD_COMB)
                End If
                Dim OcsMatrix(,) As Double
                ' When the polyline's OCS matrix differs from the supplied WCS matrix, each
                ' endpoint is converted to world coordinates before measuring, so points and
                ' lengths come out in WCS.
                OcsMatrix = MyGetOcsMatrix(PolyObj.Normal)
                Ocs_Flg = False
                If EqMatrix_4to4(WcsMatrix, OcsMatrix) = False Then Ocs_Flg = True

                ptCal = PolyObj.Coordinate(0)
                ptCalEnd = PolyObj.Coordinate(PCOORD_COMB)
                ' A closing segment from the last vertex back to vertex 0 is added only for closed
                ' polylines. It is added only when NEqual does not return True for both the X and
                ' Y of the first and last coordinates.
                If PolyObj.Closed = True Then
                    If Not (NEqual(ptCal(0), ptCalEnd(0)) = True) Or Not (NEqual(ptCal(1), ptCalEnd(1)) = True) Then
                        FinalBlg = True
                    End If
                End If
                ' Indices below the last measure vertex i to i+1. The last index either measures
                ' the closing segment or ends the loop, so an open polyline with n vertices yields
                ' n-1 segments.
                For i = 0 To PCOORD_COMB
                    If i < PCOORD_COMB Then
                        ptCal = PolyObj.Coordinate(i)
                        ptCalEnd = PolyObj.Coordinate(i + 1)
                    ElseIf i = PCOORD_COMB And FinalBlg = True Then
                        ptCal = PolyObj.Coordinate(i)
                        ptCalEnd = PolyObj.Coordinate(0)
                    ElseIf i = PCOORD_COMB Then
                        Exit For
                    End If
                    ptA(0) = ptCal(0)
                    ptA(1) = ptCal(1)
                    ' Elevation supplies Z so the OCS point can be transformed; only X and Y are
                    ' kept afterward.
                    ptA(2) = PolyObj.Elevation()
                    If Ocs_Flg = True Then
                        ptA = ChgWCS_from_Ocs(ptA, PolyObj.Normal())  'OCS→WCS
                    End If
                    ptB(0) = ptCalEnd(0)
                    ptB(1) = ptCalEnd(1)
                    ptB(2) = PolyObj.Elevation()
                    If Ocs_Flg = True Then
                        ptB = ChgWCS_from_Ocs(ptB, PolyObj.Normal())  'OCS→WCS
                    End If

                    ' Only each segment's start point is listed here, since every end point is the
                    ' next segment's start; the final end is appended after the Select.
                    pt_x = ptA(0)
                    pt_y = ptA(1)
                    If TopOrLow = "T" Then
                        TpPointXList.Add(pt_x)
                        TpPointYList.Add(pt_y)
                    Else
                        LwPointXList.Add(pt_x)
                        LwPointYList.Add(pt_y)
                    End If
                    ptxLast = ptB(0)
                    ptyLast = ptB(1)
                    ' GetBulge(i) belongs to the segment starting at vertex i, so the closing
                    ' segment uses the last vertex's bulge. A normal along negative Z mirrors the
                    ' vertices into world coordinates, so the arc turns the other way there.
                    bulge = PolyObj.GetBulge(i)
                    If PolyObj.Normal()(2) < 0 Then bulge = -bulge
                    ' The PointDistance lists hold the signed bulge for arcs and 0 for lines, and
                    ' Plan_TPcal_VBA reads them back to rebuild each arc.
                    If bulge <> 0 Then
                        R = coord.Arc_CV_R(bulge, pt_x, pt_y, ptxLast, ptyLast)
                        D = coord.Arc_dist(R, pt_x, pt_y, ptxLast, ptyLast, bulge)
                        If TopOrLow = "T" Then
                            TpPointTypeList.Add("ARC")
                            TpPointDistanceList.Add(bulge)
                        Else
                            LwPointTypeList.Add("ARC")
                            LwPointDistanceList.Add(bulge)
                        End If
                    Else
                        D = coord.line_dist(pt_x, pt_y, ptxLast, ptyLast)

                        If TopOrLow = "T" Then
                            TpPointTypeList.Add("LINE")
                            TpPointDistanceList.Add(0)
                        Else
                            LwPointTypeList.Add("LINE")
                            LwPointDistanceList.Add(0)
                        End If
                    End If
                    ' The counter always ends one past the last written length index, which the
                    ' trim after the Select relies on.
                    If TopOrLow = "T" Then
                        Lst_TopLL(TopLLCnt) = D
                        TopLLCnt = TopLLCnt + 1
                        Ans_TPL = Ans_TPL + D
                    Else
                        Lst_LowLL(LowLLCnt) = D
                        LowLLCnt = LowLLCnt + 1
                        Ans_LWL = Ans_LWL + D
                    End If
                Next
            ' A line is one straight segment measured from its StartPoint and EndPoint as given,
            ' with no OCS conversion.
            Case "AcDbLine"
                ptA = PolyObj.StartPoint()
                ptB = PolyObj.EndPoint()
                pt_x = ptA(0)
                pt_y = ptA(1)
                If TopOrLow = "T" Then
                    TpPointXList.Add(pt_x)
                    TpPointYList.Add(pt_y)
                Else
                    LwPointXList.Add(pt_x)
                    LwPointYList.Add(pt_y)
                End If
                ptxLast = ptB(0)
                ptyLast = ptB(1)
                D = coord.line_dist(pt_x, pt_y, ptxLast, ptyLast)

                If TopOrLow = "T" Then
                    TpPointTypeList.Add("LINE")
                    TpPointDistanceList.Add(0)
                Else
                    LwPointTypeList.Add("LINE")
                    LwPointDistanceList.Add(0)
                End If

                If TopOrLow = "T" Then
                    Lst_TopLL(TopLLCnt) = D
                    TopLLCnt = TopLLCnt + 1
                    Ans_TPL = Ans_TPL + D
                Else
                    Lst_LowLL(LowLLCnt) = D
                    LowLLCnt = LowLLCnt + 1
                    Ans_LWL = Ans_LWL + D
                End If
            Case "AcDbArc"
                ptA = PolyObj.StartPoint()
                ptB = PolyObj.EndPoint()
                pt_x = ptA(0)
                pt_y = ptA(1)
                If TopOrLow = "T" Then
                    TpPointXList.Add(pt_x)
                    TpPointYList.Add(pt_y)
                Else
                    LwPointXList.Add(pt_x)
                    LwPointYList.Add(pt_y)
                End If
                ptxLast = ptB(0)
                ptyLast = ptB(1)
                ' A bulge is the tangent of a quarter of the included angle, so Arc_CV_R and
                ' Arc_dist can treat the arc like a polyline bulge; for example, a 180-degree arc
                ' gives tan(45°) = 1.
                bulge = Math.Tan(CDbl(PolyObj.TotalAngle) / 4)
                R = coord.Arc_CV_R(bulge, pt_x, pt_y, ptxLast, ptyLast)
                D = coord.Arc_dist(R, pt_x, pt_y, ptxLast, ptyLast, bulge)
                If TopOrLow = "T" Then
                    TpPointTypeList.Add("ARC")
                    TpPointDistanceList.Add(bulge)
                Else
                    LwPointTypeList.Add("ARC")
                    LwPointDistanceList.Add(bulge)
                End If

                If TopOrLow = "T" Then
                    Lst_TopLL(TopLLCnt) = D
                    TopLLCnt = TopLLCnt + 1
                    Ans_TPL = Ans_TPL + D
                Else
                    Lst_LowLL(LowLLCnt) = D
                    LowLLCnt = LowLLCnt + 1
                    Ans_LWL = Ans_LWL + D
                End If
            End Select
            ' The terminal point is tagged LINE with 0 only so the four lists keep equal length.
            ' The counter then steps back so ReDim Preserve trims the array to exactly the written
            ' lengths. For example, two segments leave the counter at 2, and the trim keeps
            ' indices 0 to 1.
            If TopOrLow = "T" Then
                TpPointXList.Add(ptxLast)
                TpPointYList.Add(ptyLast)
                TpPointTypeList.Add("LINE")
                TpPointDistanceList.Add(0)
                TopLLCnt = TopLLCnt - 1
                ReDim Preserve Lst_TopLL(TopLLCnt)
            Else
                LwPointXList.Add(ptxLast)
                LwPointYList.Add(ptyLast)
                LwPointTypeList.Add("LINE")
                LwPointDistanceList.Add(0)
                LowLLCnt = LowLLCnt - 1
                ReDim Preserve Lst_LowLL(LowLLCnt)
            End If
        Catch ex As Exception
            ' With vbQuestion alone, MsgBox shows only OK and returns its nonzero value, which
            ' serves as the failure flag.
            Beep()
            Err5 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「5」", vbQuestion, "エラーが発生しました")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the low outline from Lst_LowData, a flat list alternating group code and value, so
    ''' codes sit at even indices and only code 10 starts a segment. It fills the same lists and
    ''' totals as the low branch of TopOrLow_length_VBA, including the trailing terminal point.
    ''' </summary>
    Public Sub low_length()
        Dim I As Integer
        Dim D As Double, Bulge As Double, R As Double
        Dim pt_x As Double, pt_y As Double
        Dim ptxLast As Double, ptyLast As Double

        Err5 = 0
        On Error GoTo Error_
        ' Sized from LowDataCnt, which exceeds the vertex count, and trimmed after the loop.
        ReDim Lst_LowLL(0 To LowDataCnt)
        LowLLCnt = 0
        LwPointXList.Clear()
        LwPointYList.Clear()
        LwPointTypeList.Clear()
        LwPointDistanceList.Clear()
        Ans_LWL = 0.0#
        ' The scan stops seven entries short of LowDataCnt, so a vertex beyond that point starts
        ' no segment and is reached only as the previous segment's end.
        For I = 0 To LowDataCnt - 7  'default
            If Not I Mod 2 = 1 Then
                If Trim(Lst_LowData(I)) = "10" Then
                    ' Offsets assume each vertex is laid out as 10,X,20,Y with an optional
                    ' 42,bulge after it. For example, with 10,0,20,0,10,3,20,0 the vertex at I=0
                    ' is (0,0); since I+4 holds 10, the end (3,0) is read from I+5 and I+7. With
                    ' 42,b after the first Y, the bulge sits at I+5 and the end shifts to I+7 and
                    ' I+9.
                    pt_x = Val(Lst_LowData(I + 1))
                    pt_y = Val(Lst_LowData(I + 3))
                    LwPointXList.Add(pt_x)
                    LwPointYList.Add(pt_y)
                    If Trim(Lst_LowData(I + 4)) = "42" Then
                        ptxLast = Val(Lst_LowData(I + 7))
                        ptyLast = Val(Lst_LowData(I + 9))
                        Bulge = Val(Lst_LowData(I + 5))
                        R = coord.Arc_CV_R(Bulge, pt_x, pt_y, ptxLast, ptyLast)
                        D = coord.Arc_dist(R, pt_x, pt_y, ptxLast, ptyLast, Bulge)
                        LwPointTypeList.Add("ARC")
                        LwPointDistanceList.Add(Bulge)
                    Else
                        ptxLast = Val(Lst_LowData(I + 5))
                        ptyLast = Val(Lst_LowData(I + 7))
                        D = coord.line_dist(pt_x, pt_y, ptxLast, ptyLast)
                        LwPointTypeList.Add("LINE")
                        LwPointDistanceList.Add(0)
                    End If
                    Lst_LowLL(LowLLCnt) = D
                    LowLLCnt = LowLLCnt + 1
                    Ans_LWL = Ans_LWL + D
                End If
            End If
        Next
        ' The last segment's end becomes a terminal LINE entry, and the counter steps back so
        ' ReDim Preserve leaves exactly one length per segment.
        LwPointXList.Add(ptxLast)
        LwPointYList.Add(ptyLast)
        LwPointTypeList.Add("LINE")
        LwPointDistanceList.Add(0)
        LowLLCnt = LowLLCnt - 1
        ReDim Preserve Lst_LowLL(LowLLCnt)
        ' Keeps normal runs out of the error handler below.
        Exit Sub
Error_:
        Beep()
        Err5 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「5」", vbQuestion, "エラーが発生しました")
    End Sub
    ''' <summary>
    ''' Places stations along the top outline every halfBW, aligned so one falls at distance
    ''' BaseSumL from its start, and pairs each station with an offset point. It reads the lists
    ''' filled by TopOrLow_length_VBA with "T", and in division mode also Ans_TPL.
    ''' </summary>
    Public Sub Plan_TPcal_VBA()
        Dim i As Integer, ii As Integer
        Dim X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, bulge As Double, R As Double, D As Double
        Dim SumL1 As Double, SumL2 As Double, halfBW As Double, Bunp As Double
        Dim pt_a As Double
        Dim Dire As Double

        Err6 = 0
        Try
            SumL1 = 0.0#
            SumL2 = 0.0#
            ' In pitch mode the spacing comes from Cbo_TPB or Cbo_pit depending on Opt_keikaku. In
            ' division mode it is the top length over Cbo_bunkatu, rounded to LUPREC decimals and
            ' written back to Cbo_TPB; both Opt_keikaku branches do the same. Stations use half of
            ' it, so Ans_TPL 100 with 8 divisions shows 12.5 and steps 6.25.
            If Form_main.Opt_pit.Checked = True Then
                If Form_main.Opt_keikaku.Checked = True Then
                    halfBW = Val(Form_main.Cbo_TPB.Text)
                    halfBW = halfBW / 2
                Else
                    halfBW = Val(Form_main.Cbo_pit.Text)
                    halfBW = halfBW / 2
                End If
            ElseIf Form_main.Opt_bunkatu.Checked = True Then
                If Form_main.Opt_keikaku.Checked = True Then
                    halfBW = Math.Round(Val(CStr(Ans_TPL)) / CDbl(Form_main.Cbo_bunkatu.Text), LUPREC, MidpointRounding.AwayFromZero)
                    Form_main.Cbo_TPB.Text = halfBW
                    halfBW = halfBW / 2
                Else
                    halfBW = Math.Round(Val(CStr(Ans_TPL)) / CDbl(Form_main.Cbo_bunkatu.Text), LUPREC, MidpointRounding.AwayFromZero)
                    Form_main.Cbo_TPB.Text = halfBW
                    halfBW = halfBW / 2
                End If
            End If
            ' Dire is the companion point's offset distance: half the spacing, but never below 1.
            If halfBW <= 1 Then
                Dire = 1
            Else
                Dire = halfBW
            End If
            ' Bunp becomes the first station's distance, the remainder of BaseSumL after whole
            ' steps, so stepping by halfBW lands on BaseSumL. For example, BaseSumL 20 with step
            ' 6.25 gives BaseCnt 3 and Bunp 1.25, so stations fall at 1.25, 7.5, 13.75, 20 and
            ' onward.
            BaseCnt = Math.Floor(BaseSumL / halfBW)
            Bunp = BaseSumL - (BaseCnt * halfBW)
            TpCurrentXs.Clear()
            TpCurrentYs.Clear()
            LwCurrentXs.Clear()
            LwCurrentYs.Clear()
            TpCurrentIndices.Clear()
            ' Stops one short because the last list entry is the terminal point. Each pass covers
            ' segment i, from entry i to i+1, with SumL1 and SumL2 as its start and end distance
            ' along the outline.
            For i = 0 To TpPointXList.Count - 2
                SumL1 = SumL2
                X1 = TpPointXList(i)
                Y1 = TpPointYList(i)
                X2 = TpPointXList(i + 1)
                Y2 = TpPointYList(i + 1)
                If TpPointTypeList(i) = "ARC" Then
                    bulge = TpPointDistanceList(i)
                    R = coord.Arc_CV_R(bulge, X1, Y1, X2, Y2)
                    D = coord.Arc_dist(R, X1, Y1, X2, Y2, bulge)
                    ' An arc whose length is NaN is skipped without advancing SumL2, so later
                    ' stations are measured as if that segment had no length.
                    If Double.IsNaN(D) Then Continue For
                    ' A bulge magnitude up to 1 means an arc up to a half circle. Beyond that, the
                    ' pt_a sign flips and ii negates the distance passed to arc_p2. The last
                    ' branch is reached only for a NaN bulge, where both comparisons are false.
                    If Math.Abs(bulge) <= 1 Then
                        If (bulge < 0) Then
                            pt_a = 1
                        Else
                            pt_a = -1
                        End If
                        ii = 1
                    ElseIf Math.Abs(bulge) > 1 Then
                        If (bulge < 0) Then
                            pt_a = -1
                        Else
                            pt_a = 1
                        End If
                        ii = -1
                    Else
                        pt_a = 1
                        ii = 1
                    End If
                    SumL2 = SumL1 + D
                    ' Places every station whose distance Bunp lies within this segment, at Bunp -
                    ' SumL1 into it. A station exactly at SumL2 is placed here and Bunp then moves
                    ' past it, so it is not repeated on the next segment.
                    Do Until SumL2 < Bunp
                        TpCurrentX = coord.arc_p2(X1, Y1, X2, Y2, R, pt_a, ((Bunp - SumL1) * ii), bulge, 1)
                        TpCurrentY = coord.arc_p2(X1, Y1, X2, Y2, R, pt_a, ((Bunp - SumL1) * ii), bulge, 2)
                        TpCurrentAngle = coord.arc_p2(X1, Y1, X2, Y2, R, pt_a, ((Bunp - SumL1) * ii), bulge, 3)
                        ' The companion point lies Dire away from the station along the angle
                        ' returned as the third result. With Chk_Dire checked, it is instead
                        ' shifted by the fixed Dire_dx and Dire_dy.
                        LwCurrentX = Math.Cos(TpCurrentAngle) * Dire + TpCurrentX
                        LwCurrentY = Math.Sin(TpCurrentAngle) * Dire + TpCurrentY
                        If Form_main.Chk_Dire.Checked = True Then
                            LwCurrentX = TpCurrentX + Dire_dx
                            LwCurrentY = TpCurrentY + Dire_dy
                        End If
                        Bunp = Bunp + halfBW
                        TpCurrentXs.Add(TpCurrentX)
                        TpCurrentYs.Add(TpCurrentY)
                        LwCurrentXs.Add(LwCurrentX)
                        LwCurrentYs.Add(LwCurrentY)
                        ' Records the segment each station falls on, in step with the four
                        ' coordinate lists.
                        TpCurrentIndices.Add(i)
                    Loop
                Else
                    ' Straight segments use the same station loop, passing the distance into the
                    ' segment straight to line_p.
                    D = coord.line_dist(X1, Y1, X2, Y2)
                    SumL2 = SumL1 + D
                    Do Until SumL2 < Bunp
                        TpCurrentX = coord.line_p(X1, Y1, X2, Y2, Bunp - SumL1, 1)
                        TpCurrentY = coord.line_p(X1, Y1, X2, Y2, Bunp - SumL1, 2)
                        TpCurrentAngle = coord.line_p(X1, Y1, X2, Y2, Bunp - SumL1, 3)
                        LwCurrentX = Math.Cos(TpCurrentAngle) * Dire + TpCurrentX
                        LwCurrentY = Math.Sin(TpCurrentAngle) * Dire + TpCurrentY
                        If Form_main.Chk_Dire.Checked = True Then
                            LwCurrentX = TpCurrentX + Dire_dx
                            LwCurrentY = TpCurrentY + Dire_dy
                        End If
                        Bunp = Bunp + halfBW
                        TpCurrentXs.Add(TpCurrentX)
                        TpCurrentYs.Add(TpCurrentY)
                        LwCurrentXs.Add(LwCurrentX)
                        LwCurrentYs.Add(LwCurrentY)
                        TpCurrentIndices.Add(i)
                    Loop
                End If
            Next
        Catch ex As Exception
            Beep()
            ' Err6 takes the nonzero MsgBox result as the failure flag, and stations gathered
            ' before the error stay in the lists.
            Err6 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「6」", vbQuestion, "エラーが発生しました")
            Exit Sub
        End Try
    End Sub
End Module
