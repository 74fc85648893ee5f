' Restores this form's drawing settings from a user-chosen .velnenix text file, and opens a second
' dialog on request. Data_Load reads the file line by line through the late-bound
' Scripting.FileSystemObject. For each line whose first four characters match a known key, it
' takes the text between the first and second semicolons. It writes that text into a radio button,
' check box or combo box, or into SleepMilliseconds for key A44. Runtime errors go to an On Error
' handler that shows a message and stores its result in setErr2. Cmd_Part_Click clears this form's
' TopMost flag before showing Dialog1 modelessly.
Partial Friend Class Form_main
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lets the user pick a .velnenix settings file and applies each keyed line to the matching control
    ''' on this form. Keys not listed are ignored, missing keys leave their control unchanged, and
    ''' if a key appears twice the later line wins.
    ''' </summary>
    Public Sub Data_Load()
        ' setErr2 is reset first, so it stays 0 after any run that never reaches ErrHandler and
        ' holds the message box result after one that does.
        setErr2 = 0
        ' Any runtime error from here on jumps to ErrHandler. Controls already set by earlier
        ' lines keep their new values, so a failed load can leave the form partly updated.
        On Error GoTo ErrHandler
        ' With CheckFileExists and CheckPathExists set, the dialog itself rejects names that do
        ' not exist, so an OK result normally carries an existing file.
        With CommonDialog1Open
            .CheckFileExists = True
            .CheckPathExists = True
            .ShowReadOnly = False
            .Filter = "設定データ(*.velnenix)|*.velnenix" 'ﾌｨﾙﾀ
            .Title = "作図設定データを開く" 'ﾀｲﾄﾙ
            .FileName = ".velnenix" '初期表示
            ' Cancelling returns before any file is opened, which leaves every control exactly as
            ' it was.
            If .ShowDialog <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        End With
        ' Both variables are Object and late-bound, so openTextFile, readLine and the other
        ' members are resolved at run time. tsOpen starts as Nothing, which ErrHandler checks when
        ' an error happens before the stream is opened.
        Dim fsoOpen, tsOpen As Object
        Dim FilePath As String : FilePath = CommonDialog1Open.FileName
        If FilePath = "" Then GoTo Finish
        fsoOpen = CreateObject("Scripting.FileSystemObject")

        ' The file can disappear between the dialog closing and this check. That case ends quietly
        ' through Finish, with no message.
        If fsoOpen.FileExists(FilePath) = False Then
            GoTo Finish
        End If
        ' Called with only a path, openTextFile opens the file for reading with its default text
        ' format.
        tsOpen = fsoOpen.openTextFile(FilePath)
        Dim rec As String
        ' Every line is tested against every key in turn. A line with no known prefix, such as a
        ' blank or a comment line, is skipped without notice.
        While Not tsOpen.AtEndOfStream
            rec = tsOpen.readLine 'レコードの読み込み

            ' The four-character prefix includes the semicolon. "A01;gen2" matches here, but
            ' "A010;x" does not, and a line shorter than four characters simply compares unequal.
            If Microsoft.VisualBasic.Left(rec, 4) = "A01;" Then
                Dim words As String
                words = rec
                ' Once the prefix has matched, the semicolon guarantees Split returns at least two
                ' elements, so index 1 always exists. "A01;gen2;x" yields "gen2", and "A01;"
                ' yields an empty string.
                words = Split(words, ";")(1)
                ' Any unrecognised or empty value falls to Case Else and selects gen1. Setting
                ' Checked on one radio button clears the others in the same container.
                Select Case words
                    Case "gen1"
                        Opt_gen1.Checked = True
                    Case "gen2"
                        Opt_gen2.Checked = True
                    Case "gen3"
                        Opt_gen3.Checked = True
                    Case "keba1"
                        Opt_keba1.Checked = True
                    Case "keba2"
                        Opt_keba2.Checked = True
                    Case "keikaku"
                        Opt_keikaku.Checked = True
                    Case "Houdo"
                        Opt_Houdo1.Checked = True
                    Case Else
                        Opt_gen1.Checked = True
                End Select
            End If
            If Microsoft.VisualBasic.Left(rec, 4) = "A10;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                ' An unknown value for A10 selects ObjDraw, the same as an explicit "ObjDraw".
                Select Case words
                    Case "Draw4P"
                        Opt_Draw4P.Checked = True
                    Case "ObjDraw"
                        Opt_ObjDraw.Checked = True
                    Case Else
                        Opt_ObjDraw.Checked = True
                End Select
            End If
            If Microsoft.VisualBasic.Left(rec, 4) = "A11;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                ' Check-box keys follow one rule: "0" unchecks, while "1" or any other value,
                ' including an empty one, checks the box.
                Select Case words
                    Case "1"
                        Chk_ObjDEL.CheckState = System.Windows.Forms.CheckState.Checked
                    Case "0"
                        Chk_ObjDEL.CheckState = System.Windows.Forms.CheckState.Unchecked
                    Case Else
                        Chk_ObjDEL.CheckState = System.Windows.Forms.CheckState.Checked
                End Select
            End If
            If Microsoft.VisualBasic.Left(rec, 4) = "A12;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                Select Case words
                    Case "1"
                        Chk_tanbu.CheckState = System.Windows.Forms.CheckState.Checked
                    Case "0"
                        Chk_tanbu.CheckState = System.Windows.Forms.CheckState.Unchecked
                    Case Else
                        Chk_tanbu.CheckState = System.Windows.Forms.CheckState.Checked
                End Select
            End If
            If Microsoft.VisualBasic.Left(rec, 4) = "A13;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                Select Case words
                    Case "1"
                        SwapEndsCheck.CheckState = System.Windows.Forms.CheckState.Checked
                    Case "0"
                        SwapEndsCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
                    Case Else
                        SwapEndsCheck.CheckState = System.Windows.Forms.CheckState.Checked
                End Select
            End If
            'sanan ----------------------------------------
            If Microsoft.VisualBasic.Left(rec, 4) = "A20;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                ' An unknown value for A20 falls back to pit.
                Select Case words
                    Case "pit"
                        Opt_pit.Checked = True
                    Case "bunkatu"
                        Opt_bunkatu.Checked = True
                    Case Else
                        Opt_pit.Checked = True
                End Select
            End If
            If Microsoft.VisualBasic.Left(rec, 4) = "A21;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                Select Case words
                    Case "1"
                        Chk_henka.CheckState = System.Windows.Forms.CheckState.Checked
                    Case "0"
                        Chk_henka.CheckState = System.Windows.Forms.CheckState.Unchecked
                    Case Else
                        Chk_henka.CheckState = System.Windows.Forms.CheckState.Checked
                End Select
            End If
            If Microsoft.VisualBasic.Left(rec, 4) = "A22;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                ' Combo-box keys copy the field verbatim, with no number or range check. "A22;"
                ' therefore sets the text to an empty string.
                Cbo_pit.Text = words
            End If
            If Microsoft.VisualBasic.Left(rec, 4) = "A23;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                Cbo_bunkatu.Text = words
            End If
            If Microsoft.VisualBasic.Left(rec, 4) = "A24;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                Cbo_henka.Text = words
            End If
            If Microsoft.VisualBasic.Left(rec, 4) = "A25;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                Select Case words
                    Case "1"
                        Chk_henka2.CheckState = System.Windows.Forms.CheckState.Checked
                    Case "0"
                        Chk_henka2.CheckState = System.Windows.Forms.CheckState.Unchecked
                    Case Else
                        Chk_henka2.CheckState = System.Windows.Forms.CheckState.Checked
                End Select
            End If
            If Microsoft.VisualBasic.Left(rec, 4) = "A26;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                Cbo_henka2.Text = words
            End If
            If Microsoft.VisualBasic.Left(rec, 4) = "A30;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                ' A30 chooses among three radio buttons, and an unknown value falls back to haba.
                Select Case words
                    Case "haba"
                        Opt_haba.Checked = True
                    Case "habakotei"
                        Opt_habakotei.Checked = True
                    Case "hiritu"
                        Opt_hiritu.Checked = True
                    Case Else
                        Opt_haba.Checked = True
                End Select
            End If
            If Microsoft.VisualBasic.Left(rec, 4) = "A31;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                Cbo_TPB.Text = words
            End If
            If Microsoft.VisualBasic.Left(rec, 4) = "A32;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                Cbo_TPH.Text = words
            End If
            If Microsoft.VisualBasic.Left(rec, 4) = "A33;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                Cbo_BWritu.Text = words
            End If
            If Microsoft.VisualBasic.Left(rec, 4) = "A34;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                Cbo_HWritu.Text = words
            End If
            If Microsoft.VisualBasic.Left(rec, 4) = "A35;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                Select Case words
                    Case "1"
                        Chk_tateline.CheckState = System.Windows.Forms.CheckState.Checked
                    Case "0"
                        Chk_tateline.CheckState = System.Windows.Forms.CheckState.Unchecked
                    Case Else
                        Chk_tateline.CheckState = System.Windows.Forms.CheckState.Checked
                End Select
            End If
            ' Keys A40 to A43 pair two check boxes with two combo boxes, but each key is applied
            ' independently. A file may set a combo's text while leaving its check box untouched.
            If Microsoft.VisualBasic.Left(rec, 4) = "A40;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                Select Case words
                    Case "1"
                        Chk_kataW.CheckState = System.Windows.Forms.CheckState.Checked
                    Case "0"
                        Chk_kataW.CheckState = System.Windows.Forms.CheckState.Unchecked
                    Case Else
                        Chk_kataW.CheckState = System.Windows.Forms.CheckState.Checked
                End Select
            End If
            If Microsoft.VisualBasic.Left(rec, 4) = "A41;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                Select Case words
                    Case "1"
                        Chk_siriW.CheckState = System.Windows.Forms.CheckState.Checked
                    Case "0"
                        Chk_siriW.CheckState = System.Windows.Forms.CheckState.Unchecked
                    Case Else
                        Chk_siriW.CheckState = System.Windows.Forms.CheckState.Checked
                End Select
            End If
            If Microsoft.VisualBasic.Left(rec, 4) = "A42;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                Cbo_kataW.Text = words
            End If
            If Microsoft.VisualBasic.Left(rec, 4) = "A43;" Then
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                Cbo_siriW.Text = words
            End If
            'tanbu-siyou
            If Microsoft.VisualBasic.Left(rec, 4) = "A44;" Then
                ' A44 is the only key that affects anything beyond a control: it also sets
                ' SleepMilliseconds.
                Dim words As String
                words = rec
                words = Split(words, ";")(1)
                Combo_Ti.Text = words
                ' Val reads only the leading number: "250" gives 250, "250ms" gives 250, and "abc"
                ' or "" gives 0, and a value beyond Integer range is held at Integer.MaxValue.
                ' Combo_Ti still shows the raw text.
                SleepMilliseconds = Math.Min(Val(words), Integer.MaxValue)
            End If
        End While
        ' Reached only on a full read. The error path goes straight to ErrHandler, which closes
        ' the file after its message.
        tsOpen.Close()
        ' The references are released only on the normal path. Finish is shared with the
        ' empty-path and missing-file exits, which never opened a stream.
        fsoOpen = Nothing
        tsOpen = Nothing
Finish: 
        ' FilePath is local, so clearing it has no effect outside this call.
        FilePath = ""
        Exit Sub
ErrHandler: 
        ' The message is shown with the Question style and only an OK button, so setErr2 receives
        ' the OK result. vbCr breaks the message onto two lines.
        Beep() : setErr2 = MsgBox("予期せぬエラーが発生しました、データ読込みを中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「setErr2」", MsgBoxStyle.Question, "エラーが発生しました")
        ' The stream is closed here only if it was opened. The Sub then ends without resuming, so
        ' lines after the failing one are never applied.
        If tsOpen IsNot Nothing Then tsOpen.Close()
    End Sub


    ''' <summary>
    ''' Opens Dialog1 without blocking this form's event handling.
    ''' </summary>
    Private Sub Cmd_Part_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Part.Click

        ' While TopMost is True this form stays above non-topmost windows, so clearing it first
        ' lets Dialog1 appear in front of it.
        Me.TopMost = False
        ' Show is modeless and returns at once, so this form stays usable while Dialog1 is open.
        Dialog1.Show()

    End Sub


End Class
