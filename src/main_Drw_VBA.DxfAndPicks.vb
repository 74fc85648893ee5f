' Builds the text of a DXF file as lists of group-code and value strings, writes it to disk, and
' collects polyline points picked in the drawing editor. Mak_BLOCK takes a block name from the
' form's option buttons, inserts a matching BLOCK_RECORD into Lst_HEADER and fills Lst_BLOCK with
' the block definition. WriteDxfFile writes Lst_HEADER, then Lst_BLOCK for the block options, then
' Lst_ENTITIE and Lst_OBJECT to DXFout_name, so the block output is right only when Mak_BLOCK has
' already filled those lists. Make_polyDXFout_VBA gathers picked points into a flat X,Y array for
' LwPlinePlot. NoriL measures from one point to where it meets a line or arc segment, and leaves
' that point in LwIntersectX/Y.
Partial Module main_Drw_VBA

    'ブロック外観Make 2019_11_04α
    Public Sub Mak_BLOCK()
        ' Cleared first because every branch below only appends, so a second call would otherwise
        ' stack a second block definition after the first.
        Lst_BLOCK.Clear()

        ' Handles are numbered from the last entry of Lst_HANDEL, which must not be empty or the
        ' index becomes -1 and throws. Trace with a last handle of 100: d_now becomes 101, the
        ' BLOCK_RECORD gets Hex(102) = "66", d_now then becomes 103, and the BLOCK entity starts
        ' at Hex(104) = "68".
        Dim d_now As Single = Lst_HANDEL(Lst_HANDEL.Count - 1)
        d_now = d_now + 1

        ' The first match wins, in the order gen1, gen2, gen3, keba2; when none of these options
        ' is checked, BLOKNAME keeps whatever value it already had.
        If Form_main.Opt_gen1.Checked = True Then
            BLOKNAME = "sibgen_1"

        ElseIf Form_main.Opt_gen2.Checked = True Then
            BLOKNAME = "sibgen_2"

        ElseIf Form_main.Opt_gen3.Checked = True Then
            BLOKNAME = "sibgen_3"

        ElseIf Form_main.Opt_keba2.Checked = True Then
            BLOKNAME = "sibkeba_2"
        End If

        '============================================
        '↓"BLOCKS"の上にブロック名を作成
        '============================================
        For k As Integer = 0 To Lst_HEADER.Count - 1

            ' Only the first "BLOCKS" entry is used. Exit For is what stops the loop, because the
            ' 12 inserted strings push that entry forward to k + 12, and the loop, whose bound was
            ' fixed at the start, could reach it again and insert a second record.
            If Lst_HEADER(k) = "BLOCKS" Then
                With Lst_HEADER

                    ' Insertion starts at index k - 7, seven entries ahead of "BLOCKS", so the
                    ' header needs at least seven entries before that string or Insert throws. The
                    ' twelve strings are one BLOCK_RECORD entry as code/value pairs: 5 the handle,
                    ' two 100 subclass markers, 2 the block name and 340 a zero pointer.
                    .Insert(k - 8 + 1, "0")
                    .Insert(k - 8 + 2, "BLOCK_RECORD")
                    .Insert(k - 8 + 3, "5")
                    .Insert(k - 8 + 4, Hex(d_now + 1))
                    .Insert(k - 8 + 5, "100")
                    .Insert(k - 8 + 6, "AcDbSymbolTableRecord")
                    .Insert(k - 8 + 7, "100")
                    .Insert(k - 8 + 8, "AcDbBlockTableRecord")
                    .Insert(k - 8 + 9, "2")
                    .Insert(k - 8 + 10, BLOKNAME)
                    .Insert(k - 8 + 11, "340")
                    .Insert(k - 8 + 12, "0")

                    ' After this step d_now + 1 lies two above the record's handle (record 102,
                    ' BLOCK 104 in the trace above), so the block's handles never reuse the
                    ' record's.
                    d_now = d_now + 2

                    Exit For
                End With
            End If
        Next

        '↑ ブロック名の決定
        '============================================
        If Form_main.Opt_gen1.Checked = True Then

            'genのブロック外観１タイプ
            With Lst_BLOCK
                ' Every branch writes the same pattern: a BLOCK header with base point 0,0,0 and
                ' the name under codes 2 and 3, then LINE entities on layer 0 whose linetype and
                ' colour (62 = 0) come from the block, then ENDBLK, then a 0/ENDSEC pair.
                ' WriteDxfFile places this list right after the header minus its last six entries.
                .Add("0")
                .Add("BLOCK")
                .Add("5")
                .Add(Hex(d_now + 1))        ' Line3450_一意データの設定1及び集計
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("100")
                .Add("AcDbBlockBegin")
                .Add("2")
                .Add(BLOKNAME)
                .Add("70")
                .Add("0")
                .Add("10")
                .Add("0")
                .Add("20")
                .Add("0")
                .Add("30")
                .Add("0")
                .Add("3")
                .Add(BLOKNAME)
                .Add("1")
                .Add("")
                '====================
                .Add("0")
                ' gen1 draws three vertical strokes centred on y = 0, each shorter than the one
                ' before: x = 0 from -0.5 to 0.5, x = 0.2 from -0.3 to 0.3, and x = 0.4 from -0.1
                ' to 0.1.
                .Add("LINE")
                .Add("5")
                .Add(Hex(d_now + 2))
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("6")
                .Add("ByBlock")
                .Add("62")
                .Add("0")
                .Add("370")
                ' -2 is the DXF lineweight value for ByBlock, so the lineweight of each insert
                ' applies to this stroke.
                .Add("-2")
                .Add("100")
                .Add("AcDbLine")
                .Add("10")
                .Add("0")
                .Add("20")
                .Add("-0.5")
                .Add("30")
                .Add("0")
                .Add("11")
                .Add("0")
                .Add("21")
                .Add("0.5")
                .Add("31")
                .Add("0")
                '====================
                .Add("0")
                .Add("LINE")
                .Add("5")
                .Add(Hex(d_now + 3))
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("6")
                .Add("ByBlock")
                .Add("62")
                .Add("0")
                .Add("370")
                .Add("-2")
                .Add("100")
                .Add("AcDbLine")
                .Add("10")
                .Add("0.2")
                .Add("20")
                .Add("-0.3")
                .Add("30")
                .Add("0")
                .Add("11")
                .Add("0.2")
                .Add("21")
                .Add("0.3")
                .Add("31")
                .Add("0")
                '====================
                .Add("0")
                .Add("LINE")
                .Add("5")
                .Add(Hex(d_now + 4))
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("6")
                .Add("ByBlock")
                .Add("62")
                .Add("0")
                .Add("370")
                .Add("-2")
                .Add("100")
                .Add("AcDbLine")
                .Add("10")
                .Add("0.4")
                .Add("20")
                .Add("-0.1")
                .Add("30")
                .Add("0")
                .Add("11")
                .Add("0.4")
                .Add("21")
                .Add("0.1")
                .Add("31")
                .Add("0")
                '====================
                .Add("0")
                ' ENDBLK takes the next handle after the last line, so gen1 uses five consecutive
                ' handles, d_now + 1 to d_now + 5.
                .Add("ENDBLK")
                .Add("5")
                .Add(Hex(d_now + 5))        ' Line3450_一意データの設定2
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("100")
                .Add("AcDbBlockEnd")
                '====================
                .Add("0")
                .Add("ENDSEC")
            End With
        End If

        ' gen2 uses eight handles, d_now + 1 to d_now + 8. It keeps the long stroke at x = 0 and
        ' the shorter strokes at 0.2 and 0.4, and joins them with the diagonals
        ' (0,0.5)-(0.2,-0.3), (0.2,0.3)-(0.4,-0.1) and (0.4,0.1)-(0.5,0).
        If Form_main.Opt_gen2.Checked = True Then

            'ブロック外観２タイプ（逆向き）
            With Lst_BLOCK
                .Add("0")
                .Add("BLOCK")
                .Add("5")
                .Add(Hex(d_now + 1))        ' Line3450_一意データの設定1及び集計
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("100")
                .Add("AcDbBlockBegin")
                .Add("2")
                .Add(BLOKNAME)
                .Add("70")
                .Add("0")
                .Add("10")
                .Add("0")
                .Add("20")
                .Add("0")
                .Add("30")
                .Add("0")
                .Add("3")
                .Add(BLOKNAME)
                .Add("1")
                .Add("")
                '====================
                .Add("0")
                .Add("LINE")
                .Add("5")
                .Add(Hex(d_now + 2))
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("6")
                .Add("ByBlock")
                .Add("62")
                .Add("0")
                .Add("370")
                .Add("-2")
                .Add("100")
                .Add("AcDbLine")
                .Add("10")
                .Add("0")
                .Add("20")
                .Add("-0.5")
                .Add("30")
                .Add("0")
                .Add("11")
                .Add("0")
                .Add("21")
                .Add("0.5")
                .Add("31")
                .Add("0")
                '====================
                .Add("0")
                .Add("LINE")
                .Add("5")
                .Add(Hex(d_now + 3))
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("6")
                .Add("ByBlock")
                .Add("62")
                .Add("0")
                .Add("370")
                .Add("-2")
                .Add("100")
                .Add("AcDbLine")
                .Add("10")
                .Add("0")
                .Add("20")
                .Add("0.5")
                .Add("30")
                .Add("0")
                .Add("11")
                .Add("0.2")
                .Add("21")
                .Add("-0.3")
                .Add("31")
                .Add("0")
                '====================
                .Add("0")
                .Add("LINE")
                .Add("5")
                .Add(Hex(d_now + 4))
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("6")
                .Add("ByBlock")
                .Add("62")
                .Add("0")
                .Add("370")
                .Add("-2")
                .Add("100")
                .Add("AcDbLine")
                .Add("10")
                .Add("0.2")
                .Add("20")
                .Add("-0.3")
                .Add("30")
                .Add("0")
                .Add("11")
                .Add("0.2")
                .Add("21")
                .Add("0.3")
                .Add("31")
                .Add("0")
                '====================
                .Add("0")
                .Add("LINE")
                .Add("5")
                .Add(Hex(d_now + 5))
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("6")
                .Add("ByBlock")
                .Add("62")
                .Add("0")
                .Add("370")
                ' -1 is the DXF lineweight value for ByLayer, so this diagonal and the last one
                ' follow layer 0's lineweight instead of the insert's.
                .Add("-1")
                .Add("100")
                .Add("AcDbLine")
                .Add("10")
                .Add("0.2")
                .Add("20")
                .Add("0.3")
                .Add("30")
                .Add("0")
                .Add("11")
                .Add("0.4")
                .Add("21")
                .Add("-0.1")
                .Add("31")
                .Add("0")
                '====================
                .Add("0")
                .Add("LINE")
                .Add("5")
                .Add(Hex(d_now + 6))
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("6")
                .Add("ByBlock")
                .Add("62")
                .Add("0")
                .Add("370")
                .Add("-2")
                .Add("100")
                .Add("AcDbLine")
                .Add("10")
                .Add("0.4")
                .Add("20")
                .Add("-0.1")
                .Add("30")
                .Add("0")
                .Add("11")
                .Add("0.4")
                .Add("21")
                .Add("0.1")
                .Add("31")
                .Add("0")
                '====================
                .Add("0")
                .Add("LINE")
                .Add("5")
                .Add(Hex(d_now + 7))
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("6")
                .Add("ByBlock")
                .Add("62")
                .Add("0")
                .Add("370")
                .Add("-1")
                .Add("100")
                .Add("AcDbLine")
                .Add("10")
                .Add("0.4")
                .Add("20")
                .Add("0.1")
                .Add("30")
                .Add("0")
                .Add("11")
                .Add("0.5")
                .Add("21")
                .Add("0")
                .Add("31")
                .Add("0")
                '====================
                .Add("0")
                .Add("ENDBLK")
                .Add("5")
                .Add(Hex(d_now + 8))        ' Line3450_一意データの設定2
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("100")
                .Add("AcDbBlockEnd")
                '====================
                .Add("0")
                .Add("ENDSEC")
            End With
        End If

        ' gen3 has just two full-length strokes, at x = 0 and x = 0.2, both from y = -0.5 to 0.5,
        ' and uses handles d_now + 1 to d_now + 4.
        If Form_main.Opt_gen3.Checked = True Then

            'ブロック外観３タイプ（初代・ヒゲなし）
            With Lst_BLOCK
                .Add("0")
                .Add("BLOCK")
                .Add("5")
                .Add(Hex(d_now + 1))        ' Line3450_一意データの設定1及び集計
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("100")
                .Add("AcDbBlockBegin")
                .Add("2")
                .Add(BLOKNAME)
                .Add("70")
                .Add("0")
                .Add("10")
                .Add("0")
                .Add("20")
                .Add("0")
                .Add("30")
                .Add("0")
                .Add("3")
                .Add(BLOKNAME)
                .Add("1")
                .Add("")
                '====================
                .Add("0")
                .Add("LINE")
                .Add("5")
                .Add(Hex(d_now + 2))
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("6")
                .Add("ByBlock")
                .Add("62")
                .Add("0")
                .Add("370")
                .Add("-2")
                .Add("100")
                .Add("AcDbLine")
                .Add("10")
                .Add("0")
                .Add("20")
                .Add("-0.5")
                .Add("30")
                .Add("0")
                .Add("11")
                .Add("0")
                .Add("21")
                .Add("0.5")
                .Add("31")
                .Add("0")
                '====================
                .Add("0")
                .Add("LINE")
                .Add("5")
                .Add(Hex(d_now + 3))
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("6")
                .Add("ByBlock")
                .Add("62")
                .Add("0")
                .Add("370")
                .Add("-2")
                .Add("100")
                .Add("AcDbLine")
                .Add("10")
                .Add("0.2")
                .Add("20")
                .Add("-0.5")
                .Add("30")
                .Add("0")
                .Add("11")
                .Add("0.2")
                .Add("21")
                .Add("0.5")
                .Add("31")
                .Add("0")
                '====================
                .Add("0")
                .Add("ENDBLK")
                .Add("5")
                .Add(Hex(d_now + 4))        ' Line3450_一意データの設定2
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("100")
                .Add("AcDbBlockEnd")
                '====================
                .Add("0")
                .Add("ENDSEC")
            End With
        End If

        '===================================================================
        ' ケーバ２型
        '===================================================================

        If Form_main.Opt_keba2.Checked = True Then

            'ブロック外観１タイプ
            With Lst_BLOCK
                ' keba2 is a short vertical tick at x = 0 from y = -0.05 to 0.05, plus three lines
                ' that all end at (1,0) and start from (0,0), (0,-0.05) and (0,0.05), so they fan
                ' out from that tip. It uses handles d_now + 1 to d_now + 6.
                .Add("0")
                .Add("BLOCK")
                .Add("5")
                .Add(Hex(d_now + 1))        ' Line3450_一意データの設定1及び集計
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("100")
                .Add("AcDbBlockBegin")
                .Add("2")
                .Add(BLOKNAME)
                .Add("70")
                .Add("0")
                .Add("10")
                .Add("0")
                .Add("20")
                .Add("0")
                .Add("30")
                .Add("0")
                .Add("3")
                .Add(BLOKNAME)
                .Add("1")
                .Add("")
                '====================
                .Add("0")
                .Add("LINE")
                .Add("5")
                .Add(Hex(d_now + 2))
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("6")
                .Add("ByBlock")
                .Add("62")
                .Add("0")
                .Add("370")
                .Add("-2")
                .Add("100")
                .Add("AcDbLine")
                .Add("10")
                .Add("0")
                .Add("20")
                .Add("-0.05")
                .Add("30")
                .Add("0")
                .Add("11")
                .Add("0")
                .Add("21")
                .Add("0.05")
                .Add("31")
                .Add("0")
                '====================
                .Add("0")
                .Add("LINE")
                .Add("5")
                .Add(Hex(d_now + 3))
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("6")
                .Add("ByBlock")
                .Add("62")
                .Add("0")
                .Add("370")
                .Add("-2")
                .Add("100")
                .Add("AcDbLine")
                .Add("10")
                .Add("0")
                .Add("20")
                .Add("0")
                .Add("30")
                .Add("0")
                .Add("11")
                .Add("1")
                .Add("21")
                .Add("0")
                .Add("31")
                .Add("0")
                '====================
                .Add("0")
                .Add("LINE")
                .Add("5")
                .Add(Hex(d_now + 4))
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("6")
                .Add("ByBlock")
                .Add("62")
                .Add("0")
                .Add("370")
                .Add("-2")
                .Add("100")
                .Add("AcDbLine")
                .Add("10")
                .Add("0")
                .Add("20")
                .Add("-0.05")
                .Add("30")
                .Add("0")
                .Add("11")
                .Add("1")
                .Add("21")
                .Add("0")
                .Add("31")
                .Add("0")
                '====================
                .Add("0")
                .Add("LINE")
                .Add("5")
                .Add(Hex(d_now + 5))
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("6")
                .Add("ByBlock")
                .Add("62")
                .Add("0")
                .Add("370")
                .Add("-2")
                .Add("100")
                .Add("AcDbLine")
                .Add("10")
                .Add("0")
                .Add("20")
                .Add("0.05")
                .Add("30")
                .Add("0")
                .Add("11")
                .Add("1")
                .Add("21")
                .Add("0")
                .Add("31")
                .Add("0")
                '====================
                .Add("0")
                .Add("ENDBLK")
                .Add("5")
                .Add(Hex(d_now + 6))        ' Line3450_一意データの設定2
                .Add("100")
                .Add("AcDbEntity")
                .Add("8")
                .Add("0")
                .Add("100")
                .Add("AcDbBlockEnd")
                '====================
                .Add("0")
                .Add("ENDSEC")
            End With
        End If
    End Sub
    '***************************************************************************
    '   DXF空生成処理コード
    '   出力先のDXFファイルを置き換え作成
    '   2019_10_23　α６
    '***************************************************************************
    Public Sub WriteDxfFile()
        Dim fsObj As Object
        Dim cnt As Integer
        Dim fileflg As Boolean = False
        ' Reset so a caller can tell afterwards whether this run reached ErrLine. There Err10
        ' takes MsgBox's return value, which for this OK-only box is vbOK (1), never 0.
        Err10 = 0

        ' From here, any runtime error, including file-system and write failures, jumps to
        ' ErrLine.
        On Error GoTo ErrLine

        '////////////////////////////////////////////////////////////////////////////////////////////////////
        ' DXFファイル新規作成

        strFileName = DXFout_name

        ' A late-bound Scripting.FileSystemObject removes any old file and creates an empty one.
        ' The writing itself goes through FileOpen/PrintLine on file number 1, which must not
        ' already be in use.
        fsObj = CreateObject("Scripting.FileSystemObject", "")
        ' ファイルがあれば消す
        If fsObj.FileExists(strFileName) = True Then
            fsObj.deletefile(strFileName)
        End If
        ' DXF空作成
        fsObj.CreateTextFile(strFileName, False).Close
        fsObj = Nothing

        ' DXF書き込み用のファイルオープン
        FileOpen(1, strFileName, OpenMode.Output)      ' FileOpen番号:1
        ' fileflg marks that file number 1 is open, so the handler closes it only when FileOpen
        ' has succeeded.
        fileflg = True  ' Line3462-10276_書き込み中し中断用

        '////////////////////////////////////////////////////////////////////////////////////////////////////
        ' ヘッダー情報書込み  Line5100-6500_ヘッダーの完成
        If Form_main.Opt_keikaku.Checked = True Or Form_main.Opt_keba1.Checked = True Or Form_main.Opt_Houdo1.Checked = True Then
            ' For the keikaku, keba1 and Houdo1 options, the header is written whole and no block
            ' is written.
            For cnt = 0 To Lst_HEADER.Count - 1

                PrintLine(1, Lst_HEADER(cnt))
            Next
        Else
            ' Otherwise the upper bound Count - 7 leaves out the header's last six entries: 100
            ' entries write indices 0 to 93. Lst_BLOCK follows, ending with its own 0/ENDSEC pair.
            For cnt = 0 To Lst_HEADER.Count - 7
                PrintLine(1, Lst_HEADER(cnt))
            Next
            ' ブロック外観データ書込み
            For cnt = 0 To Lst_BLOCK.Count - 1
                PrintLine(1, Lst_BLOCK(cnt))
            Next
        End If

        '////////////////////////////////////////////////////////////////////////////////////////////////////
        ' オブジェクト情報書込み Line4010-5050_各データの作成
        For cnt = 0 To Lst_ENTITIE.Count - 1

            ' The order is header, block, entities, objects. This method adds no section markers
            ' of its own, so each list must already hold complete DXF text.
            PrintLine(1, Lst_ENTITIE(cnt))
        Next

        '////////////////////////////////////////////////////////////////////////////////////////////////////
        ' テーブル・ページャー情報書込み Line1500-4000_オブジェクトの完成
        For cnt = 0 To Lst_OBJECT.Count - 1

            PrintLine(1, Lst_OBJECT(cnt))
        Next

        ' Cleared before closing, so an error raised by FileClose itself does not lead the handler
        ' to close the file a second time.
        fileflg = False ' Line3462-10276_書き込み正常処理完了

        FileClose(1)    '書き込みファイルクローズ  Line5100-6500_ヘッダーの完成

        Exit Sub
ErrLine:
        Beep()
        Err10 = MsgBox("予期せぬエラーが発生しました、データ作成を中断します。" & ControlChars.Cr & "ご迷惑をおかけして申し訳ございません。エラー「10」", vbQuestion, "エラーが発生しました")

        If fileflg = True Then  ' Line3462-10276_書き込み中し中断用

            FileClose(1)        '項目抽出_I/Oエラー！  Line5100-6500_ヘッダーの完成
        End If
        Exit Sub
    End Sub
    '/*******************************************************************************************
    'Type   : Sub
    'Name   : Make_polyDXFout_VBA
    'Data   : LWポリライン・２次元ポリライン作成　DXFファイル出力用データ作成 VBA
    Public Sub Make_polyDXFout_VBA(ByRef PolyObj) '戻り値_入力
        ' Retnum is the point GetPoint returns; bbp is the copy passed back as the base point of
        ' the next prompt.
        Dim Retnum() As Double
        Dim Cnt As Integer = 0
        Dim Pcnt As Integer = 0
        ' Code is the current point capacity. Objinf holds Code * 2 + 2 numbers, that is Code + 1
        ' points as X, Y pairs, so 10 gives indices 0 to 21 and room for 11 points.
        Dim Code As Integer = 10            ' 入力最大数

        Dim Hcode As Integer = Code         ' 入力最大数 保存用
        Dim bbp() As Double                 ' 配列_一時保存用

        ' Both matrices are read once, before any point is picked, and every pick is compared
        ' against these same values.
        Dim RetMatrix(,) As Double = MyGetWcsMatrix()        '世界座標系のDCS
        Dim RetUcsMatrix(,) As Double = MyGetUcsMatrix()     '直交現在座標のDCS取得

        Dim Objinf(Code * 2 + 1) As Double        '配列宣言（ 入力最大数 * 2 + 2 ）

        ' Fixed style values passed to LwPlinePlot: an empty layer name, colour 0, linetype
        ' ByLayer, an empty lineweight and scale 1.
        Dim zLayNa As String = ""
        Dim zColor As Integer = 0
        Dim zLType As String = "ByLayer"
        Dim zLwei As String = ""
        Dim zScale As Double = 1

        ' Reset so the caller can read the outcome: cancel1 = 1 means no point was picked, and a
        ' non-zero Err1 means the outer handler ran.
        cancel1 = 0
        Err1 = 0

        Try
            While True
                Try

                    ' The first prompt has no base point; each later prompt passes bbp, the
                    ' previous point, as its base.
                    If Cnt = 0 Then
                        'WCS_座標取得
                        Retnum = GetAutoVBA.Adoc.Utility.GetPoint(, "始点を指定:")
                    Else
                        Retnum = GetAutoVBA.Adoc.Utility.GetPoint(bbp, "次の点を指定:")
                    End If

                    System.Threading.Thread.Sleep(SleepMilliseconds)
                Catch ex As System.Exception
                    ' Any exception from GetPoint or the pause ends picking and keeps the points
                    ' taken so far. Apart from a No answer below, this is the only way out of
                    ' While True.
                    Exit While
                End Try

                '座標値判定

                If EqMatrix_4to4(RetMatrix, RetUcsMatrix) = False Then
                    '表示UCS一致しない場合、ＷＣＳへ置き換え（WCS変換）
                    bbp = ChgUCS(Retnum)
                Else
                    ' Clone gives bbp its own array, so the base point is a separate object from
                    ' Retnum.
                    bbp = Retnum.Clone
                End If
                'PLINE座標値書き込み
                Objinf(Pcnt) = Retnum(0)
                ' Together with the line before, this stores Retnum's X and Y as returned, not the
                ' converted bbp. Z is dropped, so Objinf is a flat list of X, Y pairs.
                Objinf(Pcnt + 1) = Retnum(1)
                Pcnt = Pcnt + 2
                'カウンター
                Cnt = Cnt + 1
                'カウンター＞最大数の時
                If Cnt > Code Then
                    ' Trace with Code = 10: the 11th point fills indices 20 and 21, Cnt becomes 11
                    ' > 10, and the question appears. Yes raises Code to 20 and grows Objinf to 42
                    ' entries, room for 21 points, so the next question comes at the 21st point.
                    ' No stops picking with all 11 points kept.
                    Dim CoMsg As String = "点の数が、" & Code.ToString & "を超えました。続行しますか?"
                    Dim Rst As DialogResult = MessageBox.Show(
                    CoMsg, "点の個数確認",
                    MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                    If Rst = DialogResult.No Then
                        Exit While
                    Else
                        Code = Code + Hcode
                        ' Preserve keeps the pairs already stored. Each growth step is Hcode, the
                        ' starting capacity.
                        ReDim Preserve Objinf(Code * 2 + 1)
                    End If
                End If
            End While

            If Pcnt > 0 Then    '座標最後まで入力されている場合
                ' Trims the spare capacity so Objinf holds exactly Pcnt numbers; three points give
                ' indices 0 to 5.
                ReDim Preserve Objinf(Pcnt - 1)

                ' PolyObj is ByRef, so the caller receives the created polyline through it. It is
                ' not assigned when no point was picked.
                PolyObj = LwPlinePlot(Objinf, zLayNa, zColor, zLType, zLwei, zScale, False, 1)
            Else                '座標入力されていない場合
                cancel1 = 1
            End If
        Catch ex As System.Exception
            Beep()
            ' Err1 takes MsgBox's return value, vbOK for this OK-only box, which is how the caller
            ' learns of the failure; PolyObj is not assigned on this path.
            Err1 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & ControlChars.Cr & "ご迷惑をおかけして申し訳ございません。エラー「1」", vbQuestion, "エラーが発生しました")

            Exit Sub
        End Try
    End Sub
    '***************************************************************************
    '   直交座標の中間タートル配置を求める  オリジナル_三角ＺＣＡＤ堤防データ作成サブ
    '   ( Tx1, Ty1 ) - ( Tx2, Ty2 )
    '   ( Lx1, Ly1 ) - ( Lx2, Ly2 )
    '   2019_11_08 Ｖ3.0
    '***************************************************************************
    Private Function NoriL(
      ByVal Tx1 As Double, ByVal Ty1 As Double,
      ByVal Tx2 As Double, ByVal Ty2 As Double,
      ByVal Lx1 As Double, ByVal Ly1 As Double,
      ByVal Lx2 As Double, ByVal Ly2 As Double,
      ByVal Rnum As Double, ByVal Type As String) As Double
        ' Returns the straight distance from (Tx1, Ty1) to the chosen point on L1-L2, or 0 when
        ' that point falls outside it. The point itself is left in LwIntersectX/Y even when 0 is
        ' returned. Any error jumps to the empty ErrLine, so the function then returns 0 and
        ' LwIntersectX/Y keep whatever was set before the error.
        On Error GoTo ErrLine

        '―――――戻り値―――――――――――――――

        Dim Xa, Ya As Double
        Dim Rrr As Double
        Dim L_L, L_L1, L_L2 As Double
        Dim Dist1, Dist2, Dist3, Dist4, Dist5 As Double

        ' Only Type = "ARC" takes the arc branch; every other value is handled as a straight
        ' segment.
        If Type = "ARC" Then

            ' 外接円の円半径を求める
            Rrr = coord.Arc_CV_R(Rnum, Lx1, Ly1, Lx2, Ly2)
            ' 2点間の弧長（中心交差角度）を求める
            Dist1 = coord.Arc_dist(Rrr, Lx1, Ly1, Lx2, Ly2, Rnum)
            ' 円弧中心座標（Ｘ０、Ｙ０）を求める
            Xa = coord.Arc_Mxy(Rnum, Lx1, Ly1, Lx2, Ly2, 1)
            ' Rnum goes to every arc helper along with the end points, so this one value drives
            ' the radius, the centre and all the arc lengths used below.
            Ya = coord.Arc_Mxy(Rnum, Lx1, Ly1, Lx2, Ly2, 2)

            'タートルに一番近い座標を求める
            '引数２ なしに解なし
            LwIntersectX = coord.arc_line_p(Tx1, Ty1, Tx2, Ty2, Xa, Ya, Rrr, 1)

            LwIntersectY = coord.arc_line_p(Tx1, Ty1, Tx2, Ty2, Xa, Ya, Rrr, 2)

            ' Parts 1 and 2 gave the first candidate point for the T line and the circle; parts 3
            ' and 4 give the second, held in L_L1 and L_L2.
            L_L1 = coord.arc_line_p(Tx1, Ty1, Tx2, Ty2, Xa, Ya, Rrr, 3)

            L_L2 = coord.arc_line_p(Tx1, Ty1, Tx2, Ty2, Xa, Ya, Rrr, 4)

            ' L_L is the distance between the two candidates. When it is 0, they coincide and the
            ' result below is forced to 0.
            L_L = coord.line_dist(L_L1, L_L2, LwIntersectX, LwIntersectY)

            '　確認用2点間距離（中心交差角度）を求める
            Dist2 = coord.Arc_dist(Rrr, Lx1, Ly1, LwIntersectX, LwIntersectY, Rnum)

            'タートルから交点座標2点間の弧長（中心交差角度）を求める
            Dist3 = coord.Arc_dist(Rrr, Lx2, Ly2, LwIntersectX, LwIntersectY, Rnum)

            'タートルから交点１座標2点間の弧長（中心交差角度）を求める
            Dist4 = coord.Arc_dist(Rrr, Lx1, Ly1, L_L1, L_L2, Rnum)

            'タートルから交点２座標2点間の弧長（中心交差角度）を求める
            Dist5 = coord.Arc_dist(Rrr, Lx2, Ly2, L_L1, L_L2, Rnum)

            '三角形が内接する（中）3点が円に乗る場合（求める直線が円に抱合わない）の対策

            Dim Dist2b As Double
            Dim Dist5b As Double
            ' A candidate lies on the arc between its ends when the arc lengths from both ends to
            ' it add up to the whole arc, Dist1. Example: Dist1 = 10, Dist2 = 4, Dist3 = 6.05 give
            ' 0.05 < 0.1, so the first candidate is used; Dist3 = 7 gives 1.0, and it is rejected.
            Dist2b = Math.Abs(Dist2 + Dist3 - Dist1)
            Dist5b = Math.Abs(Dist4 + Dist5 - Dist1)

            ' The first candidate is tested first, so when both pass the tolerance, it wins.
            If Dist2b < 0.1 Then
                LwIntersectX = LwIntersectX
                LwIntersectY = LwIntersectY
                Dist2 = Dist2
                Dist3 = Dist3
            ElseIf Dist5b < 0.1 Then
                LwIntersectX = L_L1
                LwIntersectY = L_L2
                Dist2 = Dist4
                Dist3 = Dist5
            Else
                ' When neither candidate lies between the ends, the sign of Rnum decides: above zero
                ' takes the first candidate, zero or below takes the second.
                If Rnum > 0 Then
                    LwIntersectX = LwIntersectX
                    LwIntersectY = LwIntersectY
                    Dist2 = Dist2
                    Dist3 = Dist3
                Else
                    LwIntersectX = L_L1
                    LwIntersectY = L_L2
                    Dist2 = Dist4
                    Dist3 = Dist5
                End If
            End If

            ' Ks is a straight distance from (Tx1, Ty1) to the chosen point, not an arc length.
            Dim Ks As Double = coord.line_dist(Tx1, Ty1, LwIntersectX, LwIntersectY)

            ' Neither end-to-point arc may exceed the whole arc. This check also rejects a point
            ' taken by the Rnum sign fallback when that point lies outside the ends.
            If Dist1 >= Dist2 And Dist1 >= Dist3 Then
                If L_L <> 0 Then
                    NoriL = Ks
                Else
                    NoriL = 0
                End If
            Else
                NoriL = 0
            End If

        Else    'Type = "line"

            ' Dist1 is the length of the L segment and serves as the bound for the two
            ' end-to-point distances.
            Dist1 = coord.line_dist(Lx1, Ly1, Lx2, Ly2)

            'タートルに一番近い座標を求める
            LwIntersectX = coord.twoline_p(Lx1, Ly1, Lx2, Ly2, Tx1, Ty1, Tx2, Ty2, 1)
            ' twoline_p gives the point for the L and T lines, X as part 1 and Y as part 2.
            LwIntersectY = coord.twoline_p(Lx1, Ly1, Lx2, Ly2, Tx1, Ty1, Tx2, Ty2, 2)

            '　確認用2点間距離（中心交差角度）を求める
            Dist2 = coord.line_dist(Lx1, Ly1, LwIntersectX, LwIntersectY)
            'タートルから交点座標2点間の弧長（中心交差角度）を求める
            Dist3 = coord.line_dist(Lx2, Ly2, LwIntersectX, LwIntersectY)
            'タートルから交点１座標2点間の弧長（中心交差角度）を求める
            Dist4 = coord.line_dist(Tx1, Ty1, LwIntersectX, LwIntersectY)

            ' For a point on the L line, both end distances stay within the segment length only
            ' between the ends. With L from (0,0) to (10,0), a point at (4,0) gives 4 and 6, both
            ' at most 10, so Dist4 is returned; a point at (12,0) gives 12 > 10, so 0 is returned.
            If Dist1 >= Dist2 And Dist1 >= Dist3 Then
                NoriL = Dist4
            Else
                NoriL = 0
            End If

        End If

        ' Exit Function keeps a normal run from falling through into the ErrLine label.
        Exit Function
ErrLine:
    End Function
End Module
