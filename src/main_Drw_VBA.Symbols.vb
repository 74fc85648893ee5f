' Turns lists of picked line segments into drawing output. Segments come as parallel start and
' bottom-edge coordinate lists (StartPointX/Y, BottomEdgeX/Y). make_ENTITIES writes each segment
' as DXF LINE group-code/value pairs in Lst_ENTITIE. It numbers them from the highest handle that
' get_HANDEL collected from Lst_HEADER and Lst_OBJECT, so get_HANDEL must run first.
' ENTITIES_kigou_VBA reads option buttons on Form_main and calls one or more drawing routines.
' Those routines trim each segment by end offsets from the form and draw lines, tapered polylines
' or scaled block references through Acad_Vba_Tool. make_ransu builds a short random hex string in
' pChar, and errors are reported through Err8 and Err9.
Partial Module main_Drw_VBA


    ''' <summary>
    ''' Fills the module-level pChar with random characters drawn from the sixteen hex digits 0-9
    ''' and A-F.
    ''' </summary>
    Public Sub make_ransu()
        Dim hanni(0 To 35) As String
        Dim saisyo, i As Integer
        Dim kazu As Integer

        saisyo = 1
        ' Because max is set equal to saisyo, the random term below is multiplied by zero.
        max = 1
        pChar = ""

        '乱数の初期設定
        Randomize()

        ' With saisyo = 1 and max = 1 this gives 1 + Rnd()*0 + 1 = 2, so pChar always ends up two
        ' characters long.
        kazu = saisyo + Rnd() * (max - saisyo) + saisyo
        For i = 0 To 9
            hanni(i) = i
        Next i
        ' Chr(65) to Chr(70) are "A" to "F", so slots 10 to 15 complete the hex digit table.
        For i = 1 To 6
            hanni(i + 9) = Chr(i + 64)
        Next i
        For i = 1 To kazu
            ' Int(Rnd() * 16) yields 0 to 15, which covers every filled slot of hanni; slots 16 to
            ' 35 are never picked.
            pChar = pChar & hanni(Int(Rnd() * 16))
        Next i

    End Sub

    ''' <summary>
    ''' Collects the value of every group code 5 in the header and object lists into Lst_HANDEL.
    ''' Each value is passed through coord.ABC_10 with 16 and stored as a Double. The list is sorted
    ''' so that make_ENTITIES can continue numbering after the largest one.
    ''' </summary>
    Public Sub get_HANDEL()

        Dim buf As String
        Dim val As Double

        Dim i As Integer

        Err8 = 0

        On Error GoTo L0

        ' Cleared first so a second call does not mix old handles with the new ones.
        Lst_HANDEL.Clear()

        i = 0
        Do Until i > Lst_HEADER.Count - 1

            ' The lists alternate code, value, code, value, so only even positions are read as
            ' group codes; a "5" at an odd position is a value and is ignored.
            If i Mod 2 <> 1 Then
                If Trim(Lst_HEADER(i)) = "5" Then

                    ' If the last element sits at an even position and reads "5", Lst_HEADER(i +
                    ' 1) is out of range and control jumps to L0.
                    buf = Trim(Lst_HEADER(i + 1))
                    val = coord.ABC_10(buf, 16)
                    Lst_HANDEL.Add(val)

                End If
            End If

            i = i + 1
        Loop

        ' Same scan over the object list, appending into the same Lst_HANDEL.
        i = 0
        Do Until i > Lst_OBJECT.Count - 1

            If i Mod 2 <> 1 Then
                If Trim(Lst_OBJECT(i)) = "5" Then

                    buf = Trim(Lst_OBJECT(i + 1))
                    val = coord.ABC_10(buf, 16)
                    Lst_HANDEL.Add(val)

                End If
            End If

            i = i + 1
        Loop

        ' Ascending order puts the largest handle last, which is the element make_ENTITIES reads.
        Lst_HANDEL.Sort()


        Exit Sub

L0:
        Beep()
        ' The Question style shows only an OK button. MsgBox then returns OK (1),
        ' so Err8 is nonzero exactly when the read stopped on an error.
        Err8 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" + vbCr + "ご迷惑をおかけして申し訳ございません。エラー「8」", MsgBoxStyle.Question, "エラーが発生しました")

    End Sub

    ''' <summary>
    ''' Emits one DXF LINE per segment into Lst_ENTITIE as alternating group codes and values, then
    ''' closes with ENDSEC. Each line gets a fresh hex handle above every handle found by
    ''' get_HANDEL.
    ''' </summary>
    Public Sub make_ENTITIES()

        Dim i As Integer

        Dim Lin1_Xxi As Double, Lin1_Yyi As Double
        Dim Lin1_Xin As Double, Lin1_Yin As Double
        Dim Lin1_Xou As Double, Lin1_You As Double
        Dim Lin1_Zou As Double
        Dim Lin2_Xou As Double, Lin2_You As Double
        Dim Lin2_Zou As Double

        Dim wordLAY As String

        Dim handel As Single

        '基準長　smbは書式オプションの高さ指定が１以外のとき乗算する
        Dim siri_kizyun_nag As Double
        Dim kata_kizyun_nag As Double

        ' Both end offsets are fixed at zero here, so the test below keeps only segments of
        ' positive length, and those lines use the raw start and bottom points.
        Lin1_Zou = 0
        Lin2_Zou = 0
        kata_kizyun_nag = 0
        siri_kizyun_nag = 0

        Err9 = 0

        On Error GoTo L0

        Lst_ENTITIE.Clear()

        ' Reads the largest handle; if get_HANDEL found none, index -1 raises an error and the
        ' routine stops at L0 with nothing written.
        handel = Lst_HANDEL(Lst_HANDEL.Count - 1)
        ' Incremented here and again before each line, so the first line gets max + 2; for a
        ' largest handle of 47 that is 49, written by Hex as "31".
        handel = handel + 1


        For i = 0 To StartPointX.Count - 1

            Lin1_Xxi = StartPointX(i)
            Lin1_Yyi = StartPointY(i)
            Lin1_Xin = BottomEdgeX(i)
            Lin1_Yin = BottomEdgeY(i)

            If coord.line_dist(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin) > (kata_kizyun_nag + siri_kizyun_nag) Then

                If kata_kizyun_nag > 0 Or siri_kizyun_nag > 0 Then

                    Lin1_Xou = coord.line_p(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin, kata_kizyun_nag, 1)
                    Lin1_You = coord.line_p(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin, kata_kizyun_nag, 2)

                    Lin2_Xou = coord.line_p(Lin1_Xin, Lin1_Yin, Lin1_Xxi, Lin1_Yyi, siri_kizyun_nag, 1)
                    Lin2_Xou = coord.line_p(Lin1_Xin, Lin1_Yin, Lin1_Xxi, Lin1_Yyi, siri_kizyun_nag, 2)

                    handel = handel + 1
                    wordLAY = Hex(handel)


                Else

                    handel = handel + 1
                    wordLAY = Hex(handel)

                    Lin1_Xou = Lin1_Xxi
                    Lin1_You = Lin1_Yyi

                    Lin2_Xou = Lin1_Xin
                    Lin2_You = Lin1_Yin

                End If

                ' Codes 8, 6, 62 and 370 carry layer, linetype, colour and lineweight from the
                ' module settings; 10/20/30 and 11/21/31 are the start and end coordinates, with Z
                ' always 0.
                With Lst_ENTITIE
                    .Add("0")
                    .Add("LINE")
                    .Add("5")
                    .Add(wordLAY)
                    .Add("100")
                    .Add("AcDbEntity")
                    .Add("8")
                    .Add(CLAYER)
                    .Add("6")
                    .Add(CELTYPE)
                    .Add("62")
                    .Add(CECOLOR)
                    .Add("370")
                    .Add(CELWEIGHT)
                    .Add("100")
                    .Add("AcDbLine")
                    .Add("10")
                    .Add(Lin1_Xou)
                    .Add("20")
                    .Add(Lin1_You)
                    .Add("30")
                    .Add(Lin1_Zou)
                    .Add("11")
                    .Add(Lin2_Xou)
                    .Add("21")
                    .Add(Lin2_You)
                    .Add("31")
                    .Add(Lin2_Zou)

                End With

            End If

        Next i

        With Lst_ENTITIE


            ' The 0/ENDSEC pair is appended after the last LINE, even when no segment qualified.
            .Add("0")
            .Add("ENDSEC")

        End With


        Exit Sub

