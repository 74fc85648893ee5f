' Saves and loads the form's drawing options as text lines of the form "key;value". Data_Save asks
' the user for a .velnenix file and writes one line per option under fixed keys such as A01, A11
' and A31. set_ini reads slope.ini from the executable's folder and sets the matching radio
' buttons, check boxes and combo box texts. Both methods use the same key and value spellings, so
' a saved file renamed to slope.ini loads back. In each method a failure jumps to a local handler
' that beeps, shows a message and stores the message box result in setErr2 or setErr1; both are
' reset to 0 on entry, so a nonzero value after the call marks a failed run.
Partial Friend Class Form_main
    Inherits System.Windows.Forms.Form

    ' ------------------------------------------------------------------------------------------------------------------------
    ' 　機能：設定ファイルを読込み
    ' ------------------------------------------------------------------------------------------------------------------------
    Sub set_ini()
        ' Reset first so that a normal run or a missing file leaves 0. Only ErrHandler sets this
        ' variable, and it sets it to the OK result of the message box (1), because the Question
        ' style alone shows just an OK button.
        setErr2 = 0
        On Error GoTo ErrHandler

        ' Both objects are late-bound COM objects. Member names such as openTextFile, readLine and
        ' AtEndOfStream are resolved at run time, so a misspelt member fails only when that line
        ' runs and then lands in ErrHandler.
        Dim fsObj, buf1 As Object
        ' Loading always reads slope.ini beside the executable. Files written by Data_Save have
        ' the .velnenix extension and a user-chosen path, so they are not read here unless one is
        ' copied to this name.
        Dim str1 As String = My.Application.Info.DirectoryPath & "\slope.ini"
        ' str3 holds the current raw line and str4 the value taken from it.
        Dim str3, str4 As String

        ' オブジェクト生成
        fsObj = CreateObject("Scripting.FileSystemObject")
        ' ファイルの存在チェック
        If Not fsObj.FileExists(str1) Then
            ' A missing file is not treated as an error: every control keeps the value it already
            ' had and setErr2 stays 0.
            GoTo Finish
        End If
        '読み込みファイルオープン  
        buf1 = fsObj.openTextFile(str1)
        '最後の行まで繰り返す  
        Do Until buf1.AtEndOfStream
            '一行を文字列として読み込む  
            str3 = buf1.readLine
            '先頭が「A01;1;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A01;" Then
                ' The key is matched on the first four characters, so the fourth character is
                ' always a ";" and Split returns at least two elements. Index 1 is the text
                ' between the first and second semicolons: "A01;gen2" gives "gen2", "A01;" gives
                ' an empty string, and anything after a second semicolon is dropped.
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Select Case str4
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
                    ' An unknown or empty value selects Opt_gen1, the same button as "gen1". A
                    ' damaged line therefore still leaves a defined choice rather than the
                    ' previous one.
                    Case Else
                        Opt_gen1.Checked = True
                End Select
            End If
            '先頭が「A10;1;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A10;" Then
                ' Each If below is tested against every line, so the blocks are independent. A key
                ' that appears twice takes its last value, and a key missing from the file leaves
                ' its control as it was.
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Select Case str4
                    Case "Draw4P"
                        Opt_Draw4P.Checked = True
                    Case "ObjDraw"
                        Opt_ObjDraw.Checked = True
                    Case Else
                        ' Any value other than "Draw4P" selects Opt_ObjDraw.
                        Opt_ObjDraw.Checked = True
                End Select
            End If
            '先頭が「A11;1;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A11;" Then
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Select Case str4
                    ' For every check box key, only the exact text "0" unchecks the box. Any other
                    ' value, including an empty one or "true", checks it.
                    Case "1"
                        Chk_ObjDEL.CheckState = CheckState.Checked
                    Case "0"
                        Chk_ObjDEL.CheckState = CheckState.Unchecked
                    Case Else
                        Chk_ObjDEL.CheckState = CheckState.Checked
                End Select
            End If
            '先頭が「A12;1;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A12;" Then
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Select Case str4
                    Case "1"
                        Chk_tanbu.CheckState = CheckState.Checked
                    Case "0"
                        Chk_tanbu.CheckState = CheckState.Unchecked
                    Case Else
                        Chk_tanbu.CheckState = CheckState.Checked
                End Select
            End If
            '先頭が「A13;1;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A13;" Then
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Select Case str4
                    Case "1"
                        SwapEndsCheck.CheckState = CheckState.Checked
                    Case "0"
                        SwapEndsCheck.CheckState = CheckState.Unchecked
                    Case Else
                        SwapEndsCheck.CheckState = CheckState.Checked
                End Select
            End If

            '先頭が「A20;1;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A20;" Then
                ' Any value other than "bunkatu" selects Opt_pit.
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Select Case str4
                    Case "pit"
                        Opt_pit.Checked = True
                    Case "bunkatu"
                        Opt_bunkatu.Checked = True
                    Case Else
                        Opt_pit.Checked = True
                End Select
            End If
            '先頭が「A21;1;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A21;" Then
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Select Case str4
                    Case "1"
                        Chk_henka.CheckState = CheckState.Checked
                    Case "0"
                        Chk_henka.CheckState = CheckState.Unchecked
                    Case Else
                        Chk_henka.CheckState = CheckState.Checked
                End Select
            End If
            '先頭が「A22;irokoto;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A22;" Then
                ' Combo box values are copied as text without being checked against the list, so
                ' an empty value clears the box. Because only element 1 is kept, a saved text
                ' containing ";" such as "1;5" is written as "A22;1;5" and reads back as "1".
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Cbo_pit.Text = str4
            End If
            '先頭が「A23;irokoto;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A23;" Then
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Cbo_bunkatu.Text = str4
            End If
            '先頭が「A24;irokoto;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A24;" Then
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Cbo_henka.Text = str4
            End If
            '先頭が「A25;1;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A25;" Then
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Select Case str4
                    Case "1"
                        Chk_henka2.CheckState = CheckState.Checked
                    Case "0"
                        Chk_henka2.CheckState = CheckState.Unchecked
                    Case Else
                        Chk_henka2.CheckState = CheckState.Checked
                End Select
            End If
            '先頭が「A26;irokoto;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A26;" Then
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Cbo_henka2.Text = str4
            End If
            '先頭が「A30;irokoto;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A30;" Then
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Select Case str4
                    ' Any value other than "habakotei" or "hiritu" selects Opt_haba.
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
            '先頭が「A31;irokoto;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A31;" Then
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Cbo_TPB.Text = str4
            End If
            '先頭が「A32;irokoto;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A32;" Then
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Cbo_TPH.Text = str4
            End If
            '先頭が「A33;irokoto;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A33;" Then
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Cbo_BWritu.Text = str4
            End If
            '先頭が「A34;irokoto;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A34;" Then
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Cbo_HWritu.Text = str4
            End If
            '先頭が「A35;1;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A35;" Then
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Select Case str4
                    Case "1"
                        Chk_tateline.CheckState = CheckState.Checked
                    Case "0"
                        Chk_tateline.CheckState = CheckState.Unchecked
                    Case Else
                        Chk_tateline.CheckState = CheckState.Checked
                End Select
            End If
            '先頭が「A40;1;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A40;" Then
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Select Case str4
                    Case "1"
                        Chk_kataW.CheckState = CheckState.Checked
                    Case "0"
                        Chk_kataW.CheckState = CheckState.Unchecked
                    Case Else
                        Chk_kataW.CheckState = CheckState.Checked
                End Select
            End If
            '先頭が「A41;1;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A41;" Then
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Select Case str4
                    Case "1"
                        Chk_siriW.CheckState = CheckState.Checked
                    Case "0"
                        Chk_siriW.CheckState = CheckState.Unchecked
                    Case Else
                        Chk_siriW.CheckState = CheckState.Checked
                End Select
            End If
            '先頭が「A42;irokoto;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A42;" Then
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Cbo_kataW.Text = str4
            End If
            '先頭が「A43;irokoto;」か調べる
            If Microsoft.VisualBasic.Left(str3, 4) = "A43;" Then
                str4 = str3
                '「;」を区切り文字として分割
                str4 = Split(str4, ";")(1)
                '分割後の文字列配列の1番目の要素を取得
                Cbo_siriW.Text = str4
            End If
        Loop
        'ファイルクローズ  
        buf1.Close()
        'オブジェクト破棄。  
        fsObj = Nothing
        ' Exit Sub keeps a normal run from falling into ErrHandler.
        buf1 = Nothing  'バッファクリア
        Exit Sub        'サブルーチンを抜ける。
