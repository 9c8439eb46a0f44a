' Sends requests for sentence splitting, machine translation, dictionary lookup and term
' registration to a web API, and turns each reply into an APIResponseBean. Each public operation
' builds a request bean and passes it to get_data_from_server. That method checks the required
' settings, sets the shared HttpConnection proxy and timeout, and turns the bean's readable
' properties into form fields. It then posts them with an OAuth 1.0 HMAC-SHA1 header signed with
' the API key and the decrypted secret. The reply is parsed as a resultset XML document whose code
' decides is_error, and callers then convert its result element into typed values. HttpConnection
' keeps the proxy, cookies, timeout and the initialized flag as shared state, so
' InitializeConnection must run before any request is built.
Imports System.Net
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Text
Imports System.Text.RegularExpressions

Module ServerAccessor

#Region " 共通 "

    ''' <summary>
    ''' POSTとしない引数をまとめた配列
    ''' </summary>
    ''' <remarks>POSTとしない引数はbeanのnameと一致していることが前提</remarks>
    Private PARAM_UN_POST() As String = {"url", "proxy", "proxy_id", "proxy_password", "proxy_port", "proxy_url"}

    ''' <summary>
    ''' static construct
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()
        ' The module constructor installs a certificate check on ServicePointManager, which
        ' applies process-wide, so every HTTPS request made through System.Net in this process
        ' goes through OnRemoteCertificateValidationCallback, not only requests from this module.
        System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf OnRemoteCertificateValidationCallback
    End Sub

    ''' <summary>
    ''' Accepts a server certificate only when the framework reports no SSL policy errors; a name
    ''' mismatch, an untrusted chain or a missing certificate makes the request fail with a
    ''' WebException.
    ''' </summary>
    Private Function OnRemoteCertificateValidationCallback(sender As Object, certificate As X509Certificate, chain As X509Chain, sslPolicyErrors As SslPolicyErrors) As Boolean
        Return sslPolicyErrors = SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' エスケープする
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function escape_string(ByVal str As String) As String
        ' Nothing, empty and whitespace-only input all return an empty string, so whitespace-only
        ' text is not escaped and passed on.
        If String.IsNullOrWhiteSpace(str) Then
            Return ""
        End If
        ' The backslash is doubled first so the backslashes added for \n and \t are not doubled
        ' again. CrLf is replaced before a lone Lf so a Windows line break becomes one \n and not
        ' a Cr followed by \n. A lone Cr is left unchanged. Example: a, Tab, b, CrLf becomes
        ' a\tb\n.
        Return Replace(Replace(Replace(Replace(str, "\", "\\"), ControlChars.CrLf, "\n"), ControlChars.Lf, "\n"), ControlChars.Tab, "\t")
    End Function

    ''' <summary>
    ''' レスポンス値をアンエスケープする
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function un_escape_response(ByVal str As String) As String
        ' The pattern matches a backslash plus the character after it, scanning left to right, so
        ' an escaped backslash is consumed as a pair before the next character is looked at. The
        ' four characters a, \, \, n therefore become a, \, n and not a followed by a line feed.
        ' str must not be Nothing, because Regex.Replace rejects a null input.
        Dim re As New Text.RegularExpressions.Regex("\\.")
        Dim match_evaluator As New MatchEvaluator(AddressOf remove_return_char)
        str = re.Replace(str, match_evaluator)
        Return str
    End Function
    ''' <summary>
    ''' Maps each matched two-character escape to its character; any other escape, such as \r,
    ''' becomes an empty string, so both of its characters vanish from the result.
    ''' </summary>
    Private Function remove_return_char(ByVal m As Match) As String
        Dim in_result As String = ""
        Select Case m.Value
            Case "\n"
                in_result = vbLf
            Case "\t"
                in_result = vbTab
            Case "\\"
                in_result = "\"
        End Select
        Return in_result
    End Function

    ''' <summary>
    ''' 文字列から日付型に変換
    ''' </summary>
    ''' <param name="str_date">日付の文字列</param>
    ''' <returns></returns>
    ''' <remarks>日付がセットされていない場合、MinValueを返します</remarks>
    Friend Function parse_date_from_string(ByVal str_date) As DateTime
        ' str_date is untyped, so any value is treated as text for the blank check; a blank value
        ' returns DateTime.MinValue as the 'not set' marker, and callers must test for it.
        If String.IsNullOrWhiteSpace(str_date) Then
            Return DateTime.MinValue
        End If
        ' Hyphens become slashes before DateTime.Parse, which reads the text with the current
        ' culture; text it cannot read throws FormatException to the caller.
        Return DateTime.Parse(Replace(str_date, "-", "/"))
    End Function

#End Region

#Region " 文分割・自動翻訳 "

    ''' <summary>
    ''' 文分割
    ''' </summary>
    ''' <param name="text">分割するテキスト</param>
    ''' <param name="lang">テキストの言語</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function split_sentence(ByVal text As String, ByVal lang As ModuleConstants.Language) As APIResponseBean
        ' Blank text is rejected locally without a request; assigning error_message also sets
        ' is_error on the new bean.
        If String.IsNullOrWhiteSpace(text) Then
            Return New APIResponseBean With {.error_message = My.Resources.mes_1201}
        End If

        ' Vertical tabs count as line breaks and the text is cut only at Cr, so a CrLf break
        ' leaves its Lf at the start of the next line.
        text = Replace(text, vbVerticalTab, vbCr)
        Dim text_list As New List(Of String)
        ' VB Split keeps empty entries, so blank lines survive as bare Cr characters inside the
        ' chunks.
        Dim lines As List(Of String) = Split(text, vbCr).ToList
        ' Lines are packed into chunks. Each line is appended with its Cr, and a chunk is closed
        ' once it passes 3000 characters, so a chunk can exceed 3000 by up to one line and a
        ' single very long line forms a chunk of its own. Example: three lines of 2000 characters
        ' give a first chunk of 4002 characters holding two lines, and a last chunk of 2001
        ' characters.
        Dim buf As New StringBuilder
        For Each a_line In lines
            buf.Append(a_line & vbCr)
            If buf.Length > 3000 Then
                text_list.Add(buf.ToString)
                buf.Clear()
            End If
        Next
        ' Only the final, still-open chunk loses its trailing Cr, so the text does not end with a
        ' break the input never had. When the last line closed a chunk, buf is empty here and that
        ' chunk keeps its trailing Cr. For non-blank input text_list always has at least one
        ' element.
        If buf.Length <> 0 Then
            buf.Remove(buf.Length - 1, 1)
            text_list.Add(buf.ToString)
        End If

        Try
            Dim result_list As New List(Of String)
            Dim res_info As APIResponseBean = Nothing
            ' Each chunk is a separate server call. The first failing call is returned as it is,
            ' and the results from earlier chunks are discarded.
            For Each a_text In text_list
                res_info = get_data_from_server(New ModuleBean.SplitSentenceInfo With {.text = a_text, .language = lang})
                If res_info.is_error Then
                    Return res_info
                End If
                ' The parsed result is stored on each response, so after the loop res_info is the
                ' last chunk's response and its value is a SplitSentenceResultInfo.
                Dim split_result As ModuleBean.SplitSentenceResultInfo = ModuleBean.SplitSentenceInfo.convert_from_server_response(res_info)
                res_info.value = split_result
                result_list.AddRange(split_result.list_text)
            Next
            ' The last response's sentence list is replaced by the sentences of all chunks in
            ' order. The returned bean keeps the last chunk's code and messages but holds the
            ' sentences of the whole text.
            CType(res_info.value, ModuleBean.SplitSentenceResultInfo).list_text = result_list
            Return res_info
        Catch ex As Exception
            ' Any exception, including the WebException rethrown by get_data_from_server, becomes
            ' an error response with code 100 (ERROR_CD_NOT_FROM_SERVER).
            Return New APIResponseBean(ex)
        End Try
    End Function

    ''' <summary>
    ''' 利用可能な自動翻訳で翻訳する
    ''' </summary>
    ''' <param name="text">翻訳するテキスト</param>
    ''' <param name="lang_org">翻訳元言語</param>
    ''' <param name="lang_trans">翻訳先言語</param>
    ''' <param name="err_resp_bean">エラーのレスポンス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function get_auto_trans(ByVal text As String, ByVal lang_org As ModuleConstants.Language, ByVal lang_trans As ModuleConstants.Language, Optional ByRef err_resp_bean As APIResponseBean = Nothing) As List(Of APIResponseBean)
        ' The returned list has exactly one element on every path: the configuration error, the
        ' first successful translation, or the last failure. get_auto_trans_single relies on this
        ' when it indexes the list at 0.
        Dim result As New List(Of APIResponseBean)
        ' Candidate translation engines come from get_all_auto_trans_info and are tried in the
        ' order that call returns them.
        Dim info_list As List(Of ModuleBean.GetAutoTransInfo) = ModuleBean.GetAutoTransInfo.get_all_auto_trans_info(text, lang_org, lang_trans)
        ' When no engine is usable, the error is reported both through the ByRef err_resp_bean and
        ' as the single list element.
        If info_list.Count = 0 Then
            err_resp_bean = New APIResponseBean()
            err_resp_bean.error_message = My.Resources.mes_1202 & vbCrLf & My.Resources.mes_1225
            result.Add(err_resp_bean)
            Return result
        End If

        ' Engines are tried one by one until the first success. Each failure overwrites
        ' err_resp_bean, so only the most recent failure is kept.
        For Each a_info In info_list
            Dim res_info As APIResponseBean = get_auto_trans(a_info)
            If res_info.is_error Then
                err_resp_bean = res_info
            Else
                ' The engine's api_name is stored on the translation, so the caller can show which
                ' engine produced it.
                CType(res_info.value, ModuleBean.AutoTransInfo).server_name = a_info.api_name
                result.Add(res_info)
                Exit For
            End If
        Next

        ' When every engine failed, the last failure becomes the single returned element.
        If ModuleUtils.is_empty(result) And Not IsNothing(err_resp_bean) Then
            result.Add(err_resp_bean)
        End If
        ' When nothing failed, err_resp_bean points at the successful response, so the ByRef
        ' output is never Nothing. If an earlier engine failed before a later one succeeded,
        ' err_resp_bean keeps that failure while the list holds the success, so callers must check
        ' is_error on the bean they use.
        If IsNothing(err_resp_bean) AndAlso Not ModuleUtils.is_empty(result) Then
            err_resp_bean = result(result.Count - 1)
        End If
        Return result
    End Function

    ''' <summary>
    ''' 自動翻訳（結果の1件を返す）
    ''' </summary>
    Friend Function get_auto_trans_single(ByVal text As String, ByVal lang_org As ModuleConstants.Language, ByVal lang_trans As ModuleConstants.Language, Optional ByRef err_resp_bean As APIResponseBean = Nothing) As APIResponseBean
        ' Indexing at 0 relies on get_auto_trans always returning one element, which may itself be
        ' an error response.
        Return get_auto_trans(text, lang_org, lang_trans, err_resp_bean)(0)
    End Function

    ''' <summary>
    ''' 自動翻訳
    ''' </summary>
    ''' <param name="search_bean"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function get_auto_trans(ByVal search_bean As ModuleBean.GetAutoTransInfo) As APIResponseBean
        Try
            Dim res_err As APIResponseBean = Nothing
            ' Text over the byte limit is split into sentence groups first.
            ' split_sentence_by_bytes assigns res_err on every path, so reading is_error on the
            ' next line does not hit Nothing even when the returned list is Nothing.
            Dim text_list As List(Of String) = split_sentence_by_bytes(search_bean.text, search_bean.lang_org, res_err)
            If res_err.is_error Then
                Return res_err
            End If

            Dim translated_list As New List(Of String)
            Dim res_info As APIResponseBean = Nothing
            For Each a_text In text_list
                ' Each piece is sent on a copy of the search bean, so the caller's bean keeps the
                ' full source text and only the copy's text changes.
                Dim a_bean As ModuleBean.GetAutoTransInfo = search_bean.clone()
                a_bean.text = a_text
                res_info = get_data_from_server(a_bean)
                If res_info.is_error Then
                    Return res_info
                End If
                ' Every piece's response is converted against the original bean, and only the
                ' translated text of each piece is kept, in order.
                res_info.value = ModuleBean.GetAutoTransInfo.convert_from_server_response(res_info, search_bean)
                Dim a_trans_info As ModuleBean.AutoTransInfo = ModuleBean.GetAutoTransInfo.convert_from_server_response(res_info, search_bean)
                translated_list.Add(a_trans_info.text_translated)
            Next

            ' After the loop res_info is the last piece's response; there is at least one piece,
            ' so it is set. Its converted value is rebuilt to describe the whole input: the source
            ' text is the full original, and the translation joins all piece translations with the
            ' target-language delimiter from get_delimiter.
            Dim trans_info As ModuleBean.AutoTransInfo = ModuleBean.GetAutoTransInfo.convert_from_server_response(res_info, search_bean)
            res_info.value = trans_info
            trans_info.text_source = search_bean.text
            ' If get_delimiter returned a single space, pieces translated as A and B would give A
            ' B.
            trans_info.text_translated = Join(translated_list.ToArray, ModuleConstants.get_delimiter(search_bean.lang_trs))
            Return res_info
        Catch ex As Exception
            Return New APIResponseBean(ex)
        End Try
    End Function

    ''' <summary>
    ''' 翻訳制限長を超えないようにテキストを分割する
    ''' </summary>
    ''' <param name="text">分割するテキスト</param>
    ''' <param name="lang">テキストの言語</param>
    ''' <param name="res_err">エラーのレスポンス</param>
    ''' <returns>エラーの場合、Nothing</returns>
    ''' <remarks></remarks>
    Private Function split_sentence_by_bytes(ByVal text As String, ByVal lang As ModuleConstants.Language, ByRef res_err As APIResponseBean) As List(Of String)
        ' Returns the text as pieces whose UTF-8 size each fits the 翻訳制限長 setting, or returns
        ' Nothing with res_err holding the error.
        Dim result As New List(Of String)
        ' Size is counted in UTF-8 bytes, not in characters, so a character outside ASCII counts
        ' as two to four bytes toward the limit.
        Dim text_bytes As Integer = Encoding.UTF8.GetByteCount(text)
        ' res_err starts as a fresh non-error bean so the caller can test is_error on every path,
        ' including the short-text path below.
        res_err = New APIResponseBean()
        Dim max_bytes As Integer = My.Settings.翻訳制限長
        ' Text within the limit is returned whole, without contacting the server.
        If text_bytes <= max_bytes Then
            result.Add(text)
            Return result
        End If

        ' Longer text goes to the sentence splitter, and its response is reused as res_err so a
        ' split failure reaches the caller unchanged.
        res_err = split_sentence(text, lang)
        If res_err.is_error Then
            Return Nothing
        End If

        Dim split_result As ModuleBean.SplitSentenceResultInfo = CType(res_err.value, ModuleBean.SplitSentenceResultInfo)
        Dim buf As New StringBuilder
        Dim total_bytes As Integer = 0
        For Each a_text In split_result.list_text
            Dim a_bytes As Integer = Encoding.UTF8.GetByteCount(a_text)
            ' A single sentence over the limit cannot be sent on its own, so the whole request
            ' fails. Assigning error_message marks res_err as an error, and the message ends with
            ' the offending sentence for display.
            If a_bytes > max_bytes Then
                res_err.error_message = My.Resources.mes_1229 & vbCrLf & vbCrLf & a_text
                Return Nothing
            End If
            total_bytes += a_bytes
            ' Sentences are packed greedily while their running byte total stays within the limit.
            ' Example: with a limit of 100 and sentences of 40, 50 and 30 bytes, the totals are
            ' 40, 90 and 120. At 120 the first two are emitted as one piece, and the count
            ' restarts at 30 for the third.
            If total_bytes > max_bytes Then
                result.Add(buf.ToString)
                buf.Clear()
                ' The counter restarts at the current sentence's size because that sentence goes
                ' into the now-empty buffer next.
                total_bytes = a_bytes
            End If
            buf.Append(a_text)
        Next
        ' The last buffer is always emitted, so a successful split yields at least one piece.
        result.Add(buf.ToString)
        Return result
    End Function

