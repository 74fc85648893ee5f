' Reads a DXF text file, named by DXFout_name, into module-level arrays in two matching passes,
' top and low. Each Listup routine skips to the line starting with ENTITIES and copies every line
' through ENDSEC into its array. It then trims the array and sets LINETYPE from the first group
' code 0 pair. The low pass also keeps the header lines, and everything after ENDSEC through EOF.
' Each datalist routine must run after its Listup, because it reads the array and count left
' there. LINETYPE, objTYPE and the error flags are shared, so the later pass overwrites them.
Partial Module main_Drw_VBA

    'ファイル選択
    Public DXFout_name As String
    Public strFileName As String
    Public objTYPE As String

    ''' <summary>
    ''' Used here only to count the file's lines for sizing the arrays; the lines themselves are
    ''' read through FileSystemObject.
    ''' </summary>
    Public Enc As Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")

    'エラー
    Public Err1 As Integer
    ''' <summary>
    ''' Err2 and Err3 are the error flags of the Listup and datalist routines. Each routine resets
    ''' its flag to 0 on entry. On error the flag takes the MsgBox result, which is OK for the
    ''' single-button Question style, so callers can test it for nonzero.
    ''' </summary>
    Public Err2 As Integer
    Public Err3 As Integer
    Public Err4 As Integer
    Public Err5 As Integer
    Public Err6 As Integer
    Public Err7 As Integer
    Public Err8 As Integer
    Public Err9 As Integer
    Public Err10 As Integer
    Public Err7_1 As Integer

    '正誤フラグ
    Public cancel1 As Integer

    Public TpCurrentX As Double
    Public TpCurrentY As Double
    Public TpCurrentAngle As Double
    Public LwCurrentX As Double
    Public LwCurrentY As Double
    Public LwIntersectX As Double
    Public LwIntersectY As Double

    Public Ans_TPL As Double
    Public Ans_LWL As Double

    'その他
    Public BLOKNAME As String
    'System Variables
    Public CLAYER
    Public CELTYPE
    Public CECOLOR
    Public LUNITS
    Public ANGBASE
    Public ANGDIR
    Public AUNITS
    Public AUPREC
    Public CELWEIGHT
    Public LINETYPE
    Public LUPREC

    Public max As Integer
    Public pChar As String

    ''' <summary>
    ''' Lst_Top and Lst_Low hold the raw ENTITIES section lines, from the line after ENTITIES
    ''' through ENDSEC; TopCnt and LowCnt hold their last index.
    ''' </summary>
    Public Lst_Top() As String
    Public Lst_Low() As String
    ''' <summary>
    ''' Lst_TopData and Lst_LowData hold the same lines from the first group code 10 on, without the
    ''' closing 0 and ENDSEC pair.
    ''' </summary>
    Public Lst_TopData() As String
    Public Lst_LowData() As String
    Public Lst_TopLL() As Double
    Public Lst_LowLL() As Double
    Public TpIntersectXArray() As Double
    Public TpIntersectYArray() As Double
    Public LwIntersectXArray() As Double
    Public LwIntersectYArray() As Double

    'カウンタ
    Public TopCnt As Integer
    Public LowCnt As Integer
    Public TopDataCnt As Integer
    Public LowDataCnt As Integer
    Public TopLLCnt As Integer
    Public LowLLCnt As Integer
    Public ErrNo As Integer
    Public SleepMilliseconds As Integer

    '方向ベクトル
    Public Dire_dx As Double
    Public Dire_dy As Double

    '楕円中心座標(X・Y)
    Public BasePtX As Double
    Public BasePtY As Double

    '加工区間
    Public BaseL As Double
    Public BaseSumL As Double
    Public Basei As Integer
    Public BaseCnt As Integer

    '加工開始点
    Public StartSumL As Double
    Public StartL As Double
    Public Starti As Integer

    '加工終了点
    Public EndSumL As Double
    Public EndL As Double
    Public Endi As Integer

    Public Lst_ENTITIE As New List(Of String)
    ''' <summary>
    ''' Filled only by low_Listup: Lst_HEADER gets every line up to and including ENTITIES, and
    ''' Lst_OBJECT every line after ENDSEC through EOF.
    ''' </summary>
    Public Lst_HEADER As New List(Of String)
    Public Lst_BLOCK As New List(Of String)
    Public Lst_OBJECT As New List(Of String)
    Public TpPointXList As New List(Of Double)
    Public TpPointYList As New List(Of Double)
    Public LwPointXList As New List(Of Double)
    Public LwPointYList As New List(Of Double)
    Public TpPointTypeList As New List(Of String)
    Public LwPointTypeList As New List(Of String)
    Public TpPointDistanceList As New List(Of Double)
    Public LwPointDistanceList As New List(Of Double)
    Public TpCurrentXs As New List(Of Double)
    Public TpCurrentYs As New List(Of Double)
    Public LwCurrentXs As New List(Of Double)
    Public LwCurrentYs As New List(Of Double)
    Public StartPointX As New List(Of Double)
    Public StartPointY As New List(Of Double)
    Public BottomEdgeX As New List(Of Double)
    Public BottomEdgeY As New List(Of Double)
    Public Lst_HANDEL As New List(Of Double)
    Public TpCurrentIndices As New List(Of Integer)

    '件数
    Private SetLiip As Double
    Private SetCnti As Integer

    Private coord As New Class_coord

    Sub top_Listup()
        Err2 = Nothing
        On Error GoTo error_handler
        ' Sized to the whole file's line count, so the section copy below cannot outgrow it; the
        ' array is trimmed afterwards.
        ReDim Lst_Top(0 To UBound(IO.File.ReadAllLines(DXFout_name, Enc)))

        Dim file As String = DXFout_name
        Dim fso = CreateObject("Scripting.FileSystemObject")
        Dim objFile = fso.openTextFile(file)
        Dim data As String
        Dim i As Integer

        ' The ENTITIES line is consumed but not stored, so Lst_Top(0) is the line after it.
        Do Until objFile.AtEndOfStream()
            data = objFile.readLine
            If Left(data, 8) = "ENTITIES" Then
                Exit Do
            End If
        Loop

        TopCnt = 0

        ' The ENDSEC line is stored before the loop exits, so it becomes the last element.
        Do Until objFile.AtEndOfStream()
            data = objFile.readLine
            Lst_Top(TopCnt) = data
            TopCnt = TopCnt + 1
            If Left(data, 6) = "ENDSEC" Then
                Exit Do
            End If
        Loop

        ' TopCnt was incremented after the last store, so this turns it from a count into the
        ' index of the ENDSEC line.
        TopCnt = TopCnt - 1

        ReDim Preserve Lst_Top(0 To TopCnt)

        objFile.Close()
        objFile = Nothing

        ' Scans the even indices, where group codes sit, for the first code 0 and takes the name
        ' on the next line; for a section starting 0, LINE, LINETYPE becomes LINE. If no even line
        ' is 0, LINETYPE ends empty.
        For i = 0 To TopCnt
            If Not i Mod 2 = 1 Then
                If Trim(Lst_Top(i)) = "0" Then
                    LINETYPE = Trim(Lst_Top(i + 1))
                    Exit Sub
                Else
                    LINETYPE = ""
                End If
            End If
        Next

        Exit Sub

' The arrays may be left partly filled when execution reaches here.
error_handler:
        Beep()
        Err2 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「2」", MsgBoxStyle.Question, "エラーが発生しました")

    End Sub

    Sub low_Listup()

        Err2 = Nothing
        On Error GoTo error_handler

        ReDim Lst_Low(0 To UBound(IO.File.ReadAllLines(DXFout_name, Enc)))

        Lst_ENTITIE.Clear()
        Lst_HEADER.Clear()
        Lst_OBJECT.Clear()
        LowCnt = 0

        Dim file As String = DXFout_name
        Dim fso = CreateObject("Scripting.FileSystemObject")
        Dim objFile = fso.openTextFile(file)
        Dim data As String
        Dim i As Integer

        ' Unlike the top pass, the skipped header lines are kept, ENTITIES included.
        Do Until objFile.AtEndOfStream()
            data = objFile.readLine
            Lst_HEADER.Add(data)
            If Left(data, 8) = "ENTITIES" Then
                Exit Do
            End If
        Loop

        Do Until objFile.AtEndOfStream()
            data = objFile.readLine
            Lst_Low(LowCnt) = data
            LowCnt = LowCnt + 1
            If Left(data, 6) = "ENDSEC" Then
                Exit Do
            End If
        Loop

        LowCnt = LowCnt - 1

        ReDim Preserve Lst_Low(0 To LowCnt)

        ' Resumes right after ENDSEC, so the remaining lines through EOF land in Lst_OBJECT in
        ' file order.
        Do Until objFile.AtEndOfStream()
            data = objFile.readLine
            Lst_OBJECT.Add(data)
            If Left(data, 3) = "EOF" Then
                Exit Do
            End If
        Loop

        objFile.Close()
        objFile = Nothing

        For i = 0 To LowCnt
            If Not i Mod 2 = 1 Then
                If Trim(Lst_Low(i)) = "0" Then
                    LINETYPE = Trim(Lst_Low(i + 1))
                    Exit Sub
                Else
                    LINETYPE = ""
                End If
            End If
        Next

        Exit Sub

error_handler:
        Beep()
        Err2 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「2」", MsgBoxStyle.Question, "エラーが発生しました")

    End Sub

    Sub top_datalist()

        Dim SkipData As Integer
        Dim i As Integer
        Err3 = Nothing
        On Error GoTo error_handler
        ' Sized from TopCnt, so top_Listup must have filled Lst_Top first.
        ReDim Lst_TopData(0 To TopCnt)
        TopDataCnt = 0

        ' In a normal entity list this is the name that follows the first group code 0.
        objTYPE = Lst_Top(1)

        ' Only even indices are tested; if no code 10 is found, SkipData stays 0 and copying
        ' starts at the first line.
        For i = 1 To TopCnt
            If Not i Mod 2 = 1 Then
                If Trim(Lst_Top(i)) = "10" Then
                    SkipData = i
                    Exit For
                End If
            End If
        Next

        For i = SkipData To TopCnt - 2
            Lst_TopData(TopDataCnt) = Lst_Top(i)
            TopDataCnt = TopDataCnt + 1
        Next

        TopDataCnt = TopDataCnt - 1
        ReDim Preserve Lst_TopData(0 To TopDataCnt)

        Exit Sub

error_handler:
        Beep()
        Err3 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「3」", MsgBoxStyle.Question, "エラーが発生しました")

    End Sub

    Sub low_datalist()

        Dim SkipData As Integer
        Dim i As Integer
        Err3 = Nothing
        On Error GoTo error_handler
        ReDim Lst_LowData(0 To LowCnt)
        LowDataCnt = 0

        ' Overwrites the objTYPE set by top_datalist, so whichever datalist runs last decides it.
        objTYPE = Lst_Low(1)

        For i = 1 To LowCnt
            If Not i Mod 2 = 1 Then
                If Trim(Lst_Low(i)) = "10" Then
                    SkipData = i
                    Exit For
                End If
            End If
        Next

        ' Same bounds as the top pass: from the first even code 10 up to two lines before ENDSEC.
        For i = SkipData To LowCnt - 2
            Lst_LowData(LowDataCnt) = Lst_Low(i)
            LowDataCnt = LowDataCnt + 1
        Next

        LowDataCnt = LowDataCnt - 1
        ReDim Preserve Lst_LowData(0 To LowDataCnt)

        Exit Sub

error_handler:
        Beep()
        Err3 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「3」", MsgBoxStyle.Question, "エラーが発生しました")

    End Sub

End Module
