' Keeps the main form's part panel consistent: picture boxes and radio buttons pick one part
' (gen1–3, keba1–2, keikaku, Houdo). A mode (Opt_haba, Opt_habakotei, Opt_hiritu) and a
' pit/division choice (Opt_pit, Opt_bunkatu) then decide which value inputs are enabled. Each
' selection runs one Got routine for the chosen part and Lost routines for the rest. Got routines
' check their radio button, whose CheckedChanged handler repeats the same sequence, so one click
' usually runs it twice, nested. Pic_Houdo_Lost runs last in most sequences and replays the active
' mode handler, so it decides the final TPB/TPH/ratio state. Command buttons fill combos from
' Acad_ctl.Get_DIST_VBA, and key handlers filter typed input and warn about ratio ranges.
Imports VB = Microsoft.VisualBasic

Partial Friend Class Form_main
    Inherits System.Windows.Forms.Form

    '' ---[main画面　パーツ機能] ----------------------------------------------
#Region "[main画面　パーツ機能]"
    ''' <summary>
    ''' Highlights the keba1 part by switching to the W image and a dark red caption (OLE &amp;H80
    ''' is BGR, so red = 0x80). It then sets TPB/TPH availability from the active mode.
    ''' </summary>
    Private Sub Pic_keba1_Got()
        '頭上げ1

        PB_Keba1.Image = My.Resources.Keba1W
        ' If Opt_keba1 was unchecked, this raises Opt_keba1_CheckedChanged, which runs the whole
        ' Got/Lost sequence, including this routine, before the lines below execute. The inner
        ' call finds Checked already True, so the nesting stops after one level.
        Opt_keba1.Checked = True
        Opt_keba1.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80)

        'アクティブならば値指定コマンドボタン使用可
        If Opt_haba.Checked = True Then
            Lbl_TPB.Enabled = True
            Cbo_TPB.Enabled = True
            Cmd_TPB.Enabled = True
            Lbl_TPH.Enabled = True
            Cbo_TPH.Enabled = True
            Cmd_TPH.Enabled = True
        ElseIf Opt_habakotei.Checked = True Then
            Lbl_TPB.Enabled = True
            Cbo_TPB.Enabled = True
            Cmd_TPB.Enabled = True
            Lbl_TPH.Enabled = False
            Cbo_TPH.Enabled = False
            Cmd_TPH.Enabled = False
        ElseIf Opt_hiritu.Checked = True Then
            Lbl_TPB.Enabled = False
            Cbo_TPB.Enabled = False
            Cmd_TPB.Enabled = False
            Lbl_TPH.Enabled = False
            Cbo_TPH.Enabled = False
            Cmd_TPH.Enabled = False
        End If
        Chk_tateline.Enabled = False

    End Sub
    ''' <summary>
    ''' Only restores the normal image and caption color. It leaves Checked and every enable state
    ''' alone, so later routines in the sequence decide those.
    ''' </summary>
    Private Sub Pic_keba1_Lost()
        '頭上げ1

        PB_Keba1.Image = My.Resources.Keba1
        ' The high bit of &H80000012 makes ColorTranslator.FromOle read it as system color index
        ' &H12 (button text), not as an RGB value.
        Opt_keba1.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)

    End Sub
    ''' <summary>
    ''' Mirrors Pic_keba1_Got for keba2 with the same mode table. A change to one table should be
    ''' repeated in the other.
    ''' </summary>
    Private Sub Pic_keba2_Got()
        '頭上げ2

        PB_Keba2.Image = My.Resources.Keba2W
        Opt_keba2.Checked = True
        Opt_keba2.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80)

        'アクティブならば値指定コマンドボタン使用可
        If Opt_haba.Checked = True Then
            Lbl_TPB.Enabled = True
            Cbo_TPB.Enabled = True
            Cmd_TPB.Enabled = True
            Lbl_TPH.Enabled = True
            Cbo_TPH.Enabled = True
            Cmd_TPH.Enabled = True
        ElseIf Opt_habakotei.Checked = True Then
            Lbl_TPB.Enabled = True
            Cbo_TPB.Enabled = True
            Cmd_TPB.Enabled = True
            Lbl_TPH.Enabled = False
            Cbo_TPH.Enabled = False
            Cmd_TPH.Enabled = False
        ElseIf Opt_hiritu.Checked = True Then
            Lbl_TPB.Enabled = False
            Cbo_TPB.Enabled = False
            Cmd_TPB.Enabled = False
            Lbl_TPH.Enabled = False
            Cbo_TPH.Enabled = False
            Cmd_TPH.Enabled = False
        End If
        Chk_tateline.Enabled = False

    End Sub
    Private Sub Pic_keba2_Lost()
        '頭上げ2

        PB_Keba2.Image = My.Resources.Keba2
        Opt_keba2.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)

    End Sub
    ''' <summary>
    ''' In pit mode, the pit inputs are disabled while keikaku is active. In division mode,
    ''' Cbo_bunkatu is enabled and TPB is turned off unless hiritu is active. If neither Opt_pit nor
    ''' Opt_bunkatu is checked, only the image, caption and Chk_tateline change.
    ''' </summary>
    Private Sub Pic_keikaku_Got()
        '計画モード

        PB_Keikaku.Image = My.Resources.KeikakuW
        Opt_keikaku.Checked = True
        Opt_keikaku.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80)

        'アクティブならば値指定コマンドボタン使用可
        If Opt_pit.Checked = True Then
            Cbo_pit.Enabled = False
            Cmd_pit.Enabled = False
        ElseIf Opt_bunkatu.Checked = True Then
            Cbo_bunkatu.Enabled = True

            ' Example: bunkatu with haba checked disables the TPB trio, while bunkatu with hiritu
            ' leaves it as it was.
            If Opt_hiritu.Checked = False Then
                Lbl_TPB.Enabled = False
                Cbo_TPB.Enabled = False
                Cmd_TPB.Enabled = False
            End If

        End If
        Chk_tateline.Enabled = False
    End Sub
    ''' <summary>
    ''' Undoes the keikaku restriction by re-enabling the pit pair or the division combo, whichever
    ''' of Opt_pit/Opt_bunkatu is checked. It is called on every selection other than keikaku.
    ''' </summary>
    Private Sub Pic_keikaku_Lost()
        '計画位置

        PB_Keikaku.Image = My.Resources.Keikaku
        Opt_keikaku.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)

        If Opt_pit.Checked = True Then
            Cbo_pit.Enabled = True
            Cmd_pit.Enabled = True
        ElseIf Opt_bunkatu.Checked = True Then
            Cbo_bunkatu.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Applies a fixed layout that ignores the mode: TPH usable, TPB off, and both ratio combos and
    ''' Chk_tateline off.
    ''' </summary>
    Private Sub Pic_Houdo_Got()
        '歩道型式

        PB_Hodo.Image = My.Resources.HodoW

        'アクティブならば値指定コマンドボタン使用可
        Cbo_TPB.Enabled = False
        Cmd_TPB.Enabled = False
        Lbl_TPB.Enabled = False
        Cbo_TPH.Enabled = True
        Cmd_TPH.Enabled = True
        Lbl_TPH.Enabled = True

        'B勾配を使用不可能に設定
        Cbo_BWritu.Enabled = False
        Lbl_BWritu.Enabled = False
        'H勾配を使用不可能に設定
        Cbo_HWritu.Enabled = False
        Lbl_HWritu.Enabled = False
        'タテライン表示チェックボックスを使用不可能に設定
        Chk_tateline.Enabled = False

        ' Checking Opt_houdo1 raises Opt_Houdo1_CheckedChanged, which calls PB_Hodo_Click. That
        ' reruns all Lost routines and this Got once more before returning here.
        Opt_Houdo1.Checked = True
        Opt_Houdo1.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80)

    End Sub
    ''' <summary>
    ''' Runs at the end of every non-Houdo sequence. Pic_Houdo_Got forced TPB and the ratios off, so
    ''' this routine replays the checked mode handler to rebuild those states.
    ''' </summary>
    Private Sub Pic_Houdo_Lost()
        '歩道型式

        PB_Hodo.Image = My.Resources.Hodo

        ' Only the combo is re-enabled here. Cmd_TPH and Lbl_TPH depend on the replayed handler,
        ' so with no mode checked the combo ends up enabled on its own.
        Cbo_TPH.Enabled = True

        Opt_Houdo1.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)

        'その他アクティブだったマニュアルを再選択
        If Opt_haba.Checked = True Then
            Opt_haba_CheckedChanged(Opt_haba, New System.EventArgs())
        ElseIf Opt_habakotei.Checked = True Then
            Opt_habakotei_CheckedChanged(Opt_habakotei, New System.EventArgs())
        ElseIf Opt_hiritu.Checked = True Then
            Opt_hiritu_CheckedChanged(Opt_hiritu, New System.EventArgs())
        End If

    End Sub

    ''' <summary>
    ''' Exactly one Got runs, followed by Lost for every other part. Order matters because later
    ''' calls overwrite enable states: Pic_keikaku_Lost settles the pit/division controls, and
    ''' Pic_Houdo_Lost, placed last, lets the mode handler settle TPB/TPH/ratios.
    ''' </summary>
    Private Sub PB_Gen1_Click(sender As Object, e As EventArgs) Handles PB_Gen1.Click
        '現状勾配1選択動作
        Pic_gen1_Got()
        Pic_gen2_Lost()
        Pic_gen3_Lost()

        Pic_keba1_Lost()
        Pic_keba2_Lost()

        Pic_keikaku_Lost()
        Pic_Houdo_Lost()

    End Sub
    ''' <summary>
    ''' Same sequence as PB_Gen1_Click with gen2 as the chosen part.
    ''' </summary>
    Private Sub PB_Gen2_Click(sender As Object, e As EventArgs) Handles PB_Gen2.Click
        '現状勾配2選択動作
        Pic_gen1_Lost()
        Pic_gen2_Got()
        Pic_gen3_Lost()

        Pic_keba1_Lost()
        Pic_keba2_Lost()

        Pic_keikaku_Lost()
        Pic_Houdo_Lost()

    End Sub
    ''' <summary>
    ''' Same sequence with gen3 as the chosen part.
    ''' </summary>
    Private Sub PB_Gen3_Click(sender As Object, e As EventArgs) Handles PB_Gen3.Click
        '現状勾配3選択動作
        Pic_gen1_Lost()
        Pic_gen2_Lost()
        Pic_gen3_Got()

        Pic_keba1_Lost()
        Pic_keba2_Lost()

        Pic_keikaku_Lost()
        Pic_Houdo_Lost()

    End Sub

    ''' <summary>
    ''' Pic_keba1_Got checks Opt_keba1 and so triggers a nested run of the same sequence. The
    ''' TPB/TPH table in Pic_keba1_Got is then overwritten by the mode replay in Pic_Houdo_Lost,
    ''' which runs last.
    ''' </summary>
    Private Sub PB_Keba1_Click(sender As Object, e As EventArgs) Handles PB_Keba1.Click
        '頭上げ１

        Pic_gen1_Lost()
        Pic_gen2_Lost()
        Pic_gen3_Lost()

        Pic_keba1_Got()
        Pic_keba2_Lost()

        Pic_keikaku_Lost()
        Pic_Houdo_Lost()

    End Sub
    ''' <summary>
    ''' Same as PB_Keba1_Click with keba2 as the chosen part.
    ''' </summary>
    Private Sub PB_Keba2_Click(sender As Object, e As EventArgs) Handles PB_Keba2.Click
        '頭上げ２

        Pic_gen1_Lost()
        Pic_gen2_Lost()
        Pic_gen3_Lost()

        Pic_keba1_Lost()
        Pic_keba2_Got()

        Pic_keikaku_Lost()
        Pic_Houdo_Lost()

    End Sub
    ''' <summary>
    ''' Pic_keikaku_Got narrows the pit/division inputs, and the mode replay in Pic_Houdo_Lost then
    ''' runs. Example: with Opt_hiritu checked, Opt_hiritu_CheckedChanged sees keikaku and ends with
    ''' TPB enabled and Cbo_bunkatu disabled.
    ''' </summary>
    Private Sub PB_Keikaku_Click(sender As Object, e As EventArgs) Handles PB_Keikaku.Click
        '計画位置

        Pic_gen1_Lost()
        Pic_gen2_Lost()
        Pic_gen3_Lost()

        Pic_keba1_Lost()
        Pic_keba2_Lost()

        Pic_keikaku_Got()
        Pic_Houdo_Lost()

    End Sub
    ''' <summary>
    ''' This is the only sequence that does not call Pic_Houdo_Lost, so no mode handler is replayed
    ''' and the fixed Houdo layout stays. Opt_Houdo1_CheckedChanged also reaches this method.
    ''' </summary>
    Private Sub PB_Hodo_Click(sender As Object, e As EventArgs) Handles PB_Hodo.Click
        '歩道型式

        Pic_gen1_Lost()
        Pic_gen2_Lost()
        Pic_gen3_Lost()

        Pic_keba1_Lost()
        Pic_keba2_Lost()

        Pic_keikaku_Lost()
        Pic_Houdo_Got()

    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when a radio is checked and when it is unchecked. The late-bound
    ''' test limits the work to the newly checked button, so a switch runs the sequence once, not
    ''' once per radio.
    ''' </summary>
    Private Sub Opt_gen1_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Opt_gen1.CheckedChanged
        If eventSender.checked Then
            '現状勾配1

            Pic_gen1_Got()
            Pic_gen2_Lost()
            Pic_gen3_Lost()

            Pic_keba1_Lost()
            Pic_keba2_Lost()

            Pic_keikaku_Lost()
            Pic_Houdo_Lost()

        End If
    End Sub
    ''' <summary>
    ''' Same pattern for gen2.
    ''' </summary>
    Private Sub Opt_gen2_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Opt_gen2.CheckedChanged
        If eventSender.checked Then
            '現状勾配2

            Pic_gen1_Lost()
            Pic_gen2_Got()
            Pic_gen3_Lost()

            Pic_keba1_Lost()
            Pic_keba2_Lost()

            Pic_keikaku_Lost()
            Pic_Houdo_Lost()

        End If
    End Sub
    ''' <summary>
    ''' Same pattern for gen3.
    ''' </summary>
    Private Sub Opt_gen3_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Opt_gen3.CheckedChanged
        If eventSender.checked Then
            '現状勾配3

            Pic_gen1_Lost()
            Pic_gen2_Lost()
            Pic_gen3_Got()

            Pic_keba1_Lost()
            Pic_keba2_Lost()

            Pic_keikaku_Lost()
            Pic_Houdo_Lost()

        End If
    End Sub
    ''' <summary>
    ''' Also reached indirectly from Pic_keba1_Got when it checks Opt_keba1.
    ''' </summary>
    Private Sub Opt_keba1_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Opt_keba1.CheckedChanged
        If eventSender.checked Then
            '頭上げ1

            Pic_gen1_Lost()
            Pic_gen2_Lost()
            Pic_gen3_Lost()

            Pic_keba1_Got()
            Pic_keba2_Lost()

            Pic_keikaku_Lost()
            Pic_Houdo_Lost()

        End If
    End Sub
    ''' <summary>
    ''' Same pattern for keba2, also reached from Pic_keba2_Got.
    ''' </summary>
    Private Sub Opt_keba2_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Opt_keba2.CheckedChanged
        If eventSender.checked Then
            '頭上げ2

            Pic_gen1_Lost()
            Pic_gen2_Lost()
            Pic_gen3_Lost()

            Pic_keba1_Lost()
            Pic_keba2_Got()

            Pic_keikaku_Lost()
            Pic_Houdo_Lost()

        End If
    End Sub
    ''' <summary>
    ''' Also reached from Pic_keikaku_Got when it checks Opt_keikaku.
    ''' </summary>
    Private Sub Opt_keikaku_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Opt_keikaku.CheckedChanged
        If eventSender.checked Then
            '計画位置

            Pic_gen1_Lost()
            Pic_gen2_Lost()
            Pic_gen3_Lost()

            Pic_keba1_Lost()
            Pic_keba2_Lost()

            Pic_keikaku_Got()
            Pic_Houdo_Lost()

        End If
    End Sub
    ''' <summary>
    ''' Delegates to PB_Hodo_Click so the radio path and the picture path run the same sequence.
    ''' </summary>
    Private Sub Opt_Houdo1_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Opt_Houdo1.CheckedChanged
        If eventSender.checked Then
            '歩道型式

            PB_Hodo_Click(PB_Hodo, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' With keikaku active, the pit pair and the division combo are disabled. Otherwise the pit
    ''' pair is enabled. TPB is enabled in both cases. TPH, the ratios and the mode replay are left
    ''' untouched.
    ''' </summary>
    Private Sub Opt_pit_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Opt_pit.CheckedChanged
        If eventSender.checked Then
            '図面より間隔指定
            'Kei=0の状態から入る

            If Opt_keikaku.Checked = True Then

                Cbo_pit.Enabled = False
                Cmd_pit.Enabled = False
                Cbo_bunkatu.Enabled = False

                Cbo_TPB.Enabled = True
                Cmd_TPB.Enabled = True
                Lbl_TPB.Enabled = True

            Else

                Cbo_pit.Enabled = True
                Cmd_pit.Enabled = True
                Cbo_bunkatu.Enabled = False

                Cbo_TPB.Enabled = True
                Cmd_TPB.Enabled = True
                Lbl_TPB.Enabled = True

            End If

        End If
    End Sub
    ''' <summary>
    ''' Cases: keikaku with hiritu turns division off and TPB on. Keikaku with haba, habakotei or no
    ''' mode turns division on and TPB off. Without keikaku, both division and TPB are on. The pit
    ''' pair is disabled in every case.
    ''' </summary>
    Private Sub Opt_bunkatu_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Opt_bunkatu.CheckedChanged
        If eventSender.checked Then
            '図面より分割


            If Opt_keikaku.Checked = True Then

                If Opt_haba.Checked = True Or Opt_habakotei.Checked = True Then

                    Cbo_pit.Enabled = False
                    Cmd_pit.Enabled = False
                    Cbo_bunkatu.Enabled = True
                    Cbo_TPB.Enabled = False
                    Cmd_TPB.Enabled = False
                    Lbl_TPB.Enabled = False

                ElseIf Opt_hiritu.Checked = True Then

                    Cbo_pit.Enabled = False
                    Cmd_pit.Enabled = False
                    Cbo_bunkatu.Enabled = False
                    Cbo_TPB.Enabled = True
                    Cmd_TPB.Enabled = True
                    Lbl_TPB.Enabled = True

                Else

                    Cbo_pit.Enabled = False
                    Cmd_pit.Enabled = False
                    Cbo_bunkatu.Enabled = True
                    Cbo_TPB.Enabled = False
                    Cmd_TPB.Enabled = False
                    Lbl_TPB.Enabled = False

                End If

            Else

                Cbo_pit.Enabled = False
                Cmd_pit.Enabled = False
                Cbo_bunkatu.Enabled = True
                Cbo_TPB.Enabled = True
                Cmd_TPB.Enabled = True
                Lbl_TPB.Enabled = True

            End If

        End If
    End Sub

    ''' <summary>
    ''' TopMost is dropped so the form does not stay above other windows while Get_DIST_VBA runs.
    ''' When cancel1 is "1", Cbo_pit keeps its text. TopMost is restored on both exit paths.
    ''' </summary>
    Private Sub Cmd_pit_Click(eventSender As Object, eventArgs As EventArgs) Handles Cmd_pit.Click
        '図面より間隔コマンド
        TopMost = False
        Call Acad_ctl.Get_DIST_VBA()
        If cancel1 = "1" Then
            TopMost = True
            Exit Sub
        End If

        Cbo_pit.Text = Acad_ctl.P2_DIST

        TopMost = True
    End Sub
    ''' <summary>
    ''' Same pick-and-copy pattern, filling Cbo_henka from Acad_ctl.P2_DIST.
    ''' </summary>
    Private Sub Cmd_henka_Click(eventSender As Object, eventArgs As EventArgs) Handles Cmd_henka.Click
        'Headers計画より距離変化オフセット距離コマンド
        TopMost = False
        Call Acad_ctl.Get_DIST_VBA()
        If cancel1 = "1" Then
            TopMost = True
            Exit Sub
        End If

        Cbo_henka.Text = Acad_ctl.P2_DIST

        TopMost = True
    End Sub
    ''' <summary>
    ''' Same pattern, filling Cbo_henka2.
    ''' </summary>
    Private Sub Cmd_henka2_Click(eventSender As Object, eventArgs As EventArgs) Handles Cmd_henka2.Click
        '計画位置より距離変化オフセット距離コマンド
        TopMost = False
        Call Acad_ctl.Get_DIST_VBA()
        If cancel1 = "1" Then
            TopMost = True
            Exit Sub
        End If

        Cbo_henka2.Text = Acad_ctl.P2_DIST

        TopMost = True
    End Sub

    ''' <summary>
    ''' Keeps only digits (48–57) and '.' (46). Any other key becomes Chr(0) and is marked Handled,
    ''' so it never reaches the combo. Example: '5' (53) is kept, while '-' (45), 'a' (97) and
    ''' Backspace (8) are dropped. Repeated dots such as "1..2" still pass.
    ''' </summary>
    Private Sub Cbo_pit_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cbo_pit.KeyPress
        '距離へでんきコンボボックスの数値入力制限
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii < 48 And Not KeyAscii = 46 Then
            KeyAscii = 0
        End If
        If KeyAscii > 57 Then
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Unlike the other filters this one has no 46 exemption, so '.' is dropped and only whole
    ''' numbers can be typed.
    ''' </summary>
    Private Sub Cbo_bunkatu_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cbo_bunkatu.KeyPress
        '図面より間隔コンボボックスの数値入力制限
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii < 48 Then
            KeyAscii = 0
        End If
        If KeyAscii > 57 Then
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same digit-and-dot filter as Cbo_pit.
    ''' </summary>
    Private Sub Cbo_henka_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cbo_henka.KeyPress
        'Headers計画より距離変化オフセット距離コンボボックスの数値入力制限
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii < 48 And Not KeyAscii = 46 Then
            KeyAscii = 0
        End If
        If KeyAscii > 57 Then
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same digit-and-dot filter as Cbo_pit.
    ''' </summary>
    Private Sub Cbo_henka2_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cbo_henka2.KeyPress
        '計画位置より距離変化オフセット距離コンボボックスの数値入力制限
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii < 48 And Not KeyAscii = 46 Then
            KeyAscii = 0
        End If
        If KeyAscii > 57 Then
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' With keikaku and bunkatu both active, division and TPH are on and TPB is off. Otherwise TPH
    ''' is on and TPB follows Opt_Houdo1. Both ratio combos are off in every branch. Pic_Houdo_Lost
    ''' also replays this handler.
    ''' </summary>
    Private Sub Opt_haba_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Opt_haba.CheckedChanged
        If eventSender.checked Then
            If Opt_bunkatu.Checked = True And Opt_keikaku.Checked = True Then '計画時及び分割時

                Cbo_bunkatu.Enabled = True
                Cbo_TPB.Enabled = False
                Cmd_TPB.Enabled = False
                Lbl_TPB.Enabled = False
                Cbo_TPH.Enabled = True
                Cmd_TPH.Enabled = True
                Lbl_TPH.Enabled = True

                Cbo_HWritu.Enabled = False
                Lbl_HWritu.Enabled = False

                Cbo_BWritu.Enabled = False
                Lbl_BWritu.Enabled = False

            Else

                ' For the 崩土 type, TPB is never offered in this mode.
                If Opt_Houdo1.Checked = True Then
                    Cbo_TPB.Enabled = False
                    Cmd_TPB.Enabled = False
                    Lbl_TPB.Enabled = False
                Else
                    Cbo_TPB.Enabled = True
                    Cmd_TPB.Enabled = True
                    Lbl_TPB.Enabled = True
                End If

                Cbo_TPH.Enabled = True
                Cmd_TPH.Enabled = True
                Lbl_TPH.Enabled = True

                Cbo_HWritu.Enabled = False
                Lbl_HWritu.Enabled = False

                Cbo_BWritu.Enabled = False
                Lbl_BWritu.Enabled = False

            End If


        End If
    End Sub
    ''' <summary>
    ''' With keikaku and bunkatu, division and the H ratio are on and TPB/TPH are off. Otherwise,
    ''' Opt_Houdo1 checked gives TPH only, and unchecked gives TPB plus the H ratio. The B ratio is
    ''' off in every branch.
    ''' </summary>
    Private Sub Opt_habakotei_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Opt_habakotei.CheckedChanged
        If eventSender.checked Then
            ' The fixed-width mode uses the H ratio instead of TPH. The 崩土 type below is the
            ' exception and keeps TPH.
            If Opt_bunkatu.Checked = True And Opt_keikaku.Checked = True Then '計画時及び分割時

                Cbo_bunkatu.Enabled = True
                Cbo_TPB.Enabled = False
                Cmd_TPB.Enabled = False
                Lbl_TPB.Enabled = False
                Cbo_TPH.Enabled = False
                Cmd_TPH.Enabled = False
                Lbl_TPH.Enabled = False

                Cbo_HWritu.Enabled = True
                Lbl_HWritu.Enabled = True

                Cbo_BWritu.Enabled = False
                Lbl_BWritu.Enabled = False

            Else

                If Opt_Houdo1.Checked = True Then
                    Cbo_TPB.Enabled = False
                    Cmd_TPB.Enabled = False
                    Lbl_TPB.Enabled = False

                    Cbo_TPH.Enabled = True
                    Cmd_TPH.Enabled = True
                    Lbl_TPH.Enabled = True

                    Cbo_HWritu.Enabled = False
                    Lbl_HWritu.Enabled = False

                    Cbo_BWritu.Enabled = False
                    Lbl_BWritu.Enabled = False
                Else

                    Cbo_TPB.Enabled = True
                    Cmd_TPB.Enabled = True
                    Lbl_TPB.Enabled = True

                    Cbo_TPH.Enabled = False
                    Cmd_TPH.Enabled = False
                    Lbl_TPH.Enabled = False

                    Cbo_HWritu.Enabled = True
                    Lbl_HWritu.Enabled = True

                    Cbo_BWritu.Enabled = False
                    Lbl_BWritu.Enabled = False
                End If

            End If


        End If
    End Sub
    ''' <summary>
    ''' TPB is cleared first. Opt_Houdo1 then chooses between TPH and the two ratios. Last, keikaku
    ''' re-enables TPB and disables division. That final block must stay last to win. Example:
    ''' keikaku checked and Opt_Houdo1 unchecked gives TPB on, TPH off, both ratios on and
    ''' Cbo_bunkatu off.
    ''' </summary>
    Private Sub Opt_hiritu_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Opt_hiritu.CheckedChanged
        If eventSender.checked Then

            Cbo_TPB.Enabled = False
            Cmd_TPB.Enabled = False
            Lbl_TPB.Enabled = False

            ' The 崩土 type keeps TPH and hides both ratios. Every other type uses the H and B
            ' ratios instead.
            If Opt_Houdo1.Checked = True Then

                Cbo_TPH.Enabled = True
                Cmd_TPH.Enabled = True
                Lbl_TPH.Enabled = True

                Cbo_HWritu.Enabled = False
                Lbl_HWritu.Enabled = False

                Cbo_BWritu.Enabled = False
                Lbl_BWritu.Enabled = False
            Else

                Cbo_TPH.Enabled = False
                Cmd_TPH.Enabled = False
                Lbl_TPH.Enabled = False

                Cbo_HWritu.Enabled = True
                Lbl_HWritu.Enabled = True

                Cbo_BWritu.Enabled = True
                Lbl_BWritu.Enabled = True

            End If

            If Opt_keikaku.Checked = True Then
                Cbo_TPB.Enabled = True
                Cmd_TPB.Enabled = True
                Lbl_TPB.Enabled = True

                Cbo_bunkatu.Enabled = False
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same pick-and-copy pattern, filling Cbo_TPB.
    ''' </summary>
    Private Sub Cmd_TPB_Click(eventSender As Object, eventArgs As EventArgs) Handles Cmd_TPB.Click
        '上キロポストコマンド
        TopMost = False
        Call Acad_ctl.Get_DIST_VBA()
        If cancel1 = "1" Then
            TopMost = True
            Exit Sub
        End If

        Cbo_TPB.Text = Acad_ctl.P2_DIST

        TopMost = True
    End Sub
    ''' <summary>
    ''' Same pattern, filling Cbo_TPH.
    ''' </summary>
    Private Sub Cmd_TPH_Click(eventSender As Object, eventArgs As EventArgs) Handles Cmd_TPH.Click
        '法キロポストコマンド
        TopMost = False
        Call Acad_ctl.Get_DIST_VBA()
        If cancel1 = "1" Then
            TopMost = True
            Exit Sub
        End If

        Cbo_TPH.Text = Acad_ctl.P2_DIST

        TopMost = True
    End Sub
    ''' <summary>
    ''' Runs after each key. AndAlso with IsNumeric keeps the implicit Text-to-Double comparison
    ''' from running on "" or ".". The lower bound here is 0.0, so "0.005" passes while typing but
    ''' fails on Leave. Example: "1.5" is above 1.0 and triggers the beep and message. The text
    ''' itself is never reverted.
    ''' </summary>
    Private Sub Cbo_HWritu_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles Cbo_HWritu.KeyUp
        'コンボボックスにて直接入力時の規制
        '「0.01～1.0」は適切か？
        If IsNumeric(Cbo_HWritu.Text) AndAlso (Cbo_HWritu.Text > 1.0 Or Cbo_HWritu.Text < 0.0) Then
            VB.Beep()
            MsgBox("「0.01～1.0」の適切な値を入力してください", MsgBoxStyle.Question, "Auto_法面")
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Uses the 0.01 lower bound. It only warns: the value stays and focus still moves on.
    ''' </summary>
    Private Sub Cbo_HWritu_Leave(eventSender As Object, eventArgs As EventArgs) Handles Cbo_HWritu.Leave
        'コンボボックスにフォーカスがないときに
        '「0.01～1.0」は適切か？
        If IsNumeric(Cbo_HWritu.Text) AndAlso (Cbo_HWritu.Text > 1.0 Or Cbo_HWritu.Text < 0.01) Then
            VB.Beep()
            MsgBox("「0.01～1.0」の適切な値を入力してください", MsgBoxStyle.Question, "Auto_法面")
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Same as the H check with an upper bound of 2.0. For example, "2.5" warns while typing.
    ''' </summary>
    Private Sub Cbo_BWritu_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles Cbo_BWritu.KeyUp
        'コンボボックスにて直接入力時の規制
        '「0.01～2.0」は適切か？
        If IsNumeric(Cbo_BWritu.Text) AndAlso (Cbo_BWritu.Text > 2.0 Or Cbo_BWritu.Text < 0.0) Then
            VB.Beep()
            MsgBox("「0.01～2.0」の適切な値を入力してください", MsgBoxStyle.Question, "Auto_法面")
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Leave check for the B ratio with bounds 0.01–2.0. It warns only.
    ''' </summary>
    Private Sub Cbo_BWritu_Leave(eventSender As Object, eventArgs As EventArgs) Handles Cbo_BWritu.Leave
        'コンボボックスにフォーカスがないときに
        '「0.01～2.0」は適切か？
        If IsNumeric(Cbo_BWritu.Text) AndAlso (Cbo_BWritu.Text > 2.0 Or Cbo_BWritu.Text < 0.01) Then
            VB.Beep()
            MsgBox("「0.01～2.0」の適切な値を入力してください", MsgBoxStyle.Question, "Auto_法面")
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Same digit-and-dot filter as Cbo_pit.
    ''' </summary>
    Private Sub Cbo_TPB_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cbo_TPB.KeyPress
        '上キロポストコンボボックスの数値入力制限
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii < 48 And Not KeyAscii = 46 Then
            KeyAscii = 0
        End If
        If KeyAscii > 57 Then
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same digit-and-dot filter as Cbo_pit.
    ''' </summary>
    Private Sub Cbo_TPH_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cbo_TPH.KeyPress
        '法キロポストコンボボックスの数値入力制限
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii < 48 And Not KeyAscii = 46 Then
            KeyAscii = 0
        End If
        If KeyAscii > 57 Then
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The ratio combos use the same digit-and-dot filter. Range checks are left to the KeyUp and
    ''' Leave handlers.
    ''' </summary>
    Private Sub Cbo_HWritu_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cbo_HWritu.KeyPress
        'H勾配コンボボックスの数値入力制限
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii < 48 And Not KeyAscii = 46 Then
            KeyAscii = 0
        End If
        If KeyAscii > 57 Then
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same filter for the B ratio.
    ''' </summary>
    Private Sub Cbo_BWritu_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cbo_BWritu.KeyPress
        'B勾配コンボボックスの数値入力制限
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii < 48 And Not KeyAscii = 46 Then
            KeyAscii = 0
        End If
        If KeyAscii > 57 Then
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Shows the Kigo_B illustration in PB_Kigo while TPB has focus. Both Leave handlers reset
    ''' PB_Kigo to the same base image.
    ''' </summary>
    Private Sub Cbo_TPB_Enter(eventSender As Object, eventArgs As EventArgs) Handles Cbo_TPB.Enter
        '上キロポスト画像差し替え
        PB_Kigo.Image = My.Resources.Kigo_B
    End Sub
    Private Sub Cbo_TPB_Leave(eventSender As Object, eventArgs As EventArgs) Handles Cbo_TPB.Leave
        '上キロポスト画像を元に戻す
        PB_Kigo.Image = My.Resources.Kigo
    End Sub
    ''' <summary>
    ''' Shows the Kigo_H illustration while TPH has focus.
    ''' </summary>
    Private Sub Cbo_TPH_Enter(eventSender As Object, eventArgs As EventArgs) Handles Cbo_TPH.Enter
        '法キロポスト画像差し替え
        PB_Kigo.Image = My.Resources.Kigo_H
    End Sub
    Private Sub Cbo_TPH_Leave(eventSender As Object, eventArgs As EventArgs) Handles Cbo_TPH.Leave
        '法キロポスト画像を元に戻す
        PB_Kigo.Image = My.Resources.Kigo
    End Sub

    ''' <summary>
    ''' Only CheckState.Checked enables the pair. Unchecked and Indeterminate both disable it.
    ''' </summary>
    Private Sub Chk_kataW_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles Chk_kataW.CheckStateChanged
        'チェックボックス_肩小段幅
        If Chk_kataW.CheckState = CheckState.Checked Then
            Cbo_kataW.Enabled = True
            Cmd_kataW.Enabled = True
        Else
            Cbo_kataW.Enabled = False
            Cmd_kataW.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Same rule for the siriW pair.
    ''' </summary>
    Private Sub Chk_siriW_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles Chk_siriW.CheckStateChanged
        'チェックボックス_尻小段幅
        If Chk_siriW.CheckState = CheckState.Checked Then
            Cbo_siriW.Enabled = True
            Cmd_siriW.Enabled = True
        Else
            Cbo_siriW.Enabled = False
            Cmd_siriW.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Same pick-and-copy pattern, filling Cbo_kataW. The button can only be clicked while
    ''' Chk_kataW is checked.
    ''' </summary>
    Private Sub Cmd_kataW_Click(eventSender As Object, eventArgs As EventArgs) Handles Cmd_kataW.Click
        '肩小段幅距離コマンド
        TopMost = False
        Call Acad_ctl.Get_DIST_VBA()
        If cancel1 = "1" Then
            TopMost = True
            Exit Sub
        End If

        Cbo_kataW.Text = Acad_ctl.P2_DIST

        TopMost = True
    End Sub

#End Region

End Class