#End Region

    ''' <summary>
    ''' 対訳登録
    ''' </summary>
    ''' <param name="bean"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function regist_taiyaku(ByVal bean As ModuleBean.RegistTaiyaku) As APIResponseBean
        ' The registration reply needs no conversion: the raw response is returned, and any
        ' exception becomes an error response.
        Try
            Return get_data_from_server(bean)

        Catch ex As Exception
            Return New APIResponseBean(ex)
        End Try
    End Function


    ''' <summary>
    ''' サーバーにリクエストを送信し結果を返す
    ''' </summary>
    ''' <param name="bean"></param>
    ''' <param name="is_xml">結果がXMLかどうか</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function get_data_from_server(ByVal bean As ModuleBean.ServerInfoBean, Optional ByVal is_xml As Boolean = True) As APIResponseBean
        '必要な情報があるかどうか事前にチェック
        Dim resp_bean As APIResponseBean = check_request_bean(bean)
        ' check_request_bean returns Nothing when the name, key, API secret and URL are all
        ' present. Otherwise its error response, whose message box has already been shown, is
        ' returned here with no network call.
        If Not IsNothing(resp_bean) Then
            Return resp_bean
        End If

        Try
            ' A blank proxy setting means the system proxy from Internet options is used;
            ' otherwise the configured host, port, user and decrypted password are used.
            Dim proxy_type As HttpConnection.ProxyType = If(String.IsNullOrWhiteSpace(bean.proxy), HttpConnection.ProxyType.IE, HttpConnection.ProxyType.Specified)
            ' This resets HttpConnection's shared proxy, its timeout of 30 seconds and its TLS
            ' settings before every request. It also sets the initialized flag that CreateRequest
            ' requires.
            HttpConnection.InitializeConnection(30, proxy_type, bean.proxy, bean.proxy_port, bean.proxy_id, ModuleText.decrypt(bean.proxy_password))

            Dim connection As New HttpConnection
            ' The bean's key and the decrypted API_SECRET become the OAuth consumer key and
            ' secret. The empty access token makes GetContent sign each request with consumer
            ' credentials only.
            connection.Initialize(bean.key, ModuleText.decrypt(My.Settings.API_SECRET), "", "", "")

            ' Every non-blank readable property of the bean becomes a POST form field, except the
            ' connection settings listed in PARAM_UN_POST.
            Dim params As Dictionary(Of String, String) = get_param_bean_web_client(bean, False)

            ' content starts as an empty string and not Nothing, so GetContent takes the overload
            ' that reads the response body.
            Dim content As String = ""
            Dim retry_cnt As Integer = 0
            Dim code As String = Nothing

            ' The request is posted up to three times, and the loop ends early once is_right_xml
            ' accepts the reply. A non-200 HTTP status does not throw here, because GetResponse
            ' returns it as a value.
            Do

                connection.GetContent("POST", New Uri(bean.url), params, content, Nothing)
                If is_right_xml(content) Then
                    Exit Do
                End If
                retry_cnt += 1

            Loop While retry_cnt < 3

            ' retry_cnt reaches 3 only when all three replies were rejected, and that case maps to
            ' the communication error code 101.
            If retry_cnt = 3 Then
                code = APIResponseBean.ERROR_CD_COMMUNICATION
            End If

            If retry_cnt < 3 Then
                Dim a_resp_bean As New APIResponseBean(content, is_xml)
                ' Code 532 (ERROR_CD_NO_RESULT) means the search found nothing. The code is kept
                ' but the response is not treated as an error, while error_message still holds the
                ' text the constructor formatted for it.
                If a_resp_bean.code = APIResponseBean.ERROR_CD_NO_RESULT Then
                    a_resp_bean.is_error = False
                End If
                Return a_resp_bean
            Else
                ' After three rejected replies the response carries code 101 and its table message
                ' as error_message, which also sets is_error.
                Dim a_resp_bean As New APIResponseBean()
                a_resp_bean.code = code
                a_resp_bean.copy_code_message_to_error_message()
                Return a_resp_bean
            End If


        Catch webE As WebException
            ' A network failure is rethrown as a new WebException whose message starts with a
            ' user-facing text; the status and response of the caught exception are not attached
            ' to it. Other exception types propagate unchanged, and the public wrappers catch both
            ' kinds into error responses.
            Throw New WebException(My.Resources.mes_1223 & vbCrLf & vbCrLf & webE.Message)
        End Try
    End Function

    ''' <summary>
    ''' get params from bean
    ''' </summary>
    ''' <param name="bean"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function get_param_bean_web_client(ByVal bean As ModuleBean.ServerInfoBean, Optional ByVal ignore_blank As Boolean = False) As Dictionary(Of String, String)
        '文字列書式パラメーター適用
        Dim params As New Dictionary(Of String, String)
        ' Every readable public property of the bean's runtime type is read through reflection, so
        ' adding a property to a bean class adds a form field named after that property.
        For Each p As System.Reflection.PropertyInfo In bean.GetType.GetProperties
            If Not p.CanRead Then
                Continue For
            End If
            ' Values are sent as their ToString text, and Nothing becomes an empty string.
            Dim a_value = p.GetValue(bean, Nothing)
            If Not a_value Is Nothing Then
                a_value = a_value.ToString
            Else
                a_value = ""
            End If

            If ignore_blank = True AndAlso String.IsNullOrEmpty(a_value) Then
                Continue For
            End If

            ' Empty and whitespace-only values are never added, so the server sees an absent field
            ' and not an empty one.
            If Not String.IsNullOrWhiteSpace(a_value) Then
                params.Add(p.Name, a_value)
            End If

        Next

        ' Connection settings such as url and the proxy fields are removed from the form. This
        ' depends on the property names matching the PARAM_UN_POST entries exactly; Remove does
        ' nothing for a name the bean does not have.
        For Each a_p In PARAM_UN_POST
            params.Remove(a_p)
        Next
        Return params
    End Function

    ''' <summary>
    ''' API情報が設定されているかどうか確認
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>設定されていればtrue</remarks>
    Public Function check_setting_api_info() As Boolean
        '必要な情報をチェック
        Dim res_check_error = check_request_bean(New ModuleBean.SplitSentenceInfo With {.language = ModuleConstants.Language.en, .text = ""})
        ' A throwaway split request with empty text is built only to run the settings check. When
        ' something is missing, this also shows the warning message box.
        Return IsNothing(res_check_error)
    End Function

    ''' <summary>
    ''' サーバーリクエスト時に必須情報が設定されているかどうか確認
    ''' </summary>
    ''' <param name="bean"></param>
    ''' <returns></returns>
    ''' <remarks>情報が設定されていなければエラーレスポンスを返す</remarks>
    Private Function check_request_bean(ByVal bean As ModuleBean.ServerInfoBean) As APIResponseBean
        ' The checks run in a fixed order (name, key, API secret, URL), and only the first missing
        ' item is reported.
        Dim msg As String = Nothing

        '情報をもとにエラーか判定
        If String.IsNullOrWhiteSpace(bean.name) Then
            msg = My.Resources.mes_0302
        ElseIf String.IsNullOrWhiteSpace(bean.key) Then
            msg = My.Resources.mes_0303
        ElseIf String.IsNullOrWhiteSpace(My.Settings.API_SECRET) Then
            msg = My.Resources.mes_0304
        ElseIf String.IsNullOrWhiteSpace(bean.url) Then
            msg = My.Resources.mes_1221
        End If

        'エラーがあればレスポンスを返す
        If Not String.IsNullOrWhiteSpace(msg) Then
            ' A common trailing text is appended and the message is shown to the user at once. The
            ' returned response carries code 100, so callers can tell the request never reached
            ' the server.
            msg += My.Resources.mes_1222
            MsgBox(msg, MsgBoxStyle.Exclamation)
            Return New APIResponseBean With {.code = APIResponseBean.ERROR_CD_NOT_FROM_SERVER, .error_message = msg}
        Else
            Return Nothing
        End If
    End Function


#Region " 辞書検索 "

    ''' <summary>
    ''' 辞書検索更新
    ''' </summary>
    ''' <param name="search_bean"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function search_dic_term(ByVal search_bean As ModuleBean.SearchDicInfo) As APIResponseBean
        Try

            Dim res_info As APIResponseBean = get_data_from_server(search_bean)
            If res_info.is_error Then
                Return res_info
            End If

            ' Only a successful response is converted; value then holds what
            ' SearchDicInfo.convert_from_server_response builds from the reply.
            res_info.value = ModuleBean.SearchDicInfo.convert_from_server_response(res_info)

            Return res_info
        Catch ex As Exception
            Return New APIResponseBean(ex)
        End Try
    End Function

#End Region

#Region " 辞書取得 "

    ''' <summary>
    ''' 辞書テーブル更新
    ''' </summary>
    ''' <param name="resp_bean"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function get_table_dic_term_info(Optional ByVal language_source As ModuleConstants.Language = ModuleConstants.Language.none, Optional ByVal language_target As ModuleConstants.Language = ModuleConstants.Language.none, Optional ByRef resp_bean As APIResponseBean = Nothing, Optional ByVal refresh As Boolean = True) As Dictionary(Of String, ModuleBean.TermDicInfo)

        Dim result As New Dictionary(Of String, ModuleBean.TermDicInfo)
        ' get_usable_term_dic must assign resp_bean, because resp_bean is dereferenced on the next
        ' line even when the caller passed Nothing.
        Dim lists = CommonInfo.get_usable_term_dic(language_source, language_target, resp_bean, refresh) '利用可能なものをテーブルにセット
        ' On failure an empty table is returned, and the error is reported only through resp_bean.
        If resp_bean.is_error Then
            Return result
        End If

        Dim id_list As New List(Of String)
        ' The table is keyed by dictionary id, and a repeated id keeps its last entry.
        For Each a_info In lists
            id_list.Add(a_info.id)
            result(a_info.id) = a_info
        Next

        Return result
    End Function

    ''' <summary>
    ''' 辞書一覧を取得
    ''' </summary>
    ''' <param name="lang_org">翻訳元言語</param>
    ''' <param name="lang_trans">翻訳先言語</param>
    ''' <returns>辞書テーブル</returns>
    ''' <remarks></remarks>
    Friend Function get_table_dic_taiyaku(Optional ByVal lang_org As ModuleConstants.Language = ModuleConstants.Language.none, Optional ByVal lang_trans As ModuleConstants.Language = ModuleConstants.Language.none, Optional ByRef resp_bean As APIResponseBean = Nothing) As Dictionary(Of String, ModuleBean.TaiyakuDicInfo)
        ' A language of none falls back to the language pair saved in the settings.
        If lang_org = ModuleConstants.Language.none Then
            lang_org = My.Settings.lang_org
        End If
        If lang_trans = ModuleConstants.Language.none Then
            lang_trans = My.Settings.lang_trans
        End If
        Dim result As New Dictionary(Of String, ModuleBean.TaiyakuDicInfo)
        ' The taiyaku dictionary list is always requested with refresh set to True.
        Dim lists = CommonInfo.get_usable_taiyaku_dic(lang_org, lang_trans, resp_bean, True) '利用可能なものをテーブルにセット
        If resp_bean.is_error Then
            Return result
        End If

        Dim id_list As New List(Of String)
        For Each a_info In lists
            id_list.Add(a_info.id)
            result(a_info.id) = a_info
        Next

        Return result
    End Function

    ''' <summary>
    ''' 辞書を検索する
    ''' </summary>
    ''' <param name="search_bean">検索条件</param>
    ''' <param name="lang_target">翻訳先言語</param>
    ''' <param name="refresh_dic_info">最新の辞書情報を取得する場合、true</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function lookup_dic(ByVal search_bean As ModuleBean.LookUpDicInfo, Optional ByVal lang_target As ModuleConstants.Language = ModuleConstants.Language.none, Optional ByVal refresh_dic_info As Boolean = True) As APIResponseBean

        Try

            '辞書テーブル取得
            Dim resp_bean As APIResponseBean = Nothing
            ' Term dictionaries usable for the search language and the target are fetched first.
            ' They supply both the default dictionary ids and the display names added to the
            ' results.
            Dim dic_info_table = get_table_dic_term_info(search_bean.language, lang_target, resp_bean, refresh_dic_info)
            If resp_bean.is_error Then
                Return resp_bean
            End If

            ' An empty table becomes an error response with code 100 and an empty processing
            ' message; assigning error_message sets is_error.
            If dic_info_table.Count = 0 Then
                resp_bean.error_message = My.Resources.mes_1224 & vbCrLf & My.Resources.mes_1225
                resp_bean.message_processing = ""
                resp_bean.code = APIResponseBean.ERROR_CD_NOT_FROM_SERVER
                Return resp_bean
            End If
            '辞書の指定がなければ利用可能な辞書をすべて指定
            If String.IsNullOrWhiteSpace(search_bean.pid) Then
                ' When no pid is given, all usable dictionary ids are sent as one comma-separated
                ' list, so ids 3 and 7 become 3,7. This changes the caller's search_bean.
                Dim ids As New List(Of String)
                For Each a_dic_info In dic_info_table.Values
                    ids.Add(a_dic_info.id)
                Next
                search_bean.pid = Join(ids.ToArray, ",")
            End If

            ' The lookup itself is a single request built from the bean's fields.
            Dim result_bean As APIResponseBean = get_data_from_server(search_bean)
            If result_bean.is_error Then
                Return result_bean
            End If

            Dim ret_value As List(Of ModuleBean.LookUpDicResultInfo) = ModuleBean.LookUpDicInfo.convert_from_server_response(result_bean)

            '取得した情報に辞書の表示名を追加
            For Each l_result In ret_value
                ' Each returned term gets the display name of its dictionary. Terms whose pid is
                ' not in the table keep whatever dic_name the conversion gave them.
                For Each a_term_info In l_result.list_term
                    If dic_info_table.ContainsKey(a_term_info.pid) Then
                        a_term_info.dic_name = dic_info_table(a_term_info.pid).name


                    End If
                Next
            Next


            result_bean.value = ret_value

            Return result_bean
        Catch ex As Exception
            Return New APIResponseBean(ex)

        End Try

    End Function

