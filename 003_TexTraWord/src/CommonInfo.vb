' Shared helpers for the add-in: they build the API server address, probe that the server answers,
' and return the term and parallel-text dictionaries usable for a language pair, cached per pair.
' They also read Office application versions through COM and pick the UI language from the current
' culture. Both dictionary helpers fall back to the saved language settings and drop dictionaries
' listed in a TSV exclusion setting. Option Strict Off is required because the version probe calls
' members on a late-bound Object.
Option Strict Off
Imports TexTraWord.ModuleBean
Imports TexTraWord.ModuleConstants
Imports TexTraWord.ServerAccessor
Module CommonInfo
#Region "定数"

#End Region

#Region "メンバー変数"

#End Region

#Region "Main"

    ''' <summary>
    ''' APIサーバのURL
    ''' </summary>
    Public ReadOnly Property Server_URL() As String
        Get
            Return ModuleText.decrypt(My.Settings.API_protocol) & "://" & ModuleText.decrypt(My.Settings.API_server_URL) & "/"
        End Get
    End Property

    ''' <summary>
    ''' 疎通確認
    ''' </summary>
    Public Function is_online(Optional ByRef res_bean As ServerAccessor.APIResponseBean = Nothing) As Boolean
        ' Uses an English-to-Japanese term dictionary search as a probe request; the response is
        ' handed back through res_bean so the caller can inspect the error details.
        Try
            Dim info_search_dic_term As New SearchDicInfo
            info_search_dic_term.language_source = ModuleConstants.Language.en
            info_search_dic_term.language_target = ModuleConstants.Language.ja
            res_bean = ServerAccessor.search_dic_term(info_search_dic_term)
            Return Not res_bean.is_error
        Catch ex As Exception
            ' Any exception counts as offline; res_bean keeps whatever it held before the failing
            ' call.
            Return False
        End Try
    End Function


#End Region

