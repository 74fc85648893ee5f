' Partial form code that prepares the main window on load and keeps its controls' enabled state
' and look in step with the option buttons that are checked. The load handler calls
' File.pass_Siyo, stops the process if another copy is already running, loads settings with
' set_kihon and set_ini, then calls set_kigou, set_Drawtyp, set_setkigo and set_TP_LW in that
' order. set_kigou calls a Got or Lost routine for each option, and set_setkigo runs afterwards,
' so for the TP width and height controls its result overrides what the Got routines set. Each Got
' routine shows the highlighted image and colour, and the matching Lost routine restores the plain
' ones.
Partial Friend Class Form_main
    Inherits System.Windows.Forms.Form

    Private Sub Cmd_kari_Click(eventSender As Object, eventArgs As EventArgs)
        ' Both calls to coord.arc_p2 use the same arguments except the last one, which is 1 in the
        ' first call and 2 in the second.
        coord.arc_p2(40000, 40000, 45000, 45000, 5000, -1, 5000, 1.5, 1)
        coord.arc_p2(40000, 40000, 45000, 45000, 5000, -1, 5000, 1.5, 2)
    End Sub

    Private Sub Form_main_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

        ' This runs before the duplicate-instance check, so it also runs in a second copy that is
        ' about to exit.
        Call File.pass_Siyo()

        '二重起動のチェック
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
            ' GetProcessesByName includes this process, so a single instance gives an array of one
            ' element with UBound 0. Any value above 0 means another process with the same name
            ' exists, and End then terminates the application at once.
            MsgBox("すでに起動しています")
            End
        End If

        ToolTip1.SetToolTip(Combo_Ti, "作図から次の作図に移行する待機時間を設定します。")

        'データベースまたはレジストリ（ローカルマシン）の設定をコンボにセット

        Call set_kihon()
        Call set_ini()
        ' When set_ini reports setErr2 = 1, set_kihon is applied a second time, so the form ends
        ' with the set_kihon values instead of whatever set_ini left behind.
        If setErr2 = 1 Then
            'データベースに設定ファイルがない（この場合の初期設定は上の「Call set_kihon()」で設定されている）
            Call set_kihon()
        End If

        ' The order of these calls matters. For example, with Opt_hiritu and Opt_keikaku both
        ' checked, a Pic_gen Got routine disables Cbo_TPB, and set_setkigo then enables it again.
        Call set_kigou()
        Call set_Drawtyp()
        Call set_setkigo()

        Call set_TP_LW()

        'バージョン設定
        Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location)
        Me.Text = My.Application.Info.Title & " Ver" & fvi.FileVersion

        'URLラベル
        Lbl_URL.Cursor = Cursors.Hand

        ' These two boxes start unchecked and disabled whatever the loaded settings say, because
        ' this runs after set_ini.
        Chk_BasePt.Checked = False
        Chk_Dire.Checked = False
        Chk_BasePt.Enabled = False
        Chk_Dire.Enabled = False

    End Sub


    '各オブジェクトの状態
    Sub set_kigou()

        ' Each option gets exactly one call: its Got routine if checked, otherwise its Lost
        ' routine, so both images and colours are refreshed.
        If Opt_gen1.Checked = True Then
            Call Pic_gen1_Got()
        Else
            Call Pic_gen1_Lost()
        End If

        If Opt_gen2.Checked = True Then
            Call Pic_gen2_Got()
        Else
            Call Pic_gen2_Lost()
        End If

        If Opt_gen3.Checked = True Then
            Call Pic_gen3_Got()
        Else
            Call Pic_gen3_Lost()
        End If

        If Opt_keba1.Checked = True Then
            Call Pic_keba1_Got()
        Else
            Call Pic_keba1_Lost()
        End If

        If Opt_keba2.Checked = True Then
            Call Pic_keba2_Got()
        Else
            Call Pic_keba2_Lost()
        End If

        If Opt_keikaku.Checked = True Then
            Call Pic_keikaku_Got()
        Else
            Call Pic_keikaku_Lost()
        End If

        If Opt_Houdo1.Checked = True Then
            Call Pic_Houdo_Got()
        Else
            Call Pic_Houdo_Lost()
        End If

    End Sub

    Sub set_Drawtyp()

        ' Setting ImeMode to Off turns the input method editor off for these combo boxes, so keys
        ' are entered without IME conversion.
        Cbo_pit.ImeMode = ImeMode.Off
        Cbo_bunkatu.ImeMode = ImeMode.Off
        Cbo_henka.ImeMode = ImeMode.Off

        ' The pitch combo and its button are enabled only when Opt_pit is checked and Opt_keikaku
        ' is not. Every other combination disables both.
        If Opt_pit.Checked Then
            If Opt_keikaku.Checked Then
                Cbo_pit.Enabled = False
                Cmd_pit.Enabled = False
            Else
                Cbo_pit.Enabled = True
                Cmd_pit.Enabled = True
            End If
        Else
            Cbo_pit.Enabled = False
            Cmd_pit.Enabled = False
        End If

        ' Follows the same rule as the pitch controls, but there is no button to change here.
        If Opt_bunkatu.Checked Then
            If Opt_keikaku.Checked Then
                Cbo_bunkatu.Enabled = False
            Else
                Cbo_bunkatu.Enabled = True
            End If
        Else
            Cbo_bunkatu.Enabled = False

        End If

        ToolTip1.SetToolTip(Cbo_henka, "入力幅以上になった場合は作図を中止")
        ToolTip1.SetToolTip(Cbo_henka2, "入力幅以下になった場合は作図を中止")

    End Sub


    '基本設定のTBオブジェクトのセット
    Sub set_setkigo()

        Cbo_TPB.ImeMode = ImeMode.Off
        Cbo_TPH.ImeMode = ImeMode.Off
        Cbo_HWritu.ImeMode = ImeMode.Off

        ' These three blocks are separate Ifs. If none of the options is checked, the controls
        ' keep their previous state; if several were checked, the last matching block decides.
        If Opt_haba.Checked = True Then
            Cbo_TPB.Enabled = True
            Cmd_TPB.Enabled = True
            Lbl_TPB.Enabled = True
            Cbo_TPH.Enabled = True
            Cmd_TPH.Enabled = True
            Lbl_TPH.Enabled = True
            Cbo_HWritu.Enabled = False
            Lbl_HWritu.Enabled = False
            Cbo_BWritu.Enabled = False
            Lbl_BWritu.Enabled = False
        End If

        If Opt_habakotei.Checked = True Then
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

        ' Cbo_BWritu and its label are enabled only in this branch. Opt_keikaku decides only
        ' whether the TPB controls are enabled as well.
        If Opt_hiritu.Checked = True Then

            '計画高
            If Opt_keikaku.Checked = True Then
                Cbo_TPB.Enabled = True
                Cmd_TPB.Enabled = True
                Lbl_TPB.Enabled = True
                Cbo_TPH.Enabled = False
                Cmd_TPH.Enabled = False
                Lbl_TPH.Enabled = False
                Cbo_HWritu.Enabled = True
                Lbl_HWritu.Enabled = True
                Cbo_BWritu.Enabled = True
                Lbl_BWritu.Enabled = True

                '土羽高・表現線図解
            Else
                Cbo_TPB.Enabled = False
                Cmd_TPB.Enabled = False
                Lbl_TPB.Enabled = False
                Cbo_TPH.Enabled = False
                Cmd_TPH.Enabled = False
                Lbl_TPH.Enabled = False
                Cbo_HWritu.Enabled = True
                Lbl_HWritu.Enabled = True
                Cbo_BWritu.Enabled = True
                Lbl_BWritu.Enabled = True
            End If

        End If

    End Sub

    'TPQWL設定関係のオブジェクト
    Sub set_TP_LW()

        Cbo_kataW.ImeMode = ImeMode.Off
        Cbo_siriW.ImeMode = ImeMode.Off

        ' Indeterminate is treated like unchecked.
        If Chk_kataW.CheckState = CheckState.Checked Then
            ' The button is enabled and disabled together with its combo box, so the width value
            ' can only be edited while the box is fully checked.
            Cbo_kataW.Enabled = True
            Cmd_kataW.Enabled = True
        Else
            Cbo_kataW.Enabled = False
            Cmd_kataW.Enabled = False
        End If

        If Chk_siriW.CheckState = CheckState.Checked Then
            Cbo_siriW.Enabled = True
            Cmd_siriW.Enabled = True
        Else
            Cbo_siriW.Enabled = False
            Cmd_siriW.Enabled = False
        End If
    End Sub

    'Picサブ
    Private Sub Pic_gen1_Got()

        ' Got shows the W variant of the image, and the matching Lost routine puts back the plain
        ' image.
        PB_Gen1.Image = My.Resources.Resources.Gen1W

        Opt_gen1.Checked = True
        ' FromOle reads &H80 as BGR, which gives red 128, green 0 and blue 0: a dark red that
        ' marks the selected option.
        Opt_gen1.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80)

        ' This is the same TP enablement as set_setkigo, except that under Opt_hiritu the TPB
        ' controls are disabled whatever Opt_keikaku is.
        If Opt_haba.Checked Then
            Lbl_TPB.Enabled = True
            Cbo_TPB.Enabled = True
            Cmd_TPB.Enabled = True
            Lbl_TPH.Enabled = True
            Cbo_TPH.Enabled = True
            Cmd_TPH.Enabled = True
        ElseIf Opt_habakotei.Checked Then
            Lbl_TPB.Enabled = True
            Cbo_TPB.Enabled = True
            Cmd_TPB.Enabled = True
            Lbl_TPH.Enabled = False
            Cbo_TPH.Enabled = False
            Cmd_TPH.Enabled = False
        ElseIf Opt_hiritu.Checked Then
            Lbl_TPB.Enabled = False
            Cbo_TPB.Enabled = False
            Cmd_TPB.Enabled = False
            Lbl_TPH.Enabled = False
            Cbo_TPH.Enabled = False
            Cmd_TPH.Enabled = False
        End If

        ' Got enables Chk_tateline, and none of the Lost routines disables it again.
        Chk_tateline.Enabled = True

    End Sub

    Private Sub Pic_gen1_Lost()
        PB_Gen1.Image = My.Resources.Resources.Gen1
        ' An OLE colour with the high bit set refers to a Windows system colour entry rather than
        ' an RGB value, so the option returns to a system-defined text colour.
        Opt_gen1.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
    End Sub

    Private Sub Pic_gen2_Got()

        ' This mirrors Pic_gen1_Got for the second option, with the same TP enablement rules.
        PB_Gen2.Image = My.Resources.Resources.Gen2W

        Opt_gen2.Checked = True
        Opt_gen2.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80)

        If Opt_haba.Checked Then
            Lbl_TPB.Enabled = True
            Cbo_TPB.Enabled = True
            Cmd_TPB.Enabled = True
            Lbl_TPH.Enabled = True
            Cbo_TPH.Enabled = True
            Cmd_TPH.Enabled = True
        ElseIf Opt_habakotei.Checked Then
            Lbl_TPB.Enabled = True
            Cbo_TPB.Enabled = True
            Cmd_TPB.Enabled = True
            Lbl_TPH.Enabled = False
            Cbo_TPH.Enabled = False
            Cmd_TPH.Enabled = False
        ElseIf Opt_hiritu.Checked Then
            Lbl_TPB.Enabled = False
            Cbo_TPB.Enabled = False
            Cmd_TPB.Enabled = False
            Lbl_TPH.Enabled = False
            Cbo_TPH.Enabled = False
            Cmd_TPH.Enabled = False
        End If

        Chk_tateline.Enabled = True

    End Sub

    Private Sub Pic_gen2_Lost()
        PB_Gen2.Image = My.Resources.Resources.Gen2
        Opt_gen2.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
    End Sub

    Private Sub Pic_gen3_Got()

        ' This mirrors Pic_gen1_Got for the third option, with the same TP enablement rules.
        PB_Gen3.Image = My.Resources.Resources.Gen3W

        Opt_gen3.Checked = True
        Opt_gen3.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80)
        If Opt_haba.Checked Then
            Lbl_TPB.Enabled = True
            Cbo_TPB.Enabled = True
            Cmd_TPB.Enabled = True
            Lbl_TPH.Enabled = True
            Cbo_TPH.Enabled = True
            Cmd_TPH.Enabled = True
        ElseIf Opt_habakotei.Checked Then
            Lbl_TPB.Enabled = True
            Cbo_TPB.Enabled = True
            Cmd_TPB.Enabled = True
            Lbl_TPH.Enabled = False
            Cbo_TPH.Enabled = False
            Cmd_TPH.Enabled = False
        ElseIf Opt_hiritu.Checked Then
            Lbl_TPB.Enabled = False
            Cbo_TPB.Enabled = False
            Cmd_TPB.Enabled = False
            Lbl_TPH.Enabled = False
            Cbo_TPH.Enabled = False
            Cmd_TPH.Enabled = False
        End If

        Chk_tateline.Enabled = True

    End Sub

    Private Sub Pic_gen3_Lost()
        ' This restores the plain image and the system text colour, and leaves every enabled state
        ' as it was.
        PB_Gen3.Image = My.Resources.Resources.Gen3
        Opt_gen3.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
    End Sub

End Class