#End Region

#Region " 訳語集 "

    ''' <summary>
    ''' 訳語を検索する
    ''' </summary>
    ''' <param name="search_bean">検索条件</param>
    ''' <param name="lang_org">翻訳元言語</param>
    ''' <param name="lang_trans">翻訳先言語</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function search_taiyaku(ByVal search_bean As ModuleBean.SearchTaiyakuInfo, Optional ByVal lang_org As ModuleConstants.Language = ModuleConstants.Language.none, Optional ByVal lang_trans As ModuleConstants.Language = ModuleConstants.Language.none) As APIResponseBean

        ' A language of none falls back to the language pair saved in the settings.
        If lang_org = ModuleConstants.Language.none Then
            lang_org = My.Settings.lang_org
        End If
        If lang_trans = ModuleConstants.Language.none Then
            lang_trans = My.Settings.lang_trans
        End If

        Try

            '辞書テーブル取得
            Dim resp_bean As APIResponseBean = Nothing
            ' The usable taiyaku dictionaries for the language pair decide which dictionaries are
            ' searched.
            Dim dic_info_table = get_table_dic_taiyaku(lang_org, lang_trans, resp_bean)
            If resp_bean.is_error Then
                Return resp_bean
            End If

            ' When no dictionary is usable, an error response is returned without contacting the
            ' search API; assigning error_message sets is_error.
            If dic_info_table.Count = 0 Then
                resp_bean.error_message = My.Resources.mes_1226 & vbCrLf & My.Resources.mes_1225
                Return resp_bean
            End If
            '利用可能な辞書をすべて指定
            Dim ids As New List(Of String)
            ' Unlike lookup_dic, any pid already on search_bean is overwritten with every usable
            ' dictionary id.
            For Each a_dic_info In dic_info_table.Values
                ids.Add(a_dic_info.id)
            Next
            search_bean.pid = Join(ids.ToArray, ",")

            Dim result_bean As APIResponseBean = get_data_from_server(search_bean)
            If result_bean.is_error Then
                Return result_bean
            End If

            ' value is set before the display names are filled in. The same list objects are
            ' updated afterwards, so the names also appear in the returned value.
            Dim ret_value As List(Of ModuleBean.TaiyakuInfo) = ModuleBean.SearchTaiyakuInfo.convert_from_server_response(result_bean)
            result_bean.value = ret_value

            '取得した情報に辞書の表示名を追加
            For Each l_result In ret_value
                ' Entries from dictionaries missing from the table keep their dic_name as
                ' converted.
                If dic_info_table.ContainsKey(l_result.pid) Then
                    l_result.dic_name = dic_info_table(l_result.pid).name


                End If
            Next

            Return result_bean

        Catch ex As Exception
            Return New APIResponseBean(ex)

        End Try


    End Function

    ''' <summary>
    ''' 訳語検索更新
    ''' </summary>
    ''' <param name="search_bean"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function search_dic_taiyaku(ByVal search_bean As ModuleBean.SearchTaiyakuDicInfo) As APIResponseBean
        Try

            Dim res_info As APIResponseBean = get_data_from_server(search_bean)
            If res_info.is_error Then
                Return res_info
            End If

            ' value holds what SearchTaiyakuDicInfo.convert_from_server_response builds; an error
            ' response skips conversion and is returned as the server sent it.
            res_info.value = ModuleBean.SearchTaiyakuDicInfo.convert_from_server_response(res_info)

            Return res_info


        Catch ex As Exception
            Return New APIResponseBean(ex)
        End Try

    End Function

