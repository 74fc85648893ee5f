' Handles the main form's buttons, key filters and closing for a slope-drawing tool that drives a
' CAD document. The OK button checks that a CAD application, an active document and a drawing name
' exist, then wraps the work in an undo mark. It then runs either the object-pick path (Obj_Draw)
' or the vertex-pick path (Point4_Draw). Both paths follow the same chain: get the top and bottom
' outlines, compute heights, set up the drawing, compute division points, lay out lines and place
' symbols. Each step reports failure through a shared flag, which is checked before the next step
' runs. Combo_Ti sets SleepMilliseconds, the pause used between picks.
Partial Friend Class Form_main
	Inherits System.Windows.Forms.Form

	''=====================================================================================
	''設定ボタン選択
	Private Sub Cmd_siriW_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_siriW.Click
		' TopMost is dropped so the CAD window can take the distance pick. If cancel1 comes back
		' as "1", the form is put back on top and the combo text is left unchanged.
		Me.TopMost = False
		Acad_ctl.Get_DIST_VBA()
		If cancel1 = "1" Then Me.TopMost = True : Exit Sub
		Cbo_siriW.Text = P2_DIST
		Me.TopMost = True
	End Sub
	''=====================================================================================
	''=====================================================================================
	''設定の数字入力情報をテキストボックス枠内にセットする
	''アスキーコード取得の為、0～9の48～57とピリオド46の場合ｖｈの値を再度返還
	Private Sub Cbo_kataW_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cbo_kataW.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Only digits (48–57) and the period (46) survive. For example '-' (45) is below 48 and is
		' not 46, so it becomes 0 and is swallowed. Backspace (8) also falls under this test and
		' is suppressed too.
		If KeyAscii < 48 And KeyAscii <> 46 Then KeyAscii = 0 '方向キーに対応なし
		If KeyAscii > 57 Then KeyAscii = 0
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then  'ヌル文字(キャンセル)の場合は処理しない
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub Cbo_siriW_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cbo_siriW.KeyPress
		' Same filter as Cbo_kataW: any key other than a digit or a period is turned into Chr(0)
		' and marked handled.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii < 48 And KeyAscii <> 46 Then KeyAscii = 0
		If KeyAscii > 57 Then KeyAscii = 0
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then  'ヌル文字(キャンセル)の場合は処理しない
			eventArgs.Handled = True
		End If
	End Sub
	''=====================================================================================
	''=====================================================================================
	''OKボタン選択
	Private Sub Cmd_OK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_OK.Click

		' ErrNo is cleared so the number shown by the catch message reflects only this run.
		ErrNo = 0

		' Each guard leaves before TopMost is touched, so nothing is drawn and the form stays on
		' top when there is no CAD application, document or drawing name.
		If GetAcad() Is Nothing Then
			Exit Sub
		ElseIf GetActiveDocument() Is Nothing Then
			Exit Sub
		ElseIf GetDWGName() Is Nothing Then
			Exit Sub
		End If

		Me.TopMost = False

		''自動作図操作中のクリックを防止する
		ACAD_Activate()

		Try
			' This undo mark encloses the one that Obj_Draw or Point4_Draw opens itself, so the
			' marks are nested. If neither option is checked, an empty mark pair is still written.
			Adoc.StartUndoMark() 'アンドゥパターン設定（開始）
			''2点指定方式+勾配×法長係数

			If Opt_ObjDraw.Checked Then
				Call Obj_Draw()
			ElseIf Opt_Draw4P.Checked Then
				Call Point4_Draw()
			End If

		Catch ex As Exception
			''例外が発生した時の処理
			Beep()
			MsgBox("予期せぬエラーが発生しました、「Auto_法面」を終了します。" & "「" & ErrNo.ToString & "」" & vbCr & "ご迷惑をおかけして申し訳ございません", MsgBoxStyle.Question, "エラーが発生しました")
		Finally
			' Finally runs even after an exception, so the undo mark is always closed and
			' ACAD_Kaiho(False) always runs.
			Adoc.EndUndoMark()  'アンドゥパターン設定（終了）

			ACAD_Kaiho(False)
		End Try

		' This also restores TopMost after an early Exit Sub inside a drawing routine, because
		' such an exit skips that routine's own final TopMost line.
		Me.TopMost = True
	End Sub
	''=====================================================================================
	''キャンセルボタン選択
	Private Sub Cmd_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Cancel.Click
		Beep()
		If MsgBox("「Auto_法面」を終了します、よろしいですか？", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, "Auto_法面") = MsgBoxResult.Ok Then
			' Settings are written by out_ini first. Application.Exit then raises FormClosing with
			' CloseReason.ApplicationExitCall, so the "not saved" confirmation there is not shown
			' a second time.
			Call out_ini()
			Application.Exit()
		End If
	End Sub
	''=====================================================================================
	''初期値に戻す
	Private Sub Cmd_syoki_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_syoki.Click
		Beep()
		If MsgBox("初期設定に戻します、よろしいですか？", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, "Auto_法面") = MsgBoxResult.Ok Then
			set_kihon()
		End If
	End Sub
	''=====================================================================================
	Private Sub Form_main_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' Cancel starts from whatever value the event already carries. It is written back only for
		' user-initiated closes.
		Dim Cancel As Boolean = eventArgs.Cancel
		''最後にディスポーズ
		Call ACAD_Kaiho(True)
		If eventArgs.CloseReason = CloseReason.UserClosing Then
			Beep()
			If MsgBox("「Auto_法面」を終了します現在の設定は保存されません、よろしいですか？", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, "Auto_法面") <> MsgBoxResult.Ok Then
				Cancel = True
			End If
			eventArgs.Cancel = Cancel
		End If
	End Sub
	''=====================================================================================
	Private Sub Combo_Ti_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Combo_Ti.KeyPress

		''0～9、ピリオド及びBackspace以外は入力無効
		If ((e.KeyChar < ChrW(48) Or e.KeyChar > ChrW(57)) And e.KeyChar <> vbBack And e.KeyChar <> ".") Then
			e.Handled = True
		End If
	End Sub

	Private Sub Combo_Ti_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Combo_Ti.SelectedValueChanged
		' Val reads only the leading number and gives 0 for empty text, and CInt rounds half to
		' even, so "12.5" gives 12; a value beyond Integer range is held at Integer.MaxValue.
		SleepMilliseconds = CInt(Math.Min(Val(Combo_Ti.Text), Integer.MaxValue))
	End Sub

	''' <summary>
	''' Repeats the SelectedValueChanged conversion, so typed text and list picks both update
	''' SleepMilliseconds.
	''' </summary>
	Private Sub Combo_Ti_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Combo_Ti.TextChanged
		SleepMilliseconds = CInt(Math.Min(Val(Combo_Ti.Text), Integer.MaxValue))
	End Sub

	Private Sub Combo_Ti_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Combo_Ti.Leave
		' Any value over 10000 ms only triggers a warning. The value is kept and focus still
		' leaves the control.
		If SleepMilliseconds > 10000 Then
			''時間の入力値が大きすぎます。
			MsgBox("作図待機時間が大きすぎます。作図に時間がかかる可能性があります。", MsgBoxStyle.Critical, "作図待機時間確認")
			Exit Sub
		End If
	End Sub

	''DATA SAVEボタン
	Private Sub Cmd_Save_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_Save.Click
		Call Data_Save()
	End Sub

	''DATA LOADボタン
	Private Sub Cmd_Load_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_Load.Click

		Call Data_Load()
	End Sub

	Private Sub Lbl_URL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Lbl_URL.Click
		Process.Start("http://www.slope-cad.example/")
		'リンクをクリックしたときに色が変わるようにする
		Lbl_URL.ForeColor = System.Drawing.Color.Magenta
	End Sub

	Private Sub Cmd_help_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_help.Click
		' The help file is looked up next to the executable through Application.StartupPath, so it
		' must be shipped in that folder.
		Call Process.Start(Application.StartupPath & "\" & "Auto_法面のヘルプ.chm")
	End Sub

	Private Sub Obj_Draw()

		Dim Ten1 As Object = Nothing
		Dim Ten2 As Object = Nothing
		' UnitV is built before the Try and passed to both TopOrLow_length_VBA calls, so both
		' outlines are measured in the same coordinate frame.
		Dim UnitV(,) As Double = MyGetWcsMatrix() 'カレントUCSを逆に返す

		Dim enObject As Object = Nothing

		Me.TopMost = False


		Try
			' An Exit Sub inside this Try still runs Finally, so every early return closes the
			' undo mark. It does skip the TopMost line at the end.
			Adoc.StartUndoMark() 'アンドゥパターン設定（開始）

			' FilterName is shared state, set here before Select_SelectionSet is called for both
			' picks.
			FilterName = "LINE,LWPOLYLINE,ARC"

			Adoc.Utility.Prompt("法肩オブジェクトを選択して下さい。(1個)" & vbCrLf)

			Try
				' A return of 0 from Select_SelectionSet ends the command with no message.
				If Select_SelectionSet(enObject) = 0 Then
					Exit Sub
				End If
				'ポリラインを1個のみ選択する場合は1個以上でエラーとする,''ものが1個の時は次へ

				If enObject.Count > 1 Then
					Call Beep()
					MsgBox("法肩オブジェクトを1個選択して下さい。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "選択確認")
					Exit Sub
				End If

				'''ものが1個の時は次へ
				Ten1 = enObject.item(0)
				' Only the selection set is deleted here. The entity itself stays in Ten1.
				enObject.Delete()

			Catch ex As Exception
				'何があってもエラー時は発生し、ブレークしないためここで操作
				'オブジェクトを閉じる
				If enObject IsNot Nothing Then enObject.Delete()
				' On any error the selection set, if one was created, is removed before leaving,
				' so it is not left open.
				Exit Sub
			End Try

			' This type check runs again on the picked entity, so anything other than a line,
			' lightweight polyline or arc stops the command here.
			Select Case Ten1.ObjectName

				Case "AcDbLine", "AcDbPolyline", "AcDbArc"
				Case Else
					''対象外オブジェクト以上
					Beep()
					MsgBox("ポリライン、線分または円弧を選択して下さい。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "選択確認")
					Exit Sub

			End Select
			System.Threading.Thread.Sleep(SleepMilliseconds)

			Adoc.Utility.Prompt("法尻オブジェクトを選択して下さい。(1個)" & vbCrLf)

			Try
				' enObject still refers to the first set, which was already deleted. The second
				' pick goes through the same variable.
				If Select_SelectionSet(enObject) = 0 Then
					Exit Sub
				End If
				'ポリラインを1個のみ選択する場合は1個以上でエラーとする,''ものが1個の時は次へ

				If enObject.Count > 1 Then
					Call Beep()
					MsgBox("法尻オブジェクトを1個選択して下さい。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "選択確認")
					Exit Sub
				End If

				'''ものが1個の時は次へ
				Ten2 = enObject.item(0)
				enObject.Delete()

			Catch ex As Exception
				'何があってもエラー時は発生し、ブレークしないためここで操作
				'オブジェクトを閉じる
				If enObject IsNot Nothing Then enObject.Delete()
				Exit Sub
			End Try

			Select Case Ten2.ObjectName

				Case "AcDbLine", "AcDbPolyline", "AcDbArc"
				Case Else
					''対象外オブジェクト以上
					Beep()
					MsgBox("ポリライン、線分または円弧を選択して下さい。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "選択確認")
					Exit Sub

			End Select
			System.Threading.Thread.Sleep(SleepMilliseconds)

			''チェックを入れているときは＝判断ではない。”0”チェック入れていない状態＝判断には今までの方式によることとする
			If SwapEndsCheck.CheckState = CheckState.Unchecked Then

				''★通常=2点目（基準となる法面上場、法面下場）を指定するもの(※1点目の情報から勾配が計算される=PLINE方向')
				' ０=高さ求め
				''法肩高さを求める（後でわかるように）
				Call TopOrLow_length_VBA(Ten1, UnitV, "T")
				If Err5 = 1 Then
					Exit Sub
				End If

				' ０=高さ求め
				''法尻高さはあとでわかるように
				Call TopOrLow_length_VBA(Ten2, UnitV, "L")
				If Err5 = 1 Then
					Exit Sub
				End If

			Else
				''チェック ON
				''★勾配指定とする場合、2点目で勾配方向を指定する形。１点目は何処でもよい勾配方向何処でもよい場合
				'０＝高さ求め（後で）
				Call TopOrLow_length_VBA(Ten2, UnitV, "T")
				If Err5 = 1 Then
					Exit Sub
				End If

				'０＝高さ求め（後で）
				Call TopOrLow_length_VBA(Ten1, UnitV, "L")
				If Err5 = 1 Then
					Exit Sub
				End If


			End If '**上記方式と下同

			' Deletion happens only after both heights are computed, because TopOrLow_length_VBA
			' reads the entities first.
			If Chk_ObjDEL.CheckState = CheckState.Checked Then
				'***2点を指定した物体をポイント指定が終えたら削除する
				Ten1.Delete()
				Ten2.Delete()

			End If

			'###高さ勾配が計算できたら大体の面積を計算してみて最小（）縮尺とする。
			CAD_setei_VBA()
			If Err4 = 1 Then Exit Sub


			If Chk_BasePt.Checked Then
				'   ACAD_LINE()及びMid_Pointに乗ってくる点群別途通信用
				BaseSumL = 0  ''L[ｍ]で使用する、距離を算出し足しこんでいく0から計算し直し

				BaseCnt = 0
				BaseL = 0
				Basei = 0
				Call TP_GetDistAtPoint()
				If Err7_1 = 1 Then
					Exit Sub
				End If
			Else
				BaseSumL = 0  ''L[ｍ]で使用する、距離を算出し足しこんでいく0から計算し直し

				BaseCnt = 0
				BaseL = 0
				Basei = 0
			End If

			''基本勾配（ｉリスト三角形）拡張
			If Opt_keikaku.Checked And Opt_hiritu.Checked Then
				Call Plan_TPcal2()
				If Chk_BasePt.Checked And Err6 = 0 Then
					Call Plan_TPcal2_mai()
				End If
			Else

				Call Plan_TPcal_VBA()
			End If

			If Err6 = 1 Then
				Exit Sub
			End If

			' The prompt appears from 1001 top division points upward. For example, 1000 points
			' pass silently, while 1001 asks whether to continue.
			If TpCurrentXs.Count > 1000 Then
				If MsgBox("法肩分割数が、" & TpCurrentXs.Count.ToString & "個を超えています。作図に時間がかかります。続行しますか？" & "(分割数を減らすには最小法幅を大きくして下さい。)", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "分割数警告") = MsgBoxResult.No Then
					Exit Sub
				End If
			End If


			'分割数を計算結果から表示させる
			'１個の場合は-1直後に分割がかかる
			Call Plan_LWcal_kai()
			If Err7 = 1 Then
				Exit Sub
			End If

			' An empty StartPointX after Plan_LWcal_kai means no line could be laid out. In that
			' case the command stops before ENTITIES_kigou_VBA.
			If StartPointX.Count = 0 Then
				Call Beep()
				MsgBox("図形の作成に失敗しました、作図方法を変えて再度行ってみてください。", MsgBoxStyle.Question, "Auto_法面")
				Exit Sub
			End If


			Call ENTITIES_kigou_VBA()
			If Err9 = 1 Then
				Exit Sub
			End If


		Catch ex As Exception
			''例外が発生した時の処理
			Me.TopMost = True
			Beep()
			MsgBox("予期せぬエラーが発生しました、作図を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。" & "エラー「00」", MsgBoxStyle.Question, "エラーが発生しました")

		Finally
			Adoc.EndUndoMark()  'アンドゥパターン設定（終了）

		End Try

		Me.TopMost = True
	End Sub

	Private Sub Point4_Draw()

		Dim Ten1 As Object = Nothing
		Dim Ten2 As Object = Nothing
		Dim UnitV(,) As Double = MyGetWcsMatrix() 'カレントUCSを逆に返す

		Me.TopMost = False


		Try
			Adoc.StartUndoMark() 'アンドゥパターン設定（開始）

			Adoc.Utility.Prompt("法肩の頂点を指定。" & vbCrLf)
			' Point4_Draw differs from Obj_Draw in this step: the two outlines come from vertex
			' picks made by Make_polyDXFout_VBA instead of from selecting entities. Either cancel1
			' = "1" or Err1 = 1 stops the run before the bottom pick.
			Call Make_polyDXFout_VBA(Ten1)
			If cancel1 = "1" Or Err1 = 1 Then
				Exit Sub
			End If
			' This pause uses the SleepMilliseconds value set through Combo_Ti.
			System.Threading.Thread.Sleep(SleepMilliseconds)

			Adoc.Utility.Prompt("法尻の頂点を指定。" & vbCrLf)
			Call Make_polyDXFout_VBA(Ten2)
			If cancel1 = "1" Or Err1 = 1 Then
				Exit Sub
			End If
			System.Threading.Thread.Sleep(SleepMilliseconds)


			''チェックを入れているときは＝判断ではない。”0”チェック入れていない状態＝判断には今までの方式によることとする
			If SwapEndsCheck.CheckState = CheckState.Unchecked Then

				''★通常=2点目（基準となる法面上場、法面下場）を指定するもの(※1点目の情報から勾配が計算される=PLINE方向')
				' ０=高さ求め
				''法肩高さを求める（後でわかるように）
				Call TopOrLow_length_VBA(Ten1, UnitV, "T")
				If Err5 = 1 Then
					Exit Sub
				End If

				' ０=高さ求め
				''法尻高さはあとでわかるように
				Call TopOrLow_length_VBA(Ten2, UnitV, "L")
				If Err5 = 1 Then
					Exit Sub
				End If

			Else
				''チェック ON
				''★勾配指定とする場合、2点目で勾配方向を指定する形。１点目は何処でもよい勾配方向何処でもよい場合
				'０＝高さ求め（後で）
				Call TopOrLow_length_VBA(Ten2, UnitV, "T")
				If Err5 = 1 Then
					Exit Sub
				End If

				'０＝高さ求め（後で）
				Call TopOrLow_length_VBA(Ten1, UnitV, "L")
				If Err5 = 1 Then
					Exit Sub
				End If


			End If '**上記方式と下同

			' The vertex-pick outlines are deleted only after both heights have been computed from
			' them.
			If Chk_ObjDEL.CheckState = CheckState.Checked Then
				'***2点を指定した物体をポイント指定が終えたら削除する
				Ten1.Delete()
				Ten2.Delete()

			End If

			'###高さ勾配が計算できたら大体の面積を計算してみて最小（）縮尺とする。
			CAD_setei_VBA()

			If Err4 = 1 Then
				Exit Sub
			End If


			If Chk_BasePt.Checked Then
				'   ACAD_LINE()及びMid_Pointに乗ってくる点群別途通信用
				BaseSumL = 0  ''L[ｍ]で使用する、距離を算出し足しこんでいく0から計算し直し

				BaseCnt = 0
				BaseL = 0
				Basei = 0
				Call TP_GetDistAtPoint()
				If Err7_1 = 1 Then
					Exit Sub
				End If
			Else
				BaseSumL = 0  ''L[ｍ]で使用する、距離を算出し足しこんでいく0から計算し直し

				BaseCnt = 0
				BaseL = 0
				Basei = 0
			End If


			''基本勾配（ｉリスト三角形）拡張
			If Opt_keikaku.Checked And Opt_hiritu.Checked Then
				Call Plan_TPcal2()
				If Chk_BasePt.Checked And Err6 = 0 Then
					Call Plan_TPcal2_mai()
				End If
			Else

				Call Plan_TPcal_VBA()
			End If

			If Err6 = 1 Then
				Exit Sub
			End If

			If TpCurrentXs.Count > 1000 Then
				If MsgBox("法肩分割数が、" & TpCurrentXs.Count.ToString & "個を超えています。作図に時間がかかります。続行しますか？" & "(分割数を減らすには最小法幅を大きくして下さい。)", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "分割数警告") = MsgBoxResult.No Then
					Exit Sub
				End If
			End If


			'分割数を計算結果から表示させる
			'１個の場合は-1直後に分割がかかる
			Call Plan_LWcal_kai()
			If Err7 = 1 Then
				Exit Sub
			End If


			If StartPointX.Count = 0 Then
				Call Beep()
				MsgBox("図形の作成に失敗しました、作図方法を変えて再度行ってみてください。", MsgBoxStyle.Question, "Auto_法面")
				'中止！
				Exit Sub
			End If

			Call ENTITIES_kigou_VBA()
			If Err9 = 1 Then
				Exit Sub
			End If


		Catch ex As Exception
			''例外が発生した時の処理
			Beep()
			MsgBox("予期せぬエラーが発生しました、作図を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。" & "エラー「00」", MsgBoxStyle.Question, "エラーが発生しました")

		Finally
			Adoc.EndUndoMark()  'アンドゥパターン設定（終了）

		End Try

		' This line is reached only after normal completion or after a caught exception. Any early
		' Exit Sub skips it.
		Me.TopMost = True
	End Sub

End Class
