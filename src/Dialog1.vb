Public Class Dialog1

    Private Sub Dialog1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '製品名とバージョン（Form_main と同じ読み方）
        Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location)
        Lbl_Product.Text = My.Application.Info.Title & " Ver" & fvi.FileVersion

        '登録状態（パスワードの入力・登録はここでは行わない）
        If File.regTyp = 1 Then
            Lbl_Regist.Text = "製品登録済みです。"
            Exit Sub
        End If

        File.regGetDay()
        Dim tday4 As Date = Date.Parse(File.regDayname).AddDays(File.telm)     '使用開始日＋試用期間
        If tday4 > Date.Today Then
            Lbl_Regist.Text = "試用版です。試用期限は「" & tday4.ToShortDateString & "」です。"
        Else
            Lbl_Regist.Text = "試用期間を過ぎています。パスワードを入手してください。"
        End If

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        Me.Close()
        Form_main.TopMost = True

    End Sub

End Class