#Region "用語辞書 ヘルパー"

    ''' <summary>
    ''' Cache of the last successful result together with the language pair it was built for; none
    ''' marks an empty cache.
    ''' </summary>
    Private _list_dic_term_use As List(Of TermDicInfo) = Nothing
    Private _lang_org_usable_dic_term As ModuleConstants.Language = ModuleConstants.Language.none
    Private _lang_trans_usable_dic_term As ModuleConstants.Language = ModuleConstants.Language.none

    ''' <summary>
    ''' モジュールで使用可能な用語辞書リストを返す
    ''' </summary>
    Friend Function get_usable_term_dic(Optional lang_org As ModuleConstants.Language = ModuleConstants.Language.none, Optional lang_trans As ModuleConstants.Language = ModuleConstants.Language.none, Optional ByRef response_bean As APIResponseBean = Nothing, Optional refresh As Boolean = True) As List(Of TermDicInfo)
        response_bean = New ServerAccessor.APIResponseBean
        ' A language of none means "use the saved setting", so callers can pass nothing to get the
        ' user's current pair.
        lang_org = If(lang_org <> ModuleConstants.Language.none, lang_org, My.Settings.lang_org)
        lang_trans = If(lang_trans <> ModuleConstants.Language.none, lang_trans, My.Settings.lang_trans)
        ' The cache is only reused when the caller passes refresh=False and asks for the same
        ' pair. The default refresh=True always queries the server again.
        If refresh = False AndAlso lang_org = _lang_org_usable_dic_term AndAlso lang_trans = _lang_trans_usable_dic_term AndAlso IsNothing(_list_dic_term_use) = False Then
            Return _list_dic_term_use
        End If
        Dim list_dic As New List(Of TermDicInfo)
        ' 除外リストに入ってる辞書を除く 
        Dim tsv_dont_use As String = My.Settings.dic_word_dont_use
        Dim info_search_dic_term As New SearchDicInfo
        info_search_dic_term.language_source = lang_org
        info_search_dic_term.language_target = lang_trans
        response_bean = ServerAccessor.search_dic_term(info_search_dic_term)
        If response_bean.is_error Then
            ' On a server error an empty list is returned and the cache is left untouched, so a
            ' later refresh=False call cannot return this failed result.
            Return list_dic
        End If
        Dim list_dic_com As List(Of TermDicInfo) = response_bean.value
        Dim list_id_not_use As New List(Of String)
        Dim rows_dont_use As List(Of String()) = ModuleText.get_tsv_unescaped(tsv_dont_use)
        Dim cd_lang_org As String = ModuleConstants.get_lang_cd(lang_org)
        Dim cd_lang_trans As String = ModuleConstants.get_lang_cd(lang_trans)
        ' In each exclusion row, the first field must equal the source code and the second the
        ' target code; the third field is the dictionary id to hide. Rows for other language pairs
        ' are ignored.
        For Each arr_item As String() In rows_dont_use
            If arr_item(0) = cd_lang_org AndAlso arr_item(1) = cd_lang_trans Then
                list_id_not_use.Add(arr_item(2))
            End If
        Next
        For Each dic_com As TermDicInfo In list_dic_com
            If list_id_not_use.Contains(dic_com.id) = False Then
                list_dic.Add(dic_com)
            End If
        Next

        ' The key is the two codes joined by a hyphen, for example codes A and B give "A-B". The
        ' general-purpose dictionary is appended after filtering, so the exclusion list never
        ' removes it.
        Dim lang_pair_cd As String = ModuleConstants.get_lang_cd(lang_org) & "-" & ModuleConstants.get_lang_cd(lang_trans)
        Dim map_汎用辞書 As Dictionary(Of String, String) = ModuleConstants.table_dic_汎用
        If map_汎用辞書.ContainsKey(lang_pair_cd) Then
            Dim dic_common As New ModuleBean.TermDicInfo
            ' The entry is added before its fields are set; this works because the list holds a
            ' reference to the same object.
            list_dic.Add(dic_common)
            dic_common.id = map_汎用辞書(lang_pair_cd)
            dic_common.source_language = lang_org
            dic_common.target_language = lang_trans
            dic_common.name = My.Resources.mes_0602
        End If
        _list_dic_term_use = list_dic
        _lang_org_usable_dic_term = lang_org
        _lang_trans_usable_dic_term = lang_trans
        Return list_dic
    End Function
#End Region

#Region "対訳辞書 ヘルパー"

    Private _list_dic_taiyaku_use As List(Of TaiyakuDicInfo) = Nothing
    Private _lang_org_usable_dic_taiyaku As ModuleConstants.Language = ModuleConstants.Language.none
    Private _lang_trans_usable_dic_taiyaku As ModuleConstants.Language = ModuleConstants.Language.none

    ''' <summary>
    ''' モジュールで使用可能な対訳辞書リストを返す
    ''' </summary>
    Public Function get_usable_taiyaku_dic(Optional lang_org As ModuleConstants.Language = ModuleConstants.Language.none, Optional lang_trans As ModuleConstants.Language = ModuleConstants.Language.none, Optional ByRef resp_bean As APIResponseBean = Nothing, Optional refresh As Boolean = True) As List(Of TaiyakuDicInfo)
        resp_bean = New ServerAccessor.APIResponseBean
        lang_org = If(lang_org <> ModuleConstants.Language.none, lang_org, My.Settings.lang_org)
        lang_trans = If(lang_trans <> ModuleConstants.Language.none, lang_trans, My.Settings.lang_trans)
        ' Same cache rule as the term dictionary helper: a hit only happens when refresh=False,
        ' the pair matches and a list exists.
        If refresh = False AndAlso lang_org = _lang_org_usable_dic_taiyaku AndAlso lang_trans = _lang_trans_usable_dic_taiyaku AndAlso IsNothing(_list_dic_taiyaku_use) = False Then
            Return _list_dic_taiyaku_use
        End If
        ' 除外リストに入ってる辞書を除く 
        Dim tsv_dont_use As String = My.Settings.dic_taiyaku_dont_use
        Dim list_dic As New List(Of TaiyakuDicInfo)
        Dim list_id_not_use As New List(Of String)
        ' Exclusion rows are parsed before the server call, using the same field layout as for
        ' term dictionaries.
        Dim rows_dont_use As List(Of String()) = ModuleText.get_tsv_unescaped(tsv_dont_use)
        Dim cd_lang_org As String = ModuleConstants.get_lang_cd(lang_org)
        Dim cd_lang_trans As String = ModuleConstants.get_lang_cd(lang_trans)
        For Each arr_item As String() In rows_dont_use
            If arr_item(0) = cd_lang_org AndAlso arr_item(1) = cd_lang_trans Then
                list_id_not_use.Add(arr_item(2))
            End If
        Next
        Dim info_search_dic_taiyaku As New SearchTaiyakuDicInfo
        info_search_dic_taiyaku.language_source = lang_org
        info_search_dic_taiyaku.language_target = lang_trans
        resp_bean = ServerAccessor.search_dic_taiyaku(info_search_dic_taiyaku)
        Dim list_dic_com As List(Of TaiyakuDicInfo) = resp_bean.value
        ' When this check returns False the empty list is returned and the cache is not updated.
        ' Unlike term dictionaries, no general-purpose entry is added here.
        If Not ModuleUtils.show_error_message_from_server(Nothing, My.Resources.mes_0601, resp_bean, Nothing, Nothing) Then
            Return list_dic
        End If
        For Each dic_com As TaiyakuDicInfo In list_dic_com
            If list_id_not_use.Contains(dic_com.id) = False Then
                list_dic.Add(dic_com)
            End If
        Next
        _list_dic_taiyaku_use = list_dic
        _lang_org_usable_dic_taiyaku = lang_org
        _lang_trans_usable_dic_taiyaku = lang_trans
        Return list_dic
    End Function
