' Collects the add-in's shared enums, paths, language-code conversions and default tables in one
' module, so other code reads them as module-level members. Field initializers run in declaration
' order, so APPLICATION_NAME is set before PATH_EXE and APP_DATA_FOLDER build on it, and
' APP_DATA_FOLDER is set before MANUAL_FOLDER. Language values go through get_lang_cd and
' get_language_from_cd to and from text codes, while get_言語名, get_言語名_initial and
' get_language_direction turn them into resource strings for display. need_space_like_english and
' get_delimiter decide whether words in a language are joined by a space.
Imports System.IO
Imports Microsoft.Win32
Imports System.Text.RegularExpressions

Public Module ModuleConstants

    ''' <summary>
    ''' Values are bits, so 両方 (3) equals 原文 Or 訳文 (1 Or 2) and can be tested with And against
    ''' either one.
    ''' </summary>
    Public Enum 出力対象
        原文 = 1
        訳文 = 2
        両方 = 3
    End Enum

    ''' <summary>
    ''' 翻訳の対象（リボンの翻訳メニューの順）
    ''' </summary>
    Public Enum 対象
        選択部分
        選択含むページ
        全体
    End Enum


    ''' <summary>
    ''' Each value is a distinct power of two (1, 4, 8, 16, 32), so several can be combined with Or;
    ''' for example 辞書候補 Or 機械翻訳 gives 9, and the bit for 2 is not used.
    ''' </summary>
    Public Enum 翻訳補助情報
        辞書候補 = 1
        類似文 = 4
        機械翻訳 = 8
        翻訳メモリ = 16
        原文 = 32
    End Enum


    '本番
    Public APPLICATION_NAME = My.Application.Info.AssemblyName
    Public APP_NAME = "TexTra"  '日本語が含まれるため。

    Friend APPLICATION_NAME_CD As String = "TexTraWord"

    Public NAME_SPACE As String = GetType(ModuleConstants).Namespace

    Friend PATH_EXE As String = get_application_path()   '動作中のソースフォルダのパス

    ''' <summary>
    ''' Built from APPLICATION_NAME under the user's roaming application-data folder and ends with a
    ''' backslash, so MANUAL_FOLDER and other names can be appended directly.
    ''' </summary>
    Friend APP_DATA_FOLDER As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\Torrolix\" + APPLICATION_NAME + "\"
    Friend MANUAL_FOLDER As String = APP_DATA_FOLDER & "Manual\"

    Private Function get_application_path() As String    'ここで取得してるのはaddinのインストールパスではない！actionsやImageやxmlなどのファイルが格納されているパス。
        Const KEY_TARGET = "Software\Microsoft\Office\Word\Addins\"

        ' Opens the key named after the assembly under the current user's Word add-in registry
        ' branch; a missing key returns Nothing, which leaves PATH_EXE as Nothing.
        Dim key_registry = Registry.CurrentUser.OpenSubKey(KEY_TARGET + APPLICATION_NAME)
        If IsNothing(key_registry) Then
            Return Nothing
        End If
        Dim manifest As String = key_registry.GetValue("Manifest")
        key_registry.Close()

        If String.IsNullOrWhiteSpace(manifest) Then
            Return Nothing
        End If

        Dim sep_index As Integer = manifest.LastIndexOf("|")
        Dim path_manifest As String = Regex.Replace(If(sep_index >= 0, manifest.Substring(0, sep_index), manifest), "^file:///", "")
        ' Returns the folder of that file with a trailing backslash, here C:\Dir\, so callers can
        ' append file names.
        Return System.IO.Path.GetDirectoryName(path_manifest) + "\"

    End Function

    ''' <summary>
    ''' Names double as language codes in get_lang_cd; pt_BR uses an underscore because an
    ''' identifier cannot hold a hyphen, and none (-1) marks an unset language.
    ''' </summary>
    Public Enum Language
        none = -1
        ja = 0
        en = 1
        cn = 2
        tw = 3
        ko = 4
        de = 5
        fr = 6
        id = 7
        tr = 8
        es = 9
        vi = 10
        my = 11 'ビルマ語
        th = 12
        pt = 13
        pt_BR = 14
    End Enum

    Friend Const API_SERVER_URL_MINHON = "mt-auto-minhon-mlt.ucri.jgn-x.jp"
    Friend FILE_API_INIT_FILE = "api.ini"

    Friend Const NO_TRANS_ST = "{["
    Friend Const NO_TRANS_ED = "]}"
    ''' <summary>
    ''' Keys are source-target pairs written as get_lang_cd codes joined by a hyphen, such as ja-en
    ''' or zh-CN-ja; an unlisted pair has no entry, and indexing it throws KeyNotFoundException.
    ''' </summary>
    Public table_dic_汎用 As New Dictionary(Of String, String) From {
        {"ja-en", "ld.ja-en"},
        {"en-ja", "ld.en-ja"},
        {"ja-zh-CN", "er.ja-zh-CN"},
        {"zh-CN-ja", "er.zh-CN-ja"},
        {"ja-ko", "kj.ja-ko"},
        {"ko-ja", "kj.ko-ja"}
        }


    ''' <summary>
    ''' Only these four languages are treated as written without spaces between words;
    ''' need_space_like_english returns True for every other value, none included.
    ''' </summary>
    Private langs_not_like_en As List(Of Language) = {Language.ja, Language.tw, Language.cn, Language.ko}.ToList

    ''' <summary>
    ''' Traces: none gives an empty string, cn gives zh-CN, tw gives zh-TW, pt_BR gives pt-BR
    ''' through the underscore swap, and any other name such as ja is returned as it stands.
    ''' </summary>
    Public Function get_lang_cd(ByVal lang As Language) As String
        If lang = Language.none Then
            Return ""
        ElseIf lang = Language.cn Then
            Return "zh-CN"
        ElseIf lang = Language.tw Then
            Return "zh-TW"
        Else
            Dim langstr As String = System.Enum.GetName(GetType(Language), lang)
            If langstr.Contains("_") Then   'pt_BR等
                Return Replace(langstr, "_", "-")
            Else
                Return langstr
            End If
        End If
    End Function
    ''' <summary>
    ''' Reverses get_lang_cd without regard to input case: zh-CN is lowered to zh-cn, loses the zh-
    ''' prefix to become cn, and parses to Language.cn; pt-BR becomes pt-br, splits into two parts
    ''' and is rebuilt as pt_BR. A pair code like ja-en is rebuilt as ja_EN and zh-CN-ja as cn_JA,
    ''' neither of which is an enum name, so both return none, as do blank input and unknown text.
    ''' </summary>
    Public Function get_language_from_cd(ByVal lang_cd As String) As Language
        If String.IsNullOrWhiteSpace(lang_cd) Then
            Return Language.none
        End If
        lang_cd = lang_cd.ToLower()
        If lang_cd.IndexOf("zh-") = 0 Then  'zh-CN -> cn, zh-TW -> tw
            lang_cd = Replace(lang_cd, "zh-", "")
        End If
        Dim list As String() = Split(lang_cd, "-")   'cn, tw, en, ja... / zh-CN-ja, zh-TW-ja, en-ja, ja-en...
        If (list.Count = 2) Then            'ja-en, en-ja, pt-BR
            lang_cd = list(0) & "_" & list(1).ToUpper   'PT-BR -> PT_BR
        End If
        Dim lang As Language = Language.none
        If Not System.Enum.TryParse(Of Language)(lang_cd, lang) Then
            Return Language.none
        Else
            Return lang
        End If
    End Function


    ''' <summary>
    ''' Maps each language to its display-name resource; none and any value not listed fall through
    ''' to mes_0017, the same fallback get_言語名_initial uses.
    ''' </summary>
    Public Function get_言語名(ByVal lang As Language) As String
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
    ''' Same mapping as get_言語名 but to the shorter initial resources, which get_language_direction
    ''' joins.
    ''' </summary>
    Public Function get_言語名_initial(ByVal lang As Language) As String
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
    ''' Both sides are looked up first; if only one is none that side is replaced by a star, so ja
    ''' and none yield the ja initial, the connecter and ★, while both none return mes_0017 alone
    ''' with no connecter.
    ''' </summary>
    Public Function get_language_direction(ByVal lang1 As Language, ByVal lang2 As Language, Optional ByVal connecter As String = " → ") As String
        Dim lang1str As String = get_言語名_initial(lang1)
        Dim lang2str As String = get_言語名_initial(lang2)
        If (lang1 = Language.none AndAlso lang2 = Language.none) Then
            Return My.Resources.mes_0017
        ElseIf lang1 = Language.none Then
            lang1str = "★"
        ElseIf lang2 = Language.none Then
            lang2str = "★"
        End If
        Return lang1str & connecter & lang2str
    End Function


    Public Function need_space_like_english(ByVal lang As Language) As Boolean
        Return Not langs_not_like_en.Contains(lang)
    End Function

    ''' <summary>
    ''' Gives an empty string for ja, cn, tw and ko and a single space for every other language,
    ''' including none.
    ''' </summary>
    Public Function get_delimiter(ByVal lang As Language) As String
        If Not need_space_like_english(lang) Then
            Return ""
        End If
        Return " "
    End Function


    ''' <summary>
    ''' Default entries are seven for ja followed by six for en, each with a display name and a URL
    ''' template. Templates built without a leading False contain ***, and the two entries per
    ''' language built with False have none. Names taken from My.Resources depend on the current
    ''' resource culture.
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
        New ModuleBean.SearchSiteInfo(False, My.Resources.mes_1403, Language.en, "http://honyaku.yahoo.co.jp/transtext/")}.ToList


End Module
