''' <summary>
''' Keeps one late-bound AutoCAD application and its active document in shared fields. GetAcad must
''' run first and GetActiveDocument second, because the later members read Acad and Adoc and do not
''' reconnect. Screen selection filters on FilterName as DXF code 0 into one fixed-name selection
''' set. The matrix helpers build 4×4 arrays whose columns are the axes and the origin, and
''' ChgWCS_from_Ocs and ChgUCS use them to move points between coordinate systems. ACAD_Kaiho clears
''' the shared references when work ends.
''' </summary>
Module GetAutoVBA

    'AutoCAD ActiveX（遅延バインディング）
    Public Acad As Object           'アプリケーション
    Public Adoc As Object           'アクティブドキュメント

    '選択セットのフィルター（DXFコード 0）
    Public FilterName As String

    '/*******************************************************************************************
    'Type   : Function
    'Name   : GetAcad
    'Data   : 起動中のAutoCADを取得、無い場合は起動する
    Public Function GetAcad() As Object
        Try
            ' GetObject with no path attaches to a running instance, and CreateObject starts a new
            ' one only if that fails; if both fail, Acad ends as Nothing.
            Acad = GetObject(, "AutoCAD.Application")
        Catch ex As Exception
            Try
                Acad = CreateObject("AutoCAD.Application")
            Catch ex2 As Exception
                Acad = Nothing
            End Try
        End Try

        ' Callers get Nothing back after the message box, so they must check the result before
        ' using it.
        If Acad Is Nothing Then
            Beep()
            MsgBox("AutoCADに接続できません。AutoCADを起動してから再度実行して下さい。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Auto_法面")
        End If
        GetAcad = Acad
    End Function

    '/*******************************************************************************************
    'Type   : Function
    'Name   : GetActiveDocument
    'Data   : アクティブドキュメントの取得
    Public Function GetActiveDocument() As Object
        Try
            ' If Acad is Nothing, this member access throws and the catch returns Nothing, so
            ' GetAcad has to succeed first.
            Adoc = Acad.ActiveDocument
        Catch ex As Exception
            Adoc = Nothing
        End Try
        GetActiveDocument = Adoc
    End Function

    '/*******************************************************************************************
    'Type   : Function
    'Name   : GetDWGName
    'Data   : 図面名の取得
    Public Function GetDWGName() As String
        Try
            ' Returns Nothing when no document is attached, because the Adoc access then throws.
            GetDWGName = Adoc.Name
        Catch ex As Exception
            GetDWGName = Nothing
        End Try
    End Function

    '/*******************************************************************************************
    'Type   : Sub
    'Name   : ACAD_Activate
    'Data   : AutoCADを前面に出す（失敗しても続行）
    Public Sub ACAD_Activate()
        ' Any failure here is ignored, for example when AppActivate finds no window with that
        ' caption.
        Try
            Acad.Visible = True
            AppActivate(CStr(Acad.Caption))
        Catch ex As Exception
        End Try
    End Sub

    '/*******************************************************************************************
    'Type   : Sub
    'Name   : ACAD_Kaiho
    'Data   : 解放　all = True の時はアプリケーションも解放
    Public Sub ACAD_Kaiho(all As Boolean)
        ' Release is called only for real COM objects, but the field is cleared either way, so
        ' later calls see Nothing.
        If Adoc IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(Adoc) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Adoc)
        End If
        Adoc = Nothing
        ' With all False the application stays attached, so GetActiveDocument can be called again
        ' without reconnecting.
        If all = True Then
            If Acad IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(Acad) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(Acad)
            End If
            Acad = Nothing
        End If
    End Sub

    '/*******************************************************************************************
    'Type   : Function
    'Name   : Select_SelectionSet
    'Data   : 画面上で選択（FilterNameのオブジェクトのみ）　戻り値：選択数（キャンセル・失敗は0）
    Public Function Select_SelectionSet(ByRef SSet As Object) As Integer
        Dim FilterType(0) As Short
        Dim FilterData(0) As Object

        Select_SelectionSet = 0
        Try
            '同名の選択セットが残っている場合は削除
            For Each SSet_i In Adoc.SelectionSets
                ' A set left under this name by an earlier call is deleted, so the name is free
                ' for the Add below.
                If SSet_i.Name = "Auto_SSET" Then
                    SSet_i.Delete()
                    Exit For
                End If
            Next
            SSet = Adoc.SelectionSets.Add("Auto_SSET")

            ' DXF code 0 is the entity type, so only objects whose type matches FilterName can be
            ' picked. A cancel or an error lands in the catch and returns 0, but SSet may already
            ' hold the new set.
            FilterType(0) = 0
            FilterData(0) = FilterName
            SSet.SelectOnScreen(FilterType, FilterData)

            Select_SelectionSet = SSet.Count
        Catch ex As Exception
            Select_SelectionSet = 0
        End Try
    End Function

    '/*******************************************************************************************
    'Type   : Function
    'Name   : MyGetWcsMatrix
    'Data   : 世界座標系（単位行列 4×4）
    Public Function MyGetWcsMatrix() As Double(,)
        ' A new Double array is all zeros, so only the diagonal needs setting.
        Dim RetMatrix(3, 3) As Double
        RetMatrix(0, 0) = 1
        RetMatrix(1, 1) = 1
        RetMatrix(2, 2) = 1
        RetMatrix(3, 3) = 1
        MyGetWcsMatrix = RetMatrix
    End Function

    '/*******************************************************************************************
    'Type   : Function
    'Name   : MyGetUcsMatrix
    'Data   : 現在のUCS（4×4）　列0:X軸 列1:Y軸 列2:Z軸 列3:原点
    Public Function MyGetUcsMatrix() As Double(,)
        Dim RetMatrix(3, 3) As Double
        Dim UcsOrg() As Double = Adoc.GetVariable("UCSORG")
        Dim UcsX() As Double = Adoc.GetVariable("UCSXDIR")
        Dim UcsY() As Double = Adoc.GetVariable("UCSYDIR")
        ' UcsZ is X × Y, filled below. Example: X = (1,0,0) and Y = (0,1,0) give Z = (0,0,1).
        Dim UcsZ(2) As Double
        Dim i As Integer

        'Z = X × Y
        UcsZ(0) = UcsX(1) * UcsY(2) - UcsX(2) * UcsY(1)
        UcsZ(1) = UcsX(2) * UcsY(0) - UcsX(0) * UcsY(2)
        UcsZ(2) = UcsX(0) * UcsY(1) - UcsX(1) * UcsY(0)

        ' Column i holds axis i and column 3 the origin. Row 3 stays zero except (3,3).
        For i = 0 To 2
            RetMatrix(i, 0) = UcsX(i)
            RetMatrix(i, 1) = UcsY(i)
            RetMatrix(i, 2) = UcsZ(i)
            RetMatrix(i, 3) = UcsOrg(i)
        Next i
        RetMatrix(3, 3) = 1
        MyGetUcsMatrix = RetMatrix
    End Function

    '/*******************************************************************************************
    'Type   : Function
    'Name   : MyGetOcsMatrix
    'Data   : オブジェクト座標系（任意軸アルゴリズム）（4×4）原点0
    Public Function MyGetOcsMatrix(Normal() As Double) As Double(,)
        Dim RetMatrix(3, 3) As Double
        Dim Ax(2) As Double, Ay(2) As Double
        Dim Lng As Double
        Dim i As Integer

        ' When Normal is close to world Z (both x and y under 1/64), world Y × N is used,
        ' otherwise world Z × N. Example: N = (0,0,1) gives Ax = (1,0,0), and then Ay = N × Ax =
        ' (0,1,0).
        If Math.Abs(Normal(0)) < 1 / 64 And Math.Abs(Normal(1)) < 1 / 64 Then
            'Ax = Wy × N
            Ax(0) = Normal(2)
            Ax(1) = 0
            Ax(2) = -Normal(0)
        Else
            'Ax = Wz × N
            Ax(0) = -Normal(1)
            Ax(1) = Normal(0)
            Ax(2) = 0
        End If
        ' Only Ax is scaled to unit length, and Normal is used as given. A zero Normal makes Lng 0
        ' and fills the axes with NaN.
        Lng = Math.Sqrt(Ax(0) * Ax(0) + Ax(1) * Ax(1) + Ax(2) * Ax(2))
        Ax(0) = Ax(0) / Lng
        Ax(1) = Ax(1) / Lng
        Ax(2) = Ax(2) / Lng

        'Ay = N × Ax
        Ay(0) = Normal(1) * Ax(2) - Normal(2) * Ax(1)
        Ay(1) = Normal(2) * Ax(0) - Normal(0) * Ax(2)
        Ay(2) = Normal(0) * Ax(1) - Normal(1) * Ax(0)

        For i = 0 To 2
            RetMatrix(i, 0) = Ax(i)
            RetMatrix(i, 1) = Ay(i)
            RetMatrix(i, 2) = Normal(i)
        Next i
        ' Column 3 stays zero, so the OCS origin is the WCS origin.
        RetMatrix(3, 3) = 1
        MyGetOcsMatrix = RetMatrix
    End Function

    '/*******************************************************************************************
    'Type   : Function
    'Name   : EqMatrix_4to4
    'Data   : 4×4行列の比較（全要素が許容範囲内で一致すれば真）
    Public Function EqMatrix_4to4(Matrix1(,) As Double, Matrix2(,) As Double) As Boolean
        Dim i As Integer, j As Integer

        ' The result starts True, and the first element pair that differs returns False at once.
        EqMatrix_4to4 = True
        For i = 0 To 3
            For j = 0 To 3
                If NEqual(Matrix1(i, j), Matrix2(i, j)) = False Then
                    EqMatrix_4to4 = False
                    Exit Function
                End If
            Next j
        Next i
    End Function

    '/*******************************************************************************************
    'Type   : Function
    'Name   : NEqual
    'Data   : 許容範囲内で等しければ真
    Public Function NEqual(v1 As Double, v2 As Double) As Boolean
        Dim Chk As Double = 0.000000001   '/*(誤差による違いとみなす許容範囲) */

        ' The test is strict, so a difference of exactly 1e-9 counts as unequal.
        If System.Math.Abs(v1 - v2) < Chk Then
            NEqual = True
        Else
            NEqual = False
        End If
    End Function

    '/*******************************************************************************************
    'Type   : Function
    'Name   : ChgWCS_from_Ocs
    'Data   : OCS→WCS　pt = {x, y, 高度}
    Public Function ChgWCS_from_Ocs(pt() As Double, Normal() As Double) As Double()
        ' Only the 3×3 axis part is applied, since the OCS origin is zero. Example: N = (0,0,1)
        ' and pt = (2,3,5) give (2,3,5).
        Dim OcsMatrix(,) As Double = MyGetOcsMatrix(Normal)
        Dim RetPt(2) As Double
        Dim i As Integer

        For i = 0 To 2
            RetPt(i) = pt(0) * OcsMatrix(i, 0) + pt(1) * OcsMatrix(i, 1) + pt(2) * OcsMatrix(i, 2)
        Next i
        ChgWCS_from_Ocs = RetPt
    End Function

    '/*******************************************************************************************
    'Type   : Function
    'Name   : ChgUCS
    'Data   : WCS→現在のUCS
    Public Function ChgUCS(pt() As Double) As Double()
        ' The UCS is read again on every call, so Adoc must be set.
        Dim UcsMatrix(,) As Double = MyGetUcsMatrix()
        Dim RetPt(2) As Double
        Dim Dp(2) As Double
        Dim i As Integer

        ' The UCS origin is subtracted first. Example: origin (10,0,0), identity axes and pt
        ' (12,3,0) give Dp = (2,3,0), which is the result.
        For i = 0 To 2
            Dp(i) = pt(i) - UcsMatrix(i, 3)
        Next i
        ' Each result coordinate is the dot product of Dp with UCS column i, which is the
        ' transpose of the axis part; this undoes the UCS only when the axes are unit length and
        ' perpendicular.
        For i = 0 To 2
            RetPt(i) = Dp(0) * UcsMatrix(0, i) + Dp(1) * UcsMatrix(1, i) + Dp(2) * UcsMatrix(2, i)
        Next i
        ChgUCS = RetPt
    End Function

End Module
