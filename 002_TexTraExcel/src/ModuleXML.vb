' Reads, validates and pretty-prints XML, and maps objects and a fixed subset of My.Settings to
' and from XML elements. load, createXMLDocFromXmlText and create_XML_doc_from_xml_text parse from
' a file or a string, show a message box on failure and return Nothing. serialize_bean and
' get_property_elements write one child element per public property, and set_property_elements
' reads that same layout back, with enums stored as integers. save_my_setup and load_my_setup
' share _list_items_settings and the root element name, so a file is only read back fully when
' both agree.
Imports System.Xml
Imports System.IO
Imports System.Reflection

Module ModuleXML
    Private Const TAG_HISTORIES As String = "histories"
    Private Const TAG_SVG As String = "svg"

    ''' <summary>
    ''' My.Settingsの項目のリストを取得する際のメンバー。
    ''' これにないメンバーを保存・復元するとバグとなる可能性があるので要注意
    ''' </summary>
    Private _list_items_settings As List(Of String) = "API_自動翻訳,dic_word_dont_use,dic_taiyaku_dont_use,server_auto_trans_use,property_others".Split(","c).ToList()

    Public Function load(ByVal xml_path As String, Optional ignore_error As Boolean = False) As XmlDocument
        Try
            System.GC.Collect() '不要なメモリを解放する、まぁ重いのでたまにでいいかも
            ' With the resolver set to Nothing, external resources such as DTDs are not fetched
            ' while parsing. Each failure path returns Nothing, and a message box is shown unless
            ' ignore_error is True.
            Dim xml_doc = New XmlDocument With {.XmlResolver = Nothing}
            xml_doc.Load(xml_path)
            Return xml_doc
        Catch ex As OutOfMemoryException
            If Not ignore_error Then MsgBox(My.Resources.mes_1101 & vbCrLf & vbCrLf & xml_path, MsgBoxStyle.Critical)
        Catch ex As Exception
            If Not ignore_error Then MsgBox(My.Resources.mes_1102 & vbCrLf & vbCrLf & xml_path, MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function

    Public Function try_loading(ByVal xml_path As String) As XmlDocument
        Try
            Return load(xml_path)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function format_xml(xml_elm As XmlElement) As String
        Dim sw As New StringWriter()
        ' The element and all of its descendants are written with four-space indentation. No XML
        ' declaration is written, because only an element is written, not a whole document.
        Dim xw As New XmlTextWriter(sw) With {.Formatting = Formatting.Indented, .Indentation = 4}
        xml_elm.WriteTo(xw)
        ' The writer is flushed before reading the StringWriter, so that buffered text is included
        ' in the result.
        xw.Flush()
        xw.Close()

        Return sw.ToString()
    End Function

    ''' <summary>
    ''' Appends one element to root for each public property of bean, named after the property and
    ''' holding its value as text. The new elements are created through root's owner document, so
    ''' root must belong to a document.
    ''' </summary>
    Sub get_property_elements(root As XmlElement, bean As Object)
        Dim xdoc As XmlDocument = root.OwnerDocument
        For Each pi As PropertyInfo In bean.GetType().GetProperties()
            ' キーの追加
            Dim elm As XmlElement = xdoc.CreateElement(pi.Name)
            Dim is_implemented_tostring As Boolean = False
            Dim type As Type = pi.PropertyType
            Dim value As Object = pi.GetValue(bean, Nothing)

            ' enumだったときに整数に変換
            If type.BaseType Is GetType(System.Enum) Then
                ' Format with "d" gives the numeric value as text, so an enum member whose
                ' underlying value is 2 is written as "2".
                value = [Enum].Format(type, value, "d")
                type = [Enum].GetUnderlyingType(type)
            End If

            ' 型自身がToStringを実装している場合のみ出力する
            For Each m As MethodInfo In type.GetMethods()
                ' This matches only when the type itself declares ToString. Types that inherit it
                ' from Object, such as plain classes or collections, are skipped entirely, and no
                ' element is appended for them.
                If m.Name = "ToString" AndAlso type.Name = m.DeclaringType.Name Then
                    is_implemented_tostring = True : Exit For
                End If
            Next
            If is_implemented_tostring Then
                root.AppendChild(elm)
                ' A Nothing value is written as an empty element.
                Dim val_str As String = If(value IsNot Nothing, value.ToString, "")
                elm.InnerText = val_str
            End If
        Next
    End Sub

    Public Function serialize_bean(ByVal bean As Object, xdoc As XmlDocument, Optional name As String = Nothing) As XmlElement
        ' Without a name, the element takes the runtime type's name.
        Dim root_elm As XmlElement = xdoc.CreateElement(If(name Is Nothing, bean.GetType().Name, name))
        get_property_elements(root_elm, bean)
        Return root_elm
    End Function

    ''' <summary>
    ''' Fills each writable property of bean from the first descendant element of elm that has the
    ''' same name. GetElementsByTagName searches the whole subtree, not only direct children.
    ''' </summary>
    Public Sub set_property_elements(elm As XmlElement, bean As Object)
        For Each pi As PropertyInfo In bean.GetType().GetProperties()
            If Not pi.CanWrite Then Continue For
            Dim nodes As XmlNodeList = elm.GetElementsByTagName(pi.Name)
            ' A missing element gives "", which leaves string properties empty. Numeric conversion
            ' of "" throws, and the catch below swallows it.
            Dim value As String = If(nodes.Count > 0, nodes(0).InnerText, "")

            Dim is_implemented_tostring As Boolean = False
            Dim type As Type = pi.PropertyType
            ' enumは整数で保存されているので、その型で変換する
            If type.BaseType Is GetType(System.Enum) Then type = [Enum].GetUnderlyingType(type)
            For Each m As MethodInfo In type.GetMethods()
                If m.Name = "ToString" AndAlso type.Name = m.DeclaringType.Name Then
                    is_implemented_tostring = True : Exit For
                End If
            Next
            Try
                ' Conversion or assignment errors are swallowed, so that property keeps its
                ' current value and the loop goes on.
                If is_implemented_tostring Then pi.SetValue(bean, Convert.ChangeType(value, type), Nothing)
            Catch e As Exception
            End Try
        Next
    End Sub

    Public Function createXMLDocFromXmlText(ByVal xml_text As String) As XmlDocument
        Dim xml_doc = New Xml.XmlDocument With {.XmlResolver = Nothing}
        Try
            xml_doc.LoadXml(xml_text)
        Catch ex As System.Exception
            MsgBox(My.Resources.mes_1103 & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.OkOnly)
            Return Nothing
        End Try
        Return xml_doc
    End Function

    '渡したテキストがXMLの書式だったらTrueを返す
    Public Function is_right_xml(ByVal txt As String) As Boolean
        ' Null, empty or whitespace-only text is rejected before any parse is attempted.
        If String.IsNullOrWhiteSpace(txt) Then Return False
        Try
            Dim xdoc As New XmlDocument With {.XmlResolver = Nothing}
            xdoc.LoadXml(txt)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' テキスト形式のxmlを解釈してXmlDocumentで返す
    ''' </summary>
    Public Function create_XML_doc_from_xml_text(ByVal xml_text As String, Optional show_message As Boolean = True) As XmlDocument
        Dim xml_doc = New Xml.XmlDocument With {.XmlResolver = Nothing}
        Try
            xml_doc.LoadXml(xml_text)
        Catch ex As System.Exception
            ' With show_message set to False, a parse failure silently returns Nothing.
            If show_message Then MsgBox(My.Resources.mes_1103 & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.OkOnly)
            Return Nothing
        End Try
        Return xml_doc
    End Function

    'マイセットアップを全てxmlに保存 失敗したらfalse
    Public Function save_my_setup(ByVal path_save As String) As Boolean
        Try
            Dim xdoc As New XmlDocument
            ' The root name is APPLICATION_NAME_CD followed by "Settings", and load_my_setup looks
            ' up this same name.
            Dim root_elm As XmlElement = xdoc.CreateElement(ModuleConstants.APPLICATION_NAME_CD & "Settings") : xdoc.AppendChild(root_elm)
            For Each s_property As System.Reflection.PropertyInfo In GetType(My.MySettings).GetProperties()
                ' Only properties declared on MySettings itself and listed in _list_items_settings
                ' are written, each as an element with a value attribute.
                If s_property.DeclaringType Is GetType(My.MySettings) AndAlso _list_items_settings.Contains(s_property.Name) Then
                    Dim prop_val As Object = s_property.GetValue(My.Settings, Nothing)
                    Dim elm As XmlElement = xdoc.CreateElement(s_property.Name) : root_elm.AppendChild(elm)
                    ' The value is converted to a string implicitly when it is stored as the
                    ' attribute.
                    elm.SetAttribute("value", prop_val)
                End If
            Next
            xdoc.Save(path_save)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical)
            Return False
        End Try
        Return True
    End Function

    '戻り値は読み込みが成功した否か
    Function load_my_setup(ByVal path_xml As String) As Boolean
        Try
            ' load already shows its own message and returns Nothing on a read or parse failure.
            Dim xdoc As XmlDocument = load(path_xml)
            If IsNothing(xdoc) Then
                Return False
            End If
            ' Only child elements named in _list_items_settings, the ones save_my_setup writes,
            ' are set; any other element is ignored.
            Dim root_elm As XmlElement = xdoc.GetElementsByTagName(ModuleConstants.APPLICATION_NAME_CD & "Settings")(0)
            Dim type_my_settings As Type = GetType(My.MySettings)
            For Each elm As XmlElement In root_elm.ChildNodes
                Dim prop As PropertyInfo = type_my_settings.GetProperty(elm.Name)
                If Not IsNothing(prop) AndAlso _list_items_settings.Contains(elm.Name) Then
                    ' The attribute string is assigned as it is, so a listed setting whose type is
                    ' not String fails here and aborts the rest of the load.
                    prop.SetValue(My.Settings, elm.GetAttribute("value"), Nothing)
                End If
            Next
            ' The settings are only persisted after every element has been applied without error.
            My.Settings.Save()
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical)
            Return False
        End Try
        Return True
    End Function
End Module