#End Region

#Region "Office系"

    ''' <summary>
    ''' Bit flags that can be combined with Or; All is 2+4+8+16 = 30. Only the Excel and Word flags
    ''' lead to a probe below.
    ''' </summary>
    Enum バージョン取得対象
        Windows = 2
        IE = 4
        Excel = 8
        Word = 16
        All = Windows Or IE Or Excel Or Word
    End Enum

    ''' <summary>
    ''' -1 means not yet probed. Once set, even to 0 for an unrecognised version, the application is
    ''' never started again for this check.
    ''' </summary>
    Private excel_version As Integer = -1
    Private word_version As Integer = -1
    Public Function get_version_info(Optional ByVal target As バージョン取得対象 = バージョン取得対象.All) As String
        Dim list_target As String() = New String() {"Excel.Application", "Word.Application"}
        For i As Integer = 0 To list_target.Length - 1
            ' Index 0 of list_target is the Excel ProgID and index 1 is Word. Each one is skipped
            ' unless its flag is in target and it has no cached value.
            If i = 0 AndAlso ((target And バージョン取得対象.Excel) = 0 OrElse excel_version <> -1) Then
                Continue For
            End If
            If i = 1 AndAlso ((target And バージョン取得対象.Word) = 0 OrElse word_version <> -1) Then
                Continue For
            End If

            ' Starts the application to read its version, then silences alerts, quits it and
            ' releases the COM reference so the process does not linger.
            Dim app As Object = CreateObject(list_target(i))
            Dim res_version As Integer = app.Version()
            app.DisplayAlerts = False
            app.quit()
            If System.Runtime.InteropServices.Marshal.IsComObject(app) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(app)
            app = Nothing

            Dim res As Integer = 0
            ' Maps the major version number to a release year, for example 14 gives 2010. Any
            ' value not listed gives 0.
            Select Case res_version
                Case 16 : res = 2016
                Case 15 : res = 2013
                Case 14 : res = 2010
                Case 12 : res = 2007
                Case 11 : res = 2003
                Case 10 : res = 2002
                Case 9 : res = 2000
                Case Else : res = 0
            End Select
            If i = 0 Then excel_version = res
            If i = 1 Then word_version = res
        Next
        ' A value is returned only when target is exactly Excel or exactly Word. For All or other
        ' combinations the caches are filled, but the function returns Nothing.
        If target = バージョン取得対象.Excel Then
            Return excel_version
        ElseIf target = バージョン取得対象.Word Then
            Return word_version
        End If
        Return Nothing
    End Function
#End Region

#Region "国際化対応"

    Public Function get_app_language() As ModuleConstants.Language
        Dim culture As Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentUICulture

        ' Japanese is the default. Only culture names equal to "en" or starting with "en-" switch
        ' to English, so "en-US" (lowercased to "en-us") gives en, while "fr-FR" gives ja.
        Dim res As ModuleConstants.Language = ModuleConstants.Language.ja
        Dim cult_name As String = ModuleUtils.StrConv(culture.Name, VbStrConv.Lowercase)
        If cult_name = "en" OrElse cult_name.IndexOf("en-") = 0 Then
            res = ModuleConstants.Language.en
        End If
        Return res
    End Function

#End Region

End Module