#End Region


    ''' <summary>
    ''' サーバーとの通信結果
    ''' </summary>
    ''' <remarks></remarks>
    Public Class APIResponseBean
        ''' <summary>結果コードのメッセージテーブル</summary>
        Private Shared table_code_message As New Dictionary(Of String, String)
        ''' <summary>
        ''' static construct
        ''' </summary>
        ''' <remarks></remarks>
        Shared Sub New()
            ' Maps result codes to user messages. Code 0 is success, 100 and 101 come from this
            ' client, and codes from 500 up come from the server. Codes 520 and 521 share one
            ' message, and code_message covers codes missing from the table.
            table_code_message.Add("0", My.Resources.mes_1203)
            table_code_message.Add(ERROR_CD_COMMUNICATION, My.Resources.mes_0039)
            table_code_message.Add("500", My.Resources.mes_1204)
            table_code_message.Add("501", My.Resources.mes_1205)
            table_code_message.Add("502", My.Resources.mes_1206)
            table_code_message.Add("510", My.Resources.mes_1207)
            table_code_message.Add("511", My.Resources.mes_1208)
            table_code_message.Add("520", My.Resources.mes_1209)
            table_code_message.Add("521", My.Resources.mes_1209)
            table_code_message.Add("522", My.Resources.mes_1210)
            table_code_message.Add("523", My.Resources.mes_1211)
            table_code_message.Add("524", My.Resources.mes_1212)
            table_code_message.Add("525", My.Resources.mes_1228)
            table_code_message.Add("530", My.Resources.mes_1213)
            table_code_message.Add("531", My.Resources.mes_1214)
            table_code_message.Add(ERROR_CD_NO_RESULT, My.Resources.mes_1215)
        End Sub

        ''' <summary>
        ''' Client-side code used when a request failed before or without a server reply, such as
        ''' missing settings, an exception or an empty dictionary table.
        ''' </summary>
        Public Const ERROR_CD_NOT_FROM_SERVER As String = "100"

        ''' <summary>
        ''' Server code for an empty result; get_data_from_server clears is_error for it.
        ''' </summary>
        Public Const ERROR_CD_NO_RESULT As String = "532"

        ''' <summary>
        ''' Client code used when all three replies in get_data_from_server were rejected.
        ''' </summary>
        Public Const ERROR_CD_COMMUNICATION As String = "101"

        ''' <summary>
        ''' Backing field that is written directly wherever setting it must not turn on is_error
        ''' through the error_message setter.
        ''' </summary>
        Private _error_message As String

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' 例外をセットするコンストラクタ
        ''' </summary>
        ''' <param name="excep"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal excep As Exception)
            ' An exception always produces an error response with code 100, the exception's
            ' message as error_message, and the exception itself kept for inspection.
            Me.New()
            _code = ERROR_CD_NOT_FROM_SERVER
            _error_message = excep.Message
            _exception = excep
            _is_error = True

        End Sub

        ''' <summary>
        ''' serverからのレスポンステキストをセットするコンストラクタ
        ''' </summary>
        ''' <param name="response"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal response As String, Optional ByVal is_xml As Boolean = True)

            ' The raw reply is kept even when parsing fails, so callers can inspect what the
            ' server sent.
            _response = response
            Try
                ' A blank reply is only recorded as an exception here. Parsing still goes on, and
                ' the _exception check below turns the blank reply into an error.
                If String.IsNullOrWhiteSpace(response) Then
                    _exception = New Exception("response " & My.Resources.mes_1216)
                End If

                ' When create_XML_doc_from_xml_text gives Nothing and is_xml is False, that is an
                ' accepted outcome: the bean stays a non-error with only response set.
                Dim xmlDoc As System.Xml.XmlDocument = create_XML_doc_from_xml_text(response, is_xml)

                If IsNothing(xmlDoc) Then
                    If is_xml = True Then
                        _exception = New Exception("response xml " & My.Resources.mes_1217)
                    Else
                        Return
                    End If
                End If

                ' Any recorded problem ends construction as an error whose processing message is
                ' the exception text; error_message stays unset in this case.
                If Not IsNothing(_exception) Then
                    Me.is_error = True
                    _message_processing = _exception.Message
                    Return
                End If

                ' If the reply has no /resultset/code element, the next line fails, and that
                ' exception is caught below as a parse error.
                Dim xml_elem_code As System.Xml.XmlElement = CType(xmlDoc.SelectSingleNode("/resultset/code"), System.Xml.XmlElement)
                _code = xml_elem_code.InnerText
                ' Only code 0 counts as success. The error text comes from get_message(38, ...)
                ' with the code and its table message. It is written to the field, so is_error
                ' depends on the code alone.
                Me.is_error = (_code <> "0")
                If Me.is_error Then
                    _error_message = ModuleUtils.get_message(38, {_code, Me.code_message})
                End If

                ' The optional message element becomes message_processing.
                Dim xml_elem_message As System.Xml.XmlElement = CType(xmlDoc.SelectSingleNode("/resultset/message"), System.Xml.XmlElement)
                If Not IsNothing(xml_elem_message) Then
                    _message_processing = xml_elem_message.InnerText
                End If

                ' The result element is parsed again as a document of its own, with result as its
                ' root element.
                Dim xml_elem_result As System.Xml.XmlElement = CType(xmlDoc.SelectSingleNode("/resultset/result"), System.Xml.XmlElement)
                If Not IsNothing(xml_elem_result) Then
                    _result = create_XML_doc_from_xml_text(xml_elem_result.OuterXml, True)
                End If

            Catch ex As Exception
                ' Any parse failure marks the response as an error, with a fixed prefix and the
                ' exception message in message_processing; error_message is not set on this path.
                Me.is_error = True
                _message_processing = My.Resources.mes_1218 & vbCrLf & ex.Message
            End Try

        End Sub

        ''' <summary>
        ''' 結果コード
        ''' </summary>
        ''' <remarks></remarks>
        Public Property code As String

        ''' <summary>
        ''' 結果コードに対応するメッセージを返す
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property code_message As String
            Get
                ' A blank code gives one fixed message and a code missing from the table gives
                ' another, so this property never throws for an unknown code.
                Dim table = table_code_message
                If String.IsNullOrWhiteSpace(Me.code) Then
                    Return My.Resources.mes_1219
                ElseIf Not table.ContainsKey(Me.code) Then
                    Return My.Resources.mes_1220
                End If
                Return table_code_message(Me.code)

            End Get
        End Property

        ''' <summary>
        ''' エラーであればTrue
        ''' </summary>
        ''' <remarks></remarks>
        Public Property is_error As Boolean = False

        ''' <summary>
        ''' 現在のステータスをテキストで表現
        ''' </summary>
        ''' <remarks></remarks>
        Public Property message_processing As String

        ''' <summary>
        ''' サーバーからのレスポンスをそのままセットする
        ''' </summary>
        ''' <remarks></remarks>
        Public Property response As String

        ''' <summary>
        ''' result内
        ''' </summary>
        ''' <remarks></remarks>
        Public Property result As System.Xml.XmlDocument

        ''' <summary>
        ''' 発生した例外をセット
        ''' </summary>
        ''' <remarks></remarks>
        Public Property exception As System.Exception

        ''' <summary>
        ''' 返却値をセット
        ''' </summary>
        ''' <remarks></remarks>
        Public Property value As Object

        ''' <summary>
        ''' エラーメッセージ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>is_errorの値を操作する事に注意してください</remarks>
        Public Property error_message As String
            Set(value As String)
                ' Assigning any error message, even an empty one, marks the response as an error,
                ' so callers turn a response into an error in one step.
                Me._error_message = value
                Me._is_error = True
            End Set
            Get
                Return Me._error_message
            End Get
        End Property

        ''' <summary>
        ''' 結果コードのメッセージをエラーメッセージへ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub copy_code_message_to_error_message()
            ' The field is written directly and is_error is then set explicitly, so this result
            ' does not depend on the error_message setter.
            Me._error_message = Me.code_message
            Me._is_error = True

        End Sub

        ''' <summary>
        ''' Accepts Nothing and counts it as not an error.
        ''' </summary>
        Public Shared Function is_err(ByVal res_info As APIResponseBean) As Boolean
            Return Not IsNothing(res_info) AndAlso res_info.is_error
        End Function
    End Class



    ''' <summary>
    ''' Httpサーバーとの通信を行うクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class HttpConnection

        ''' <summary>
        ''' プロキシの設定区分
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum ProxyType
            ''' <summary>プロキシを使用しない</summary>
            None
            ''' <summary>インターネットオプションで指定されたプロキシを使用する</summary>
            IE
            ''' <summary>引数で指定されたプロキシを使用する</summary>
            Specified
        End Enum


#Region "フィールド"

        '認証済みトークンとトークンシークレット
        Private token As String
        ''' <summary>
        ''' Together with token, this holds the access token pair. It is filled by Initialize or by
        ''' a successful PIN or XAuth exchange; while token is empty, GetContent adds the OAuth
        ''' header.
        ''' </summary>
        Private tokenSecret As String
        ''' <summary>
        ''' Consumer key and secret set by Initialize; they appear in every OAuth header and signing
        ''' key.
        ''' </summary>
        Private consumerKey As String
        Private consumerSecret As String
        ''' <summary>
        ''' Name of the reply field that holds the user name after a token exchange; when it is
        ''' empty, no user name is read.
        ''' </summary>
        Private userIdentKey As String
        Private authorizedUsername As String

        'プロキシ情報
        Private Shared proxy As IWebProxy = Nothing
        ''' <summary>
        ''' The proxy and the proxy kind are shared by all instances, and each InitializeConnection
        ''' call replaces them.
        ''' </summary>
        Private Shared proxyKind As ProxyType = ProxyType.IE

        'Cookie
        Private Shared cookie_container As New CookieContainer

        '初期化済み宣言
        Private Shared isInitialize As Boolean = False

        '標準の接続タイムアウト値(ms)
        Private Shared timeout As Integer = 20000

        ''' <summary>
        ''' Reference point for oauth_timestamp, which is counted in whole seconds from it.
        ''' </summary>
        Private Shared ReadOnly UnixEpoch As New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Unspecified)
        ''' <summary>
        ''' A single shared Random supplies all nonces, so instances created in quick succession
        ''' draw from one sequence and not from separate, similarly seeded ones.
        ''' </summary>
        Private Shared ReadOnly NonceRandom As New Random

#End Region

#Region "コンストラクタ"

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            '初期化
            token = ""
            ' A new connection has no access token until Initialize or an authentication flow sets
            ' one.
            tokenSecret = ""


        End Sub


#End Region

#Region "通信メソッド"

        ''' <summary>
        ''' 通信用のWebRequestを作成
        ''' </summary>
        ''' <param name="method">リクエストメソッド</param>
        ''' <param name="requestUri">リクエストURI</param>
        ''' <param name="param">パラメーターのコレクション</param>
        ''' <param name="withCookie">Cookieを含む場合、True</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function CreateRequest(ByVal method As String, ByVal requestUri As System.Uri, ByVal param As System.Collections.Generic.Dictionary(Of String, String), ByVal withCookie As Boolean) As System.Net.HttpWebRequest

            ' InitializeConnection must run before any request is built. The flag is shared, so
            ' one call serves every instance.
            If isInitialize = False Then
                Throw New Exception("Sequence error.(not initialized)")
            End If

            'メソッドごとにパラメータをURIに設定
            Dim u As New UriBuilder(requestUri.AbsoluteUri)
            ' For GET, DELETE and HEAD the parameters replace the URI's query; for other methods
            ' the URI is used as given, and the parameters go in the body.
            If (method = "GET") OrElse (method = "DELETE") OrElse (method = "HEAD") Then
                u.Query = CreateQueryString(param)
            End If

            'Requestの設定
            Dim request As HttpWebRequest = CType(WebRequest.Create(u.Uri), HttpWebRequest)
            request.Proxy = proxy
            request.Method = method

            If (method = "POST") OrElse (method = "PUT") Then
                ' The form body itself is written by WriteRequestBody, once the headers are set.
                request.ContentType = "application/x-www-form-urlencoded"
            End If

            'Cookieの設定
            If withCookie Then
                ' Cookies are shared by all instances through one container.
                request.CookieContainer = cookie_container
            End If

            'タイムアウトの設定
            request.Timeout = HttpConnection.DefaultTimeout
            Return request

        End Function

        ''' <summary>
        ''' POST・PUTのフォーム本文を書き込む
        ''' </summary>
        ''' <param name="request">ヘッダーを設定し終えたリクエスト</param>
        ''' <param name="param">パラメーターのコレクション</param>
        ''' <remarks>Once writing has started a request takes no more headers, so this comes after
        ''' the user agent and the OAuth header.</remarks>
        Protected Sub WriteRequestBody(ByVal request As HttpWebRequest, ByVal param As System.Collections.Generic.Dictionary(Of String, String))
            ' Only POST and PUT requests that have parameters get a body. The body uses the same
            ' encoding as CreateQueryString, so its fields match the ones that were signed.
            If ((request.Method = "POST") OrElse (request.Method = "PUT")) AndAlso Not IsNothing(param) Then
                Using writeStream As New IO.StreamWriter(request.GetRequestStream)
                    writeStream.Write(CreateQueryString(param))
                End Using
            End If
        End Sub

        ''' <summary>
        ''' レスポンス取得
        ''' </summary>
        ''' <param name="webRequest">リクエストデータ</param>
        ''' <param name="contentText">本文格納場所</param>
        ''' <param name="headerInfo">ヘッダー情報のコレクション</param>
        ''' <param name="withCookie">Cookieを含む場合、True</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function GetResponse(ByVal webRequest As HttpWebRequest, ByRef contentText As String, ByVal headerInfo As System.Collections.Generic.Dictionary(Of String, String), ByVal withCookie As Boolean) As HttpStatusCode
            Try
                ' GetResponse throws for HTTP error statuses; the catch below turns those into
                ' return values.
                Using webResponse As HttpWebResponse = CType(webRequest.GetResponse, HttpWebResponse)
                    Dim statusCode As HttpStatusCode = webResponse.StatusCode

                    'cookieを登録
                    If withCookie Then
                        SaveCookie(webResponse.Cookies)
                    End If

                    'ヘッダー情報を取得
                    GetHeaderInfo(webResponse, headerInfo)

                    '本文を取得
                    If contentText Is Nothing Then
                        ' The caller must pass a non-Nothing string to receive the body;
                        ' GetContent takes this overload only in that case.
                        Throw New ArgumentNullException("contentText")
                    End If
                    ' The body is read unless ContentLength says it is empty; a chunked reply or one
                    ' without the length header gives -1 and is read to its end.
                    If webResponse.ContentLength <> 0 Then
                        Using readStream As New IO.StreamReader(webResponse.GetResponseStream)
                            contentText = readStream.ReadToEnd
                        End Using
                    End If

                    Return statusCode
                End Using
            Catch webE As System.Net.WebException
                ' For a protocol error such as 404 or 500, only the status code is returned. The
                ' body is not read, and contentText keeps the value it had.
                If webE.Status = WebExceptionStatus.ProtocolError Then
                    'HTTPエラーの場合、ステータスコードを返す
                    Return CType(webE.Response, HttpWebResponse).StatusCode
                Else
                    ' Timeouts, name-resolution failures and connection failures are rethrown to
                    ' the caller.
                    Throw webE
                End If
            End Try
        End Function

        ''' <summary>
        ''' レスポンス取得
        ''' </summary>
        ''' <param name="webRequest">リクエストデータ</param>
        ''' <param name="headerInfo">ヘッダー情報のコレクション</param>
        ''' <param name="withCookie">Cookieを含む場合、True</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function GetResponse(ByVal webRequest As HttpWebRequest, ByVal headerInfo As System.Collections.Generic.Dictionary(Of String, String), ByVal withCookie As Boolean) As HttpStatusCode
            ' Works like the overload above but never reads the body.
            Try
                Using webResponse As HttpWebResponse = CType(webRequest.GetResponse, HttpWebResponse)
                    Dim statusCode As HttpStatusCode = webResponse.StatusCode

                    'cookieを登録
                    If withCookie Then
                        SaveCookie(webResponse.Cookies)
                    End If

                    'ヘッダー情報を取得
                    GetHeaderInfo(webResponse, headerInfo)

                    Return statusCode
                End Using
            Catch webE As System.Net.WebException
                If webE.Status = WebExceptionStatus.ProtocolError Then
                    'HTTPエラーの場合、ステータスコードを返す
                    Return CType(webE.Response, HttpWebResponse).StatusCode
                Else
                    Throw webE
                End If
            End Try
        End Function

        ''' <summary>
        ''' Cookieを登録する
        ''' </summary>
        ''' <param name="cookie_list">CookieのCollection</param>
        ''' <remarks></remarks>
        Private Sub SaveCookie(ByVal cookie_list As CookieCollection)
            For Each a_cookie As Cookie In cookie_list
                ' Only cookies whose domain starts with a dot are stored, with the dot removed;
                ' all other cookies are dropped.
                If a_cookie.Domain.StartsWith(".") Then
                    a_cookie.Domain = a_cookie.Domain.Substring(1, a_cookie.Domain.Length - 1)
                    cookie_container.Add(a_cookie)
                End If
            Next
        End Sub

        ''' <summary>
        ''' ヘッダー情報を取得
        ''' </summary>
        ''' <param name="webResponse">HttpWebResponseオブジェクト</param>
        ''' <param name="headerInfo">ヘッダー情報を格納するCollectionオブジェクト</param>
        ''' <remarks></remarks>
        Private Sub GetHeaderInfo(ByVal webResponse As HttpWebResponse, ByVal headerInfo As System.Collections.Generic.Dictionary(Of String, String))

            ' A headerInfo of Nothing means the caller wants no headers.
            If Not headerInfo Is Nothing Then
                Dim statusCode As HttpStatusCode

                ' Only the header names the caller put into headerInfo beforehand are filled; a
                ' name missing from the response is set to an empty string.
                If headerInfo.Count > 0 Then
                    ' The keys are copied to an array first, because the dictionary is written
                    ' while they are iterated.
                    Dim headerKey(headerInfo.Count - 1) As String
                    headerInfo.Keys.CopyTo(headerKey, 0)
                    For Each s As String In headerKey
                        If Array.IndexOf(webResponse.Headers.AllKeys, s) > -1 Then
                            headerInfo(s) = webResponse.Headers(s)
                        Else
                            headerInfo(s) = ""
                        End If
                    Next
                End If

                'Locationの更新は考慮
                statusCode = webResponse.StatusCode
                ' For the redirects 301, 302, 303 and 307, the Location header is added even when
                ' the caller did not ask for it.
                If (statusCode = HttpStatusCode.MovedPermanently) OrElse _
                        (statusCode = HttpStatusCode.Found) OrElse _
                        (statusCode = HttpStatusCode.SeeOther) OrElse _
                        (statusCode = HttpStatusCode.TemporaryRedirect) Then

                    If headerInfo.ContainsKey("Location") Then
                        headerInfo("Location") = webResponse.Headers("Location")
                    Else
                        headerInfo.Add("Location", webResponse.Headers("Location"))
                    End If
                End If
            End If

        End Sub

#End Region

#Region "共通メソッド"

        ''' <summary>
        ''' クエリー文字列生成
        ''' </summary>
        ''' <param name="param">クエリー文字列で使用するパラメータ辞書</param>
        ''' <returns>クエリー文字列</returns>
        ''' <remarks></remarks>
        Protected Function CreateQueryString(ByVal param As IDictionary(Of String, String)) As String

            ' Nothing or an empty collection gives an empty string.
            If param Is Nothing OrElse param.Count = 0 Then
                Return String.Empty
            End If

            Dim buf As New System.Text.StringBuilder
            ' Pairs follow the dictionary's enumeration order. CreateSignature passes a
            ' SortedDictionary, so the string it signs is in key order.
            For Each key As String In param.Keys
                buf.AppendFormat("{0}={1}&", Me.UrlEncode(key), Me.UrlEncode(param(key)))
            Next key

            ' The final ampersand is dropped. Example: a=1 and b=x y give a=1&b=x%20y.
            Return buf.ToString(0, buf.Length - 1)

        End Function

        ''' <summary>
        ''' クエリー文字列を解析してコレクションを返す
        ''' </summary>
        ''' <param name="queryString"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function ParseQueryString(ByVal queryString As String) As Specialized.NameValueCollection

            Dim nvCol As New Specialized.NameValueCollection
            ' Each pair is split at its first equals sign, so a value may contain more equals
            ' signs. A pair without one gets an empty value, and NameValueCollection gathers
            ' repeated names under one key.
            Dim parameter() As String = queryString.Split("&"c)
            For Each parm As String In parameter
                Dim param As String = parm
                Dim index As Integer = param.IndexOf("="c)

                If index = -1 Then
                    nvCol.Add(Uri.UnescapeDataString(param), "")
                Else
                    nvCol.Add(Uri.UnescapeDataString(param.Substring(0, index)), Uri.UnescapeDataString(param.Substring(index + 1)))
                End If

            Next parm
            Return nvCol

        End Function

        ''' <summary>
        ''' パーセントエンコーディング
        ''' </summary>
        ''' <param name="stringToEncode"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function UrlEncode(ByVal stringToEncode As String) As String

            'すべてパーセントエンコーディング
            Const unreserved As String = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789-_.~"
            Dim ret As New StringBuilder
            ' Encoding works on UTF-8 bytes, so a character outside ASCII becomes several escapes;
            ' é becomes %C3%A9 and a space becomes %20.
            Dim buf() As Byte = Encoding.UTF8.GetBytes(stringToEncode)
            For Each b As Byte In buf
                ' Bytes of 128 and above never map to a character in the unreserved set, so they
                ' are always escaped.
                If unreserved.IndexOf(Chr(b)) <> -1 Then
                    ret.Append(Chr(b))
                Else
                    ret.AppendFormat("%{0:X2}", b)
                End If
            Next b
            Return ret.ToString

        End Function

#End Region

#Region "プロパティ"
        ''' <summary>
        ''' 接続タイムアウトを取得・設定
        ''' </summary>
        ''' <remarks></remarks>
        Protected Shared Property DefaultTimeout() As Integer
            Get
                Return timeout
            End Get
            Set(ByVal value As Integer)
                ' A value outside 10000 to 120000 ms is replaced by 20000, not clamped to the
                ' nearest bound. The 30 seconds from get_data_from_server become 30000 and are
                ' kept, while 5 seconds would become 20000.
                If value < 10000 OrElse value > 120000 Then
                    timeout = 20000
                Else
                    timeout = value
                End If
            End Set
        End Property

#End Region

#Region "共有メソッド"

        ''' <summary>
        ''' 通信の初期設定を行う
        ''' </summary>
        ''' <param name="timeout">タイムアウト(秒)</param>
        ''' <remarks></remarks>
        Public Shared Sub InitializeConnection(ByVal timeout As Integer, ByVal proxyType As ProxyType, ByVal proxyAddress As String, ByVal proxyPort As Integer, ByVal proxyUser As String, ByVal proxyPassword As String)
            ' The shared flag is set first, so CreateRequest accepts requests from this point on.
            isInitialize = True
            ' Both ServicePointManager settings apply to the whole process: the Expect:
            ' 100-continue handshake is turned off, and only TLS 1.1 and TLS 1.2 are offered.
            ServicePointManager.Expect100Continue = False
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12

            'プロキシの設定
            DefaultTimeout = timeout * 1000
            Select Case proxyType
                Case HttpConnection.ProxyType.None
                    proxy = Nothing
                Case HttpConnection.ProxyType.Specified
                    ' The proxy address is always used with the http scheme and the given port.
                    proxy = New WebProxy("http://" & proxyAddress & ":" & proxyPort.ToString)
                    ' Credentials are attached when either the user or the password is non-empty.
                    If String.IsNullOrEmpty(proxyUser) = False OrElse String.IsNullOrEmpty(proxyPassword) = False Then
                        proxy.Credentials = New NetworkCredential(proxyUser, proxyPassword)
                    End If

                Case HttpConnection.ProxyType.IE
                    ' The system proxy is used with the logged-on user's default credentials.
                    proxy = WebRequest.GetSystemWebProxy
                    proxy.Credentials = System.Net.CredentialCache.DefaultCredentials
            End Select
            proxyKind = proxyType
        End Sub

        ''' <summary>
        ''' メソッドにしたがって情報を取得する
        ''' </summary>
        ''' <param name="method">リクエストメソッド</param>
        ''' <param name="requestUri">リクエストURI</param>
        ''' <param name="param">リクエスト情報</param>
        ''' <param name="content">返却される本文</param>
        ''' <param name="headerInfo">返却されるヘッダー情報</param>
        ''' <returns>返却されるステータスコード</returns>
        ''' <remarks></remarks>
        Public Function GetContent(ByVal method As String, ByVal requestUri As System.Uri, ByVal param As System.Collections.Generic.Dictionary(Of String, String), ByRef content As String, ByVal headerInfo As System.Collections.Generic.Dictionary(Of String, String)) As HttpStatusCode
            ' Requests made through GetContent never use the shared cookie container.
            Dim request As HttpWebRequest = CreateRequest(method, requestUri, param, False)

            request.UserAgent = "TexTra Excel TORROLIX"

            ' The OAuth header is added only while no access token is set; once a token is set,
            ' the request goes out without it. get_data_from_server always initializes with an
            ' empty token, so its requests are always signed.
            If String.IsNullOrEmpty(token) Then
                AppendOAuthInfo(request, param, token, tokenSecret)
            End If
            ' The same param dictionary is used for signing and for the body, so the signed fields
            ' and the sent fields match.
            WriteRequestBody(request, param)

            ' Nothing for content selects the header-only overload; any string, even an empty one,
            ' selects the overload that reads the body.
            If content Is Nothing Then
                Return GetResponse(request, headerInfo, False)
            Else
                Return GetResponse(request, content, headerInfo, False)
            End If
        End Function

