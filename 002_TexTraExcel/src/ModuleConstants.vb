''' <summary>
''' Holds the add-in's shared constants and its language helpers: the application name, install and
''' data folders, language lists, a table of language-pair identifiers, default search sites, and
''' conversions between the Language enum, hyphenated language codes and localized display names.
''' Module fields are initialized in textual order, so APPLICATION_NAME is set before PATH_EXE reads
''' the registry with it and before APP_DATA_FOLDER and MANUAL_FOLDER are built. get_lang_cd and
''' get_language_from_cd are inverses for the enum members. The display helpers share mes_0017 as
''' their fallback for none or unlisted values.
''' </summary>
Public Module ModuleConstants

    ''' <summary>
    ''' Taken from the assembly name at module load. Later initializers and get_application_path
    ''' read it, so it must stay declared above them.
    ''' </summary>
    Public APPLICATION_NAME = My.Application.Info.AssemblyName

    'Ctrl+Shift+nなどに登録されている処理名称用
    Friend APPLICATION_NAME_CD As String = "TexTraExcel"
    Friend Const API_SERVER_URL_MINHON As String = "mt-auto-minhon-mlt.ucri.jgn-x.jp"

    ''' <summary>
    ''' Filled at module load by get_application_path, so it is Nothing when the add-in has no
    ''' registry entry; code that builds paths from it must allow for that.
    ''' </summary>
    Friend PATH_EXE As String = get_application_path() ' TexTra.exeのあるフォルダの絶対パス
    ''' <summary>
    ''' Ends with a backslash so file or folder names can be appended directly, as MANUAL_FOLDER
    ''' does.
    ''' </summary>
    Friend APP_DATA_FOLDER As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Torrolix\" + APPLICATION_NAME + "\" 'ApplicationData\Torrolix\TexTra\
    Friend MANUAL_FOLDER As String = APP_DATA_FOLDER & "Manual\" 'ApplicationData\Torrolix\TexTra\Manual
    Friend FILE_API_INIT_FILE = "api.ini" 'ファイル形式API設定ファイル名

    '移動先ではなくファイル毎の言語を対象にしている点に注意
    Friend LANGUAGE_FOR_ORG() As Language = {Language.ja, Language.en, Language.cn, Language.tw}
    Public LANGUAGE_ENABLE_STYLE_CHECK() As Language = {Language.ja, Language.en, Language.cn, Language.tw}
    Public LANGUAGE_ENABLE_SPELL_CHECK() As Language = {Language.en}
    ''' <summary>
    ''' The only set that need_space_like_english checks. Unlike the lists above, it includes ko.
    ''' </summary>
    Private langs_not_like_en As List(Of Language) = {Language.ja, Language.tw, Language.cn, Language.ko}.ToList()


    ''' <summary>
    ''' Keys are "source-target" joined from get_lang_cd codes, so cn appears as zh-CN, e.g. ja to
    ''' cn gives "ja-zh-CN" and maps to "er.ja-zh-CN". Only these six pairs have entries, so a
    ''' lookup of any other pair misses.
    ''' </summary>
    Public table_dic_汎用 As New Dictionary(Of String, String) From {
        {"ja-en", "ld.ja-en"},
        {"en-ja", "ld.en-ja"},
        {"ja-zh-CN", "er.ja-zh-CN"},
        {"zh-CN-ja", "er.zh-CN-ja"},
        {"ja-ko", "kj.ja-ko"},
        {"ko-ja", "kj.ko-ja"}}


    ''' <summary>
    ''' Each site is listed once for ja and once for en. Entries built with the leading False
    ''' argument use another constructor overload and carry no "***" marker in their address.
    ''' </summary>
    Friend LIST_DEFAULT_SEARCH_SITE As List(Of ModuleBean.SearchSiteInfo) = {
                                      New ModuleBean.SearchSiteInfo("Weblio", Language.ja, "http://ejje.weblio.jp/content/***"),
                                      New ModuleBean.SearchSiteInfo(My.Resources.mes_1404, Language.ja, "http://eow.alc.co.jp/search?q=***"),
                                      New ModuleBean.SearchSiteInfo("Google", Language.ja, "http://www.google.co.jp/search?q=***"),
                                      New ModuleBean.SearchSiteInfo(My.Resources.mes_1401, Language.ja, "http://translate.google.co.jp/#ja|en|***"),
                                      New ModuleBean.SearchSiteInfo("Wikipedia", Language.ja, "http://ja.wikipedia.org/w/index.php?search=***"),
                                      New ModuleBean.SearchSiteInfo(False, My.Resources.mes_1402, Language.ja, "http://www.excite.co.jp/world/"),
                                      New ModuleBean.SearchSiteInfo(False, My.Resources.mes_1403, Language.ja, "http://honyaku.yahoo.co.jp/transtext/"),
                                      New ModuleBean.SearchSiteInfo("Weblio", Language.en, "http://ejje.weblio.jp/content/***"),
                                      New ModuleBean.SearchSiteInfo("Google", Language.en, "http://www.google.com/search?q=***"),
                                      New ModuleBean.SearchSiteInfo(My.Resources.mes_1401, Language.en, "http://translate.google.co.jp/#en|ja|***"),
                                      New ModuleBean.SearchSiteInfo("Wikipedia", Language.en, "http://en.wikipedia.org/w/index.php?search=***"),
                                      New ModuleBean.SearchSiteInfo(False, My.Resources.mes_1402, Language.en, "http://www.excite.co.jp/world/"),
                                      New ModuleBean.SearchSiteInfo(False, My.Resources.mes_1403, Language.en, "http://honyaku.yahoo.co.jp/transtext/")}.ToList()

    Private Function get_application_path() As String
        'レジストリを探す
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\Excel\Addins\" + APPLICATION_NAME)

        ' No key means the add-in is not registered for this user; the function returns Nothing
        ' instead of throwing.
        If IsNothing(key) Then
            Return Nothing
        End If

        Dim reg_val As String = key.GetValue("Manifest")
        ' The key is closed as soon as the value is read, before the value is checked.
        key.Close()
        If String.IsNullOrWhiteSpace(reg_val) Then
            Return Nothing
        End If

        ' Only the text after the last bar is dropped; a value without a bar is kept whole.
        Dim index_last_bar As Integer = reg_val.LastIndexOf("|")
        If index_last_bar >= 0 Then
            reg_val = reg_val.Substring(0, index_last_bar)
        End If
        ' The pattern is anchored at the start, so only a leading prefix is removed; a plain path
        ' passes through unchanged.
        Dim path_exe As String = System.IO.Path.GetDirectoryName(System.Text.RegularExpressions.Regex.Replace(reg_val, "^file:///", "")) & "\"

        Return path_exe
    End Function


    'lang の言語で、単語と助詞・助動詞の間の半角スペースが必要かどうかを返す。
    Public Function need_space_like_english(lang As Language) As Boolean
        ' Only ja, tw, cn and ko are treated as unspaced. Every other language counts as spaced.
        Return Not langs_not_like_en.Contains(lang)
    End Function


    ''' <summary>
    ''' この言語の単語と単語の間に挟む文字を返す。
    ''' get_delimiter(Language.ja)とget_delimiter(Language.en)は半角スペース
    ''' get_delimiter(Language.cn)等は必要ないので""を返す。
    ''' get_delimiter(Language.none)は""
    ''' </summary>
    ''' <param name="lang"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function get_delimiter(lang As Language) As String
        ' ja, tw, cn and ko give "", and every other value gives a single space.
        If need_space_like_english(lang) Then
            Return " "
        End If
        Return ""
    End Function


    ''' <summary>
    ''' Turns a member into the code used by the pair table: none gives "", cn and tw get their
    ''' region codes, and other names only have "_" changed to "-", e.g. pt_BR gives "pt-BR" and ja
    ''' gives "ja".
    ''' </summary>
    Public Function get_lang_cd(lang As Language) As String
        If lang = Language.none Then
            Return "" '_none_val
        ElseIf lang = Language.cn Then
            Return "zh-CN"
        ElseIf lang = Language.tw Then
            Return "zh-TW"
        End If
        Dim str As String = System.Enum.GetName(GetType(Language), lang)
        If str.Contains("_") Then
            Return Replace(str, "_", "-")
        End If
        Return str
    End Function

    ''' <summary>
    ''' Undoes get_lang_cd. Blank input gives none. Lower-casing and then upper-casing the region
    ''' part matches the enum's spelling for the case-sensitive TryParse: "zh-TW" becomes "zh-tw",
    ''' then "tw", giving tw; "pt-BR" becomes "pt-br", then "pt_BR".
    ''' </summary>
    Public Function get_language_from_cd(lang_cd As String) As Language
        If String.IsNullOrWhiteSpace(lang_cd) Then
            Return Language.none '_none_val
        End If
        Dim lang_name As String = lang_cd.ToLower()
        If lang_name.IndexOf("zh-") = 0 Then
            lang_name = Replace(lang_name, "zh-", "")
        End If
        Dim part As String() = Split(lang_name, "-")
        ' Codes with three or more parts keep their hyphens, fail to parse, and give none.
        If part.Count() = 2 Then
            lang_name = part(0) & "_" & part(1).ToUpper()
        End If

        Dim lang As Language = Language.none
        If Not [Enum].TryParse(lang_name, lang) Then
            Return Language.none
        End If
        Return lang
    End Function


    ''' <summary>
    ''' Full localized name for each member; none and any unlisted value fall through to mes_0017.
    ''' </summary>
    Public Function get_言語名(lang As Language) As String
        Select Case lang
            Case Language.ja
                Return My.Resources.mes_0005
            Case Language.en
                Return My.Resources.mes_0006
            Case Language.cn
                Return My.Resources.mes_0009
            Case Language.tw
                Return My.Resources.mes_0008
            Case Language.ko
                Return My.Resources.mes_0010
            Case Language.fr
                Return My.Resources.mes_0051
            Case Language.de
                Return My.Resources.mes_0052
            Case Language.id
                Return My.Resources.mes_0053
            Case Language.tr
                Return My.Resources.mes_0054
            Case Language.es
                Return My.Resources.mes_0055
            Case Language.vi
                Return My.Resources.mes_0056
            Case Language.my
                Return My.Resources.mes_0057
            Case Language.th
                Return My.Resources.mes_0058
            Case Language.pt
                Return My.Resources.mes_0059
            Case Language.pt_BR
                Return My.Resources.mes_0060
            Case Else
                Return My.Resources.mes_0017
        End Select
    End Function

    ''' <summary>
    ''' Short localized name, used by get_language_direction; it has the same mes_0017 fallback as
    ''' get_言語名.
    ''' </summary>
    Public Function get_言語名_initial(lang As Language) As String
        Select Case lang
            Case Language.ja
                Return My.Resources.mes_0011
            Case Language.en
                Return My.Resources.mes_0012
            Case Language.cn
                Return My.Resources.mes_0015
            Case Language.tw
                Return My.Resources.mes_0014
            Case Language.ko
                Return My.Resources.mes_0016
            Case Language.fr
                Return My.Resources.mes_0071
            Case Language.de
                Return My.Resources.mes_0072
            Case Language.id
                Return My.Resources.mes_0073
            Case Language.tr
                Return My.Resources.mes_0074
            Case Language.es
                Return My.Resources.mes_0075
            Case Language.vi
                Return My.Resources.mes_0076
            Case Language.my
                Return My.Resources.mes_0077
            Case Language.th
                Return My.Resources.mes_0078
            Case Language.pt
                Return My.Resources.mes_0079
            Case Language.pt_BR
                Return My.Resources.mes_0080
            Case Else
                Return My.Resources.mes_0017
        End Select
    End Function

    ''' <summary>
    ''' Builds "source connector target" from the short names. Example: ja and none give the short
    ''' ja name, then " → ", then "★".
    ''' </summary>
    Public Function get_language_direction(lang1 As Language, lang2 As Language,
                                                  Optional connecter As String = " → ") As String
        Dim l1 As String = get_言語名_initial(lang1)
        Dim l2 As String = get_言語名_initial(lang2)

        ' Both sides unset gives only the fallback text, with no connector or markers.
        If lang1 = Language.none AndAlso lang2 = Language.none Then
            ' invalidみたいなものなので、２つの言語は明記しない。
            Return My.Resources.mes_0017
        End If

        If lang1 = Language.none Then
            l1 = "★"
        End If
        If lang2 = Language.none Then
            l2 = "★"
        End If
        Return l1 & connecter & l2
    End Function

    ''' <summary>
    ''' none is -1, so ja starts at 0. The member names double as language codes through get_lang_cd
    ''' and get_language_from_cd, so renaming a member changes the codes produced and accepted.
    ''' </summary>
    Enum Language
        none = -1
        ja
        en
        cn
        tw
        ko
        de
        fr
        id
        tr
        es
        vi
        my
        th
        pt
        pt_BR
    End Enum

    '翻訳補助情報種類
    Enum 翻訳補助情報
        辞書候補 = 1
        類似文 = 4
        機械翻訳 = 8
        翻訳メモリ = 16
        原文 = 32
    End Enum

    ''' <summary>
    ''' 両方 equals 原文 Or 訳文, so the values can be tested as bit flags.
    ''' </summary>
    Enum 出力対象
        原文 = 1
        訳文 = 2
        両方 = 3
    End Enum

End Module
