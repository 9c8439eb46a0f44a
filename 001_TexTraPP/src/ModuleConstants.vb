' Holds the shared language, path and lookup settings for a PowerPoint add-in. Language values are
' converted to and from hyphenated codes and mapped to localized display names from the project
' resources, and the conversions rely on the enum member names. Module fields initialize in
' declaration order when the module is first used, so the install folder is found from the
' add-in's registry entry keyed by the assembly name, and that name must be set first. The module
' also keeps default dictionary identifiers per language pair and a default list of search sites
' grouped by language.
Imports Microsoft.Win32
Imports System.Text.RegularExpressions

Public Module ModuleConstants
    ''' <summary>
    ''' get_lang_cd and get_language_from_cd build codes from the member names, so a new member must
    ''' be named as its code with "_" in place of "-", as pt_BR is for "pt-BR". Only cn and tw are
    ''' special-cased, to "zh-CN" and "zh-TW".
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
        my = 11
        th = 12
        pt = 13
        pt_BR = 14 'v2.9.4
    End Enum

    ''' <remarks>PowerPoint 用</remarks>
    Public Enum 翻訳補助情報
        辞書候補 = 1
        類似文 = 4  'v1.4.0～　過去の「類似文対訳」と「訳文拡張」結果のマージ。訳文はTexTraでJavaScriptによって拡張している。機械翻訳は翻訳メモリに当てはまる訳文を伏せる機能をAPIに実装しているため。
        機械翻訳 = 8
        翻訳メモリ = 16
        原文 = 32   '(v1.4.0～)
    End Enum

    ''' <summary>
    ''' The values combine as bits: 両方 = 3 is 原文 (1) Or 訳文 (2), so a test with And against either
    ''' flag also succeeds for 両方.
    ''' </summary>
    Public Enum 出力対象
        原文 = 1
        訳文 = 2
        両方 = 3
    End Enum

    'v1.2.0(起動時間=>　おおよそ 初版:7.9秒 - >改善後:2.0秒)
    Public APPLICATION_NAME = My.Application.Info.AssemblyName
    Friend APPLICATION_NAME_CD As String = "TexTraPowerPoint"

    ''' <summary>
    ''' Runs during module initialization and is Nothing when the add-in has no registry entry or no
    ''' Manifest value, so code using this path must allow for Nothing.
    ''' </summary>
    Friend PATH_EXE As String = get_application_path()
    ''' <summary>
    ''' The trailing backslash lets MANUAL_FOLDER and file names be appended directly.
    ''' </summary>
    Friend APP_DATA_FOLDER As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Torrolix\" + APPLICATION_NAME + "\"
    Friend MANUAL_FOLDER As String = APP_DATA_FOLDER + "Manual\"


    Private Function get_application_path() As String
        Const STR_REGISTRY_PATH As String = "Software\Microsoft\Office\PowerPoint\Addins\"

        ' Only the current user's registration is read, and the key name is the assembly name, so
        ' renaming the assembly breaks this lookup.
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(STR_REGISTRY_PATH + APPLICATION_NAME)

        If IsNothing(key) Then
            Return Nothing
        End If

        Dim manifest As String = CStr(key.GetValue("Manifest"))
        key.Close()
        If String.IsNullOrWhiteSpace(manifest) Then
            Return Nothing
        End If

        Dim ix As Integer = manifest.LastIndexOf("|")
        Dim path As String = Regex.Replace(If(ix >= 0, manifest.Substring(0, ix), manifest), "^file:///", "")

        Return System.IO.Path.GetDirectoryName(path) & "\"
    End Function

    Public Function get_lang_cd(lang As Language) As String
        ' none maps to an empty code, not Nothing.
        If Language.none = lang Then Return ""
        If Language.cn = lang Then Return "zh-CN"
        If Language.tw = lang Then Return "zh-TW"

        Dim name As String = System.Enum.GetName(GetType(Language), lang)
        ' Only pt_BR currently contains "_", giving "pt-BR". Other names are returned as they are,
        ' for example ja gives "ja".
        If name.Contains("_") Then
            Return Replace(name, "_", "-")
        End If
        Return name
    End Function

    Public Function get_language_from_cd(lang_cd As String) As Language
        If String.IsNullOrWhiteSpace(lang_cd) Then Return Language.none

        ' Lower-casing first lets "zh-CN" become "cn" and "zh-TW" become "tw" once "zh-" is
        ' stripped, matching the member names.
        Dim s As String = lang_cd.ToLower

        If s.IndexOf("zh-") = 0 Then
            s = Replace(s, "zh-", "")
        End If

        ' Two-part codes are rebuilt in member form with the region upper-cased, so "pt-br"
        ' becomes "pt_BR".
        Dim part = Split(s, "-")
        If part.Count = 2 Then
            s = part(0) + "_" + part(1).ToUpper
        End If

        Dim lang As Language = Language.none
        ' TryParse is case-sensitive here, which is why the text was lower-cased and the region
        ' upper-cased. A code with no member, such as "fr-CA" becoming "fr_CA", returns none.
        If Not [Enum].TryParse(Of Language)(s, lang) Then
            Return Language.none
        End If

        Return lang
    End Function

    Public Function get_言語名(lang As Language) As String
        ' Undefined values and none fall to mes_0017, the same text get_language_direction returns
        ' when both sides are none.
        Select Case lang
            Case Language.ja
                Return My.Resources.Resources.mes_0005
            Case Language.en
                Return My.Resources.Resources.mes_0006
            Case Language.cn
                Return My.Resources.Resources.mes_0009
            Case Language.tw
                Return My.Resources.Resources.mes_0008
            Case Language.ko
                Return My.Resources.Resources.mes_0010
            Case Language.fr
                Return My.Resources.Resources.mes_0051
            Case Language.de
                Return My.Resources.Resources.mes_0052
            Case Language.id
                Return My.Resources.Resources.mes_0053
            Case Language.tr
                Return My.Resources.Resources.mes_0054
            Case Language.es
                Return My.Resources.Resources.mes_0055
            Case Language.vi
                Return My.Resources.Resources.mes_0056
            Case Language.my
                Return My.Resources.Resources.mes_0057
            Case Language.th
                Return My.Resources.Resources.mes_0058
            Case Language.pt
                Return My.Resources.Resources.mes_0059
            Case Language.pt_BR 'v2.9.4
                Return My.Resources.Resources.mes_0060
            Case Else
                Return My.Resources.Resources.mes_0017
        End Select
    End Function

    'v1.1.6
    Public Function get_言語名_initial(lang As Language) As String
        ' Same mapping as get_言語名 but from a separate resource set, with the same mes_0017
        ' fallback.
        Select Case lang
            Case Language.ja
                Return My.Resources.Resources.mes_0011
            Case Language.en
                Return My.Resources.Resources.mes_0012
            Case Language.cn
                Return My.Resources.Resources.mes_0015
            Case Language.tw
                Return My.Resources.Resources.mes_0014
            Case Language.ko
                Return My.Resources.Resources.mes_0016
            Case Language.fr
                Return My.Resources.Resources.mes_0071
            Case Language.de
                Return My.Resources.Resources.mes_0072
            Case Language.id
                Return My.Resources.Resources.mes_0073
            Case Language.tr
                Return My.Resources.Resources.mes_0074
            Case Language.es
                Return My.Resources.Resources.mes_0075
            Case Language.vi
                Return My.Resources.Resources.mes_0076
            Case Language.my
                Return My.Resources.Resources.mes_0077
            Case Language.th
                Return My.Resources.Resources.mes_0078
            Case Language.pt
                Return My.Resources.Resources.mes_0079
            Case Language.pt_BR 'v2.9.4
                Return My.Resources.Resources.mes_0080
            Case Else
                Return My.Resources.Resources.mes_0017
        End Select
    End Function

    Public Function get_language_direction(lang1 As Language, lang2 As Language, Optional connecter As String = " → ") As String
        Dim lang1_initial As String = get_言語名_initial(lang1)
        Dim lang2_initial As String = get_言語名_initial(lang2)

        ' When both sides are none, only the fallback text is returned, with no connector. When
        ' one side is none, "★" takes its place, so (ja, none) gives the ja initial followed by "
        ' → ★".
        If lang1 = Language.none AndAlso lang2 = Language.none Then
            Return My.Resources.Resources.mes_0017
        End If

        If lang1 = Language.none Then
            lang1_initial = "★"
        End If
        If lang2 = Language.none Then
            lang2_initial = "★"
        End If

        Return lang1_initial + connecter + lang2_initial
    End Function

    ''' <summary>
    ''' Only ja, tw, cn and ko are listed. Every other value, including none, counts as needing
    ''' spaces.
    ''' </summary>
    Private langs_not_like_en As List(Of Language) = {Language.ja, Language.tw, Language.cn, Language.ko}.ToList
    Public Function need_space_like_english(lang As Language) As Boolean
        Return Not langs_not_like_en.Contains(lang)
    End Function

    ''' <summary>
    ''' Returns "" for the four listed languages and " " for all others.
    ''' </summary>
    Public Function get_delimiter(lang As Language) As String
        If Not need_space_like_english(lang) Then
            Return ""
        Else
            Return " "
        End If
    End Function

    Public API_SERVER_URL_MINHON As String = "mt-translation-api.example"

    Friend FILE_API_INIT_FILE As String = "api.ini"

    '移動先ではなくファイル毎の言語を対象にしている点に注意
    Friend LANGUAGE_FOR_ORG() As Language = {Language.ja, Language.en, Language.cn, Language.tw}

    ''' <summary>
    ''' Keys are "&lt;source&gt;-&lt;target&gt;" in get_lang_cd form, so ja to cn looks up
    ''' "ja-zh-CN" and yields "er.ja-zh-CN". Only six pairs exist, each with ja on one side, and
    ''' reading a missing pair through the indexer throws KeyNotFoundException.
    ''' </summary>
    Public table_dic_汎用 As New Dictionary(Of String, String) From {
        {"ja-en", "ld.ja-en"},
        {"en-ja", "ld.en-ja"},
        {"ja-zh-CN", "er.ja-zh-CN"},
        {"zh-CN-ja", "er.zh-CN-ja"},
        {"ja-ko", "kj.ja-ko"},
        {"ko-ja", "kj.ko-ja"}
    }

    'v2.0.0
    Friend LIST_DEFAULT_SEARCH_SITE As List(Of ModuleBean.SearchSiteInfo) = {
        New ModuleBean.SearchSiteInfo("Weblio", Language.ja, "http://ejje.weblio.jp/content/***", Nothing),
        New ModuleBean.SearchSiteInfo(My.Resources.Resources.mes_1404, Language.ja, "http://eow.alc.co.jp/search?q=***", Nothing),
        New ModuleBean.SearchSiteInfo("Google", Language.ja, "http://www.google.co.jp/search?q=***", Nothing),
        New ModuleBean.SearchSiteInfo(My.Resources.Resources.mes_1401, Language.ja, "http://translate.google.co.jp/#ja|en|***", Nothing),
        New ModuleBean.SearchSiteInfo("Wikipedia", Language.ja, "http://ja.wikipedia.org/w/index.php?search=***", Nothing),
       New ModuleBean.SearchSiteInfo(False, My.Resources.Resources.mes_1402, Language.ja, "http://www.excite.co.jp/world/", Nothing),
       New ModuleBean.SearchSiteInfo(False, My.Resources.Resources.mes_1403, Language.ja, "http://honyaku.yahoo.co.jp/transtext/", Nothing),
        New ModuleBean.SearchSiteInfo("Weblio", Language.en, "http://ejje.weblio.jp/content/***", Nothing),
       New ModuleBean.SearchSiteInfo("Google", Language.en, "http://www.google.com/search?q=***", Nothing),
       New ModuleBean.SearchSiteInfo(My.Resources.Resources.mes_1401, Language.en, "http://translate.google.co.jp/#en|ja|***", Nothing),
        New ModuleBean.SearchSiteInfo("Wikipedia", Language.en, "http://en.wikipedia.org/w/index.php?search=***", Nothing),
       New ModuleBean.SearchSiteInfo(False, My.Resources.Resources.mes_1402, Language.en, "http://www.excite.co.jp/world/", Nothing),
        New ModuleBean.SearchSiteInfo(False, My.Resources.Resources.mes_1403, Language.en, "http://honyaku.yahoo.co.jp/transtext/", Nothing)
       }.ToList

End Module