#Region "PIN認証フロー"
        ''' <summary>
        ''' 認証ページを表示するURLを取得
        ''' </summary>
        ''' <param name="requestTokenUrl">リクエストトークンを取得するためのURL</param>
        ''' <param name="authorizeUrl">認証ページを表示するためのURL</param>
        ''' <param name="requestToken">取得したリクエストトークン</param>
        ''' <param name="authUri">リダイレクト先のURI</param>
        ''' <returns>正常に処理された場合、True</returns>
        ''' <remarks></remarks>
        Public Function AuthenticatePinFlowRequest(ByVal requestTokenUrl As String, ByVal authorizeUrl As String, ByRef requestToken As String, ByRef authUri As Uri) As Boolean
            ' Fetches a request token and builds the authorization page URI; False means the token
            ' request failed.
            authUri = GetAuthenticatePageUri(requestTokenUrl, authorizeUrl, requestToken)
            If authUri Is Nothing Then
                Return False
            End If
            Return True
        End Function
        ''' <summary>
        ''' PIN認証フローでの認証を行う
        ''' </summary>
        ''' <param name="accessTokenUrl">アクセストークンを取得するためのURL</param>
        ''' <param name="requestToken">取得したリクエストトークン</param>
        ''' <param name="pinCode">PINコード</param>
        ''' <returns>取得に成功した場合、True</returns>
        ''' <remarks></remarks>
        Public Function AuthenticatePinFlow(ByVal accessTokenUrl As String, ByVal requestToken As String, ByVal pinCode As String) As Boolean
            Dim nvCol As System.Collections.Specialized.NameValueCollection

            ' A request token from AuthenticatePinFlowRequest must be supplied first.
            If String.IsNullOrEmpty(requestToken) Then
                Throw New Exception("Sequence error.(requestToken is blank)")
            End If

            'アクセストークン取得
            nvCol = GetOAuthToken(New Uri(accessTokenUrl), pinCode, requestToken, Nothing)
            ' A successful exchange stores the access token pair on this instance, but a missing
            ' or empty oauth_token in the reply still counts as failure.
            If Not nvCol Is Nothing Then
                Me.token = nvCol.Item("oauth_token")
                Me.tokenSecret = nvCol.Item("oauth_token_secret")
                ' The user name is read only when a userIdentifier was given to Initialize.
                If Me.userIdentKey <> "" Then
                    Me.authorizedUsername = nvCol.Item(Me.userIdentKey)
                Else
                    Me.authorizedUsername = ""
                End If
                If Me.token = "" Then
                    Return False
                End If
                Return True
            Else
                Return False
            End If

        End Function
#End Region

#Region "XAuth認証フロー"
        ''' <summary>
        ''' XAuth認証フローでの認証
        ''' </summary>
        ''' <param name="accessTokenUrl">アクセストークンを取得するためのURL</param>
        ''' <param name="username">ユーザ名</param>
        ''' <param name="password">パスワード</param>
        ''' <returns>取得に成功した場合、True</returns>
        ''' <remarks></remarks>
        Public Function AuthenticateXAuth(ByVal accessTokenUrl As String, ByVal username As String, ByVal password As String) As Boolean
            Dim nvCol As System.Collections.Specialized.NameValueCollection

            ' Both the user name and the password are required before any request is made.
            If String.IsNullOrEmpty(username) OrElse String.IsNullOrEmpty(password) Then
                Throw New Exception("Sequence error.(username or password is blank)")
            End If

            'アクセストークン取得
            Dim xauthParam = New Dictionary(Of String, String)
            ' XAuth sends the credentials as form fields in client_auth mode, so they are both
            ' signed and posted in the body.
            xauthParam.Add("x_auth_mode", "client_auth")
            xauthParam.Add("x_auth_username", username)
            xauthParam.Add("x_auth_password", password)
            ' No PIN and no request token are passed; the non-Nothing parameter dictionary makes
            ' GetOAuthToken use POST.
            nvCol = GetOAuthToken(New Uri(accessTokenUrl), "", "", xauthParam)
            If Not nvCol Is Nothing Then
                Me.token = nvCol.Item("oauth_token")
                Me.tokenSecret = nvCol.Item("oauth_token_secret")
                If Me.userIdentKey <> "" Then
                    Me.authorizedUsername = nvCol.Item(Me.userIdentKey)
                Else
                    Me.authorizedUsername = ""
                End If
                If Me.token = "" Then
                    Return False
                End If
                Return True
            Else
                Return False
            End If

        End Function
#End Region


#Region "認証フロー共通メソッド"
        ''' <summary>
        ''' 認証ページを表示するURLを取得
        ''' </summary>
        ''' <param name="requestTokenUrl">リクエストトークンを取得するためのURL</param>
        ''' <param name="authorizeUrl">認証ページを表示するためのURL</param>
        ''' <param name="requestToken">取得したリクエストトークン</param>
        ''' <returns>ブラウザで表示するべきURL</returns>
        ''' <remarks></remarks>
        Private Function GetAuthenticatePageUri(ByVal requestTokenUrl As String, ByVal authorizeUrl As String, ByRef requestToken As String) As Uri

            Dim nvCol As System.Collections.Specialized.NameValueCollection


            'リクエストトークン取得
            nvCol = GetOAuthToken(New Uri(requestTokenUrl), "", "", Nothing)

            ' The authorize URI gets oauth_token as its only query parameter, which replaces any
            ' query already in authorizeUrl.
            If Not nvCol Is Nothing Then
                requestToken = nvCol.Item("oauth_token")

                'リクエストトークンが取得できたらURLを作成

                Dim u As New UriBuilder(authorizeUrl)
                u.Query = String.Format("{0}={1}", "oauth_token", requestToken)
                Return u.Uri
            Else
                '失敗したら…
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' アクセストークンを取得
        ''' </summary>
        ''' <param name="requestUri">アクセストークンを取得するためのURI</param>
        ''' <param name="pinCode">PINコード</param>
        ''' <param name="requestToken">リクエストトークン</param>
        ''' <param name="parameter">パラメータのコレクション</param>
        ''' <returns>取得したアクセストークンを含むコレクションオブジェクト</returns>
        ''' <remarks></remarks>
        Private Function GetOAuthToken(ByVal requestUri As Uri, ByVal pinCode As String, ByVal requestToken As String, ByVal parameter As System.Collections.Generic.Dictionary(Of String, String)) _
            As Specialized.NameValueCollection

            Dim request As HttpWebRequest = Nothing
            ' With neither a PIN nor extra parameters this is the request-token step and uses GET;
            ' otherwise it is the access-token step and uses POST.
            If String.IsNullOrEmpty(pinCode) AndAlso parameter Is Nothing Then
                'リクエストトークン取得用Requestの作成
                request = CreateRequest("GET", requestUri, Nothing, False)
            Else
                'アクセストークン取得用Requestの作成
                request = CreateRequest("POST", requestUri, parameter, False)
            End If

            ' The signed parameters are a copy of the caller's dictionary, plus oauth_verifier
            ' when a PIN is given.
            Dim param As New System.Collections.Generic.Dictionary(Of String, String)
            If Not parameter Is Nothing Then
                For Each keyvalue As System.Collections.Generic.KeyValuePair(Of String, String) In parameter
                    param.Add(keyvalue.Key, keyvalue.Value)
                Next keyvalue
            End If
            If Not String.IsNullOrEmpty(pinCode) Then
                param.Add("oauth_verifier", pinCode)
            End If
            ' The request token is signed with an empty token secret.
            AppendOAuthInfo(request, param, requestToken, "")
            ' Only the caller's parameters are posted; oauth_verifier travels in the Authorization
            ' header only.
            WriteRequestBody(request, parameter)

            Try
                Dim content As String = ""
                ' Only HTTP 200 counts as success, and its body is parsed as form-encoded pairs
                ' such as oauth_token and oauth_token_secret. Any other status or any exception
                ' gives Nothing.
                If GetResponse(request, content, Nothing, False) = HttpStatusCode.OK Then
                    Return ParseQueryString(content)
                Else
                    'サーバーがエラーを返した場合など失敗した場合
                    Return Nothing
                End If
            Catch ex As Exception
                'webサーバーとの通信に失敗した場合
                Return Nothing
            End Try

        End Function

