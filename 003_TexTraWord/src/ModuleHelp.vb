' Deploys a packaged help manual under MANUAL_FOLDER and opens a page of it in the browser, or
' opens the CHM or HTML help under the app-data folder. open_ヘルプ compares the add-in's product
' version with ver.txt. If they differ, or ver.txt is missing, it wipes the folder, unzips
' manual.zip and copies help_map.txt from the install's Manual folder, and writes the version
' last. open_ヘルプ_on_browser then replaces "TexTra.html" in the language's メイン.html with the page
' mapped to the key, saves the result as a copy and launches it. Keys are resolved through
' get_url, which loads help_map.txt into two module-level dictionaries that get_help_item_name
' also reads.
Imports System.IO
Imports System.IO.Compression
Imports System.Windows.Forms
Imports System.Windows

Module ModuleHelp
  ''' <summary>
  ''' _table_url maps a key to the second column of its row; _table_help_info maps the key to the
  ''' whole row. Both stay Nothing until ready_url_table runs.
  ''' </summary>
  Private _table_url As Dictionary(Of String, String) = Nothing
  Private _table_help_info As Dictionary(Of String, String()) = Nothing

  ''' <summary>
  ''' The key is the runtime type name of the control. A Nothing target passes a Nothing key, which
  ''' leaves the main page unchanged.
  ''' </summary>
  Public Sub open_ヘルプ(target As Control)
    open_ヘルプ(If(IsNothing(target), Nothing, target.GetType.Name))
  End Sub

  Public Sub open_ヘルプ(Optional key As String = Nothing)
    Dim dir_manual As String = MANUAL_FOLDER
    Dim path_help_map As String = dir_manual & "help_map.txt"
    Dim dir_html As String = dir_manual & "htmls\"
    Dim path_assembly As String = System.Reflection.Assembly.GetExecutingAssembly.Location
    Dim ver_word_add_in As String = System.Diagnostics.FileVersionInfo.GetVersionInfo(path_assembly).ProductVersion

    ' The whole file content must equal the version exactly; it is written with Write, so there is
    ' no trailing newline. Because ver.txt is written last, a deployment that fails earlier leaves
    ' no match and is redone on the next call.
    Dim path_ver As String = dir_manual & "ver.txt"
    Dim do_deploy_manual As Boolean = True
    If IO.File.Exists(path_ver) Then
      Using sr = New StreamReader(path_ver)
        If ver_word_add_in = sr.ReadToEnd() Then
          do_deploy_manual = False
        End If
      End Using
    End If

    If do_deploy_manual Then
      ' The old folder is removed first because ZipFile.ExtractToDirectory and File.Copy throw
      ' when a target file already exists.
      If Directory.Exists(dir_manual) Then
        Directory.Delete(dir_manual, True)
      End If
      Directory.CreateDirectory(dir_html)

      Dim path_dir_本体 As String = get_path_help_source()
      ZipFile.ExtractToDirectory(path_dir_本体 & "manual.zip", dir_html)

      File.Copy(path_dir_本体 & "help_map.txt", path_help_map)

      Using sw = New StreamWriter(path_ver)
        sw.Write(ver_word_add_in)
      End Using
    End If

    Call open_ヘルプ_on_browser(key, dir_html, path_help_map)
  End Sub


  Public Sub open_ヘルプ_on_browser(key As String, path_dir_help As String, path_help_map As String)
    Dim lang_cd As String = get_lang_cd(CommonInfo.get_app_language())

    Dim path_本体 As String = path_dir_help & lang_cd & "\メイン.html"
    Dim url As String = get_url(key, path_help_map)

    ' The edited copy goes to a separate file, so the template keeps its "TexTra.html" text for
    ' later calls. Replace changes every occurrence.
    Dim path_html As String = path_本体.Replace("メイン.html", "TexTra2.html")
    Dim html As String = Nothing
    Using sr As New StreamReader(path_本体)
      html = sr.ReadToEnd
      If Not String.IsNullOrWhiteSpace(url) Then
        html = html.Replace("TexTra.html", url)
      End If
    End Using
    Using sw As New StreamWriter(path_html)
      sw.Write(html)
    End Using
    ' Opens the HTML file with the program associated with it.
    Process.Start(path_html)
  End Sub

  ''' <summary>
  ''' Returns Nothing unless the key maps to a non-blank URL. Otherwise it returns the row's third
  ''' column, or failing that the URL's file name without its extension; for example a row
  ''' "frmX&lt;TAB&gt;pages/opt.html" gives "opt". The get_url call loads the tables first.
  ''' </summary>
  Public Function get_help_item_name(key As String) As String
    Dim path_dir_help As String = MANUAL_FOLDER
    If String.IsNullOrWhiteSpace(get_url(key, path_dir_help & "help_map.txt")) Then
      Return Nothing
    End If

    If Not _table_help_info.ContainsKey(key) Then
      Return Nothing
    End If

    Dim params() As String = _table_help_info(key)

    If params.Length > 2 Then
      Return params(2)
    End If
    Return System.IO.Path.GetFileNameWithoutExtension(params(1))
  End Function

  Private Function get_path_help_source() As String
    Return PATH_EXE & "Manual\"
  End Function

  ''' <summary>
  ''' A blank key returns Nothing without loading the map.
  ''' </summary>
  Private Function get_url(key As String, path_help_map As String) As String
    If String.IsNullOrWhiteSpace(key) Then
      Return Nothing
    End If
    Call ready_url_table(path_help_map)

    If _table_url.ContainsKey(key) Then
      Return _table_url(key)
    End If

    Return Nothing
  End Function

  Public Sub open_ヘルプ_windows7(Optional key As String = Nothing)
    Dim path_dir_help As String = get_dir_help()
    If String.IsNullOrWhiteSpace(path_dir_help) Then
      Return
    End If

    ' A blank URL opens the CHM at its default topic.
    Dim path_chm As String = path_dir_help + APPLICATION_NAME + ".chm"
    Dim url As String = get_url(key, path_dir_help & "help_map.txt")

    If String.IsNullOrWhiteSpace(url) Then
      Help.ShowHelp(New Form(), path_chm)
    Else
      Help.ShowHelp(New Form(), path_chm, HelpNavigator.Topic, url)
    End If
  End Sub

  Public Sub open_ヘルプ_windows10(Optional key As String = Nothing)
    Dim path_dir_help As String = get_dir_help()
    If String.IsNullOrWhiteSpace(path_dir_help) Then
      Return
    End If

    Dim path_本体 As String = path_dir_help & "htmls\htmls\メイン.html"
    Dim url As String = get_url(key, path_dir_help & "help_map.txt")

    ' Only the file name of the URL is inserted, dropping its directories, whereas
    ' open_ヘルプ_on_browser inserts the URL whole.
    Dim path_html As String = Replace(path_本体, "メイン.html", "TexTra Word.html")
    Dim html As String = Nothing
    Using sr As New StreamReader(path_本体)
      html = sr.ReadToEnd
      If Not String.IsNullOrWhiteSpace(url) Then
        html = Replace(html, "TexTra.html", System.IO.Path.GetFileName(url))
      End If
    End Using
    Using sw As New StreamWriter(path_html)
      sw.Write(html)
    End Using
    Process.Start(path_html)
  End Sub

  Private Function get_dir_help(Optional ask_update As Boolean = True) As String
    Return APP_DATA_FOLDER & "Manual\"
  End Function

  ''' <summary>
  ''' Loads once per process from the first path whose map is read; later paths are ignored. A
  ''' missing file leaves both tables empty until a later call finds it.
  ''' </summary>
  Private Sub ready_url_table(path_help_map As String)
    ' Only a non-empty table counts as loaded, so a missing or empty map is read again on each
    ' call.
    If Not IsNothing(_table_url) AndAlso _table_url.Count > 0 Then
      Return
    End If
    _table_url = New Dictionary(Of String, String)
    _table_help_info = New Dictionary(Of String, String())

    If Not File.Exists(path_help_map) Then
      Return
    End If

    ' A row with fewer than two columns throws at params(1) and is skipped by the empty Catch,
    ' leaving neither table changed. For a duplicated key, the later row wins.
    Dim table As List(Of String()) = get_tsv(path_help_map, False, Nothing)
    For Each params() As String In table
      Try
        _table_url(params(0)) = params(1)
        _table_help_info(params(0)) = params
      Catch
      End Try
    Next
  End Sub

End Module
