' Sets the form's default drawing options and preset dropdown values, and saves the current
' control state to slope.ini in the application folder. set_kihon clears and refills each combo
' box with a stepped series of numbers, picks a default for each, and also sets
' main_Drw_VBA.SleepMilliseconds from the delay combo. out_ini reads the same controls back and
' writes one "key;value" line per setting. The keys run A01 through A43, in a fixed order. out_ini
' reports failure through the shared setErr1 field: it is 0 on success and nonzero after the error
' handler runs.
Partial Class Form_main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each combo is cleared before it is filled, so calling this again does not duplicate entries.
    ''' Each default Text is a value that appears in its own list.
    ''' </summary>
    Private Sub set_kihon()
        Dim i As Integer

        Opt_gen1.Checked = True
        Opt_ObjDraw.Checked = True
        Chk_tanbu.CheckState = System.Windows.Forms.CheckState.Unchecked

        Opt_pit.Checked = True
        ' The list has 62 entries: 1–10 by 1, 20–100 by 10, 200–3000 by 100 and 3500–10000 by 500.
        ' The default 2000 comes from the third range.
        With Me.Cbo_pit
            .Items.Clear()
            For i = 1 To 10
                .Items.Add(CStr(1 * i))
            Next i
            For i = 2 To 10
                .Items.Add(CStr(10 * i))
            Next i
            For i = 2 To 30
                .Items.Add(CStr(100 * i))
            Next i
            ' Starting at 7 makes the first value 3500, just above the previous range's 3000, so
            ' no value repeats.
            For i = 7 To 20
                .Items.Add(CStr(500 * i))
            Next i
            .Text = CStr(2000)
        End With

        ' The list runs 2–10, 20–100 and 200–1000. The default 50 falls in the middle range.
        With Me.Cbo_bunkatu
            .Items.Clear()
            For i = 2 To 10
                .Items.Add(CStr(1 * i))
            Next i
            For i = 2 To 10
                .Items.Add(CStr(10 * i))
            Next i
            For i = 2 To 10
                .Items.Add(CStr(100 * i))
            Next i
            .Text = CStr(50)
        End With

        ' The list runs 1–10, 20–100, 200–1000 and 2000–20000. The default 8000 falls in the last
        ' range.
        With Me.Cbo_henka
            .Items.Clear()
            For i = 1 To 10
                .Items.Add(CStr(1 * i))
            Next i
            For i = 2 To 10
                .Items.Add(CStr(10 * i))
            Next i
            For i = 2 To 10
                .Items.Add(CStr(100 * i))
            Next i
            For i = 2 To 20
                .Items.Add(CStr(1000 * i))
            Next i
            .Text = CStr(8000)
        End With

        With Me.Chk_henka
            .CheckState = System.Windows.Forms.CheckState.Checked
        End With

        With Me.Cbo_henka2
            .Items.Clear()
            For i = 1 To 10
                .Items.Add(CStr(1 * i))
            Next i
            For i = 2 To 10
                .Items.Add(CStr(10 * i))
            Next i
            For i = 2 To 20
                .Items.Add(CStr(100 * i))
            Next i
            .Text = CStr(300)
        End With

        With Me.Chk_henka2
            .CheckState = System.Windows.Forms.CheckState.Checked
        End With

        Opt_haba.Checked = True
        With Me.Cbo_TPB
            .Items.Clear()
            For i = 1 To 10
                .Items.Add(CStr(1 * i))
            Next i
            For i = 2 To 10
                .Items.Add(CStr(10 * i))
            Next i
            For i = 2 To 30
                .Items.Add(CStr(100 * i))
            Next i
            For i = 7 To 20
                .Items.Add(CStr(500 * i))
            Next i
            .Text = CStr(1000)
        End With

        With Me.Cbo_TPH
            .Items.Clear()
            For i = 1 To 10
                .Items.Add(CStr(1 * i))
            Next i
            For i = 2 To 10
                .Items.Add(CStr(10 * i))
            Next i
            ' Starting at 3 gives 150–1000 in steps of 50, which avoids repeating the 100 already
            ' added. The next loop likewise starts at 1500.
            For i = 3 To 20
                .Items.Add(CStr(50 * i))
            Next i
            For i = 3 To 20
                .Items.Add(CStr(500 * i))
            Next i
            .Text = CStr(500)
        End With

        With Me.Cbo_BWritu
            .Items.Clear()
            For i = 1 To 40
                ' Gives two-decimal strings from 0.05 to 2.00 (40 steps of 0.05). The height ratio
                ' list below stops at 1.00.
                .Items.Add(Format((0.05 * i), "0.00"))
            Next i
            .Text = Format(0.6, "0.00")
        End With

        With Me.Cbo_HWritu
            .Items.Clear()
            For i = 1 To 20
                .Items.Add(Format((0.05 * i), "0.00"))
            Next i
            .Text = Format(0.4, "0.00")
        End With

        With Me.Chk_tateline
            .CheckState = System.Windows.Forms.CheckState.Unchecked
        End With

        With Me.Chk_kataW
            .CheckState = System.Windows.Forms.CheckState.Unchecked
        End With
        With Me.Chk_siriW
            .CheckState = System.Windows.Forms.CheckState.Unchecked
        End With

        With Me.Cbo_kataW
            .Items.Clear()
            For i = 1 To 10
                .Items.Add(CStr(1 * i))
            Next i
            For i = 2 To 10
                .Items.Add(CStr(10 * i))
            Next i
            For i = 3 To 20
                .Items.Add(CStr(50 * i))
            Next i
            .Text = CStr(100)
        End With

        With Me.Cbo_siriW
            .Items.Clear()
            For i = 1 To 10
                .Items.Add(CStr(1 * i))
            Next i
            For i = 2 To 10
                .Items.Add(CStr(10 * i))
            Next i
            For i = 3 To 20
                .Items.Add(CStr(50 * i))
            Next i
            .Text = CStr(100)
        End With

        With Me.Combo_Ti
            .Items.Clear()
            For t As Integer = 1 To 10 Step 1
                .Items.Add((t * 100).ToString())
            Next t
            .Text = "200"
            ' Val reads the leading number of the text, so "200" becomes a 200 ms sleep. The value
            ' is applied immediately rather than when the settings are saved.
            main_Drw_VBA.SleepMilliseconds = CInt(Val(.Text))
        End With

    End Sub


    ''' <summary>
    ''' Rewrites slope.ini from the current control state. Any runtime error jumps to jErr1, which
    ''' leaves setErr1 nonzero, so callers can test it after the call.
    ''' </summary>
    Public Sub out_ini()
        setErr1 = 0
        On Error GoTo jErr1

        Dim fileName As String
        Dim fsObj As Object

        fileName = My.Application.Info.DirectoryPath & "\" & "slope.ini"
        fsObj = CreateObject("Scripting.FileSystemObject", "")
        ' CreateTextFile is called with overwrite False, which raises an error if the file already
        ' exists. Deleting it first prevents that error from sending control to jErr1.
        If fsObj.FileExists(fileName) Then
            fsObj.deletefile(fileName)
        End If

        fsObj.CreateTextFile(fileName, False).close()

        fsObj = Nothing

        FileOpen(1, fileName, OpenMode.Output)
        ' Only the first checked option in the group is written. If none is checked, the A01 line
        ' is left out entirely, so a reader cannot assume every key is present.
        If Me.Opt_gen1.Checked = True Then
            PrintLine(1, "A01;gen1")
        ElseIf Me.Opt_gen2.Checked = True Then
            PrintLine(1, "A01;gen2")
        ElseIf Me.Opt_gen3.Checked = True Then
            PrintLine(1, "A01;gen3")
        ElseIf Me.Opt_keba1.Checked = True Then
            PrintLine(1, "A01;keba1")
        ElseIf Me.Opt_keba2.Checked = True Then
            PrintLine(1, "A01;keba2")
        ElseIf Me.Opt_keikaku.Checked = True Then
            PrintLine(1, "A01;keikaku")
        ElseIf Me.Opt_Houdo1.Checked = True Then
            ' The stored token is "Houdo", not the option's control name, and any reader must
            ' match this spelling.
            PrintLine(1, "A01;Houdo")
        End If

        If Me.Opt_Draw4P.Checked = True Then
            PrintLine(1, "A10;Draw4P")
        ElseIf Me.Opt_ObjDraw.Checked = True Then
            PrintLine(1, "A10;ObjDraw")
        End If

        ' Checkboxes are saved as 1 when Checked and 0 otherwise, so an Indeterminate state is
        ' stored as 0.
        If Me.Chk_ObjDEL.CheckState = System.Windows.Forms.CheckState.Checked Then
            PrintLine(1, "A11;1")
        Else
            PrintLine(1, "A11;0")
        End If

        If Me.Chk_tanbu.CheckState = System.Windows.Forms.CheckState.Checked Then
            PrintLine(1, "A12;1")
        Else
            PrintLine(1, "A12;0")
        End If

        If Me.SwapEndsCheck.CheckState = System.Windows.Forms.CheckState.Checked Then
            PrintLine(1, "A13;1")
        Else
            PrintLine(1, "A13;0")
        End If

        ' As with A01, the A20 line is written only if one of the two options is checked.
        If Me.Opt_pit.Checked = True Then
            PrintLine(1, "A20;pit")
        ElseIf Me.Opt_bunkatu.Checked = True Then
            PrintLine(1, "A20;bunkatu")
        End If

        If Me.Chk_henka.CheckState = System.Windows.Forms.CheckState.Checked Then
            PrintLine(1, "A21;1")
        Else
            PrintLine(1, "A21;0")
        End If

        ' Combo text is written exactly as shown, so a value the user typed that is not in the
        ' list is saved too. Empty text produces "A22;".
        PrintLine(1, "A22;" & Me.Cbo_pit.Text)

        PrintLine(1, "A23;" & Me.Cbo_bunkatu.Text)

        PrintLine(1, "A24;" & Me.Cbo_henka.Text)

        If Me.Chk_henka2.CheckState = System.Windows.Forms.CheckState.Checked Then
            PrintLine(1, "A25;1")
        Else
            PrintLine(1, "A25;0")
        End If

        PrintLine(1, "A26;" & Me.Cbo_henka2.Text)

        ' Writes one of three tokens for A30, or no line at all if none of the three options is
        ' checked.
        If Me.Opt_haba.Checked = True Then
            PrintLine(1, "A30;haba")
        ElseIf Me.Opt_habakotei.Checked = True Then
            PrintLine(1, "A30;habakotei")
        ElseIf Me.Opt_hiritu.Checked = True Then
            PrintLine(1, "A30;hiritu")
        End If

        PrintLine(1, "A31;" & Me.Cbo_TPB.Text)

        PrintLine(1, "A32;" & Me.Cbo_TPH.Text)

        ' The ratio combos hold strings produced by Format, so the saved value keeps whatever
        ' decimal separator appears in their text.
        PrintLine(1, "A33;" & Me.Cbo_BWritu.Text)

        PrintLine(1, "A34;" & Me.Cbo_HWritu.Text)

        If Me.Chk_tateline.CheckState = System.Windows.Forms.CheckState.Checked Then
            PrintLine(1, "A35;1")
        Else
            PrintLine(1, "A35;0")
        End If

        '20060517追加

        If Me.Chk_kataW.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' A40–A43 store the two enable flags followed by their two widths, in that order.
            PrintLine(1, "A40;1")
        Else
            PrintLine(1, "A40;0")
        End If

        If Me.Chk_siriW.CheckState = System.Windows.Forms.CheckState.Checked Then
            PrintLine(1, "A41;1")
        Else
            PrintLine(1, "A41;0")
        End If

        PrintLine(1, "A42;" & Me.Cbo_kataW.Text)

        PrintLine(1, "A43;" & Me.Cbo_siriW.Text)

        '20060517追加（ここまで）

        FileClose(1)
        ' Exit Sub stops the success path from falling into the handler, so setErr1 stays 0.
        Exit Sub

jErr1:
        Beep()
        ' The style shows only an OK button, so setErr1 receives MsgBoxResult.Ok (1), which serves
        ' as the failure flag.
        setErr1 = MsgBox("予期せぬエラーが発生しました、データ保存を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「setErr1」", MsgBoxStyle.Question, "エラーが発生しました")
    End Sub

End Class
