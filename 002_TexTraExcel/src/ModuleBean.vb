' Holds the value types and the request and response beans that the translation-server client code
' and its forms pass around. PointDbl, RectangleDbl and Range parse from and format to
' comma-separated text, so they can be stored in settings or strings and rebuilt later. Each
' request bean inherits ServerInfoBean and sets a default endpoint in its constructor.
' ServerInfoBean's properties decrypt the connection settings on every read. A shared
' convert_from_server_response on the bean then turns the XML held in an APIResponseBean into
' result beans. Auto-translation engines are stored as TSV in settings and expanded into one
' request bean per enabled engine that matches a language pair.
Imports System.Text.RegularExpressions
Imports System.Drawing

Public Module ModuleBean

    ''' <summary>
    ''' Maps each MatchType member to the text that SearchTaiyakuInfo.match_type returns. The table
    ''' has an entry for all four members, so the lookup never misses for a defined enum value.
    ''' </summary>
    Private ReadOnly _table_match_type As Dictionary(Of MatchType, String) =
        New Dictionary(Of MatchType, String) From {
            {MatchType.完全一致, "full"},
            {MatchType.前方一致, "forward"},
            {MatchType.後方一致, "backward"},
            {MatchType.部分一致, "partial"}
        }

    '#########################################################################################################################################
    Public Class PointDbl
        ''' <summary>
        ''' Both coordinates start at 0, so the parameterless constructor yields the origin.
        ''' </summary>
        Private _x As Double = 0
        Private _y As Double = 0

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Copies the two values rather than keeping pd, so later changes to pd do not move this
        ''' point.
        ''' </summary>
        Public Sub New(pd As PointDbl)
            _x = pd.x
            _y = pd.y
        End Sub

        Public Sub New(x As Double, y As Double)
            _x = x
            _y = y
        End Sub

        ''' <summary>
        ''' Parses "x,y" through convert_from_string and copies the result. It throws on exactly the
        ''' inputs for which tryParse returns False.
        ''' </summary>
        Public Sub New(str_xy As String)
            Dim pd As PointDbl = convert_from_string(str_xy)
            _x = pd.x
            _y = pd.y
        End Sub

        ''' <summary>
        ''' Only reports whether parsing succeeds; the parsed point is discarded, so callers
        ''' construct again to get the value. Fewer than two comma-separated parts raise an index
        ''' error and non-numeric parts raise a conversion error, and both give False. Extra parts
        ''' are ignored, so "3,4,5" returns True.
        ''' </summary>
        Public Shared Function tryParse(str_xy As String) As Boolean
            Try
                convert_from_string(str_xy)
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Splits on commas and reads the first two parts through CInt before storing them as
        ''' Double. For example, "3,4" gives x=3 and y=4. Any exception reaches the caller.
        ''' </summary>
        Private Overloads Shared Function convert_from_string(str_xy As String) As PointDbl
            Dim pd As New PointDbl()
            Dim list_str_xy As String() = Split(str_xy, ",")
            pd.x = CInt(list_str_xy(0))
            pd.y = CInt(list_str_xy(1))
            Return pd
        End Function

        Public Property x As Double
            Set(value As Double)
                _x = value
            End Set
            Get
                Return _x
            End Get
        End Property

        Public Property y As Double
            Set(value As Double)
                _y = value
            End Set
            Get
                Return _y
            End Get
        End Property

        Public Function toPoint() As Point
            ' Double.MinValue is mapped to Integer.MinValue explicitly because converting it
            ' directly would overflow. The extreme value therefore survives as the Integer
            ' extreme. Any other value goes through implicit narrowing, which rounds to the
            ' nearest integer and throws OverflowException outside the Integer range.
            Dim int_x As Integer = If(_x = Double.MinValue, Integer.MinValue, _x)
            Dim int_y As Integer = If(_y = Double.MinValue, Integer.MinValue, _y)
            Return New Point(int_x, int_y)
        End Function

        Public Function toString() As String
            ' Writes "x,y" with default Double formatting, the same layout that the string
            ' constructor splits on.
            Return _x.ToString() & "," & _y.ToString()
        End Function

        Public Function distanceTo(target As PointDbl) As Double
            ' Euclidean distance: from (0,0) to (3,4) the result is Sqrt(9+16) = 5.
            Return Math.Sqrt(Math.Pow(_x - target.x, 2) + Math.Pow(_y - target.y, 2))
        End Function

        Public Sub offset(distance As PointDbl)
            ' Moves this point in place by the components of distance; distance itself is left
            ' unchanged.
            offset(distance.x, distance.y)
        End Sub

        Public Sub offset(x As Double, y As Double)
            ' Adds through the properties, so this instance is mutated rather than a new point
            ' being returned. Any RectangleDbl holding this same instance sees the move.
            Me.x += x
            Me.y += y
        End Sub
    End Class

    '#########################################################################################################################################
    Public MustInherit Class Factory
        ''' <summary>
        ''' Subclasses build and return a new object of whatever kind they produce; callers cast the
        ''' Object result.
        ''' </summary>
        Public MustOverride Function create() As Object
    End Class

    '#########################################################################################################################################
    Public Class RectangleDbl
        ''' <summary>
        ''' Both stay Nothing after the parameterless constructor. left, right, width, toRectangle,
        ''' expand and the other members dereference them, so location and size must be assigned
        ''' before use.
        ''' </summary>
        Private _location As PointDbl
        Private _size As PointDbl

        Public Sub New()
        End Sub

        Public Sub New(location As PointDbl, size As PointDbl)
            ' Copies the coordinates into new PointDbl objects, so the caller's instances stay
            ' independent of this rectangle.
            _location = New PointDbl(location.x, location.y)
            _size = New PointDbl(size.x, size.y)
        End Sub

        Public Sub New(x As Double, y As Double, width As Double, height As Double)
            _location = New PointDbl(x, y)
            _size = New PointDbl(width, height)
        End Sub

        Public Sub New(points As List(Of PointDbl))
            ' Builds the bounding box of the points: the smallest x and y become location, and the
            ' spans become size. For example, (1,5), (4,2) and (3,3) give location (1,2) and size
            ' (3,3). The extremes are held in Integer locals, so the box lands on whole-number
            ' edges.
            Dim x_min As Integer = Integer.MaxValue
            Dim x_max As Integer = Integer.MinValue
            Dim y_min As Integer = Integer.MaxValue
            Dim y_max As Integer = Integer.MinValue
            For Each pd In points
                x_min = If(pd.x < x_min, pd.x, x_min)
                x_max = If(pd.x > x_max, pd.x, x_max)
                y_min = If(pd.y < y_min, pd.y, y_min)
                y_max = If(pd.y > y_max, pd.y, y_max)
            Next
            location = New PointDbl(x_min, y_min)
            size = New PointDbl(x_max - x_min, y_max - y_min)
        End Sub

        Public Sub New(str_rect As String)
            Dim rd As RectangleDbl = convert_from_string(str_rect)
            ' Takes the point objects of the freshly parsed rectangle as they are. Nothing else
            ' refers to them, so no copy is made.
            _location = rd.location
            _size = rd.size
        End Sub

        ''' <summary>
        ''' Same contract as PointDbl.tryParse, but it needs four comma-separated parts (x, y,
        ''' width, height) read through CDbl. Any failure gives False.
        ''' </summary>
        Public Overloads Shared Function tryParse(str_rect As String) As Boolean
            Try
                convert_from_string(str_rect)
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        Private Overloads Shared Function convert_from_string(str_rect As String) As RectangleDbl
            Dim list_str_rect As String() = Split(str_rect, ",")
            ' Part order is x, y, width, height: "1.5,2,10,20" gives location (1.5,2) and size
            ' (10,20), hence right 11.5 and bottom 22. Fewer than four parts throw an index error.
            Return New RectangleDbl(CDbl(list_str_rect(0)), CDbl(list_str_rect(1)), CDbl(list_str_rect(2)), CDbl(list_str_rect(3)))
        End Function

        Public Property location As PointDbl
            Set(value As PointDbl)
                ' Stores the reference, not a copy, so a later expand on this rectangle also
                ' changes the caller's PointDbl, and vice versa.
                _location = value
            End Set
            Get
                Return _location
            End Get
        End Property

        Public Property size As PointDbl
            Set(value As PointDbl)
                _size = value
            End Set
            Get
                Return _size
            End Get
        End Property

        Public ReadOnly Property left As Double
            Get
                Return _location.x
            End Get
        End Property

        Public ReadOnly Property top As Double
            Get
                Return _location.y
            End Get
        End Property

        Public ReadOnly Property right As Double
            Get
                ' right and bottom add size to location: location (1.5,2) with size (10,20) gives
                ' right 11.5 and bottom 22.
                Return _location.x + _size.x
            End Get
        End Property

        Public ReadOnly Property bottom As Double
            Get
                Return _location.y + _size.y
            End Get
        End Property

        Public ReadOnly Property width As Double
            Get
                Return _size.x
            End Get
        End Property

        Public ReadOnly Property height As Double
            Get
                Return _size.y
            End Get
        End Property

        Public Function toRectangle() As Rectangle
            ' Each Double goes through implicit narrowing to Integer, which rounds to the nearest
            ' value and throws OverflowException outside the Integer range.
            Return New Rectangle(_location.x, _location.y, _size.x, _size.y)
        End Function

        Public Sub expand(rate_x As Double, rate_y As Double)
            ' Scales the position as well as the size: (10,20,30,40) with rates (2,0.5) becomes
            ' (20,10,60,20). It mutates the held PointDbl objects in place, so call clone first if
            ' the original must be kept.
            _location.x *= rate_x
            _location.y *= rate_y
            _size.x *= rate_x
            _size.y *= rate_y
        End Sub

        Public Function clone() As RectangleDbl
            ' Deep copy through the PointDbl copy constructor, so expanding or offsetting the
            ' clone leaves this rectangle untouched.
            Return New RectangleDbl() With {
                .location = New PointDbl(_location),
                .size = New PointDbl(_size)
            }
        End Function

        Public Overrides Function ToString() As String
            ' Emits the same x,y,width,height order that convert_from_string reads, so parsing
            ' this text rebuilds the rectangle.
            Return _location.x.ToString() & "," & _location.y.ToString() & "," & _size.x.ToString() & "," & _size.y.ToString()
        End Function
    End Class

    '#########################################################################################################################################
    Public Class TextInfo
        Private _text_org As String = ""
        Private _text_trans As String = ""

        Public Sub New()
        End Sub

        Public Sub New(text_org As String, text_trans As String)
            _text_org = text_org
            _text_trans = text_trans
        End Sub

        Public Sub New(page As Integer, text_org As String, text_trans As String)
            ' Chains to the two-text constructor and then sets page; the other constructors leave
            ' page at 0.
            Me.New(text_org, text_trans)
            Me.page = page
        End Sub

        ''' <summary>原文のあるページ（スライド）番号</summary>
        Public Property page As Integer

        Public Property text_org() As String
            Set(ByVal Value As String)
                _text_org = Value
            End Set
            Get
                Return _text_org
            End Get
        End Property

        Public Property text_trans() As String
            Set(ByVal Value As String)
                _text_trans = Value
            End Set
            Get
                Return _text_trans
            End Get
        End Property
    End Class


    '#########################################################################################################################################
    Public Class ServerInfoBean
        ''' <summary>
        ''' Endpoint that each subclass assigns in its constructor (GetAutoTransInfo through
        ''' set_url). It is read back only through url, which rewrites it.
        ''' </summary>
        Protected _url As String

        Public ReadOnly Property url() As String
            Get
                ' Rewrites the stored address on every read. A leading "https:" is replaced by the
                ' decrypted protocol setting, and the fixed default host embedded in the
                ' subclasses' addresses is replaced by the decrypted server setting. An address
                ' with another host keeps that host and only gets the scheme swap. Nothing is
                ' cached, so changed settings take effect on the next read.
                Return Regex.Replace(_url, "^https:", decrypt(My.Settings.API_protocol) & ":").Replace("mt-auto-minhon-mlt.ucri.jgn-x.jp", decrypt(My.Settings.API_server_URL))
            End Get
        End Property

        Public ReadOnly Property name() As String
            Get
                ' name, key, proxy, proxy_id and proxy_password each decrypt their setting again
                ' on every access.
                Return decrypt(My.Settings.API_USER)
            End Get
        End Property

        Public ReadOnly Property key() As String
            Get
                Return decrypt(My.Settings.API_KEY)
            End Get
        End Property

        Public ReadOnly Property type() As String
            Get
                ' The response format is fixed at "xml", which every convert_from_server_response
                ' here then parses.
                Return "xml"
            End Get
        End Property

        Public ReadOnly Property proxy() As String
            Get
                Return decrypt(My.Settings.proxy)
            End Get
        End Property

        Public ReadOnly Property proxy_port() As Integer
            Get
                Dim i_val As Integer
                ' Returns -1 when the decrypted port text is missing or not a whole number;
                ' proxy_url treats -1 as "no port".
                Dim result As Boolean = Integer.TryParse(decrypt(My.Settings.proxy_port), i_val)
                Return If(result, i_val, -1)
            End Get
        End Property

        Public ReadOnly Property proxy_url() As String
            Get
                Dim str_proxy As String = proxy
                ' Appends the port only when both host and port are present. Host "proxy" with
                ' port 8080 gives "proxy:8080". An unparsable port gives plain "proxy". A blank
                ' host is returned as it is, even when a port is set.
                Dim str_port As String = If(proxy_port = -1, "", CStr(proxy_port))
                If Not String.IsNullOrWhiteSpace(str_proxy) AndAlso Not String.IsNullOrWhiteSpace(str_port) Then
                    str_proxy = str_proxy & ":" & str_port
                End If
                Return str_proxy
            End Get
        End Property

        Public ReadOnly Property proxy_id() As String
            Get
                Return decrypt(My.Settings.proxy_id)
            End Get
        End Property

        Public ReadOnly Property proxy_password() As String
            Get
                Return decrypt(My.Settings.proxy_password)
            End Get
        End Property
    End Class
    '=======================================================================================================================================
    '文分割
    '=======================================================================================================================================
    Public Class SplitSentenceInfo
        Inherits ServerInfoBean
        ''' <summary>
        ''' Language of the text to split; lang turns it into a code through get_lang_cd. It starts
        ''' as none.
        ''' </summary>
        Public language As Language = Language.none

        Public Sub New()
            ' Default sentence-split endpoint; the inherited url property swaps its scheme and
            ' host for the configured ones.
            _url = "https://mt-auto-minhon-mlt.ucri.jgn-x.jp/api/split/"
        End Sub

        Public ReadOnly Property lang() As String
            Get
                Return get_lang_cd(language)
            End Get
        End Property

        Private _text As String
        Public Property text() As String
            Set(ByVal Value As String)
                _text = Value
            End Set
            Get
                Return _text
            End Get
        End Property

        ''' <summary>
        ''' サーバーからの返答をbeanに変換
        ''' </summary>
        ''' <param name="resp_bean"></param>
        Friend Shared Function convert_from_server_response(resp_bean As ServerAccessor.APIResponseBean) As SplitSentenceResultInfo
            ' The result list is attached before it is filled; the reference is shared, so later
            ' additions still show in result_info.
            Dim result_info = New SplitSentenceResultInfo()
            Dim list_text As New List(Of String)
            result_info.list_text = list_text

            'XMLノードから結果を取得
            'EngineVersionなどの情報は取得しない

            Dim nodeList As Xml.XmlNodeList = resp_bean.result.SelectNodes("/result/text/item")
            ' Collects each /result/text/item text in document order. A reply without items yields
            ' an empty list rather than Nothing.
            For Each item As Xml.XmlElement In nodeList
                list_text.Add(item.InnerText)
            Next
            Return result_info
        End Function
    End Class

    '   文分割の結果
    Public Class SplitSentenceResultInfo
        Private _list_text As List(Of String)

        Public Property list_text() As List(Of String)
            Set(ByVal Value As List(Of String))
                _list_text = Value
            End Set
            Get
                Return _list_text
            End Get
        End Property
    End Class

    '=======================================================================================================================================
    ''' <summary>
    ''' 自動翻訳リストに表示する情報
    ''' </summary>
    Public Class AutoTransInfo
        Private _server_name As String  'サーバー名
        Private _text_source As String  'テキスト
        Private _text_translated As String 'APIの返答

        Public Sub New()
        End Sub

        Public Property server_name() As String
            Set(ByVal Value As String)
                _server_name = Value
            End Set
            Get
                Return _server_name
            End Get
        End Property

        Public Property text_source() As String
            Set(ByVal Value As String)
                _text_source = Value
            End Set
            Get
                Return _text_source
            End Get
        End Property

        Public Property text_translated() As String
            Set(ByVal Value As String)
                _text_translated = Value
            End Set
            Get
                Return _text_translated
            End Get
        End Property
    End Class

    ''' <summary>
    ''' 自動翻訳APIに渡す情報.Dictionaryのキーで利用.
    ''' </summary>
    Public Class GetAutoTransInfo
        Inherits ServerInfoBean
        ''' <summary>
        ''' api_name becomes server_name of the converted AutoTransInfo. lang_trs decides which
        ''' script conversion convert_from_server_response applies.
        ''' </summary>
        Public api_name As String
        Public lang_org As Language

        Public lang_trs As Language
        Public Sub New()
        End Sub

        Public Sub set_url(url As String)
            ' The only way to set this bean's endpoint, because each engine's address comes from a
            ' settings entry rather than from a constructor.
            _url = url
        End Sub

        Private _text As String
        Public Property text() As String
            Set(ByVal Value As String)
                _text = Value
            End Set
            Get
                Return _text
            End Get
        End Property

        ''' <summary>
        ''' Starts as "1". get_all_auto_trans_info leaves it at that value, and clone copies
        ''' whatever it holds.
        ''' </summary>
        Private _split As String = "1" '文分割するかどうか
        Public Property split() As String
            Set(ByVal Value As String)
                _split = Value
            End Set
            Get
                Return _split
            End Get
        End Property

        Friend Shared Function convert_from_server_response(resp_bean As ServerAccessor.APIResponseBean, get_bean As GetAutoTransInfo) As AutoTransInfo
            ' Pairs the source text with its translation. The source is read from
            ' /resultset/request/text in the raw response string, which is parsed here. The
            ' translation comes from /result/text in the already parsed result document. A missing
            ' node makes InnerText throw NullReferenceException, so a malformed reply fails here
            ' instead of yielding empty fields.
            Dim result_info = New AutoTransInfo()

            'originalText
            Dim response_xml As Xml.XmlDocument = create_XML_doc_from_xml_text(resp_bean.response, True)
            result_info.server_name = get_bean.api_name

            result_info.text_source = response_xml.SelectSingleNode("/resultset/request/text").InnerText
            result_info.text_translated = resp_bean.result.SelectSingleNode("/result/text").InnerText

            '繁簡自動変換が有効な場合
            If My.Settings.繁簡自動変換 Then
                ' With the setting on, a cn target is passed through convert_to_kantai and a tw
                ' target through convert_to_hantai; every other target language is left as
                ' returned.
                If get_bean.lang_trs = Language.cn Then result_info.text_translated = convert_to_kantai(result_info.text_translated)
                If get_bean.lang_trs = Language.tw Then result_info.text_translated = convert_to_hantai(result_info.text_translated)
            End If

            Return result_info
        End Function

        ''' <summary>
        ''' 自動翻訳APIの情報からAPI用beanのリストを作成
        ''' </summary>
        ''' <param name="text"></param>
        ''' <param name="lang_org"></param>
        ''' <param name="lang_trans"></param>
        ''' <returns></returns>
        Friend Shared Function get_all_auto_trans_info(text As String, lang_org As Language, lang_trans As Language) As List(Of GetAutoTransInfo)
            ' Loads the engine list from settings, falling back to the defaults when the setting
            ' is blank. It keeps only entries that are enabled and match both languages exactly,
            ' one bean per match, in settings order. The result is an empty list when nothing
            ' matches.
            Dim result_list_info_api As List(Of AutoTransAPIInfo) = AutoTransAPIInfo.get_auto_trans_info()
            Dim list_get_bean As List(Of GetAutoTransInfo) = New List(Of GetAutoTransInfo)
            For Each info_api In result_list_info_api
                If info_api.use AndAlso info_api.lang_org = lang_org AndAlso info_api.lang_trans = lang_trans Then
                    Dim bean_get As New GetAutoTransInfo()
                    ' The bean is added before its fields are set; the list holds the same
                    ' reference, so the later assignments still land in it.
                    list_get_bean.Add(bean_get)
                    bean_get.set_url(info_api.url)
                    bean_get.text = text
                    bean_get.api_name = info_api.name
                    bean_get.lang_org = lang_org
                    bean_get.lang_trs = lang_trans
                End If
            Next

            Return list_get_bean
        End Function

        Public Function clone() As GetAutoTransInfo
            Dim cpy As New GetAutoTransInfo()
            ' Copies the raw _url through set_url rather than the rewritten url property, so the
            ' clone applies the settings rewrite on its own reads. Every field, including split,
            ' is copied.
            cpy.set_url(Me._url)
            cpy.text = Me._text
            cpy.api_name = Me.api_name
            cpy.lang_org = Me.lang_org
            cpy.lang_trs = Me.lang_trs
            cpy.split = Me.split
            Return cpy
        End Function
    End Class

    ''' <summary>
    ''' 設定情報に保存するAPI情報
    ''' </summary>
    Public Class AutoTransAPIInfo
        ''' <summary>
        ''' The five fields mirror the TSV columns in the same order: use flag, name, source
        ''' language, target language, URL.
        ''' </summary>
        Private _use As Boolean
        Private _name As String
        Private _lang_org As Language
        Private _lang_trans As Language
        Private _url As String

        Public Sub New()
        End Sub

        Public Property use() As Boolean
            Set(ByVal Value As Boolean)
                _use = Value
            End Set
            Get
                Return _use
            End Get
        End Property

        Public Property name() As String
            Set(ByVal Value As String)
                _name = Value
            End Set
            Get
                Return _name
            End Get
        End Property

        Public Property lang_org() As Language
            Set(ByVal Value As Language)
                _lang_org = Value
            End Set
            Get
                Return _lang_org
            End Get
        End Property

        Public Property lang_trans() As Language
            Set(ByVal Value As Language)
                _lang_trans = Value
            End Set
            Get
                Return _lang_trans
            End Get
        End Property

        Public Property url() As String
            Set(ByVal Value As String)
                _url = Value
            End Set
            Get
                Return _url
            End Get
        End Property

        Friend Shared Function get_auto_trans_info(Optional init As Boolean = False) As List(Of AutoTransAPIInfo)
            ' Parses the API_自動翻訳 setting as TSV. When init is True or the setting is blank, the
            ' default rows from init_settings are used instead; this method does not write them
            ' back. A row with fewer than five columns throws on indexing.
            Dim auto_trans_info As String = My.Settings.API_自動翻訳
            If init OrElse String.IsNullOrWhiteSpace(auto_trans_info) Then
                auto_trans_info = init_settings()
            End If
            Dim list_setting_info As List(Of String()) = get_tsv_unescaped(auto_trans_info)


            Dim result_list_info As New List(Of AutoTransAPIInfo)
            For Each setting_info In list_setting_info
                Dim url As String = setting_info(4)
                Dim server_url As String = CommonInfo.Server_URL & "api/mt/"
                ' Rebases each stored address on the current server. Everything up to and
                ' including the first "api/mt/" is replaced, so "X/api/mt/generalN_ja_en/" becomes
                ' Server_URL & "api/mt/generalN_ja_en/". A URL without "api/mt/" is kept
                ' unchanged.
                url = Regex.Replace(url, "^.*?api/mt/", server_url)

                Dim info As New AutoTransAPIInfo()
                result_list_info.Add(info)
                ' Only the exact text "1" enables an engine; any other value leaves it disabled.
                info.use = setting_info(0) = "1"
                info.name = setting_info(1)
                ' Language codes are stored as numbers and converted to Language by value.
                ' Non-numeric text throws InvalidCastException.
                info.lang_org = CInt(setting_info(2))
                info.lang_trans = CInt(setting_info(3))
                info.url = url
            Next

            Return result_list_info
        End Function

        ''' <summary>
        ''' APIの初期設定値を設定へ保存
        ''' </summary>
        ''' <returns></returns>
        Private Shared Function init_settings() As String
            ' Builds eight default rows as four pairs, each engine followed by its reverse
            ' direction. The first engine of every pair has source code 0 and target code 1 to 4.
            ' Display names come from resources and URLs from the current Server_URL.
            Dim list_list_tsv As New List(Of List(Of String))

            Dim url As String = CommonInfo.Server_URL & "api/mt/"

            ' The Integer codes in this String array literal become text through implicit
            ' conversion. That matches the CInt reads in get_auto_trans_info.
            list_list_tsv.Add(New String() {"1", My.Resources.mes_0705, 0, 1, url & "generalN_ja_en/"}.ToList)
            list_list_tsv.Add(New String() {"1", My.Resources.mes_0707, 1, 0, url & "generalN_en_ja/"}.ToList)
            list_list_tsv.Add(New String() {"1", My.Resources.mes_0703, 0, 2, url & "generalN_ja_zh-CN/"}.ToList)
            list_list_tsv.Add(New String() {"1", My.Resources.mes_0701, 2, 0, url & "generalN_zh-CN_ja/"}.ToList)
            list_list_tsv.Add(New String() {"1", My.Resources.mes_0704, 0, 3, url & "generalN_ja_zh-TW/"}.ToList)
            list_list_tsv.Add(New String() {"1", My.Resources.mes_0702, 3, 0, url & "generalN_zh-TW_ja/"}.ToList)
            list_list_tsv.Add(New String() {"1", My.Resources.mes_0706, 0, 4, url & "generalN_ja_ko/"}.ToList)
            list_list_tsv.Add(New String() {"1", My.Resources.mes_0708, 4, 0, url & "generalN_ko_ja/"}.ToList)

            ' The returned text is what get_auto_trans_info then splits with get_tsv_unescaped.
            Return create_TSV(list_list_tsv, False)
        End Function
    End Class

    '=======================================================================================================================================
    '辞書ひき
    '=======================================================================================================================================
    Public Class LookUpDicResultInfo
        Private _position As String 'テキスト中の開始位置
        Private _length As Integer  '辞書項目とマッチしたテキストの長さ(Java文字列長好意)
        Private _hit_text As String '該当テキストの部分
        Private _list_term As New List(Of TermInfo) '訳語リスト

        Public Property position() As String
            Set(ByVal Value As String)
                _position = Value
            End Set
            Get
                Return _position
            End Get
        End Property
        Public Property length() As Integer
            Set(ByVal Value As Integer)
                _length = Value
            End Set
            Get
                Return _length
            End Get
        End Property
        Public Property hit_text() As String
            Set(ByVal Value As String)
                _hit_text = Value
            End Set
            Get
                Return _hit_text
            End Get
        End Property
        Public Property list_term() As List(Of TermInfo)
            Set(ByVal Value As List(Of TermInfo))
                _list_term = Value
            End Set
            Get
                Return _list_term
            End Get
        End Property
    End Class

    Public Class LookUpDicInfo
        Inherits ServerInfoBean

        ''' <summary>
        ''' Language of the text to look up; lang_s exposes it as a code. It starts as none.
        ''' </summary>
        Public language As Language = Language.none

        Public Sub New()
            ' Default dictionary lookup endpoint, rewritten by the inherited url property.
            _url = "https://mt-auto-minhon-mlt.ucri.jgn-x.jp/api/lookup/"
        End Sub

        Public ReadOnly Property lang_s() As String
            Get
                Return get_lang_cd(language)
            End Get
        End Property

        Private _text As String
        Public Property text() As String
            Set(ByVal Value As String)
                _text = Value
            End Set
            Get
                Return _text
            End Get
        End Property

        Private _pid As String
        Public Property pid() As String
            Set(ByVal Value As String)
                _pid = Value
            End Set
            Get
                Return _pid
            End Get
        End Property

        ''' <summary>
        ''' サーバーからの返答をbeanに変換
        ''' </summary>
        ''' <param name="resp_bean"></param>
        Friend Shared Function convert_from_server_response(resp_bean As ServerAccessor.APIResponseBean) As List(Of LookUpDicResultInfo)
            ' Produces one LookUpDicResultInfo per /result/lookup/item, each with its own term
            ' list built from the term/item children. dic_name of each TermInfo is left unset
            ' here. A missing child element throws NullReferenceException, and a non-numeric
            ' length throws InvalidCastException.
            Dim result_list_info As New List(Of LookUpDicResultInfo)

            'XMLノードから結果を取得
            Dim nodeList As Xml.XmlNodeList = resp_bean.result.SelectNodes("/result/lookup/item")
            For Each item As Xml.XmlElement In nodeList
                Dim info As New LookUpDicResultInfo()
                result_list_info.Add(info)

                'positionタグ
                info.position = item.SelectSingleNode("position").InnerText
                'lengthタグ
                info.length = CInt(item.SelectSingleNode("length").InnerText)
                'hitタグ
                info.hit_text = item.SelectSingleNode("hit").InnerText
                Dim list_info_term As New List(Of TermInfo)
                ' A new list is attached before filling, replacing the empty one the field
                ' initializer created.
                info.list_term = list_info_term
                Dim nodeList_term As Xml.XmlNodeList = item.SelectNodes("term/item")
                For Each term_item As Xml.XmlElement In nodeList_term
                    Dim term_info As New TermInfo()
                    list_info_term.Add(term_info)

                    'pidタグ
                    term_info.pid = term_item.SelectSingleNode("pid").InnerText
                    'sourceタグ
                    term_info.source = term_item.SelectSingleNode("source").InnerText
                    'targetタグ
                    term_info.target = term_item.SelectSingleNode("target").InnerText
                Next
            Next

            Return result_list_info
        End Function
    End Class

    Public Class TermInfo
        Private _pid As String      'ID
        Private _dic_name As String '辞書名
        Private _source As String   '原文ノード
        Private _target As String   '訳文ノード

        Public Sub New()
        End Sub

        Public Property pid() As String
            Set(ByVal Value As String)
                _pid = Value
            End Set
            Get
                Return _pid
            End Get
        End Property

        Public Property dic_name() As String
            Set(ByVal Value As String)
                _dic_name = Value
            End Set
            Get
                Return _dic_name
            End Get
        End Property

        Public Property source() As String
            Set(ByVal Value As String)
                _source = Value
            End Set
            Get
                Return _source
            End Get
        End Property

        Public Property target() As String
            Set(ByVal Value As String)
                _target = Value
            End Set
            Get
                Return _target
            End Get
        End Property
    End Class

    '=======================================================================================================================================
    '辞書一覧
    '=======================================================================================================================================
    Public Class SearchDicInfo
        Inherits ServerInfoBean

        Public Sub New()
            ' Default term-dictionary listing endpoint; lang_s and lang_t expose the two language
            ' settings as codes.
            _url = "https://mt-auto-minhon-mlt.ucri.jgn-x.jp/api/list/term/"
        End Sub

        Private _language_source As Language = Language.none
        Public Property language_source() As Language
            Set(ByVal Value As Language)
                _language_source = Value
            End Set
            Get
                Return _language_source
            End Get
        End Property

        Private _language_target As Language = Language.none
        Public Property language_target() As Language
            Set(ByVal Value As Language)
                _language_target = Value
            End Set
            Get
                Return _language_target
            End Get
        End Property
        Public ReadOnly Property lang_s() As String
            Get
                Return get_lang_cd(_language_source)
            End Get
        End Property
        Public ReadOnly Property lang_t() As String
            Get
                Return get_lang_cd(_language_target)
            End Get
        End Property

        ''' <summary>
        ''' サーバーからの返答をbeanに変換
        ''' </summary>
        ''' <param name="resp_bean"></param>
        Friend Shared Function convert_from_server_response(resp_bean As ServerAccessor.APIResponseBean) As List(Of TermDicInfo)
            ' Reads id, name and the two language codes from each /result/list/item. The codes are
            ' turned into Language values through get_language_from_cd. An empty reply gives an
            ' empty list.
            Dim list_info As New List(Of TermDicInfo)

            'XMLノードから結果を取得
            Dim nodeList As Xml.XmlNodeList = resp_bean.result.SelectNodes("/result/list/item")
            For Each item As Xml.XmlElement In nodeList
                Dim info As New TermDicInfo()
                list_info.Add(info)

                info.id = item.SelectSingleNode("id").InnerText
                info.name = item.SelectSingleNode("name").InnerText
                info.source_language = get_language_from_cd(item.SelectSingleNode("source_language").InnerText)
                info.target_language = get_language_from_cd(item.SelectSingleNode("target_language").InnerText)
            Next

            Return list_info
        End Function
    End Class

    Public Class TermDicInfo
        Private _id As String
        ''' <summary>
        ''' Both languages stay none until the parser sets them from the reply.
        ''' </summary>
        Private _source_language As Language = Language.none
        Private _target_language As Language = Language.none
        Private _name As String

        Public Sub New()
        End Sub

        Public Property id() As String
            Set(ByVal Value As String)
                _id = Value
            End Set
            Get
                Return _id
            End Get
        End Property

        Public Property source_language() As Language
            Set(ByVal Value As Language)
                _source_language = Value
            End Set
            Get
                Return _source_language
            End Get
        End Property

        Public Property target_language() As Language
            Set(ByVal Value As Language)
                _target_language = Value
            End Set
            Get
                Return _target_language
            End Get
        End Property

        Public Property name() As String
            Set(ByVal Value As String)
                _name = Value
            End Set
            Get
                Return _name
            End Get
        End Property
    End Class

    Public Class TaiyakuDicInfo
        Private _id As String
        Private _name As String
        Private _source_language As Language = Language.none
        Private _target_language As Language = Language.none

        Public Sub New()
        End Sub

        Public Property id() As String
            Set(ByVal Value As String)
                _id = Value
            End Set
            Get
                Return _id
            End Get
        End Property

        Public Property name() As String
            Set(ByVal Value As String)
                _name = Value
            End Set
            Get
                Return _name
            End Get
        End Property

        Public Property source_language() As Language
            Set(ByVal Value As Language)
                _source_language = Value
            End Set
            Get
                Return _source_language
            End Get
        End Property

        Public Property target_language() As Language
            Set(ByVal Value As Language)
                _target_language = Value
            End Set
            Get
                Return _target_language
            End Get
        End Property
    End Class


    '=======================================================================================================================================
    Public Class SearchTaiyakuDicInfo
        Inherits ServerInfoBean

        Public Sub New()
            ' Default bilingual-dictionary listing endpoint; its reply is parsed the same way as
            ' the term-dictionary list.
            _url = "https://mt-auto-minhon-mlt.ucri.jgn-x.jp/api/list/bilingual/"
        End Sub

        Private _language_source As Language = Language.none
        Public Property language_source() As Language
            Set(ByVal Value As Language)
                _language_source = Value
            End Set
            Get
                Return _language_source
            End Get
        End Property

        Private _language_target As Language = Language.none
        Public Property language_target() As Language
            Set(ByVal Value As Language)
                _language_target = Value
            End Set
            Get
                Return _language_target
            End Get
        End Property

        Public ReadOnly Property lang_s() As String
            Get
                Return get_lang_cd(_language_source)
            End Get
        End Property
        Public ReadOnly Property lang_t() As String
            Get
                Return get_lang_cd(_language_target)
            End Get
        End Property

        ''' <summary>
        ''' サーバーからの返答をbeanに変換
        ''' </summary>
        ''' <param name="resp_bean"></param>
        Friend Shared Function convert_from_server_response(resp_bean As ServerAccessor.APIResponseBean) As List(Of TaiyakuDicInfo)
            ' Same item layout as the term-dictionary list, but the items become TaiyakuDicInfo
            ' objects. A missing child node throws NullReferenceException.
            Dim result_info As New List(Of TaiyakuDicInfo)

            'XMLノードから結果を取得
            Dim nodeList As Xml.XmlNodeList = resp_bean.result.SelectNodes("/result/list/item")
            For Each item As Xml.XmlElement In nodeList
                Dim info As New TaiyakuDicInfo()
                result_info.Add(info)

                'idノード
                info.id = item.SelectSingleNode("id").InnerText

                'nameノード
                info.name = item.SelectSingleNode("name").InnerText

                'source_languageノード
                info.source_language = get_language_from_cd(item.SelectSingleNode("source_language").InnerText)

                'target_languageノード
                info.target_language = get_language_from_cd(item.SelectSingleNode("target_language").InnerText)
            Next

            Return result_info
        End Function
    End Class

    ''' <summary>
    ''' 対訳検索結果の行一件分
    ''' </summary>
    Public Class TaiyakuInfo
        Private _pid As String          'ID
        Private _dic_name As String     '辞書名
        Private _source As String       '原文
        Private _target As String       '訳文

        Public Sub New()
        End Sub

        Public Property pid() As String
            Set(ByVal Value As String)
                _pid = Value
            End Set
            Get
                Return _pid
            End Get
        End Property

        Public Property dic_name() As String
            Set(ByVal Value As String)
                _dic_name = Value
            End Set
            Get
                Return _dic_name
            End Get
        End Property

        Public Property source() As String
            Set(ByVal Value As String)
                _source = Value
            End Set
            Get
                Return _source
            End Get
        End Property

        Public Property target() As String
            Set(ByVal Value As String)
                _target = Value
            End Set
            Get
                Return _target
            End Get
        End Property
    End Class

    ''' <summary>
    ''' 対訳検索.
    ''' </summary>
    Public Class SearchTaiyakuInfo
        Inherits ServerInfoBean

        Public Sub New()
            ' Default bilingual-search endpoint.
            _url = "https://mt-auto-minhon-mlt.ucri.jgn-x.jp/api/search/bilingual/"
        End Sub

        Private _text As String
        Public Property text() As String
            Set(ByVal Value As String)
                _text = Value
            End Set
            Get
                Return _text
            End Get
        End Property

        ''' <summary>
        ''' Defaults to 部分一致. The property is write-only and is read back only as its text form
        ''' through match_type.
        ''' </summary>
        Private _match_type_value As MatchType = MatchType.部分一致
        Public WriteOnly Property match_type_value() As MatchType
            Set(value As MatchType)
                _match_type_value = value
            End Set
        End Property
        Public ReadOnly Property match_type() As String
            Get
                ' Looks the value up in the module table: MatchType.前方一致 gives "forward", and the
                ' default gives "partial".
                Return _table_match_type(_match_type_value)
            End Get
        End Property

        Private _pid As String
        Public Property pid() As String
            Set(ByVal Value As String)
                _pid = Value
            End Set
            Get
                Return _pid
            End Get
        End Property

        ''' <summary>
        ''' サーバーからの返答をbeanに変換
        ''' </summary>
        ''' <param name="resp_bean">解析するXML</param>
        ''' <returns>サーバー返答のbean</returns>
        Friend Shared Function convert_from_server_response(resp_bean As ServerAccessor.APIResponseBean) As List(Of TaiyakuInfo)
            ' Produces one TaiyakuInfo per /result/bilingual/item with pid, source and target.
            ' dic_name is not filled by this parser.
            Dim result_info As New List(Of TaiyakuInfo)

            Dim node_list As Xml.XmlNodeList = resp_bean.result.SelectNodes("/result/bilingual/item")
            For Each item As Xml.XmlElement In node_list
                Dim info As New TaiyakuInfo()
                result_info.Add(info)
                'pidタグ
                info.pid = item.SelectSingleNode("pid").InnerText

                'sourceタグ
                info.source = item.SelectSingleNode("source").InnerText

                'targetタグ
                info.target = item.SelectSingleNode("target").InnerText
            Next

            Return result_info
        End Function
    End Class

    ''' <summary>
    ''' 対訳登録
    ''' </summary>
    Public Class RegistTaiyaku
        Inherits ServerInfoBean

        Public Sub New()
            ' Default bilingual-registration endpoint; the bean carries pid, text_s and text_t
            ' alongside it.
            _url = "https://mt-auto-minhon-mlt.ucri.jgn-x.jp/api/register/bilingual/"
        End Sub

        Private _pid As String
        Public Property pid() As String
            Set(ByVal Value As String)
                _pid = Value
            End Set
            Get
                Return _pid
            End Get
        End Property

        Private _text_s As String
        Public Property text_s() As String
            Set(ByVal Value As String)
                _text_s = Value
            End Set
            Get
                Return _text_s
            End Get
        End Property

        Private _text_t As String
        Public Property text_t() As String
            Set(ByVal Value As String)
                _text_t = Value
            End Set
            Get
                Return _text_t
            End Get
        End Property
    End Class
    ''' <summary>
    ''' コンボボックスの文字表示用
    ''' </summary>
    Public Class ComboItem
        Public Sub New()
        End Sub

        Public Sub New(id As Object, text As String)
            _id = id
            _text = text
        End Sub

        Public Overrides Function ToString() As String
            ' A ComboBox shows each item's ToString, so the list displays text while id carries
            ' the value. Both start as "" rather than Nothing.
            Return _text
        End Function

        Private _id As Object = ""
        Public Property id() As Object
            Set(ByVal Value As Object)
                _id = Value
            End Set
            Get
                Return _id
            End Get
        End Property

        Private _text As String = ""
        Public Property text() As String
            Set(ByVal Value As String)
                _text = Value
            End Set
            Get
                Return _text
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Each member needs an entry in _table_match_type; otherwise reading
    ''' SearchTaiyakuInfo.match_type for it throws KeyNotFoundException.
    ''' </summary>
    Public Enum MatchType
        完全一致
        前方一致
        後方一致
        部分一致
    End Enum

    '================================================================================
    '文字範囲
    '================================================================================
    Public Class Range
        Public Sub New()
        End Sub

        Public Sub New(params As String)
            ' Parses the "index,length" text that toString writes: "3,4" gives index 3 and length
            ' 4. Missing or non-numeric parts throw.
            Dim param As String() = Split(params, ",")
            _index = CInt(param(0))
            _length = CInt(param(1))
        End Sub

        Public Sub New(index As Integer, length As Integer)
            Me.New()
            _index = index
            _length = length
        End Sub

        Private _index As Integer
        Public Property index() As Integer
            Set(ByVal Value As Integer)
                _index = Value
            End Set
            Get
                Return _index
            End Get
        End Property

        Private _length As Integer
        Public Property length() As Integer
            Set(ByVal Value As Integer)
                _length = Value
            End Set
            Get
                Return _length
            End Get
        End Property

        Public ReadOnly Property index_end() As Integer
            Get
                ' Exclusive end: index 3 with length 4 gives 7.
                Return index + length
            End Get
        End Property

        Public Function toString() As String
            Return _index.ToString() & "," & length.ToString()
        End Function

        Public Function equals(rng As Range) As Boolean
            ' Compares the fields only; Nothing gives False rather than an exception.
            If IsNothing(rng) Then Return False
            With rng
                Return .index = _index AndAlso .length = _length
            End With
        End Function

        Public Function contains(index As Integer) As Boolean
            ' Inclusive bounds: index 3 with length 4 covers 3 to 6, so contains(6) is True and
            ' contains(7) is False. A range of length 0 contains no index.
            If Me.index > index Then Return False
            If index > Me.index + length - 1 Then Return False
            Return True
        End Function

        Public Function contains(rng As Range) As Boolean
            ' True when rng lies wholly inside this range: (3,4) contains (4,2) because 6 ≤ 7, but
            ' not (5,3) because 8 > 7. A zero-length rng at index 7 also counts as contained.
            If Not rng.index >= index Then Return False
            If rng.index + rng.length > index + length Then Return False
            Return True
        End Function

        Friend Class RangeComparer
            Implements IComparer(Of Range)

            ''' <summary>
            ''' The flags pick the direction of the primary key (index) and the secondary key
            ''' (length); both default to ascending.
            ''' </summary>
            Private _sort_index_asc As Boolean = True
            Private _sort_length_asc As Boolean = True
            Public Sub New(Optional sort_index_asc As Boolean = True, Optional sort_length_asc As Boolean = True)
                _sort_index_asc = sort_index_asc
                _sort_length_asc = sort_length_asc
            End Sub

            Public Function Compare(x As Range, y As Range) As Integer Implements IComparer(Of Range).Compare
                ' Orders by index and breaks ties by length, each flag flipping the sign. With the
                ' defaults, (2,3) sorts before (2,5), which sorts before (4,1); with
                ' sort_length_asc False, (2,5) comes before (2,3). The raw difference is returned,
                ' and only its sign matters to the sort.
                If y.index = x.index Then
                    Return If(_sort_length_asc, 1, -1) * (x.length - y.length)
                End If
                Return If(_sort_index_asc, 1, -1) * (x.index - y.index)
            End Function
        End Class
    End Class

    '================================================================================
    Public Class SearchSiteInfo

        Public Sub New(info_site As String)
            ' Parses one record of the form use flag, name, language number, URL, comment. Blank
            ' text leaves the defaults: use True and the other fields unset.
            If Not String.IsNullOrWhiteSpace(info_site) Then
                Dim array As List(Of String) = info_site.Split(",").ToList
                ' A four-field record has no use flag, so "1" is inserted at the front and the
                ' site counts as in use.
                If array.Count = 4 Then array.Insert(0, 1)
                ' The text is compared with 1 numerically under loose typing: "1" gives True and
                ' "0" gives False, while non-numeric text throws InvalidCastException.
                _use = array(0) = 1
                _name = array(1)
                _language = CInt(array(2))
                _url = array(3)
                _comment = array(4)
            End If
        End Sub

        Public Sub New(use As Boolean, name As String, language As Language, url As String, Optional comment As String = Nothing)
            _use = use
            _name = name
            _language = language
            _url = url
            _comment = comment
        End Sub

        Public Sub New(name As String, language As Language, url As String, Optional comment As String = Nothing)
            ' Sites built without an explicit flag start in use.
            Me.New(True, name, language, url, comment)
        End Sub

        Private _name As String
        Public Property name() As String
            Set(ByVal Value As String)
                _name = Value
            End Set
            Get
                Return _name
            End Get
        End Property

        Private _language As Language
        Public Property language() As Language
            Set(ByVal Value As Language)
                _language = Value
            End Set
            Get
                Return _language
            End Get
        End Property

        Private _url As String
        Public Property url() As String
            Set(ByVal Value As String)
                _url = Value
            End Set
            Get
                Return _url
            End Get
        End Property

        Private _comment As String
        Public Property comment() As String
            Set(ByVal Value As String)
                _comment = Value
            End Set
            Get
                Return _comment
            End Get
        End Property

        ''' <summary>
        ''' Defaults to True; the string constructor keeps that value when its input is blank.
        ''' </summary>
        Private _use As Boolean = True
        Public Property use() As Boolean
            Set(ByVal Value As Boolean)
                _use = Value
            End Set
            Get
                Return _use
            End Get
        End Property

        ''' <summary>
        ''' 全件を文字列にする
        ''' </summary>
        Public Shared Function serialize(search_site_infos As List(Of SearchSiteInfo)) As String
            ' Writes one record per site and joins records with ";". A round trip needs every
            ' field to be free of commas and semicolons, since nothing is escaped. A Nothing
            ' comment is written as an empty field.
            Dim new_list As New List(Of String)
            For Each info_site In search_site_infos
                ' In this String array literal, the 1 or 0 and the Language value become numeric
                ' text, which the string constructor reads back through its numeric comparison and
                ' CInt.
                new_list.Add(Join(New String() {If(info_site.use, 1, 0), info_site.name, info_site.language, info_site.url, info_site.comment}, ","))
            Next

            Return Join(new_list.ToArray, ";")
        End Function

        Public Shared Function deserialize(str_site_infos As String) As List(Of SearchSiteInfo)
            Dim list_info As New List(Of SearchSiteInfo)
            ' Every ";"-separated piece becomes a site through the string constructor. An empty
            ' string therefore yields one default site that is in use, not an empty list.
            Dim array As String() = str_site_infos.Split(";")
            For Each str_site_info In array
                list_info.Add(New SearchSiteInfo(str_site_info))
            Next

            Return list_info
        End Function
    End Class

    ''' <summary>
    ''' 画像をbyte配列で返すfactory
    ''' </summary>
    Public Class ByteArrayFactory
        Inherits Factory

        Public Overrides Function create() As Object
            Dim buf As Byte()
            ' Opens the image under PATH_EXE on every call and reads its start into a new
            ' fixed-size buffer. Using closes the stream before the buffer is returned. A missing
            ' file throws, and the exception reaches the caller.
            Using fs As New IO.FileStream(PATH_EXE & "Resources\TexTra_cyan.png", IO.FileMode.Open, IO.FileAccess.Read)
                Dim size As Integer = 200
                buf = New Byte(size) {}
                fs.Read(buf, 0, size - 1)
            End Using
            Return buf
        End Function
    End Class
End Module
