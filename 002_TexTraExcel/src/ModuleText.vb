' Shared text helpers: reversible encryption of stored strings, writing and reading tab-separated
' files, trimming and shortening, guessing a text's language, repeated SHA-256 hashing and Chinese
' script conversion. encrypt and decrypt each build a new transform through get_cryptor, whose key
' and IV are derived only from the module-level salt, so the same input always encrypts to the
' same output. create_TSV and output_tsv write rows. get_tsv reads a file and passes its text to
' get_tsv_escaped or get_tsv_unescaped. The other helpers keep no state of their own.
Option Strict On
Option Explicit On

Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

''' <summary>
''' 文字列に関するメソッドを集めたモジュール関数。
''' </summary>
Module ModuleText

#Region "定数"

    ''' <summary>
    ''' Built once per process and read by every get_cryptor call; the key and IV depend on nothing
    ''' else.
    ''' </summary>
    Private _crypt_salt As Byte() = DirectCast(New ModuleBean.ByteArrayFactory().create(), Byte())

#End Region

#Region "暗号・複合"

    ''' <summary>
    ''' Null or empty input is returned as is, so a round trip keeps those values unchanged.
    ''' </summary>
    Public Function encrypt(str As String) As String
        If (String.IsNullOrEmpty(str)) Then
            Return str
        End If

        ' A new encryptor is built for each call, so calls share no transform state.
        Dim encryptor As ICryptoTransform = get_cryptor()
        Dim data() As Byte = Encoding.UTF8.GetBytes(str)
        Dim result() As Byte = encryptor.TransformFinalBlock(data, 0, data.Length)

        ' リソースを解放する
        encryptor.Dispose()

        'Base64形式の文字列に変換
        Return Convert.ToBase64String(result)
    End Function

    ''' <summary>
    ''' Expects the Base64 text produced by encrypt; null or empty input is returned unchanged.
    ''' </summary>
    Public Function decrypt(str As String) As String
        If (String.IsNullOrEmpty(str)) Then
            Return str
        End If

        Try
            Dim decryptor As ICryptoTransform = get_cryptor(False)

            'Base64形式の文字列からバイト型配列に変換
            Dim data() As Byte = Convert.FromBase64String(str)

            'バイト型配列を復号化する
            '復号化に失敗すると例外CryptographicExceptionが発生
            Dim result() As Byte = decryptor.TransformFinalBlock(data, 0, data.Length)

            decryptor.Dispose()

            ' The decrypted text is trimmed, so leading or trailing whitespace in the original
            ' value is lost on a round trip.
            Return ModuleText.trim(Encoding.UTF8.GetString(result))
        Catch ex As Exception
            ' 失敗した場合、そのままの値を返してみる。
            Return str
        End Try
    End Function

    ''' <summary>
    ''' Derives the key and IV with PBKDF2 (Rfc2898DeriveBytes, 1000 iterations). The salt bytes
    ''' serve as both the salt and, read as UTF-8 text, the password.
    ''' </summary>
    Public Function get_cryptor(Optional encrypter As Boolean = True) As ICryptoTransform
        'RijndaelManagedオブジェクトを作成
        Dim byte_salt As Byte() = _crypt_salt
        Dim str_encrypt_salt As String = System.Text.Encoding.UTF8.GetString(byte_salt)
        Dim rgb As New Rfc2898DeriveBytes(str_encrypt_salt, byte_salt)
        rgb.IterationCount = 1000

        ' RijndaelManaged defaults to a 256-bit key and a 128-bit block.
        Dim enc As New RijndaelManaged

        'パスワードから共有キーと初期化ベクタを作成
        enc.Key = rgb.GetBytes(enc.KeySize \ 8)
        ' The IV takes the derived bytes that come right after the key, so key and IV are fixed
        ' for a given salt: with the defaults, bytes 0-31 form the key and bytes 32-47 the IV.
        enc.IV = rgb.GetBytes(enc.BlockSize \ 8)

        'DecryptorとEncryptorの作成
        Return If(encrypter, enc.CreateEncryptor(), enc.CreateDecryptor())
    End Function

#End Region

#Region "tsv"

    ''' <summary>
    ''' 指定されたリストの内容を元に tsv 形式の文字列を生成します。
    ''' </summary>
    Public Function create_TSV(list_datas As List(Of String()), Optional remove_tab As Boolean = False) As String
        ' Converts each array row to a list and delegates to the list overload.
        Dim datas As New List(Of List(Of String))()
        For Each elm In list_datas
            datas.Add(elm.ToList())
        Next
        Return create_TSV(datas, remove_tab)
    End Function

    ''' <summary>
    ''' 指定されたリストの内容を元に tsv 形式の文字列を生成します。
    ''' </summary>
    Public Function create_TSV(list_datas As List(Of List(Of String)), Optional remove_tab As Boolean = False) As String
        ' Example: rows [a,b] and [c] become "a<TAB>b<LF>c<LF>". A row with no cells becomes an
        ' empty line.
        Dim buff As New List(Of String)()
        For Each line In list_datas
            Dim list_row As New List(Of String)()
            For Each cell In line
                ' Tabs and line breaks are removed, so a cell never splits its row when the file is
                ' read back.
                If (remove_tab) Then
                    ' 保存時はタブ文字と改行を除外する。
                    cell = Replace(Replace(Replace(cell, vbTab, ""), vbCr, ""), vbLf, "")
                End If
                list_row.Add(cell)
            Next
            buff.Add(Join(list_row.ToArray(), vbTab))
        Next
        ' Only an empty input list gives "", with no trailing line feed.
        If (is_empty(buff)) Then
            Return ""
        End If
        Return Join(buff.ToArray(), vbLf) & vbLf
    End Function

    ''' <summary>
    ''' tsvファイルから、データリストを取得します。
    ''' </summary>
    ''' <param name="file_path">取得対象のファイル</param>
    ''' <param name="escape">エスケープ処理が必要かどうか</param>
    Public Function get_tsv(file_path As String, Optional escape As Boolean = False, Optional encode As Encoding = Nothing) As List(Of String())
        ' Any read or parse failure shows a message and returns an empty list, so callers cannot
        ' tell a failure from an empty file.
        Try
            If (IsNothing(encode)) Then
                encode = System.Text.Encoding.UTF8
            End If
            Dim text As String = File.ReadAllText(file_path, encode)
            Return If(escape, ModuleText.get_tsv_escaped(text), ModuleText.get_tsv_unescaped(text))
        Catch ex As Exception
            MsgBox(My.Resources.Resources.mes_0901 & vbCrLf & ex.Message)
            Return New List(Of String())()
        End Try
    End Function

    ''' <summary>
    ''' tsv 形式の文字列から必要な情報を取り出します。
    ''' 各フィールドはダブルクオーテーションで括られている必要があります。
    ''' 
    ''' XXXX,xx"YYYY\nYY"de"XX,YYY
    ''' ↓
    ''' XXXX
    ''' xx"YYYY\nYY"de"XX
    ''' YYY
    ''' 等
    ''' </summary>
    ''' <param name="str_tsv">取得対象の文字列</param>
    Public Function get_tsv_escaped(str_tsv As String) As List(Of String())
        ' Joins physical lines until quotes balance, then splits the row on quote-tab-quote
        ' separators. Example: the line "a"<TAB>"b" loses its outer quotes to give a"<TAB>"b,
        ' splits into a, "<TAB>", b, and yields the row [a, b].
        Dim list_ans As New List(Of String())()
        Dim buff_line As New System.Text.StringBuilder()
        Dim i As Integer
        Dim str As String
        Dim quote_count_start As Integer
        Dim quote_count_end As Integer

        ' \n で割ってリストにします。
        ' 前提として、タブで区切られたデータがエスケープされていない\nで区切られて並んでいますが
        ' 後述の処理を入れることで、エスケープ処理が正しくされていない場合でも頑張ります。
        Dim list_lines As String() = str_tsv.Split(CChar(vbLf))
        ' buff_line carries a row that is still open from one physical line to the next.
        For i = 0 To list_lines.Length - 1
            ' 行を連結
            ' A CR before the line feed is dropped, so CRLF lines close their quotes too.
            str = Regex.Replace(list_lines(i), "\r$", "")
            ' The line is appended before the checks, so a row spread over several lines builds up
            ' in buff_line.
            buff_line.Append(str)

            If (String.IsNullOrWhiteSpace(str)) Then
                ' A blank line outside a cell starts nothing.
                If (String.IsNullOrWhiteSpace(buff_line.ToString())) Then buff_line.Clear()
                Continue For
            End If

            ' 行頭のダブルクオーテーションの連続を取得。奇数個でない場合は閉じられていないとみなし次の行を読む。
            ' The start is that of the row's first line, which may be an earlier one.
            quote_count_start = Regex.Match(buff_line.ToString(), "^""+").Length

            ' 行末のダブルクオーテーションの連続を取得。奇数個でない場合は閉じられていないとみなし次の行を読む。
            quote_count_end = Regex.Match(str, """+$").Length

            ' Only a row that starts and ends with an odd-length run of quotes is parsed. Until it
            ' ends so, the next line is read into it.
            If (quote_count_start Mod 2) <> 1 OrElse
               (quote_count_end Mod 2) <> 1 Then

                ' 最後が閉じられていない場合、この行はすべて読んでいないことを意味します。
                buff_line.Append(vbCrLf)
                ' The line break inside the cell is restored as CRLF before the next line is
                ' appended.
                Continue For
            End If

            ' The row is every line read since the last row.
            str = buff_line.ToString()
            ' 次の行は新しい行とみなします。
            buff_line.Clear()

            ' Doubled quotes inside a cell are kept as they are; only separators are recognised.
            Dim list_str_row As New List(Of String)()

            ' " で括られた文字列を取り出します。
            str = Regex.Replace(str, "^""", "")
            str = Regex.Replace(str, """$", "")

            ' The capture group keeps each separator run in the split result, so the loop below
            ' can tell separators from cell text.
            Dim list_elm As List(Of String) = Regex.Split(str, "(""+\t""+)").ToList()
            Dim tmp_str As New System.Text.StringBuilder()
            For Each str_inner In list_elm
                ' Removing doubled-quote pairs first means a run such as ""<TAB>"" (no single
                ' quote next to the tab) counts as cell text, not as a separator.
                If (Regex.Match(Regex.Replace(str_inner, """""", ""), """\t""").Success) Then
                    list_str_row.Add(tmp_str.ToString())
                    tmp_str.Clear()
                Else
                    tmp_str.Append(str_inner)
                End If
            Next
            ' Pushes the last cell, which has no separator after it.
            If (tmp_str.Length > 0) Then
                list_str_row.Add(tmp_str.ToString())
            End If
            ' 列が存在する場合のみ追加。
            If (Not is_empty(list_str_row)) Then
                list_ans.Add(list_str_row.ToArray())
            End If
        Next

        Return list_ans
    End Function

    ''' <summary>
    ''' tsv 形式の文字列から必要な情報を取り出します。
    ''' エスケープされていない前提 ( \n や \t などが文字列に存在しない )で動作します。
    ''' </summary>
    ''' <param name="str_tsv">取得対象の文字列</param>
    Public Function get_tsv_unescaped(str_tsv As String) As List(Of String())
        ' Every non-blank line becomes one row split on each tab, with no quote handling. Example:
        ' "k<TAB>v<CR><LF>" gives [k, v].
        Dim list_ans As New List(Of String())()

        If (String.IsNullOrWhiteSpace(str_tsv)) Then
            Return list_ans
        End If

        ' \n で割ってリストにします。
        Dim list_lines As String() = str_tsv.Split(CChar(vbLf))
        For i As Integer = 0 To list_lines.Length - 1
            Dim str As String = list_lines(i)
            ' 行末の cr を削除
            str = Regex.Replace(str, "\r$", "")
            If (String.IsNullOrWhiteSpace(str)) Then
                Continue For
            End If
            list_ans.Add(Regex.Split(str, "\t"))
        Next
        Return list_ans
    End Function

    ''' <summary>
    ''' 指定されたリストに記載の内容を識別文字 ( TSV ) で区切った文字列にしてファイルに出力します。
    ''' ファイルが存在する場合は上書き保存されます。
    ''' </summary>
    ''' <param name="path_save">出力先</param>
    ''' <param name="list_datas">内容</param>
    ''' <returns>正常に終了した場合はTrueを返します。</returns>
    Public Function output_tsv(path_save As String, list_datas As List(Of List(Of String))) As Boolean
        Try
            ' Overwrites any existing file and writes UTF-8. Tabs and line breaks are stripped
            ' from cells so each row stays on one line.
            Dim writer As New IO.StreamWriter(path_save, False, System.Text.Encoding.UTF8)
            writer.Write(create_TSV(list_datas, True))
            writer.Close()

        Catch ex As Exception
            ' On failure the user sees the message and the method returns False instead of
            ' throwing.
            MsgBox(My.Resources.Resources.mes_0902 & vbCrLf & vbCrLf & ex.Message)
            Return False
        End Try

        Return True
    End Function

#End Region

#Region "トリム・省略"

    ''' <summary>
    ''' Removes leading and trailing whitespace by regex; null becomes "".
    ''' </summary>
    Public Function trim(str As String) As String
        If String.IsNullOrEmpty(str) Then
            Return ""
        End If
        Dim trimmed As String = Regex.Replace(str, "^\s+", "")
        Return Regex.Replace(trimmed, "\s+$", "")
    End Function

    ''' <summary>
    ''' 指定された文字列(str)の長さを len 文字に切り詰め、末尾に省略記号 str_omit を追加します。
    ''' str の長さが len と str_omit の文字数の合計以下の場合は str がそのまま返されます。
    ''' </summary>
    ''' <param name="str">処理対象の文字列</param>
    ''' <param name="len">省略されない最大の長さ</param>
    ''' <param name="str_omit">省略記号</param>
    Public Function omit(str As String, len As Integer, Optional str_omit As String = "...") As String
        ' A whitespace-only input becomes "", and an empty marker falls back to "...".
        If String.IsNullOrWhiteSpace(str) Then
            str = ""
        End If
        If String.IsNullOrEmpty(str_omit) Then
            str_omit = "..."
        End If
        ' Example: omit("abcdefghij", 5) gives "abcde..." because 10 > 5 + 3, while an 8-character
        ' string is returned whole.
        If str.Length <= len + str_omit.Length Then
            Return str
        End If
        Return str.Substring(0, len) & str_omit
    End Function

#End Region

#Region "言語判定"

    ''' <summary>
    ''' Classifies each sampled character by the font the RichTextBox reports for it, then returns
    ''' the language with the most characters.
    ''' </summary>
    Friend Function judge_language(ByVal txt As String) As Language
        If (String.IsNullOrWhiteSpace(txt)) Then
            Return Language.none
        End If

        Dim rtb_probe As New RichTextBox()

        Dim dict_language As New Dictionary(Of Language, Integer)()

        With rtb_probe
            ' Indexes 0 through 1000 are sampled when the text is longer than 1000 characters;
            ' otherwise every index is sampled.
            For cnt As Integer = 0 To If(1000 < txt.Length, 1000, txt.Length - 1)
                Dim str As String = txt.Substring(cnt, 1)

                ' Whitespace and ASCII digits are skipped, so they count toward no language.
                If (String.IsNullOrWhiteSpace(str)) Then
                    Continue For
                End If

                If (Regex.Match(str, "[0-9]").Success) Then
                    Continue For
                End If

                ' Each character is placed alone in the box set to Arial, then selected, so
                ' SelectionFont reports the font used for that one character.
                rtb_probe.Clear()
                .Font = New Font("Arial", 1)
                .Text = str
                'RichTextBoxは１文字１文字入力されると文字情報のSelectionFontが更新されるので
                'RichTextBoxをクリアした後 1 文字入力し、その後 Select(0, 1) で 1 文字を選択し、その後
                ' SelectionFont を利用して必要情報を取得すればよい。
                .Select(0, 1)

                ' The font name is mapped to a language; any other font name counts as none.
                Dim lang As Language
                Select Case .SelectionFont.Name
                    Case "Arial"
                        lang = Language.en

                    Case "ＭＳ Ｐゴシック"
                        lang = Language.ja

                    Case "SimSun"
                        lang = Language.cn

                    Case "PMingLiU"
                        lang = Language.tw

                    Case Else
                        lang = Language.none
                End Select

                If (Not dict_language.ContainsKey(lang)) Then
                    dict_language(lang) = 0
                End If
                dict_language(lang) += 1
            Next

        End With

        ' 最も文字数の多く該当した言語を返す。
        Dim max_lang As Language = Language.none
        Dim max_cnt As Integer = 0
        ' Ties keep the first key that reached the count, because the test is strictly less-than.
        For Each lang In dict_language.Keys
            If (lang = Language.none) Then
                Continue For
            End If
            Dim cnt As Integer = dict_language(lang)

            ' 日本語と繁体・簡体字の区別は曖昧なので、それらについては合算する。
            If (lang = Language.tw OrElse lang = Language.cn) Then
                ' Example: ja=3 and cn=2 give cn a score of 5, beating ja's 3, so cn is returned.
                If (dict_language.ContainsKey(Language.ja)) Then
                    cnt += dict_language(Language.ja)
                End If
            End If

            If (max_cnt < cnt) Then
                max_lang = lang
                max_cnt = cnt
            End If
        Next

        ' 文字が抽出され、アルファベットや漢字が最も多い場合はその言語とみなす。
        If (max_lang <> Language.none) Then
            Return max_lang
        End If

        ' 日本語が最も多い場合は日本語とみなす。
        Dim cnt_ja As Integer = If(dict_language.Keys.Contains(Language.ja), dict_language(Language.ja), 0)
        Dim cnt_none As Integer = If(dict_language.Keys.Contains(Language.none), dict_language(Language.none), 0)
        If (cnt_ja > cnt_none) Then
            Return Language.ja
        End If

        Return Language.none
    End Function

#End Region

#Region "ハッシュ(sha256)を求める"

    ''' <summary>
    ''' 文字列にてハッシュ関数を実行します。
    ''' </summary>
    ''' <param name="str">変換する文字列</param>
    ''' <returns>変換後の文字列</returns>
    Public Function get_hash(str As String, Optional cnt As Integer = 10) As String
        ' Hashes the UTF-8 bytes, then hashes the resulting hex text again cnt more times, so the
        ' default of 10 gives 11 rounds.
        Dim sha256 As New Security.Cryptography.SHA256CryptoServiceProvider()
        Dim byte_str As Byte() = Encoding.UTF8.GetBytes(str)
        Dim hash_bytes As Byte() = sha256.ComputeHash(byte_str)
        sha256.Clear()
        Dim result As New StringBuilder()
        For Each b As Byte In hash_bytes
            ' The "X" format writes a byte below 16 as one digit, so the hex text is not always 64
            ' characters long.
            result.Append(b.ToString("X"))
        Next
        Dim ans As String = result.ToString()

        Return If(cnt = 0, ans, get_hash(ans, cnt - 1))
    End Function

    ' 文字列(str)がハッシュ値(hash)と一致するかの判定を行う。
    Public Function try_hash(str As String, hash As String) As Boolean
        ' Uses the default round count, so the stored hash must come from get_hash with cnt = 10.
        Return (ModuleText.get_hash(str) = hash)
    End Function

#End Region

#Region "繁体・簡体変換"

    Private Declare Unicode Sub LCMapString Lib "kernel32" (ByVal Locale As Integer, ByVal dwMapFlags As Integer, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpSrcStr As String, ByVal cchSrc As Integer, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpDestStr As String, ByVal cchDest As Integer)
    Private LOCALE_SYSTEM_DEFAULT As Integer = &H800
    Private LCMAP_SIMPLIFIED_CHINESE As Integer = &H2000000
    Private LCMAP_TRADITIONAL_CHINESE As Integer = &H4000000

    Public Function convert_to_hantai(str As String) As String
        Return convert_to_hankan(str, True)
    End Function
    Public Function convert_to_kantai(str As String) As String
        Return convert_to_hankan(str, False)
    End Function

    ''' <summary>
    ''' dest is sized to str.Length with spaces, so the result is as long as the input. to_hantai
    ''' selects traditional output; otherwise the output is simplified.
    ''' </summary>
    Public Function convert_to_hankan(str As String, to_hantai As Boolean) As String

        Dim dest As String = New String(" "c, str.Length)
        Dim flag As Integer = If(to_hantai, LCMAP_TRADITIONAL_CHINESE, LCMAP_SIMPLIFIED_CHINESE)

        LCMapString(LOCALE_SYSTEM_DEFAULT, flag, str, str.Length, dest, dest.Length)

        Return dest

    End Function

#End Region

End Module
