Option Explicit On

Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' ヘルプに関連するメソッドを集めたモジュール関数。
''' ヘルプファイルは起動した exe と同じフォルダの、サブフォルダ Manual に格納されている必要があります。
''' </summary>
Module ModuleHelp

    ''' <summary>
    ''' Help key to link target. Built by ready_url_table and, once read from the map, kept for the
    ''' life of the process.
    ''' </summary>
    Private _table_url As Dictionary(Of String, String) = Nothing

    ''' <summary>
    ''' Whole help_map.txt row per key: column 0 is the key, column 1 the target, and an optional
    ''' column 2 the display name.
    ''' </summary>
    Private _table_help_info As Dictionary(Of String, String()) = Nothing

#Region "ヘルプ表示"

    ''' <summary>
    ''' 操作説明ファイルを開きます。
    ''' </summary>
    Public Sub open_ヘルプ(target As Control)
        ' The control's class name is the help key, so it must match a key in help_map.txt. A
        ' Nothing target opens the main page with no jump.
        open_ヘルプ(If(IsNothing(target), Nothing, target.GetType().Name))
    End Sub

    ''' <summary>
    ''' 操作説明ファイルを開きます。
    ''' </summary>
    ''' <param name="key">説明ファイル内の飛び先となる場所の名前(helpmap.txt に記述されているもの)</param>
    Public Sub open_ヘルプ(Optional key As String = Nothing)
        ' マニュアルファイル郡の格納先フォルダ。
        Dim folder_manual As String = ModuleConstants.MANUAL_FOLDER
        Dim path_help_map As String = folder_manual & "help_map.txt"
        Dim path_help_dir As String = folder_manual & "htmls\"

        ' ヘルプの展開の要不要を判定する為に、
        ' ファイルのバージョンを比較します。
        Dim version As String = FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location).ProductVersion
        Dim path_ver As String = folder_manual & "ver.txt"

        ' The manual is extracted again when ver.txt is missing or its whole content differs from
        ' the add-in's product version.
        Dim do_extract As Boolean = True
        If (File.Exists(path_ver)) Then
            Using rd = New StreamReader(path_ver)
                If (version = rd.ReadToEnd()) Then
                    do_extract = False
                End If
            End Using
        End If

        If (do_extract) Then
            ' ヘルプを展開する。
            If (Directory.Exists(folder_manual)) Then
                ' Removes the whole folder, including ver.txt and any earlier TexTra2.html, so no
                ' files from an older manual remain.
                Directory.Delete(folder_manual, True)
            End If
            Directory.CreateDirectory(path_help_dir)

            Dim path_src As String = get_path_help_source()

            ' ExtractToDirectory throws if a target file already exists. The folder was just
            ' recreated empty, so no file can collide.
            ZipFile.ExtractToDirectory(path_src & "manual.zip", path_help_dir)

            ' help_map.txt はフォルダ直下に配置します。
            File.Copy(path_src & "help_map.txt", path_help_map)

            ' 正常に処理が終了したのでバージョンファイルを上書きします。
            Using wr = New StreamWriter(path_ver)
                ' ver.txt is written last. If extraction or the copy fails, no matching version is
                ' stored and the next call extracts again.
                wr.Write(version)
            End Using
        End If
        open_ヘルプ_on_browser(key, path_help_dir, path_help_map)
    End Sub

    ''' <summary>
    ''' ＴexＴra の操作説明を開きます。(ファイル指定)
    ''' </summary>
    ''' <param name="key">説明ファイル内の飛び先となる場所の名前(helpmap.txt に記述されているもの)</param>
    Public Sub open_ヘルプ_on_browser(key As String, path_dir_help As String, path_help_map As String)
        ' The language code picks the per-language subfolder under htmls.
        Dim lang_cd As String = ModuleConstants.get_lang_cd(CommonInfo.get_app_language())
        Dim path_menu As String = path_dir_help & lang_cd & "\メイン.html"

        ' html に記述されている、指定された飛び先を取得します。
        Dim url As String = get_url(key, path_help_map)

        '(修正)
        ' TexTra.html 内に記載されている URL では、通常のフォルダへのアクセスになってしまいます。
        ' よって、編集済み( 7 行目に、修正した URL 情報を追加してあります)の html ファイルを作成し
        ' それをヘルプとして開くようにします。
        Dim path_save As String = path_menu.Replace("メイン.html", "TexTra2.html")

        ' メイン .html の内容を取得。
        Dim text As String = Nothing
        Using rd = New StreamReader(path_menu)
            text = rd.ReadToEnd()

            ' URL は 7 行目に記述しておいた。( TexTra.html と記述されている場所 )
            If (Not String.IsNullOrWhiteSpace(url)) Then
                ' Every occurrence of "TexTra.html" is replaced. メイン.html itself is never changed,
                ' so the placeholder is still there on the next call.
                text = text.Replace("TexTra.html", url)
            End If
        End Using

        ' TexTra2.html としてメニュー情報を保存。
        Using wr = New StreamWriter(path_save)
            ' Overwrites the previous TexTra2.html on each call.
            wr.Write(text)
        End Using

        ' ヘルプファイルを表示。
        Process.Start(path_save)
    End Sub

    ''' <summary>
    ''' 指定された場所の名称を取得します。(helpmap に記載されているもの)
    ''' </summary>
    Public Function get_help_item_name(key As String) As String
        Dim path_dir_help As String = ModuleConstants.MANUAL_FOLDER

        ' html に記述されている、指定された飛び先を取得します。
        Dim url As String = get_url(key, path_dir_help & "help_map.txt")

        ' 開く URL が特定出来ない場合はヘルプファイルが開かれることになるので、
        ' 名称は返しません。
        If (String.IsNullOrWhiteSpace(url)) Then
            Return Nothing
        End If

        ' 飛び先ジャンプ用のデータを取得します。
        If (Not _table_help_info.ContainsKey(key)) Then
            Return Nothing
        End If

        Dim info As String() = _table_help_info(key)
        ' Without a name column, the target's file name is used: "sub\Foo.html" gives "Foo".
        If (info.Length > 2) Then
            Return info(2)
        Else
            Return Path.GetFileNameWithoutExtension(info(1))
        End If
    End Function

    ''' <summary>
    ''' 操作説明が入ったフォルダが設定されたフォルダへのパスを取得します。
    ''' (マニュアル一式が入った zip を指します。)
    ''' </summary>
    Private Function get_path_help_source() As String
        Return ModuleConstants.PATH_EXE & "Manual\"
    End Function

    ''' <summary>
    ''' Help内のキー情報から、リンクで飛ぶ先のファイル名を取得します。
    ''' </summary>
    ''' <param name="key">画面キー</param>
    ''' <param name="path_help_map">キーに対する飛び先が記述されたファイルパス</param>
    ''' <returns>飛び先ファイル</returns>
    Private Function get_url(key As String, path_help_map As String) As String
        ' 目次の場合は URL を呼び出し元で変更できるようにしたいので、Nothing を返します。
        If (String.IsNullOrWhiteSpace(key)) Then
            Return Nothing
        End If

        ready_url_table(path_help_map)

        ' An unknown key gives Nothing, so the caller opens the main page unchanged.
        Return If(_table_url.ContainsKey(key), _table_url(key), Nothing)
    End Function

    ''' <summary>
    ''' 操作説明ファイルを開きます。
    ''' </summary>
    ''' <param name="key">説明ファイル内の飛び先となる場所の名前(helpmap.txt に記述されているもの)</param>
    Public Sub open_ヘルプ_windows7(Optional key As String = Nothing)

        ' マニュアルファイル郡の格納先フォルダ。
        Dim dir_help As String = get_dir_help()
        If (String.IsNullOrWhiteSpace(dir_help)) Then
            Exit Sub
        End If

        Dim path_help As String = dir_help + ModuleConstants.APPLICATION_NAME + ".chm"

        Dim url As String = get_url(key, dir_help & "help_map.txt")

        If (String.IsNullOrWhiteSpace(url)) Then
            Help.ShowHelp(New Form(), path_help)
        Else
            ' ヘルプファイルを表示。
            Help.ShowHelp(New Form(), path_help, HelpNavigator.Topic, url)
        End If
    End Sub

    ''' <summary>
    ''' 操作説明ファイルを開きます。
    ''' </summary>
    ''' <param name="key">説明ファイル内の飛び先となる場所の名前(helpmap.txt に記述されているもの)</param>
    Public Sub open_ヘルプ_windows10(Optional key As String = Nothing)

        ' マニュアルファイル郡の格納先フォルダ。
        Dim dir_help As String = get_dir_help()
        If (String.IsNullOrWhiteSpace(dir_help)) Then
            Exit Sub
        End If

        Dim path_menu As String = dir_help & "htmls\htmls\メイン.html"

        ' html に記述されている、指定された飛び先を取得します。
        Dim url As String = get_url(key, dir_help & "help_map.txt")

        '(修正)
        ' local にある TexTra.html 内に記載されている URL では、通常のフォルダへのアクセスになってしまいます。
        ' よって、編集済み( 7 行目に、修正した URL 情報を追加してあります)の html ファイルを作成し
        ' それをヘルプとして開くようにします。
        Dim path_save As String = Replace(path_menu, "メイン.html", "TexTra Word.html")

        ' メイン .html の内容を取得。
        Dim text As String = Nothing
        Using rd = New StreamReader(path_menu)
            text = rd.ReadToEnd()

            ' URL は 7 行目に記述しておいた。( TexTra.html と記述されている場所 )
            If (Not String.IsNullOrWhiteSpace(url)) Then
                ' Only the file-name part of the mapped value replaces the placeholder.
                ' open_ヘルプ_on_browser inserts the whole value.
                text = Replace(text, "TexTra.html", Path.GetFileName(url))
            End If
        End Using

        ' TexTra Word.html としてメニュー情報を保存。
        Using wr = New StreamWriter(path_save)
            wr.Write(text)
        End Using

        ' ヘルプファイルを表示。
        Process.Start(path_save)
    End Sub

    ''' <summary>
    ''' マニュアル情報が入ったフォルダが設定されたフォルダへのパスを取得します。
    ''' </summary>
    ''' <param name="ask_update">ヘルプファイルの更新が確認された場合にユーザに問い合わせを行うかどうか</param>
    Private Function get_dir_help(Optional ask_update As Boolean = True) As String
        ' %appdata%\Manual 配下を取得します。
        Return ModuleConstants.APP_DATA_FOLDER & "Manual\"
    End Function

    ''' <summary>
    ''' html 内に記述されている URL 取得用ハッシュを用意します。
    ''' </summary>
    ''' <param name="path_help_map">キーに対する飛び先が記述されたファイルパス</param>
    Private Sub ready_url_table(path_help_map As String)
        ' url 取得用ハッシュ
        If (Not IsNothing(_table_url) AndAlso _table_url.Count > 0) Then
            ' Loaded once a map has been read. Later calls reuse it whatever path they pass.
            Exit Sub
        End If

        _table_url = New Dictionary(Of String, String)()
        _table_help_info = New Dictionary(Of String, String())()

        ' help_map が存在するかチェック
        If (Not File.Exists(path_help_map)) Then
            ' A missing map leaves both tables empty but not Nothing, so loading is retried on the
            ' next call, once the manual may have been extracted.
            Exit Sub
        End If

        Dim lines = ModuleText.get_tsv(path_help_map)
        For Each line In lines
            Try
                ' A row with fewer than two columns throws and is skipped by the empty Catch. For
                ' a duplicate key, the later row wins.
                _table_url(line(0)) = line(1)
                _table_help_info(line(0)) = line
            Catch
            End Try
        Next
    End Sub

#End Region

End Module