#End Region

#Region "OAuth認証の共通処理"
        ''' <summary>
        ''' OAuth認証情報を付与
        ''' </summary>
        ''' <param name="webRequest">認証情報を与えるHttpWebRequestオブジェクト</param>
        ''' <param name="query">クエリーストリングのコレクション</param>
        ''' <param name="token">アクセストークン</param>
        ''' <param name="tokenSecret">アクセストークンシークレット</param>
        ''' <remarks></remarks>
        Private Sub AppendOAuthInfo(ByVal webRequest As HttpWebRequest, ByVal query As System.Collections.Generic.Dictionary(Of String, String), ByVal token As String, ByVal tokenSecret As String)

            ' Starts from the protocol fields and adds the request's own parameters so the
            ' signature covers them. A query key equal to one of the oauth_ field names would make
            ' Dictionary.Add throw.
            Dim param As Dictionary(Of String, String) = GetOAuthParameter(token)

            If Not query Is Nothing Then
                For Each keyvalue As System.Collections.Generic.KeyValuePair(Of String, String) In query
                    param.Add(keyvalue.Key, keyvalue.Value)
                Next keyvalue
            End If


            ' The signature is computed over all collected fields, including the request
            ' parameters, before the signature itself is added.
            param.Add("oauth_signature", CreateSignature(tokenSecret, webRequest.Method, webRequest.RequestUri, param))

            Dim buff As New StringBuilder("OAuth ")
            For Each keyvalue As System.Collections.Generic.KeyValuePair(Of String, String) In param
                ' Only oauth_ fields go into the header. The request parameters were added only
                ' for signing and are sent in the body or the query.
                If keyvalue.Key.StartsWith("oauth_") Then
                    buff.AppendFormat("{0}=""{1}"",", keyvalue.Key, UrlEncode(keyvalue.Value))
                End If
            Next keyvalue

            ' The header value is the OAuth prefix followed by comma-separated name="value" pairs,
            ' with each value percent-encoded.
            webRequest.Headers.Add(HttpRequestHeader.Authorization, buff.ToString)

        End Sub

        ''' <summary>
        ''' OAuth認証に必要なパラメータを取得する
        ''' </summary>
        ''' <param name="token">アクセストークン</param>
        ''' <returns>パラメータのコレクション</returns>
        ''' <remarks></remarks>
        Private Function GetOAuthParameter(ByVal token As String) As System.Collections.Generic.Dictionary(Of String, String)
            Dim param As New Dictionary(Of String, String)

            ' consumerKey comes from Initialize, and the signature method must match the HMAC-SHA1
            ' that CreateSignature computes.
            param.Add("oauth_consumer_key", consumerKey)
            param.Add("oauth_signature_method", "HMAC-SHA1")
            ' The timestamp is the number of seconds since the Unix epoch, rounded to a whole
            ' number by Convert.ToInt64.
            param.Add("oauth_timestamp", Convert.ToInt64(DateTime.UtcNow.Subtract(UnixEpoch).TotalSeconds).ToString)
            ' The nonce is a random integer from 123400 to 9999998, because Random.Next excludes
            ' its upper bound.
            param.Add("oauth_nonce", NonceRandom.Next(123400, 9999999).ToString)
            param.Add("oauth_version", "1.0")

            ' oauth_token is included only when a token is supplied, so request-token calls and
            ' consumer-only calls leave it out.
            If Not String.IsNullOrEmpty(token) Then
                param.Add("oauth_token", token)
            End If

            Return param
        End Function

        ''' <summary>
        ''' Builds an OAuth 1.0 HMAC-SHA1 signature. The base string joins the method, the
        ''' normalized URL and the parameters sorted by key and written as a query string. The key
        ''' is the encoded consumer secret and the encoded token secret, joined by an ampersand.
        ''' </summary>
        Private Function CreateSignature(ByVal tokenSecret As String, ByVal method As String, ByVal uri As Uri, ByVal parameter As System.Collections.Generic.Dictionary(Of String, String)) As String
            Dim normParam As New SortedDictionary(Of String, String)(parameter)
            Dim normQuery As String = CreateQueryString(normParam)


            ' The normalized URL holds only the scheme, host and path; the port and query of the
            ' request URI are not part of it.
            Dim normUrl As String = String.Format("{0}://{1}{2}", uri.Scheme, uri.Host, uri.AbsolutePath)
            ' The base string has the form METHOD&encoded-URL&encoded-query. The query text is
            ' built from already-encoded pairs and is encoded once more here.
            Dim message As String = String.Format("{0}&{1}&{2}", method, Me.UrlEncode(normUrl), Me.UrlEncode(normQuery))

            'キー文字列の作成
            Dim bkey As String = Me.UrlEncode(consumerSecret) & "&"
            ' Without a token secret the key ends in a bare ampersand, which is the consumer-only
            ' case used by get_data_from_server.
            If Not String.IsNullOrEmpty(tokenSecret) Then
                bkey &= Me.UrlEncode(tokenSecret)
            End If

            'シグネチャの作成
            Dim hmacsha1 As New HMACSHA1(Encoding.ASCII.GetBytes(bkey))
            ' Key and base string are turned into bytes as ASCII, which holds because both are
            ' made only of percent-encoded text. The Base64 digest is percent-encoded again when
            ' it is placed in the header.
            Return Convert.ToBase64String(hmacsha1.ComputeHash(Encoding.ASCII.GetBytes(message)))

        End Function


#End Region

#Region "認証完了時の共通処理"
        ''' <summary>
        ''' 利用するAPIのキーとトークンを登録します
        ''' </summary>
        ''' <param name="consumerKey">API キー</param>
        ''' <param name="consumerSecret">API シークレット</param>
        ''' <param name="accessToken">アクセストークン</param>
        ''' <param name="accessTokenSecret">アクセストークンシークレット</param>
        ''' <param name="userIdentifier">ユーザ識別子</param>
        ''' <remarks></remarks>
        Public Sub Initialize(ByVal consumerKey As String, ByVal consumerSecret As String, ByVal accessToken As String, ByVal accessTokenSecret As String, ByVal userIdentifier As String)
            ' Stores the credentials on this instance only; the shared proxy and timeout are set
            ' separately by InitializeConnection.
            Me.consumerKey = consumerKey
            Me.consumerSecret = consumerSecret
            Me.token = accessToken
            Me.tokenSecret = accessTokenSecret
            Me.userIdentKey = userIdentifier
        End Sub
        ''' <summary>
        ''' 利用するAPIのキーとトークンを登録します
        ''' </summary>
        ''' <param name="consumerKey">API キー</param>
        ''' <param name="consumerSecret">API シークレット</param>
        ''' <param name="accessToken">アクセストークン</param>
        ''' <param name="accessTokenSecret">アクセストークンシークレット</param>
        ''' <param name="username">ユーザ名</param>
        ''' <param name="userIdentifier">ユーザ識別子</param>
        ''' <remarks></remarks>
        Public Sub Initialize(ByVal consumerKey As String, ByVal consumerSecret As String, ByVal accessToken As String, ByVal accessTokenSecret As String, ByVal username As String, ByVal userIdentifier As String)
            ' Does the same as the five-argument overload and also records the user name returned
            ' by AuthUsername.
            Initialize(consumerKey, consumerSecret, accessToken, accessTokenSecret, userIdentifier)
            Me.authorizedUsername = username
        End Sub
        ''' <summary>
        ''' 許可されたアクセストークンを取得します
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property AccessToken() As String
            Get
                Return Me.token
            End Get
        End Property

        ''' <summary>
        ''' 許可されたアクセストークンシークレットを取得します
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property AccessTokenSecret() As String
            Get
                Return Me.tokenSecret
            End Get
        End Property

        ''' <summary>
        ''' 許可されたユーザ名を取得します
        ''' </summary>
        ''' <remarks>XAuth認証フローで認証に成功した場合に取得されます。</remarks>
        Public ReadOnly Property AuthUsername() As String
            Get
                Return Me.authorizedUsername
            End Get
        End Property

#End Region

#End Region

    End Class

End Module
