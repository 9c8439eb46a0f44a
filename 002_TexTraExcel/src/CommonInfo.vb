' Shared helpers for the Excel add-in. They build the server base address from stored settings,
' check that the server is reachable, list the usable term and taiyaku dictionaries, look up
' Office versions and pick the UI language. Both dictionary functions follow the same path:
' resolve the language pair, falling back to user settings, and optionally return the cached list.
' Then they query the server, drop ids listed in a "don't use" setting for the same pair, and
' store the list with its pair in module fields. Version lookups are cached per application in
' fields that start at -1.
Imports Microsoft.Office.Interop

Module CommonInfo
    ''' <summary>
    ''' Captured from the add-in's application object when the module is first initialized.
    ''' </summary>
    Public APP_EXCEL As Microsoft.Office.Interop.Excel.Application = Globals.TexTraExcelAddin.Application


    Public ReadOnly Property Server_URL As String
        Get
            ' Both the protocol and the host are kept encrypted in settings and decrypted on every
            ' read; the result always ends with a slash.
            Return ModuleText.decrypt(My.Settings.API_protocol) & "://" & ModuleText.decrypt(My.Settings.API_server_URL) & "/"
        End Get
    End Property

    ''' <summary>
    ''' サーバにアクセスして、現在オン状態かを取得します。
    ''' </summary>
    Public Function is_online(Optional ByRef res_bean As ServerAccessor.APIResponseBean = Nothing) As Boolean
        ' Reachability is tested with a real English-to-Japanese term dictionary search, and any
        ' non-error response counts as online. If the call throws, False is returned and res_bean
        ' keeps the value it already had.
        Try
            Dim search_info As New ModuleBean.SearchDicInfo
            search_info.language_source = ModuleConstants.Language.en
            search_info.language_target = ModuleConstants.Language.ja
            res_bean = ServerAccessor.search_dic_term(search_info)
            Return Not res_bean.is_error
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Cache for get_usable_term_dic: the last filtered list and the resolved language pair it was
    ''' built for. The list stays Nothing until the first successful query.
    ''' </summary>
    Private _list_dic_term_use As List(Of TermDicInfo) = Nothing
    Private _lang_org_usable_dic_term As Language = Language.none
    Private _lang_trans_usable_dic_term As Language = Language.none
    ''' <summary>
    ''' 使用可能な専門辞書の一覧を返します。
    ''' </summary>
    Friend Function get_usable_term_dic(Optional ByVal lang_org As Language = Language.none,
                                        Optional ByVal lang_trans As Language = Language.none,
                                        Optional ByRef response_bean As ServerAccessor.APIResponseBean = Nothing,
                                        Optional ByVal refresh As Boolean = True
                                        ) As List(Of ModuleBean.TermDicInfo)
        ' A fresh bean is assigned first, so a caller served from the cache receives an empty
        ' response rather than a stale one.
        response_bean = New ServerAccessor.APIResponseBean
        ' Language.none means "use the saved setting", so the cache is compared against the
        ' resolved languages, not the raw arguments.
        lang_org = If(lang_org <> Language.none, lang_org, My.Settings.lang_org)
        lang_trans = If(lang_trans <> Language.none, lang_trans, My.Settings.lang_trans)

        ' The cache is reused only when refresh is False, the pair matches and a list exists. The
        ' default refresh of True always queries the server.
        If Not refresh AndAlso lang_org = _lang_org_usable_dic_term AndAlso lang_trans = _lang_trans_usable_dic_term AndAlso Not IsNothing(_list_dic_term_use) Then
            Return _list_dic_term_use
        End If

        Dim result As New List(Of ModuleBean.TermDicInfo)

        '使わない辞書の状態を取得
        Dim dic_word_dont_use As String = My.Settings.dic_word_dont_use

        Dim search_info As New ModuleBean.SearchDicInfo
        search_info.language_source = lang_org
        search_info.language_target = lang_trans
        response_bean = ServerAccessor.search_dic_term(search_info)

        ' On a server error an empty list is returned and the cache is left unchanged.
        If response_bean.is_error Then
            Return result
        End If

        Dim value As List(Of ModuleBean.TermDicInfo) = response_bean.value

        Dim list_id_dont_use As New List(Of String)

        ' Each row's first three fields are source code, target code and dictionary id. For
        ' example, a row en, ja, 123 excludes id 123 only while the pair is English to Japanese.
        Dim rows_dont_use As List(Of String()) = ModuleText.get_tsv_unescaped(dic_word_dont_use)
        Dim lang_cd_org As String = ModuleConstants.get_lang_cd(lang_org)
        Dim lang_cd_trans As String = ModuleConstants.get_lang_cd(lang_trans)
        For Each dic_row As String() In rows_dont_use
            If dic_row(0) = lang_cd_org AndAlso dic_row(1) = lang_cd_trans Then
                list_id_dont_use.Add(dic_row(2))
            End If
        Next

        For Each te_dic As ModuleBean.TermDicInfo In value
            If Not list_id_dont_use.Contains(te_dic.id) Then
                result.Add(te_dic)
            End If
        Next

        ' The generic entry is added after filtering, so the exclusion list cannot remove it. It
        ' is added only when the table has a key for the pair, such as "en-ja".
        Dim lang_code As String = ModuleConstants.get_lang_cd(lang_org) & "-" & ModuleConstants.get_lang_cd(lang_trans)
        Dim dic_汎用 As Dictionary(Of String, String) = ModuleConstants.table_dic_汎用
        If dic_汎用.ContainsKey(lang_code) Then
            Dim dic_bean As New ModuleBean.TermDicInfo
            ' The bean is added before its fields are set; this works because the list holds a
            ' reference to the same object.
            result.Add(dic_bean)
            dic_bean.id = dic_汎用(lang_code)
            dic_bean.source_language = lang_org
            dic_bean.target_language = lang_trans
            dic_bean.name = "汎用"
        End If

        ' The cache is updated only on this success path.
        _list_dic_term_use = result
        _lang_org_usable_dic_term = lang_org
        _lang_trans_usable_dic_term = lang_trans

        Return result
    End Function

    Private _list_dic_taiyaku_use As List(Of TaiyakuDicInfo) = Nothing
    Private _lang_org_usable_dic_taiyaku As Language = Language.none
    Private _lang_trans_usable_dic_taiyaku As Language = Language.none
    ''' <summary>
    ''' 使用可能な対訳辞書の一覧を返します。
    ''' </summary>
    Public Function get_usable_taiyaku_dic(Optional ByVal lang_org As Language = Language.none,
                                           Optional ByVal lang_trans As Language = Language.none,
                                           Optional ByRef resp_bean As ServerAccessor.APIResponseBean = Nothing,
                                           Optional ByVal refresh As Boolean = True
                                           ) As List(Of ModuleBean.TaiyakuDicInfo)
        ' Same resolution and cache rules as get_usable_term_dic, using the taiyaku cache fields.
        resp_bean = New ServerAccessor.APIResponseBean
        lang_org = If(lang_org <> Language.none, lang_org, My.Settings.lang_org)
        lang_trans = If(lang_trans <> Language.none, lang_trans, My.Settings.lang_trans)

        If Not refresh AndAlso lang_org = _lang_org_usable_dic_taiyaku AndAlso lang_trans = _lang_trans_usable_dic_taiyaku AndAlso Not IsNothing(_list_dic_taiyaku_use) Then
            Return _list_dic_taiyaku_use
        End If

        Dim dic_taiyaku_dont_use As String = My.Settings.dic_taiyaku_dont_use

        Dim result As New List(Of ModuleBean.TaiyakuDicInfo)

        Dim list_id_dont_use As New List(Of String)

        ' Here the exclusion list is parsed before the server call; the order has no effect on the
        ' result.
        Dim rows_dont_use As List(Of String()) = ModuleText.get_tsv_unescaped(dic_taiyaku_dont_use)
        Dim lang_cd_org As String = ModuleConstants.get_lang_cd(lang_org)
        Dim lang_cd_trans As String = ModuleConstants.get_lang_cd(lang_trans)
        For Each dic_row As String() In rows_dont_use
            If dic_row(0) = lang_cd_org AndAlso dic_row(1) = lang_cd_trans Then
                list_id_dont_use.Add(dic_row(2))
            End If
        Next

        Dim search_info As New ModuleBean.SearchTaiyakuDicInfo
        search_info.language_source = lang_org
        search_info.language_target = lang_trans
        resp_bean = ServerAccessor.search_dic_taiyaku(search_info)
        Dim value As List(Of ModuleBean.TaiyakuDicInfo) = resp_bean.value

        '使用する辞書を決定します。
        If Not show_error_message_from_server(Nothing, My.Resources.mes_0601, resp_bean) Then
            Return result
        End If
        For Each taiyaku_dic As TaiyakuDicInfo In value
            If Not list_id_dont_use.Contains(taiyaku_dic.id) Then
                result.Add(taiyaku_dic)
            End If
        Next

        _list_dic_taiyaku_use = result
        _lang_org_usable_dic_taiyaku = lang_org
        _lang_trans_usable_dic_taiyaku = lang_trans

        Return result
    End Function


    ''' <summary>
    ''' -1 means not yet looked up. After a successful lookup the field holds a release year, or 0
    ''' for an unrecognized major version, so that application is not launched again.
    ''' </summary>
    Private excel_version As Integer = -1
    Private word_version As Integer = -1
    ''' <summary>
    ''' Excel/Word/Excelのバージョン情報を取得します。
    ''' </summary>
    Public Function get_version_info(Optional ByVal target As バージョン取得対象 = バージョン取得対象.All) As String
        ' Index 0 is checked against the Excel flag and index 1 against the Word flag.
        Dim arr_check_obj As String() = New String() {"Excel.Application", "Word.Application"}

        For i As Integer = 0 To arr_check_obj.Length - 1
            ' The application is skipped when the target mask lacks its bit or its version is
            ' already cached.
            If i = 0 AndAlso ((target And バージョン取得対象.Excel) = 0 OrElse excel_version <> -1) Then
                Continue For
            End If
            If i = 1 AndAlso ((target And バージョン取得対象.Word) = 0 OrElse word_version <> -1) Then
                Continue For
            End If

            '   ※Excel/Wordを起動する
            Dim app As Object = CreateObject(arr_check_obj(i))

            'バージョン情報の取得例
            Dim intMajorVersion As Integer = app.Version

            app.DisplayAlerts = False
            app.quit()
            Runtime.InteropServices.Marshal.ReleaseComObject(app)
            app = Nothing

            Dim printable_version As Integer = 0
            ' Major versions map to release years; for example 15 gives 2013. A value with no
            ' matching case, including 13, gives 0.
            Select Case intMajorVersion
                Case 16
                    printable_version = 2016
                Case 15
                    printable_version = 2013
                Case 14
                    printable_version = 2010
                Case 12
                    printable_version = 2007
                Case 11
                    printable_version = 2003
                Case 10
                    printable_version = 2002
                Case 9
                    printable_version = 2000
                Case Else
                    printable_version = 0
            End Select
            If i = 0 Then
                excel_version = printable_version
            End If
            If i = 1 Then
                word_version = printable_version
            End If
        Next
        ' Only a target of exactly Excel or exactly Word yields a value, converted to its string
        ' form (2016 becomes "2016"). A combined mask such as All returns Nothing.
        If target = バージョン取得対象.Excel Then
            Return excel_version
        ElseIf target = バージョン取得対象.Word Then
            Return word_version
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' The current UI culture name is lowercased. "en" or any name starting with "en-" selects
    ''' English, and every other culture selects Japanese.
    ''' </summary>
    Public Function get_app_language() As Language
        Dim currentCulture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentUICulture
        Dim lang As Language = Language.ja '言語コード
        Dim lang_code As String = ModuleUtils.StrConv(currentCulture.Name, VbStrConv.Lowercase)
        If lang_code = "en" OrElse lang_code.IndexOf("en-") = 0 Then
            lang = Language.en
        End If
        Return lang
    End Function

    ''' <summary>
    ''' Values are distinct powers of two so they can be combined with Or; All is 2 + 4 + 8 + 16 =
    ''' 30.
    ''' </summary>
    Public Enum バージョン取得対象
        Windows = 2
        IE = 4
        Excel = 8
        Word = 16
        All = Windows Or IE Or Excel Or Word
    End Enum
End Module
