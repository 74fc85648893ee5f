Imports System.Windows.Forms

' 起動・終了・初期値に戻す・製品情報（issue 2）: Form_main の既定インスタンスを、プログラムが使うとおりに
' 表示して（Load）ボタンを押し、出たメッセージには Ui が利用者のように答える。
' 試用チェック（File.vb）はそのまま働く: レジストリには何も書かない。
Public Class StartTests

    ''' <summary>exe の横の slope.ini（My.Application.Info.DirectoryPath）。</summary>
    Private Shared ReadOnly Ini As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Form_main).Assembly.Location), "slope.ini")

    ''' <summary>既定インスタンスを捨てて、新しいものを起動する。</summary>
    Private Shared Function Restart() As Form_main
        ' Clearing the My.Forms default instance makes the next Ui.Main build a fresh form, so
        ' Load runs again with its trial check and slope.ini read.
        slope_velnenix_REG.My.MyProject.Forms.Form_main = Nothing
        Ui.Shown.Clear()
        Return Ui.Main()
    End Function

    ''' <summary>set_kihon が決める設定: 選ばれたオプション・チェックと、コンボの値。</summary>
    Private Shared Function Settings(f As Form_main) As String
        ' The array is typed Object so that RadioButton and CheckBox can both be read late-bound
        ' through Checked and Name.
        Dim checks As Object() = {f.Opt_gen1, f.Opt_gen2, f.Opt_gen3, f.Opt_keba1, f.Opt_keba2, f.Opt_keikaku, f.Opt_Houdo1,
            f.Opt_ObjDraw, f.Opt_Draw4P, f.Chk_tanbu, f.Opt_pit, f.Opt_bunkatu, f.Chk_henka, f.Chk_henka2,
            f.Opt_haba, f.Opt_habakotei, f.Opt_hiritu, f.Chk_tateline, f.Chk_kataW, f.Chk_siriW}
        Dim combos As Control() = {f.Cbo_pit, f.Cbo_bunkatu, f.Cbo_henka, f.Cbo_henka2, f.Cbo_TPB, f.Cbo_TPH,
            f.Cbo_BWritu, f.Cbo_HWritu, f.Cbo_kataW, f.Cbo_siriW, f.Combo_Ti}
        ' The whole state becomes one string: checked names, " | ", then combo texts in the fixed
        ' order above, so a single assert compares everything.
        Return String.Join(" ", checks.Where(Function(c) c.Checked).Select(Function(c) c.Name)) & " | " &
            String.Join(" ", combos.Select(Function(c) c.Text))
    End Function

    ''' <summary>
    ''' The combos in order are pit 2000, bunkatu 50, henka 8000, henka2 300, TPB 1000, TPH 500, the
    ''' two ratios, kataW 100, siriW 100 and Combo_Ti 200. The ratios go through Format so that the
    ''' decimal separator follows the current culture.
    ''' </summary>
    Private Shared ReadOnly Defaults As String = "Opt_gen1 Opt_ObjDraw Opt_pit Chk_henka Chk_henka2 Opt_haba | 2000 50 8000 300 1000 500 " &
        Format(0.6, "0.00") & " " & Format(0.4, "0.00") & " 100 100 200"

    ''' <summary>後のテストには、slope.ini の無い新しい既定インスタンスを残す。</summary>
    Private Shared Sub Clean()
        IO.File.Delete(Ini)
        Ui.Run(Sub() slope_velnenix_REG.My.MyProject.Forms.Form_main = Nothing)
    End Sub

    <Fact>
    Public Sub Start_TrialCheckThenSlopeIni()
        Try
            IO.File.Delete(Ini)
            Ui.Run(Sub()
                       ' slope.ini が無い: 試用のメッセージだけが出て、set_kihon の既定値のまま
                       Dim f = Restart()
                       ' Assert.Single requires that the trial notice is the only message shown at
                       ' load.
                       Assert.Contains("試用", Assert.Single(Ui.Shown))
                       Assert.Equal("試用版解除", f.Cmd_Part.Text)
                       Assert.Equal(Defaults, Settings(f))
                   End Sub)
            ' The four lines select keba2, tick SwapEndsCheck, select division placement and set
            ' the pitch to 1234. Pitch is the first combo, which is why the expected string
            ' replaces "| 2000".
            IO.File.WriteAllLines(Ini, {"A01;keba2", "A13;1", "A20;bunkatu", "A22;1234"})
            Ui.Run(Sub()
                       ' slope.ini がある: 書かれたキーだけが既定値を置き換える
                       Dim f = Restart()
                       Assert.Contains("試用", Assert.Single(Ui.Shown))
                       Assert.Equal(Defaults.Replace("Opt_gen1", "Opt_keba2").Replace("Opt_pit", "Opt_bunkatu").Replace("| 2000", "| 1234"), Settings(f))
                       Assert.True(f.SwapEndsCheck.Checked)
                   End Sub)
        Finally
            Clean()
        End Try
    End Sub

    <Fact>
    Public Sub Exit_WritesSlopeIniThatTheNextStartReads()
        Try
            IO.File.Delete(Ini)
            Dim saved As String = Nothing
            Ui.Run(Sub()
                       Dim f = Restart()
                       f.Opt_keikaku.Checked = True
                       f.Opt_bunkatu.Checked = True
                       f.Cbo_bunkatu.Text = "30"
                       f.Chk_henka.Checked = False
                       f.Opt_habakotei.Checked = True
                       f.Cbo_TPH.Text = "800"
                       f.Chk_kataW.Checked = True
                       f.Cbo_kataW.Text = "150"
                       f.SwapEndsCheck.Checked = True
                       saved = Settings(f)
                       Ui.Shown.Clear()
                       ' Cancel asks exactly once to confirm exit, disposes the form and writes
                       ' slope.ini. The next Ui.Main therefore builds a new form that reads back
                       ' the saved settings.
                       f.Cmd_Cancel.PerformClick()
                       Assert.Contains("終了", Assert.Single(Ui.Shown))
                       Assert.True(f.IsDisposed)
                   End Sub)
            Assert.Contains("A01;keikaku", IO.File.ReadAllLines(Ini))
            Ui.Run(Sub()
                       Dim f = Ui.Main()
                       Assert.Equal(saved, Settings(f))
                       Assert.True(f.SwapEndsCheck.Checked)
                   End Sub)
        Finally
            Clean()
        End Try
    End Sub

    ' DATA SAVE / DATA LOAD: 保存したファイルを読むと設定が戻る（作図待機時間は Integer を超えても
    ' 最大値で入る）。書けない場所（/proc）への保存はメッセージで知らせる
    <Fact>
    Public Sub SaveAndLoad_BringSettingsBackAndAFailedSaveIsReported()
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".velnenix")
        Try
            Ui.Run(Sub()
                       Dim f = Restart()
                       f.Opt_keba2.Checked = True
                       f.Cbo_TPH.Text = "800"
                       ' This wait exceeds Integer.MaxValue, and after loading, SleepMilliseconds
                       ' is expected to be capped at Integer.MaxValue.
                       f.Combo_Ti.Text = "99999999999"
                       Dim saved = Settings(f)
                       ' Ui.Paths supplies the file dialog's answer, so a path is enqueued before
                       ' each Save or Load click.
                       Ui.Paths.Enqueue(path)
                       f.Cmd_Save.PerformClick()
                       ' Resetting between save and load shows that the restored settings come
                       ' from the file.
                       f.Cmd_syoki.PerformClick()
                       Assert.Equal(Defaults, Settings(f))
                       Ui.Shown.Clear()
                       Ui.Paths.Enqueue(path)
                       f.Cmd_Load.PerformClick()
                       Assert.DoesNotContain(Ui.Shown, Function(m) m.Contains("中断"))
                       Assert.Equal(saved, Settings(f))
                       Assert.Equal(Integer.MaxValue, main_Drw_VBA.SleepMilliseconds)
                       Ui.Shown.Clear()
                       ' A file path under /proc cannot be written, so the save must abort with a
                       ' message instead of throwing.
                       Ui.Paths.Enqueue("/proc/" & IO.Path.GetFileName(path))
                       f.Cmd_Save.PerformClick()
                       Assert.Contains(Ui.Shown, Function(m) m.Contains("データ保存を中断します"))
                   End Sub)
        Finally
            IO.File.Delete(path)
            Clean()
        End Try
    End Sub

    <Fact>
    Public Sub Reset_BringsDefaultsBackWhenAnsweredOK()
        Ui.Run(Sub()
                   Dim f = Ui.Main()
                   f.Opt_keba1.Checked = True
                   f.Opt_hiritu.Checked = True
                   f.Cbo_pit.Text = "30"
                   f.Chk_siriW.Checked = True
                   Dim changed = Settings(f)
                   ' The queued Cancel declines the reset and keeps the changes. The second click
                   ' has no queued answer and still resets, so an empty queue answers like OK.
                   Ui.Answers.Enqueue(DialogResult.Cancel)
                   f.Cmd_syoki.PerformClick()
                   Assert.Equal(changed, Settings(f))
                   f.Cmd_syoki.PerformClick()
                   Assert.Equal(Defaults, Settings(f))
               End Sub)
    End Sub

    <Fact>
    Public Sub ProductInformation_ShowsVersionAndTrial()
        Ui.Run(Sub()
                   Dim f = Ui.Main()
                   ' Dialog1 is still visible after the click returns and the main form drops
                   ' TopMost. OK hides the dialog and restores TopMost.
                   f.Cmd_Part.PerformClick()
                   Dim d = slope_velnenix_REG.My.MyProject.Forms.Dialog1
                   Try
                       Assert.True(d.Visible)
                       Assert.False(f.TopMost)
                       Assert.Equal("Auto_法面 Ver" & FileVersionInfo.GetVersionInfo(GetType(Form_main).Assembly.Location).FileVersion, d.Lbl_Product.Text)
                       ' regGetDay fills File.regDayname, and the trial expiry shown is that date
                       ' plus 15 days in short date form.
                       File.regGetDay()
                       Assert.Equal("試用版です。試用期限は「" & Date.Parse(File.regDayname).AddDays(15).ToShortDateString & "」です。", d.Lbl_Regist.Text)
                       d.OK_Button.PerformClick()
                       Assert.False(d.Visible)
                       Assert.True(f.TopMost)
                   Finally
                       ' Closing in Finally keeps a failed assert from leaving the dialog open for
                       ' later tests.
                       If Not d.IsDisposed Then d.Close()
                   End Try
               End Sub)
    End Sub

End Class