ErrHandler:
        Beep()
        ' The rest of the file is not read after a failure. Controls already set from earlier
        ' lines keep their new values, and control then falls through Finish to the end of the
        ' sub.
        setErr2 = CShort(MsgBox("予期せぬエラーが発生しました、データ読込みを中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「setErr2」", MsgBoxStyle.Question, "エラーが発生しました"))
        ' buf1 is still Nothing if the failure came before the file was opened, so Close is called
        ' only on a stream that was actually opened.
        If buf1 IsNot Nothing Then buf1.Close()
Finish:
    End Sub
    ' ------------------------------------------------------------------------------------------------------------------------
    ' データをファイルに保存のサブルーチン
    ' ------------------------------------------------------------------------------------------------------------------------
    Private Sub Data_Save()
        ' setErr1 stays 0 on success or cancel and becomes the message box result only in
        ' ErrHandler.
        setErr1 = 0
        On Error GoTo ErrHandler

        ' CommonDialog1Save is used as a save dialog. With OverwritePrompt on, picking an existing
        ' file asks before it is replaced, and the Output mode used below then empties that file
        ' before writing.
        With CommonDialog1Save
            '「ファイルが既に存在します。上書きしますか？」というメッセージボックスを表示する
            .OverwritePrompt = True
            '「保存」ダイアログボックスのタイトルを指定する
            .Title = "作図設定データ保存"
            'ファイルの種類を指定する
            .Filter = "設定データ(*.velnenix)|*.velnenix"
            '最初のファイル名を指定する
            .FileName = "新しいファイル.velnenix"
            ' With DefaultExt set, a name typed without an extension gets .velnenix added by the
            ' dialog.
            .DefaultExt = ".velnenix"
            'ダイアログを表示する
            If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                ' Cancelling writes nothing and leaves setErr1 at 0.
                Exit Sub
            End If
        End With
        Dim IFILES As String
        ' FileName is the full path chosen in the dialog.
        IFILES = CommonDialog1Save.FileName   ' 選択ファイル名

        ' A returned name that is the literal text "False" is treated like a cancel.
        If IFILES = "False" Then
            Exit Sub
        End If
        ' From here on a failure still jumps to ErrHandler, which shows the message and closes
        ' the file; the file then holds only the lines written before the failure.
        On Error GoTo ErrHandler

        ' Writes one "key;value" line per option, e.g. "A11;1" or "A31;" followed by the combo box
        ' text. File number 1 must not already be open elsewhere, or FileOpen fails and
        ' ErrHandler shows the message.
        FileOpen(1, IFILES, OpenMode.Output) ' 出力ファイルオープン
        ' Each radio group writes a line only for its checked button. If no button in a group is
        ' checked, that key is left out, and loading the file then leaves that group unchanged.
        If Opt_gen1.Checked Then
            PrintLine(1, "A01;gen1")
        ElseIf Opt_gen2.Checked Then
            PrintLine(1, "A01;gen2")
        ElseIf Opt_gen3.Checked Then
            PrintLine(1, "A01;gen3")
        ElseIf Opt_keba1.Checked Then
            PrintLine(1, "A01;keba1")
        ElseIf Opt_keba2.Checked Then
            PrintLine(1, "A01;keba2")
        ElseIf Opt_keikaku.Checked Then
            PrintLine(1, "A01;keikaku")
        ElseIf Opt_Houdo1.Checked Then
            PrintLine(1, "A01;Houdo")
        End If
        If Opt_Draw4P.Checked Then
            PrintLine(1, "A10;Draw4P")
        ElseIf Opt_ObjDraw.Checked Then
            PrintLine(1, "A10;ObjDraw")
        End If
        ' Check boxes always write 1 or 0, which matches the rule in set_ini that only "0"
        ' unchecks. An Indeterminate box is not Checked, so it is written as 0 and loads back
        ' unchecked.
        If Chk_ObjDEL.CheckState = CheckState.Checked Then
            PrintLine(1, "A11;1")
        Else
            PrintLine(1, "A11;0")
        End If
        If Chk_tanbu.CheckState = CheckState.Checked Then
            PrintLine(1, "A12;1")
        Else
            PrintLine(1, "A12;0")
        End If
        If SwapEndsCheck.CheckState = CheckState.Checked Then
            PrintLine(1, "A13;1")
        Else
            PrintLine(1, "A13;0")
        End If
        If Opt_pit.Checked Then
            PrintLine(1, "A20;pit")
        ElseIf Opt_bunkatu.Checked Then
            PrintLine(1, "A20;bunkatu")
        End If
        If Chk_henka.CheckState = CheckState.Checked Then
            PrintLine(1, "A21;1")
        Else
            PrintLine(1, "A21;0")
        End If
        ' Combo texts are written as they are: a text of "50" gives "A22;50", and an empty text
        ' gives "A22;", which loads back as an empty box.
        PrintLine(1, "A22;" & Cbo_pit.Text)
        PrintLine(1, "A23;" & Cbo_bunkatu.Text)
        PrintLine(1, "A24;" & Cbo_henka.Text)
        If Chk_henka2.CheckState = CheckState.Checked Then
            PrintLine(1, "A25;1")
        Else
            PrintLine(1, "A25;0")
        End If
        PrintLine(1, "A26;" & Cbo_henka2.Text)
        If Opt_haba.Checked Then
            PrintLine(1, "A30;haba")
        ElseIf Opt_habakotei.Checked Then
            PrintLine(1, "A30;habakotei")
        ElseIf Opt_hiritu.Checked Then
            PrintLine(1, "A30;hiritu")
        End If
        PrintLine(1, "A31;" & Cbo_TPB.Text)
        PrintLine(1, "A32;" & Cbo_TPH.Text)
        PrintLine(1, "A33;" & Cbo_BWritu.Text)
        PrintLine(1, "A34;" & Cbo_HWritu.Text)
        If Chk_tateline.CheckState = CheckState.Checked Then
            PrintLine(1, "A35;1")
        Else
            PrintLine(1, "A35;0")
        End If
        If Chk_kataW.CheckState = CheckState.Checked Then
            PrintLine(1, "A40;1")
        Else
            PrintLine(1, "A40;0")
        End If
        If Chk_siriW.CheckState = CheckState.Checked Then
            PrintLine(1, "A41;1")
        Else
            PrintLine(1, "A41;0")
        End If
        PrintLine(1, "A42;" & Cbo_kataW.Text)
        PrintLine(1, "A43;" & Cbo_siriW.Text)
        PrintLine(1, "A44;" & Combo_Ti.Text)
' Reached after the last line is written.
Finish:
        ' Closing file number 1 flushes the written lines and frees the number for the next save.
        FileClose(1)
        IFILES = ""
        Exit Sub
ErrHandler:
        Beep()
        ' As in set_ini, the stored value is the OK result of the message box, so setErr1 becomes
        ' nonzero only here.
        setErr1 = CShort(MsgBox("予期せぬエラーが発生しました、データ保存を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「setErr1」", MsgBoxStyle.Question, "エラーが発生しました"))
        ' The file is closed after the message. After a failed write the first close fails as well
        ' and only a second one releases the file, so errors are passed over from here on.
        On Error GoTo -1
        On Error Resume Next
        FileClose(1) : FileClose(1)
    End Sub
End Class
