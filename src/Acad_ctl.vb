Module Acad_ctl

    '図面より取得した距離（数値の文字列）
    Public P2_DIST As String

    '/*******************************************************************************************
    'Type   : Sub
    'Name   : Get_DIST_VBA
    'Data   : 図面より距離を取得しP2_DISTへ　キャンセル・失敗時は cancel1 = 1
    Public Sub Get_DIST_VBA()
        Dim RetDist As Double

        cancel1 = 0

        'AutoCAD接続
        If GetAcad() Is Nothing Then
            cancel1 = 1
            Exit Sub
        ElseIf GetActiveDocument() Is Nothing Then
            cancel1 = 1
            Exit Sub
        End If

        Try
            RetDist = GetAutoVBA.Adoc.Utility.GetDistance(, "距離を指定:")
            P2_DIST = Trim(Str(RetDist))
        Catch ex As Exception
            'Esc・取得失敗
            cancel1 = 1
        End Try
    End Sub

End Module
