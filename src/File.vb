Option Strict On
Option Explicit On

Imports Microsoft.Win32                              'インポート
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Decides at startup whether the app runs as registered, as a trial, or as an expired trial, using
''' values kept under one per-user registry key. pass_Siyo drives it: regGetM sets regTyp when the
''' stored registration value matches keyatai. If that fails, regGetDay reads and decrypts the trial
''' start date into regDayname, and regSetDay stores today's date on first run. Dates are kept as
''' Base64 Rijndael ciphertext whose key and IV come from GenerateKeyFromPassword, so EncryptString
''' and DecryptString must derive identically. The shared fields are filled by the reader methods,
''' so those must run before pass_Siyo tests them; the result is shown by relabelling and disabling
''' Form_main buttons.
''' </summary>
Module File

    'キー名、キー値の設定
    Public keyname As String = "uFvrj"              '←適当に作ったキー名
    ''' <summary>
    ''' Value regSetM writes under keyname; regGetM accepts registration only on an exact string
    ''' match with it.
    ''' </summary>
    Public keyatai As String = "f6wmFknioa2"        '←適当なキー値
    ''' <summary>
    ''' Stays 0 unless regGetM sets it to 1; nothing here resets it, so once set it holds for the
    ''' process.
    ''' </summary>
    Public regTyp As Integer                        'レジストリタイプ（登録情報：１）
    Public keyday As String = "fxqsm"               '←適当に作ったキー名
    ''' <summary>
    ''' Set to 1 by regGetDay only when a stored start date exists.
    ''' </summary>
    Private regDayTyp As Integer                    'レジストリタイプ（使用開始日付）
    ''' <summary>
    ''' Decrypted start-date text that pass_Siyo reads with Date.Parse, so it must be in a format
    ''' the current culture can parse.
    ''' </summary>
    Public regDayname As String                     'レジストリデータ（使用開始日付）
    ''' <summary>
    ''' Trial length in days, added to the start date to get the end date.
    ''' </summary>
    Public Const telm As Integer = 15               '試用期間

    '*-----------------------------------------------------------------------------
    '*　【関数名】   : Sub regGetM()
    '*　describe     : レジストリの値を読み込む関数
    '*　parameter    : なし
    '* 　return value : なし
    '*-----------------------------------------------------------------------------
    '
    Sub regGetM()

        ' OpenSubKey is read-only and returns Nothing when the key is absent, leaving regTyp
        ' untouched.
        Dim regist As RegistryKey                               'レジストリキー
        ' Receives "non" when the value is missing, which cannot match keyatai.
        Dim rN As String                                        'キー値

        'レジストリKEY設定（ソフトウエアのキー）
        regist = Registry.CurrentUser.OpenSubKey("Software\ExampleSoft\sogo", False)

        '開けた時取得する
        If Not regist Is Nothing Then
            'keynameに対するキーの値を取得
            rN = CType(regist.GetValue(keyname, "non"), String)

            '登録情報がある時
            If rN = keyatai Then
                regTyp = 1
            End If

            'レジストリキーを閉じる
            regist.Close()

        End If
    End Sub

    '*-----------------------------------------------------------------------------
    '*　【関数名】   : Sub regSetM()
    '*　describe     : レジストリに値を書き込む関数
    '*　parameter    : なし
    '* 　return value : なし
    '*-----------------------------------------------------------------------------
    '
    Sub regSetM()

        Dim regist As RegistryKey                               'レジストリキー

        'レジストリKEY設定
        regist = Registry.CurrentUser.CreateSubKey("Software\ExampleSoft\sogo")

        'キーの値の設定
        regist.SetValue(keyname, keyatai)

        'レジストリキーを閉じる
        regist.Close()

    End Sub

    '*-----------------------------------------------------------------------------
    '*　【関数名】   : Sub regGetDay()
    '*　describe     : レジストリの値を読み込む関数
    '*　parameter    : なし
    '* 　return value : なし
    '*-----------------------------------------------------------------------------
    '
    Sub regGetDay()

        ' Key opened read-only; a missing key leaves regDayTyp at 0, which pass_Siyo treats as a
        ' first run.
        Dim regist As RegistryKey                               'レジストリキー
        ' "non" is the sentinel default for a missing value.
        Dim c_dayname As String                                 '暗号化された文字列

        'レジストリKEY設定（ソフトウエアのキー）
        regist = Registry.CurrentUser.OpenSubKey("Software\ExampleSoft\sogo", False)

        '開けた時取得する
        If Not regist Is Nothing Then
            'keydayに対するキーの値を取得
            c_dayname = CType(regist.GetValue(keyday, "non"), String)


            '値がある時
            If c_dayname <> "non" Then
                regDayTyp = 1
                ' Uses the same password text as regSetDay. Text that is not valid Base64 or was
                ' not encrypted with that key throws here, and nothing in this module catches it.
                regDayname = DecryptString(c_dayname, CStr(1104)) '復号化
            End If


            'レジストリキーを閉じる
            regist.Close()

        End If

    End Sub
    ''' <summary>
    ''' Writes today's date, encrypted, as the trial start; pass_Siyo calls it only when none is
    ''' stored, so the start date is fixed at first run.
    ''' </summary>
    Sub regSetDay()

        ' Date.Today has a midnight time part, so later day differences are whole days.
        Dim daynow As Date = Date.Today
        Dim regist As RegistryKey                               'レジストリキー
        Dim c_dayname As String                                 '暗号化された文字列

        'レジストリKEY設定
        regist = Registry.CurrentUser.CreateSubKey("Software\ExampleSoft\sogo")

        '文字列を暗号化して書き込む
        c_dayname = EncryptString(daynow.ToString, CStr(1104))

        'キーの値の設定
        regist.SetValue(keyday, c_dayname)

        'レジストリキーを閉じる
        regist.Close()

    End Sub

    '*-----------------------------------------------------------------------------
    '*　【関数名】   : Sub pass_Siyo()
    '*　describe     : パスワード使用期限
    '*　parameter    : なし
    '* 　return value : なし
    '*-----------------------------------------------------------------------------
    '
    Sub pass_Siyo()

        Dim tday As Date
        Dim tday2 As Date
        Dim tday3 As Date
        Dim tday4 As Date
        Dim td1 As TimeSpan

        '登録者以外実行
        regGetM()

        ' Registered users skip every trial check.
        If regTyp <> 1 Then

            '登録期間を読み込み
            regGetDay()

            ' No stored start date means a first run.
            If regDayTyp <> 1 Then

                ' Store the start date before messages so the next launch finds it.
                regSetDay()
                System.Windows.Forms.MessageBox.Show("「Auto_法面」を使用いただきありがとうございます。" + vbCr + vbCr +
                    " 試用版として起動します。試用期間は「" & telm & "」日間です。", "製品情報")
                Form_main.Cmd_Part.Text = "試用版解除"
                Form_main.ToolTip1.SetToolTip(Form_main.Cmd_Part, "試用期間はあと「" & telm & "」日間です。製品登録をしてください。")
                ' Leave here because regSetDay does not fill regDayname, and the Date.Parse below
                ' would fail on it.
                Exit Sub
            End If


            '使用期間を過ぎている時(期限切れ）
            tday = Date.Today       '現在の時間

            tday3 = Date.Parse(regDayname)
            ' End date is start plus telm; for a start of June 1 it is June 16.
            tday4 = tday3.AddDays(telm)

            ' Today's date goes to text and back; for a midnight date this gives the same value.
            tday2 = Date.Parse(CStr(tday))
            Dim ssplittime As Integer
            Dim splittime As Integer

            tday3 = Date.Parse(CStr(tday4))
            ' Both dates are midnight, so Days is exact: on June 10 with end June 16 it is 6.
            td1 = tday3.Subtract(tday2)
            ssplittime = td1.Days
            splittime = ssplittime

            ' Strict comparison, so on the end date itself the trial counts as expired.
            If tday4 > tday Then
                System.Windows.Forms.MessageBox.Show("試用版として起動します。試用期間はあと「" & splittime & "」日間です。", "製品情報")

                Form_main.Cmd_Part.Text = "試用版解除"
                Form_main.ToolTip1.SetToolTip(Form_main.Cmd_Part, "試用期間はあと「" & splittime & "」日間です。製品登録をしてください。")

            Else
                ''試用期間を過ぎている時
                System.Windows.Forms.MessageBox.Show("試用期間「" & telm & "」日を過ぎています。" + "パスワードを入手してください。", "警告", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand)

                ' Disables the working commands but leaves Cmd_Part usable, relabelled for product
                ' registration.
                With Form_main
                    .Cmd_syoki.Enabled = False
                    .Cmd_Load.Enabled = False
                    .Cmd_Save.Enabled = False
                    .Cmd_OK.Enabled = False
                    .Cmd_help.Enabled = False

                    .Cmd_Part.Text = "製品登録"
                    .ToolTip1.SetToolTip(.Cmd_Part, "製品登録をして制限を解除してください。")

                End With
            End If
        Else
            ' Registered path only relabels Cmd_Part to show product information.
            Form_main.Cmd_Part.Text = "製品情報"
            Form_main.ToolTip1.SetToolTip(Form_main.Cmd_Part, "バージョンなど製品情報を表示します。")

        End If
    End Sub


    '-------------------------------------------------------------------------
    ' 文字列を暗号化する
    '-------------------------------------------------------------------------
    Public Function EncryptString(ByVal sourceString As String,
        ByVal password As String) As String
        'Rijndaelオブジェクトを作成
        Dim Rijndael As New RijndaelManaged()

        'パスワードから共有キーと初期化ベクタを作成
        Dim byteKey As Byte() = Nothing
        Dim byteVector As Byte() = Nothing
        ' RijndaelManaged defaults to a 256-bit key and 128-bit block, so this yields a 32-byte
        ' key and a 16-byte IV.
        GenerateKeyFromPassword(password, Rijndael.KeySize, byteKey,
            Rijndael.BlockSize, byteVector)

        '共有キーと初期化ベクタを設定
        Rijndael.Key = byteKey
        ' The IV is derived from the password as well, so DecryptString can rebuild it without it
        ' being stored.
        Rijndael.IV = byteVector

        '文字列をバイト型配列に変換する
        Dim byteSourceText As Byte() = Encoding.UTF8.GetBytes(sourceString)

        '暗号化オブジェクトを作成
        Dim encryptor As ICryptoTransform = Rijndael.CreateEncryptor()

        '暗号化されたデータを取得
        Dim byteEncrypted As Byte() = encryptor.TransformFinalBlock(
            byteSourceText, 0, byteSourceText.Length)

        '後始末
        encryptor.Dispose()

        '暗号化されたデータを、Base64で文字列に変換する
        Return Convert.ToBase64String(byteEncrypted)
    End Function

    '-------------------------------------------------------------------------
    ' 文字列を復号化する
    '-------------------------------------------------------------------------
    Public Function DecryptString(ByVal sourceString As String,
        ByVal password As String) As String
        'Rijndaelオブジェクトを作成
        Dim Rijndael As New RijndaelManaged()

        'パスワードから共有キーと初期化ベクタを作成
        Dim byteKey As Byte() = Nothing
        Dim byteVector As Byte() = Nothing
        ' Must repeat EncryptString's derivation exactly, or dates already stored cannot be
        ' decrypted.
        GenerateKeyFromPassword(password, Rijndael.KeySize, byteKey,
            Rijndael.BlockSize, byteVector)

        '共有キーと初期化ベクタを設定
        Rijndael.Key = byteKey
        Rijndael.IV = byteVector

        '文字列をバイト型配列に戻す
        Dim byteSourceText As Byte() = Convert.FromBase64String(sourceString)

        '復号化オブジェクトを作成
        Dim decryptor As ICryptoTransform = Rijndael.CreateDecryptor()

        '復号化されたデータを取得する
        Dim byteDecrypted As Byte() = decryptor.TransformFinalBlock(
            byteSourceText, 0, byteSourceText.Length)

        '後始末
        decryptor.Dispose()

        'バイト型配列を文字列に変換
        Return Encoding.UTF8.GetString(byteDecrypted)
    End Function
    '-------------------------------------------------------------------------
    ' パスワードから共有キーと初期化ベクタを生成する
    '-------------------------------------------------------------------------
    Private Sub GenerateKeyFromPassword(ByVal password As String,
        ByVal keySize As Integer, ByRef key As Byte(),
        ByVal blockSize As Integer, ByRef iv As Byte())
        'パスワードから共有キーと初期化ベクタを作成する
        'saltを決める（8バイト以上）
        Dim salt As Byte() = Encoding.UTF8.GetBytes("saltは必ず8バイト以上")
        'Rfc2898DeriveBytesオブジェクトを作成する
        Dim deriveBytes As New Rfc2898DeriveBytes(password, salt)

        '反復処理回数を指定する デフォルトで1000回
        deriveBytes.IterationCount = 1000

        '共有キーと初期化ベクタを生成する
        key = deriveBytes.GetBytes(keySize \ 8)
        ' Key and IV come from one derived stream in order: the first 32 bytes form the key, the
        ' next 16 the IV. Swapping these calls, or changing the salt or IterationCount, changes
        ' both and breaks decryption of stored dates.
        iv = deriveBytes.GetBytes(blockSize \ 8)
    End Sub

End Module