L0:
        Beep()
        Err9 = MsgBox("予期せぬエラーが発生しました、データ作成を中断します。" + vbCr + "ご迷惑をおかけして申し訳ございません。エラー「9」", MsgBoxStyle.Question, "エラーが発生しました")

    End Sub

    ''' <summary>
    ''' Each option is tested on its own, so if several were checked their routines would run one
    ''' after another in this order; if none is checked nothing is drawn.
    ''' </summary>
    Public Sub ENTITIES_kigou_VBA()

        If Form_main.Opt_gen1.Checked = True Or Form_main.Opt_gen2.Checked = True Or Form_main.Opt_gen3.Checked = True Then
            '標準
            obj_ENTITIES_gen1_VBA()

        End If
        If Form_main.Opt_keba1.Checked = True Then
            '擁壁
            obj_ENTITIES_keba1_VBA()
        End If
        If Form_main.Opt_keba2.Checked = True Then
            '擁壁
            obj_ENTITIES_keba2_VBA()
        End If
        If Form_main.Opt_keikaku.Checked = True Then
            '吹き付け　片切
            obj_ENTITIES_1_VBA()
        End If
        If Form_main.Opt_Houdo1.Checked = True Then
            '歩道
            obj_ENTITIES_houdo1_VBA()
        End If

    End Sub
    ''' <summary>
    ''' Draws alternating full-length and short lines along each segment. Even-indexed segments run
    ''' from the start offset to the bottom offset. Odd-indexed ones run from the start offset only
    ''' as far as TPHaba, which gives a long/short pattern.
    ''' </summary>
    Sub obj_ENTITIES_1_VBA()


        '吹き付け　片切で使用

        Dim i As Integer
        Dim j As Integer

        Dim Lin1_Xxi, Lin1_Yyi As Double
        Dim Lin1_Xzz, Lin1_Yzz As Double
        Dim Lin1_Xin, Lin1_Yin As Double
        Dim Lin1_Xou, Lin1_You As Double

        Dim TPHaba_Bs As Double

        Dim zLayNa As String = ""
        Dim zColor As Integer = 0
        Dim zLType As String = "ByLayer"
        Dim zLwei As String = ""
        Dim zScale As Double = 1

        Dim siri_kizyun_nag As Double
        Dim kata_kizyun_nag As Double

        Dim TPHaba As Double
        Dim TPmax As Double
        Dim TPHyushi As Double

        If Form_main.Chk_kataW.CheckState = CheckState.Checked Then

            ' Val returns 0 for text that does not begin with a number, so an empty or non-numeric
            ' box acts like an unchecked one.
            kata_kizyun_nag = Val(Form_main.Cbo_kataW.Text)

        Else

            kata_kizyun_nag = 0

        End If

        If Form_main.Chk_siriW.CheckState = CheckState.Checked Then

            siri_kizyun_nag = Val(Form_main.Cbo_siriW.Text)

        Else

            siri_kizyun_nag = 0

        End If

        ' In Opt_haba mode this fixed length sets how far the short lines reach beyond the start
        ' offset.
        TPmax = Val(Form_main.Cbo_TPH.Text)
        TPHyushi = Val(Form_main.Cbo_HWritu.Text)

        ' Keeps the ratio within 0.01 to 1: an entry of 1.5 becomes 1, 0 or a negative becomes
        ' 0.01, and 0.5 stays 0.5.
        If TPHyushi > 1 Then

            TPHyushi = 1

        ElseIf TPHyushi <= 0.01 Then

            TPHyushi = 0.01

        Else

            TPHyushi = TPHyushi

        End If

        Err9 = 0

        Try

            Lst_ENTITIE.Clear()

            For i = 0 To StartPointX.Count - 1

                ' j is 0 for even i and 1 for odd i, which selects the long or the short line
                ' below.
                j = i Mod 2


                ' With SwapEndsCheck checked, start and bottom points swap, so trims and lengths are
                ' measured from the bottom edge.
                If Form_main.SwapEndsCheck.CheckState = CheckState.Unchecked Then

                    Lin1_Xxi = StartPointX(i)
                    Lin1_Yyi = StartPointY(i)
                    Lin1_Xin = BottomEdgeX(i)
                    Lin1_Yin = BottomEdgeY(i)

                Else

                    Lin1_Xin = StartPointX(i)
                    Lin1_Yin = StartPointY(i)
                    Lin1_Xxi = BottomEdgeX(i)
                    Lin1_Yyi = BottomEdgeY(i)

                End If

                TPHaba_Bs = coord.line_dist(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin)

                ' Example for the ratio modes: length 10, kata 1, siri 1 and ratio 0.5 give (10 -
                ' 2) * 0.5 + 1 = 5. If neither mode group is checked, TPHaba keeps its value from
                ' the previous segment, or 0 on the first.
                If Form_main.Opt_haba.Checked = True Then

                    TPHaba = TPmax + kata_kizyun_nag

                ElseIf Form_main.Opt_habakotei.Checked = True Or Form_main.Opt_hiritu.Checked = True Then

                    TPHaba = ((TPHaba_Bs - (kata_kizyun_nag + siri_kizyun_nag)) * TPHyushi) + kata_kizyun_nag

                End If

                ' Segments no longer than both offsets together are skipped; for example kata 1,
                ' siri 2 and length 3 draw nothing.
                If TPHaba_Bs > (kata_kizyun_nag + siri_kizyun_nag) Then

                    '線種　数量集計用

                    If kata_kizyun_nag > 0 Or siri_kizyun_nag > 0 Then

                        If j <> 1 Then

                            Lin1_Xou = coord.line_p(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin, kata_kizyun_nag, 1)
                            Lin1_You = coord.line_p(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin, kata_kizyun_nag, 2)

                            Lin1_Xzz = coord.line_p(Lin1_Xin, Lin1_Yin, Lin1_Xxi, Lin1_Yyi, siri_kizyun_nag, 1)
                            Lin1_Yzz = coord.line_p(Lin1_Xin, Lin1_Yin, Lin1_Xxi, Lin1_Yyi, siri_kizyun_nag, 2)

                        Else

                            Lin1_Xou = coord.line_p(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin, kata_kizyun_nag, 1)
                            Lin1_You = coord.line_p(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin, kata_kizyun_nag, 2)

                            Lin1_Xzz = coord.line_p(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin, TPHaba, 1)
                            Lin1_Yzz = coord.line_p(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin, TPHaba, 2)

                            ' When coord.ClasErr1 holds this text after the Y call, the short line
                            ' is extended to the bottom point instead.
                            If coord.ClasErr1 = "計測エラーが発生" Then
                                Lin1_Xzz = Lin1_Xin
                                Lin1_Yzz = Lin1_Yin
                            End If

                        End If

                    Else

                        ' With no offsets, the long line is the whole segment and the short line
                        ' starts at the start point itself.
                        If j <> 1 Then

                            Lin1_Xou = Lin1_Xxi
                            Lin1_You = Lin1_Yyi

                            Lin1_Xzz = Lin1_Xin
                            Lin1_Yzz = Lin1_Yin

                        Else

                            Lin1_Xou = Lin1_Xxi
                            Lin1_You = Lin1_Yyi

                            Lin1_Xzz = coord.line_p(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin, TPHaba, 1)
                            Lin1_Yzz = coord.line_p(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin, TPHaba, 2)

                            If coord.ClasErr1 = "計測エラーが発生" Then
                                Lin1_Xzz = Lin1_Xin
                                Lin1_Yzz = Lin1_Yin
                            End If

                        End If

                    End If

                    ' Passes an empty layer name, colour 0, "ByLayer" linetype and scale 1 with
                    ' each line.
                    Acad_Vba_Tool.AcadLine(Lin1_Xou, Lin1_You, Lin1_Xzz, Lin1_Yzz, zLayNa, zColor, zLType, zLwei, zScale, 0)

                End If

            Next i

        Catch ex As Exception

            Beep()
            Err9 = MsgBox("予期せぬエラーが発生しました、データ作成を中断します。" + vbCr + "ご迷惑をおかけして申し訳ございません。エラー「9」", MsgBoxStyle.Question, "エラーが発生しました")

        End Try

    End Sub


    ''' <summary>
    ''' For each selected segment, inserts the block prepared by Mak_BLOCK_VBA at the start offset,
    ''' rotated along the segment and scaled by the computed lengths. Where the block stops short of
    ''' the bottom offset, a plain line covers the rest.
    ''' </summary>
    Public Sub obj_ENTITIES_gen1_VBA()


        '一般標準図２はLinetype.lspを実行しておくこと

        Dim i As Integer
        Dim j As Integer

        Dim Lin1_Xxi, Lin1_Yyi As Double
        Dim Lin1_Xin, Lin1_Yin As Double
        Dim Lin1_Xou, Lin1_You As Double
        Dim Lin1_Zou As Double
        Dim Lin2_Xou, Lin2_You As Double
        Dim Lin3_Xou, Lin3_You As Double

        Dim ZZP(0 To 2) As Double

        Dim TPHaba_Bs, justR, justR_txt As Double
        Dim Hosei_U As Double

        Dim TPHaba As Double
        Dim TPmax As Double
        Dim TPHmax As Double
        Dim TPBritu As Double
        Dim TPHyushi As Double

        Dim kizyun_nag As Double
        Dim kizyun_nag_velnenix As Double
        Dim siri_kizyun_nag As Double
        Dim kata_kizyun_nag As Double

        Dim tateLine_Nag, tateLine_wid, tateLine_hei As Single

        Dim zLayNa As String = ""
        Dim zColor As Integer = 0
        Dim zLType As String = "ByLayer"
        Dim zLwei As String = ""
        Dim zScale As Double = 1

        Lin1_Zou = 0

        If Form_main.Chk_kataW.CheckState = CheckState.Checked Then

            kata_kizyun_nag = Val(Form_main.Cbo_kataW.Text)

        Else

            kata_kizyun_nag = 0

        End If

        If Form_main.Chk_siriW.CheckState = CheckState.Checked Then

            siri_kizyun_nag = Val(Form_main.Cbo_siriW.Text)

        Else

            siri_kizyun_nag = 0

        End If

        ' TPmax feeds the block's Y scale; TPHmax sets the short length in Opt_haba mode; TPBritu
        ' is used only in Opt_hiritu mode.
        TPmax = Val(Form_main.Cbo_TPB.Text)
        TPHmax = Val(Form_main.Cbo_TPH.Text)
        TPBritu = Val(Form_main.Cbo_BWritu.Text)
        TPHyushi = Val(Form_main.Cbo_HWritu.Text)

        If TPHyushi > 1 Then

            TPHyushi = 1

        ElseIf TPHyushi <= 0.01 Then

            TPHyushi = 0.01

        Else

            TPHyushi = TPHyushi

        End If

        ' These three lengths become the X-scale divisor for the gen1, gen2 and gen3 options
        ' respectively.
        If Form_main.Chk_tateline.CheckState = CheckState.Unchecked Then

            tateLine_Nag = 0.5
            tateLine_wid = 0.5
            tateLine_hei = 0.3
        Else

            tateLine_Nag = 0.4
            tateLine_wid = 0.4
            tateLine_hei = 0.2
        End If

        Err9 = 0

        Try

            ' Called before any insertion so that BLOKNAME refers to a prepared block.
            Mak_BLOCK_VBA()

            Lst_ENTITIE.Clear()

            ' The divisors are set only when one of these three options is checked;
            ' ENTITIES_kigou_VBA calls this routine only in that case.
            If Form_main.Opt_gen1.Checked = True Then '標準図１

                kizyun_nag = 1
                kizyun_nag_velnenix = tateLine_Nag

            ElseIf Form_main.Opt_gen2.Checked = True Then '標準図２

                kizyun_nag = 1
                kizyun_nag_velnenix = tateLine_wid

            ElseIf Form_main.Opt_gen3.Checked = True Then '標準図３

                kizyun_nag = 1
                kizyun_nag_velnenix = tateLine_hei

            End If

            ' Chk_tanbu picks which half of the segments is drawn: checked keeps even indices,
            ' unchecked keeps odd ones, so with four segments and it unchecked only i = 1 and 3
            ' are used.
            If Form_main.Chk_tanbu.CheckState = CheckState.Checked Then

                j = 1

            Else
                j = 0
            End If

            For i = 0 To StartPointX.Count - 1

                If i Mod 2 <> j Then

                    If Form_main.SwapEndsCheck.CheckState = CheckState.Unchecked Then

                        Lin1_Xxi = StartPointX(i)
                        Lin1_Yyi = StartPointY(i)
                        Lin1_Xin = BottomEdgeX(i)
                        Lin1_Yin = BottomEdgeY(i)

                        TPHaba_Bs = coord.line_dist(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin)
                        ' The angle is taken from the end chosen as start, so swapping ends turns
                        ' the block by the reverse direction.
                        justR = coord.line_Angl(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin)

                    Else

                        Lin1_Xin = StartPointX(i)
                        Lin1_Yin = StartPointY(i)
                        Lin1_Xxi = BottomEdgeX(i)
                        Lin1_Yyi = BottomEdgeY(i)

                        TPHaba_Bs = coord.line_dist(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin)
                        justR = coord.line_Angl(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin)

                    End If

                    If Form_main.Opt_haba.Checked = True Then

                        TPmax = TPmax
                        TPHaba = TPHmax + kata_kizyun_nag

                    ElseIf Form_main.Opt_habakotei.Checked = True Then

                        TPmax = TPmax
                        TPHaba = ((TPHaba_Bs - (kata_kizyun_nag + siri_kizyun_nag)) * TPHyushi) + kata_kizyun_nag

                    ElseIf Form_main.Opt_hiritu.Checked = True Then

                        ' In ratio mode the block's Y scale follows each segment: usable length 8
                        ' and TPBritu 0.25 give TPmax = 2. The value is recomputed per segment, so
                        ' it does not carry over.
                        TPmax = ((TPHaba_Bs - (kata_kizyun_nag + siri_kizyun_nag)) * TPBritu)
                        TPHaba = ((TPHaba_Bs - (kata_kizyun_nag + siri_kizyun_nag)) * TPHyushi) + kata_kizyun_nag

                    End If

                    If TPHaba_Bs > (kata_kizyun_nag + siri_kizyun_nag) Then

                        If kata_kizyun_nag > 0 Or siri_kizyun_nag > 0 Then

                            Lin1_Xou = coord.line_p(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin, kata_kizyun_nag, 1)
                            Lin1_You = coord.line_p(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin, kata_kizyun_nag, 2)

                            Lin2_Xou = coord.line_p(Lin1_Xin, Lin1_Yin, Lin1_Xxi, Lin1_Yyi, siri_kizyun_nag, 1)
                            Lin2_You = coord.line_p(Lin1_Xin, Lin1_Yin, Lin1_Xxi, Lin1_Yyi, siri_kizyun_nag, 2)

                            Lin3_Xou = coord.line_p(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin, TPHaba, 1)
                            Lin3_You = coord.line_p(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin, TPHaba, 2)

                            ' X scale is the span from the start offset to TPHaba divided by the
                            ' option's length; for example (5 - 1) / 0.5 = 8 for gen1 with
                            ' Chk_tateline unchecked.
                            justR_txt = (TPHaba - kata_kizyun_nag) / kizyun_nag_velnenix
                            Hosei_U = TPmax / kizyun_nag

                        Else

                            Lin1_Xou = Lin1_Xxi
                            Lin1_You = Lin1_Yyi

                            Lin2_Xou = Lin1_Xin
                            Lin2_You = Lin1_Yin

                            Lin3_Xou = coord.line_p(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin, TPHaba, 1)
                            Lin3_You = coord.line_p(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin, TPHaba, 2)

                            justR_txt = (TPHaba - kata_kizyun_nag) / kizyun_nag_velnenix
                            Hosei_U = TPmax / kizyun_nag

                        End If
                        ZZP(0) = Lin1_Xou
                        ZZP(1) = Lin1_You
                        ZZP(2) = Lin1_Zou

                        ' justR is in degrees and converted to radians for the rotation argument.
                        Acad_Vba_Tool.AcadBlockReference(ZZP, BLOKNAME, zLayNa, justR_txt, Hosei_U, 1, (justR * Math.PI / 180), 0)


                        ' The extra line is drawn only if the segment extends past TPHaba plus the
                        ' bottom offset; for example length 10, TPHaba 5 and siri 1 give a line
                        ' from 5 to 9 along the segment.
                        If TPHaba_Bs > (TPHaba + siri_kizyun_nag) Then

                            Acad_Vba_Tool.AcadLine(Lin3_Xou, Lin3_You, Lin2_Xou, Lin2_You, zLayNa, zColor, zLType, zLwei, zScale, 0)
                        End If

                    End If

                End If

            Next i

        Catch ex As Exception

            Beep()
            Err9 = MsgBox("予期せぬエラーが発生しました、データ作成を中断します。" + vbCr + "ご迷惑をおかけして申し訳ございません。エラー「9」", MsgBoxStyle.Question, "エラーが発生しました")

        End Try

    End Sub


    ''' <summary>
    ''' Draws each selected segment as a two-point lightweight polyline between its trimmed ends.
    ''' The first vertex is given a width that narrows to zero at the second vertex.
    ''' </summary>
    Public Sub obj_ENTITIES_keba1_VBA()

        '擁壁１

        Dim i As Integer
        Dim j As Integer

        Dim Lin1_Xxi, Lin1_Yyi As Double
        Dim Lin1_Xin, Lin1_Yin As Double
        Dim Lin1_Xou, Lin1_You As Double
        Dim Lin2_Xou, Lin2_You As Double

        Dim TPHaba_Bs As Double
        Dim TPBritu As Double
        Dim TPmax As Double
        Dim Quad_Max As Double

        Dim siri_kizyun_nag As Double
        Dim kata_kizyun_nag As Double

        Dim zLayNa As String = ""
        Dim zColor As Integer = 0
        Dim zLType As String = "ByLayer"
        Dim zLwei As String = ""
        Dim zScale As Double = 1

        Dim zptLine(0 To 3) As Double

        If Form_main.Chk_kataW.CheckState = CheckState.Checked Then

            kata_kizyun_nag = Val(Form_main.Cbo_kataW.Text)

        Else

            kata_kizyun_nag = 0

        End If

        If Form_main.Chk_siriW.CheckState = CheckState.Checked Then

            siri_kizyun_nag = Val(Form_main.Cbo_siriW.Text)

        Else

            siri_kizyun_nag = 0

        End If

        ' TPmax is the form value unless Opt_hiritu is checked, in which case it is recomputed per
        ' segment below.
        TPmax = Val(Form_main.Cbo_TPB.Text)
        TPBritu = Val(Form_main.Cbo_BWritu.Text)

        Err9 = 0

        Try

            Lst_ENTITIE.Clear()

            ' Same even/odd selection as obj_ENTITIES_gen1_VBA, driven by Chk_tanbu.
            If Form_main.Chk_tanbu.CheckState = CheckState.Checked Then

                j = 1

            Else
                j = 0
            End If

            For i = 0 To StartPointX.Count - 1

                If i Mod 2 <> j Then

                    If Form_main.SwapEndsCheck.CheckState = CheckState.Unchecked Then

                        Lin1_Xxi = StartPointX(i)
                        Lin1_Yyi = StartPointY(i)
                        Lin1_Xin = BottomEdgeX(i)
                        Lin1_Yin = BottomEdgeY(i)

                    Else

                        Lin1_Xin = StartPointX(i)
                        Lin1_Yin = StartPointY(i)
                        Lin1_Xxi = BottomEdgeX(i)
                        Lin1_Yyi = BottomEdgeY(i)

                    End If

                    TPHaba_Bs = coord.line_dist(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin)

                    If Form_main.Opt_haba.Checked = True Then

                        TPmax = TPmax

                    ElseIf Form_main.Opt_habakotei.Checked = True Then

                        TPmax = TPmax

                    ElseIf Form_main.Opt_hiritu.Checked = True Then

                        ' Ratio mode: usable length 8 and TPBritu 0.5 give TPmax = 4.
                        TPmax = ((TPHaba_Bs - (kata_kizyun_nag + siri_kizyun_nag)) * TPBritu)

                    End If

                    If TPHaba_Bs > (kata_kizyun_nag + siri_kizyun_nag) Then

                        If kata_kizyun_nag > 0 Or siri_kizyun_nag > 0 Then

                            Lin1_Xou = coord.line_p(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin, kata_kizyun_nag, 1)
                            Lin1_You = coord.line_p(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin, kata_kizyun_nag, 2)

                            Lin2_Xou = coord.line_p(Lin1_Xin, Lin1_Yin, Lin1_Xxi, Lin1_Yyi, siri_kizyun_nag, 1)
                            Lin2_You = coord.line_p(Lin1_Xin, Lin1_Yin, Lin1_Xxi, Lin1_Yyi, siri_kizyun_nag, 2)

                            ' The starting width is a tenth of TPmax, so TPmax 4 gives a width of
                            ' 0.4.
                            Quad_Max = TPmax / 10

                        Else

                            Lin1_Xou = Lin1_Xxi
                            Lin1_You = Lin1_Yyi

                            Lin2_Xou = Lin1_Xin
                            Lin2_You = Lin1_Yin

                            Quad_Max = TPmax / 10

                        End If

                        zptLine(0) = Lin1_Xou
                        zptLine(1) = Lin1_You
                        zptLine(2) = Lin2_Xou
                        zptLine(3) = Lin2_You

                        ' SetWidth(0, start, end) sets segment 0 to width Quad_Max at its first
                        ' point, tapering to 0 at its second point.
                        Acad_Vba_Tool.LwPlinePlot(zptLine, zLayNa, zColor, zLType, zLwei, zScale, False, 1).SetWidth(0, Quad_Max, 0)

                    End If

                End If

            Next i

        Catch ex As Exception

            ' An exception stops the loop at the failing segment and Err9 becomes nonzero.
            Beep()
            Err9 = MsgBox("予期せぬエラーが発生しました、データ作成を中断します。" + vbCr + "ご迷惑をおかけして申し訳ございません。エラー「9」", MsgBoxStyle.Question, "エラーが発生しました")

        End Try

    End Sub

    ''' <summary>
    ''' Inserts the block prepared by Mak_BLOCK_VBA at each selected segment's start offset, rotated
    ''' along the segment. X scale is the usable length between the offsets and Y scale is TPmax.
    ''' </summary>
    Public Sub obj_ENTITIES_keba2_VBA()

        '擁壁　500によるもの

        Dim i As Integer
        Dim j As Integer

        Dim Lin1_Xxi, Lin1_Yyi As Double
        Dim Lin1_Xin, Lin1_Yin As Double
        Dim Lin1_Xou, Lin1_You As Double
        Dim Lin2_Xou, Lin2_You As Double

        Dim Lin3_Zou As Double

        Dim ZZP(0 To 2) As Double

        Dim justR As Double
        Dim TPHaba_Bs As Double
        Dim TPBritu As Double
        Dim TPmax As Double

        Dim kizyun_nag As Double
        Dim kizyun_nag_velnenix As Double
        Dim siri_kizyun_nag As Double
        Dim kata_kizyun_nag As Double

        Dim zLayNa As String = ""

        Dim L500SizeW_Max As Double
        Dim L500SizeH_Max As Double
        Dim L500SizeY As Double

        Lin3_Zou = 0

        If Form_main.Chk_kataW.CheckState = CheckState.Checked Then

            kata_kizyun_nag = Val(Form_main.Cbo_kataW.Text)

        Else

            kata_kizyun_nag = 0

        End If

        If Form_main.Chk_siriW.CheckState = CheckState.Checked Then

            siri_kizyun_nag = Val(Form_main.Cbo_siriW.Text)

        Else

            siri_kizyun_nag = 0

        End If

        TPmax = Val(Form_main.Cbo_TPB.Text)
        TPBritu = Val(Form_main.Cbo_BWritu.Text)

        Err9 = 0

        Try

            ' The block is prepared before the loop so that every insertion uses BLOKNAME.
            Mak_BLOCK_VBA()
            Lst_ENTITIE.Clear()

            ' Both divisors are 1 here, so they leave the scales unchanged; ENTITIES_kigou_VBA
            ' calls this routine only when Opt_keba2 is checked.
            If Form_main.Opt_keba2.Checked = True Then 'L500

                kizyun_nag = 1
                kizyun_nag_velnenix = 1

            End If

            If Form_main.Chk_tanbu.CheckState = CheckState.Checked Then

                j = 1

            Else
                j = 0
            End If

            For i = 0 To StartPointX.Count - 1

                If i Mod 2 <> j Then


                    If Form_main.SwapEndsCheck.CheckState = CheckState.Unchecked Then

                        Lin1_Xxi = StartPointX(i)
                        Lin1_Yyi = StartPointY(i)
                        Lin1_Xin = BottomEdgeX(i)
                        Lin1_Yin = BottomEdgeY(i)
                    Else

                        Lin1_Xin = StartPointX(i)
                        Lin1_Yin = StartPointY(i)
                        Lin1_Xxi = BottomEdgeX(i)
                        Lin1_Yyi = BottomEdgeY(i)

                    End If

                    TPHaba_Bs = coord.line_dist(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin)
                    justR = coord.line_Angl(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin)

                    ' In every mode the X scale is the length left after both offsets. Only
                    ' Opt_hiritu changes TPmax, to that length times TPBritu.
                    If Form_main.Opt_haba.Checked = True Then

                        TPmax = TPmax
                        L500SizeW_Max = TPHaba_Bs - (kata_kizyun_nag + siri_kizyun_nag)

                    ElseIf Form_main.Opt_habakotei.Checked = True Then

                        TPmax = TPmax
                        L500SizeW_Max = TPHaba_Bs - (kata_kizyun_nag + siri_kizyun_nag)

                    ElseIf Form_main.Opt_hiritu.Checked = True Then

                        TPmax = ((TPHaba_Bs - (kata_kizyun_nag + siri_kizyun_nag)) * TPBritu)
                        L500SizeW_Max = TPHaba_Bs - (kata_kizyun_nag + siri_kizyun_nag)

                    End If

                    ' Segments not longer than both offsets together get no block.
                    If TPHaba_Bs > (kata_kizyun_nag + siri_kizyun_nag) Then

                        If kata_kizyun_nag > 0 Or siri_kizyun_nag > 0 Then

                            Lin1_Xou = coord.line_p(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin, kata_kizyun_nag, 1)
                            Lin1_You = coord.line_p(Lin1_Xxi, Lin1_Yyi, Lin1_Xin, Lin1_Yin, kata_kizyun_nag, 2)

                            Lin2_Xou = coord.line_p(Lin1_Xin, Lin1_Yin, Lin1_Xxi, Lin1_Yyi, siri_kizyun_nag, 1)
                            Lin2_You = coord.line_p(Lin1_Xin, Lin1_Yin, Lin1_Xxi, Lin1_Yyi, siri_kizyun_nag, 2)


                            ' Example: length 12, kata 1 and siri 1 give an X scale of 10; with
                            ' Opt_hiritu and TPBritu 0.1 the Y scale is 1.
                            L500SizeH_Max = L500SizeW_Max / kizyun_nag_velnenix
                            L500SizeY = TPmax / kizyun_nag

                        Else

                            Lin1_Xou = Lin1_Xxi
                            Lin1_You = Lin1_Yyi


                            ' This branch runs when neither offset is positive, so the insertion
                            ' point is the untrimmed start.
                            L500SizeH_Max = (L500SizeW_Max - kata_kizyun_nag) / kizyun_nag_velnenix
                            L500SizeY = TPmax / kizyun_nag

                        End If

                        ZZP(0) = Lin1_Xou
                        ZZP(1) = Lin1_You
                        ZZP(2) = Lin3_Zou

                        ' The block goes at the start offset with Z 0, and the rotation is
                        ' converted from degrees to radians.
                        Acad_Vba_Tool.AcadBlockReference(ZZP, BLOKNAME, zLayNa, L500SizeH_Max, L500SizeY, 1, (justR * Math.PI / 180), 0)

                    End If

                End If

            Next i

        Catch ex As Exception

            Beep()
            Err9 = MsgBox("予期せぬエラーが発生しました、データ作成を中断します。" + vbCr + "ご迷惑をおかけして申し訳ございません。エラー「9」", MsgBoxStyle.Question, "エラーが発生しました")

        End Try

    End Sub


End Module
