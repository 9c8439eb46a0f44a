' Fetches term and bilingual dictionary lists from the server for a language pair, removes the
' dictionaries the user switched off, and caches the result per pair. It also checks whether the
' server answers, reads the installed Excel and Word versions through COM automation, and picks
' the interface language. Both dictionary functions follow the same path: default the languages
' from settings, return the cached list when refresh is False and the pair matches, otherwise
' query the server, drop disabled ids, then store the list together with its pair in the module
' fields. Office versions are kept in module fields once they have been read.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Runtime.InteropServices

Module CommonInfo

    ''' <summary>
    ''' Cached term dictionary list. It stays Nothing until a fetch succeeds, and its two language
    ''' fields below form the cache key.
    ''' </summary>
    Private _list_dic_term_use As List(Of ModuleBean.TermDicInfo) = Nothing
    Private _lang_org_usable_dic_term As ModuleConstants.Language = ModuleConstants.Language.none
    Private _lang_trans_usable_dic_term As ModuleConstants.Language = ModuleConstants.Language.none

    ''' <summary>
    ''' Cached bilingual dictionary list, keyed by the two language fields below in the same way as
    ''' the term cache.
    ''' </summary>
    Private _list_dic_taiyaku_use As List(Of ModuleBean.TaiyakuDicInfo) = Nothing
    Private _lang_org_usable_dic_taiyaku As ModuleConstants.Language = ModuleConstants.Language.none
    Private _lang_trans_usable_dic_taiyaku As ModuleConstants.Language = ModuleConstants.Language.none

    ''' <summary>
    ''' -1 means not read yet, 0 means an unrecognized major version, and any other value is a
    ''' release year.
    ''' </summary>
    Private excel_version As Integer = -1
    Private word_version As Integer = -1

    Public ReadOnly Property Server_URL As String
        Get
            Return ModuleText.decrypt(My.Settings.API_protocol) & "://" & ModuleText.decrypt(My.Settings.API_server_URL) & "/"
        End Get
    End Property

    ''' <summary>コア部分に通信が可能かを確認する。</summary>
    Public Function is_online(Optional ByRef res_bean As ServerAccessor.APIResponseBean = Nothing) As Boolean

        ' Sends a real en→ja term dictionary search as a probe. Any exception, including one from
        ' a Nothing response, is reported as offline instead of being thrown.
        Try

            Dim info As New ModuleBean.SearchDicInfo
            info.language_source = ModuleConstants.Language.en
            info.language_target = ModuleConstants.Language.ja

            ' res_bean is ByRef, so the caller still gets the response when False comes from its
            ' error flag.
            res_bean = ServerAccessor.search_dic_term(info)
            Return Not res_bean.is_error
        Catch
            Return False
        End Try



    End Function

    ''' <summary>
    ''' 翻訳対象言語で利用可能なターム辞書を返す。
    ''' </summary>
    ''' <param name="refresh">True=サーバ上の辞書情報を再構築する。False=直近の呼び出しに関わらず直近の呼び出し時の情報を返す。</param>
    Friend Function get_usable_term_dic(
            Optional lang_org As ModuleConstants.Language = ModuleConstants.Language.none,
            Optional lang_trans As ModuleConstants.Language = ModuleConstants.Language.none,
        Optional ByRef response_bean As ServerAccessor.APIResponseBean = Nothing,
        Optional refresh As Boolean = True
        ) As List(Of ModuleBean.TermDicInfo)


        ' Replaced up front so that a cached return also hands the caller a new bean rather than
        ' the caller's previous one.
        response_bean = New ServerAccessor.APIResponseBean

        ' none means "use the saved setting" for either language.
        lang_org = If(lang_org <> ModuleConstants.Language.none, lang_org, My.Settings.lang_org)
        lang_trans = If(lang_trans <> ModuleConstants.Language.none, lang_trans, My.Settings.lang_trans)


        ' A cache hit needs both languages to equal the last stored pair and a stored list. With
        ' the default refresh=True the server is always queried.
        If Not refresh Then
            If lang_org = _lang_org_usable_dic_term AndAlso lang_trans = _lang_trans_usable_dic_term AndAlso Not IsNothing(_list_dic_term_use) Then
                Return _list_dic_term_use
            End If
        End If


        Dim list_dic As New List(Of ModuleBean.TermDicInfo)

        Dim del_word_list_dic As String = My.Settings.dic_word_dont_use


        Dim search_dic_info As New ModuleBean.SearchDicInfo
        search_dic_info.language_source = lang_org
        search_dic_info.language_target = lang_trans
        response_bean = ServerAccessor.search_dic_term(search_dic_info)

        ' On a server error the caller gets an empty list and the cache is left unchanged.
        If response_bean.is_error Then
            Return list_dic
        End If

        Dim list_all_dic As List(Of ModuleBean.TermDicInfo) = DirectCast(response_bean.value, List(Of ModuleBean.TermDicInfo))

        '使用を止めている辞書を除外リストに追加する。
        Dim list_del = New List(Of String)
        ' Each TSV row holds source code, target code and dictionary id. Only rows for the current
        ' pair count; for example, a row en/ja/X excludes id X only when translating en→ja.
        Dim src_del_tsv = ModuleText.get_tsv_unescaped(del_word_list_dic)
        Dim lang_org_cd = ModuleConstants.get_lang_cd(lang_org)
        Dim lang_trans_cd = ModuleConstants.get_lang_cd(lang_trans)
        For Each aryDeactive As String() In src_del_tsv
            If aryDeactive(0) = lang_org_cd AndAlso aryDeactive(1) = lang_trans_cd Then
                list_del.Add(aryDeactive(2))
            End If
        Next


        For Each info As ModuleBean.TermDicInfo In list_all_dic
            If list_del.Contains(info.id) Then Continue For
            list_dic.Add(info)
        Next

        '言語の組み合わせに汎用辞書があれば一覧に追加する。
        Dim lang_pair_cd As String = ModuleConstants.get_lang_cd(lang_org) & "-" & ModuleConstants.get_lang_cd(lang_trans)
        ' Keys have the form "src-tgt", such as "en-ja". The general dictionary is appended after
        ' filtering, so the disable list cannot remove it.
        Dim table_general_dic As Dictionary(Of String, String) = ModuleConstants.table_dic_汎用
        If table_general_dic.ContainsKey(lang_pair_cd) Then
            Dim info_general_dic As New ModuleBean.TermDicInfo
            list_dic.Add(info_general_dic)
            info_general_dic.id = table_general_dic(lang_pair_cd)
            info_general_dic.source_language = lang_org
            info_general_dic.target_language = lang_trans
            info_general_dic.name = My.Resources.mes_0602
        End If

        ' The cache is only overwritten after a successful query.
        _list_dic_term_use = list_dic
        _lang_org_usable_dic_term = lang_org
        _lang_trans_usable_dic_term = lang_trans

        Return list_dic

    End Function


    ''' <summary>
    ''' 翻訳対象言語で利用可能な対訳辞書を返す。
    ''' </summary>
    Public Function get_usable_taiyaku_dic(
            Optional lang_org As ModuleConstants.Language = ModuleConstants.Language.none,
            Optional lang_trans As ModuleConstants.Language = ModuleConstants.Language.none,
            Optional ByRef resp_bean As ServerAccessor.APIResponseBean = Nothing,
            Optional refresh As Boolean = True
        ) As List(Of ModuleBean.TaiyakuDicInfo)


        resp_bean = New ServerAccessor.APIResponseBean

        lang_org = If(lang_org <> ModuleConstants.Language.none, lang_org, My.Settings.lang_org)
        lang_trans = If(lang_trans <> ModuleConstants.Language.none, lang_trans, My.Settings.lang_trans)


        If Not refresh Then
            If lang_org = _lang_org_usable_dic_taiyaku AndAlso lang_trans = _lang_trans_usable_dic_taiyaku AndAlso Not IsNothing(_list_dic_taiyaku_use) Then
                Return _list_dic_taiyaku_use
            End If
        End If


        ' Unlike the term version, the exclusion list is built before the server query.
        Dim del_taiyaku_tsv As String = My.Settings.dic_taiyaku_dont_use

        Dim list_taiyaku_dic As New List(Of ModuleBean.TaiyakuDicInfo)

        Dim list_del = New List(Of String)
        Dim src_del_tsv = ModuleText.get_tsv_unescaped(del_taiyaku_tsv)
        Dim lang_org_cd = ModuleConstants.get_lang_cd(lang_org)
        Dim lang_trans_cd = ModuleConstants.get_lang_cd(lang_trans)
        For Each aryDeactive As String() In src_del_tsv
            If aryDeactive(0) = lang_org_cd AndAlso aryDeactive(1) = lang_trans_cd Then
                list_del.Add(aryDeactive(2))
            End If
        Next

        '対訳辞書の読み込み        
        Dim search_dic_info As New ModuleBean.SearchTaiyakuDicInfo
        search_dic_info.language_source = lang_org
        search_dic_info.language_target = lang_trans
        resp_bean = ServerAccessor.search_dic_taiyaku(search_dic_info)
        Dim taiyaku_dic_info_list As List(Of ModuleBean.TaiyakuDicInfo) = DirectCast(resp_bean.value, List(Of ModuleBean.TaiyakuDicInfo))

        ' The helper's return value decides whether to go on. When it returns False, an empty list
        ' is returned and the cache keeps its old contents.
        Dim isContinued As Boolean = ModuleUtils.show_error_message_from_server(Nothing, My.Resources.mes_0601, resp_bean)

        If Not isContinued Then
            Return list_taiyaku_dic
        End If

        For Each taiyaku_dic_info As ModuleBean.TaiyakuDicInfo In taiyaku_dic_info_list
            If Not list_del.Contains(taiyaku_dic_info.id) Then
                list_taiyaku_dic.Add(taiyaku_dic_info)
            End If
        Next

        _list_dic_taiyaku_use = list_taiyaku_dic
        _lang_org_usable_dic_taiyaku = lang_org
        _lang_trans_usable_dic_taiyaku = lang_trans

        Return list_taiyaku_dic

    End Function

    ''' <summary>
    ''' Bit flags that are tested with And. All = 30 is 2+4+8+16.
    ''' </summary>
    Public Enum バージョン取得対象
        Windows = 2
        IE = 4
        Excel = 8
        Word = 16
        All = 30
    End Enum

    ''' <summary>
    ''' Only the Excel and Word bits are acted on here. The year is returned through an implicit
    ''' Integer-to-String conversion.
    ''' </summary>
    Public Function get_version_info(Optional ByVal target As バージョン取得対象 = バージョン取得対象.All) As String

        Dim target_software As String() = {
            "Excel.Application",
            "Word.Application"
        }

        For i As Integer = 0 To target_software.Length - 1

            ' Skips Excel when its bit is not requested or a value is already cached, so the
            ' application is started at most once per session.
            If i = 0 AndAlso ((target And バージョン取得対象.Excel) = 0 OrElse excel_version <> -1) Then
                Continue For
            End If

            If i = 1 AndAlso ((target And バージョン取得対象.Word) = 0 OrElse word_version <> -1) Then
                Continue For
            End If

            ' Starts the application from its ProgID, reads Version, then quits and releases it
            ' right away so no instance is left running.
            Dim app As Object = CreateObject(target_software(i))

            Dim ver As Integer = app.Version
            app.DisplayAlerts = False
            app.quit()
            If Marshal.IsComObject(app) Then Marshal.ReleaseComObject(app)
            app = Nothing

            Dim int_version As Integer = 0

            ' Maps the major version to a release year; for example, 15 becomes 2013. Unlisted
            ' values store 0, and because 0 is not -1 it also counts as cached.
            Select Case ver
                Case 16
                    int_version = 2016
                Case 15
                    int_version = 2013
                Case 14
                    int_version = 2010
                Case 12
                    int_version = 2007
                Case 11
                    int_version = 2003
                Case 10
                    int_version = 2002
                Case 9
                    int_version = 2000
                Case Else
                    int_version = 0
            End Select

            If i = 0 Then excel_version = int_version
            If i = 1 Then word_version = int_version

        Next

        ' Only an exact Excel or Word target returns a value. For All or any mix of flags, both
        ' fields are filled and Nothing is returned.
        If target = バージョン取得対象.Excel Then
            Return excel_version
        ElseIf target = バージョン取得対象.Word Then
            Return word_version
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' アドオンインターフェースに表示する言語を返す。
    ''' </summary>
    Public Function get_app_language() As ModuleConstants.Language

        ' Uses the UI culture rather than the formatting culture.
        Dim c As CultureInfo = System.Threading.Thread.CurrentThread.CurrentUICulture

        Dim ret As ModuleConstants.Language = ModuleConstants.Language.ja

        Dim name As String = ModuleUtils.StrConv(c.Name, VbStrConv.Lowercase)

        ' "en" or any "en-" region such as "en-us" (after lowercasing) gives English. Every other
        ' culture falls back to Japanese.
        If name = "en" OrElse name.IndexOf("en-") = 0 Then
            ret = ModuleConstants.Language.en
        End If

        Return ret

    End Function

End Module
