' Provides XML helpers for the rest of the program: loading files and text into XmlDocument
' objects with optional message boxes, pretty-printing elements, and checking whether text parses.
' The reflection pair get_property_elements and set_property_elements map an object's public
' properties to same-named child elements as plain text and back. serialize_bean wraps the first
' direction in a new element. save_my_setup and load_my_setup use the same element-per-name idea
' to export and re-import the four settings listed in _list_items_settings.
Imports System.IO
Imports System.Xml
Imports System.Data
Imports System.Reflection


Module ModuleXML


    Private Const TAG_HISTORIES As String = "histories"
    Private Const TAG_SVG As String = "svg"

    ''' <summary>
    ''' Settings are matched by property name, so each entry must equal a My.MySettings property
    ''' name exactly; a setting not listed here is neither exported nor imported.
    ''' </summary>
    Private _list_items_settings As List(Of String) = {"API_自動翻訳",
                                                         "dic_word_dont_use",
                                                         "dic_taiyaku_dont_use",
                                                         "WEB検索設定"}.ToList()
    ''' <summary>
    ''' Every failure is caught here, so the caller gets Nothing rather than an exception;
    ''' ignore_error only suppresses the message box. Out-of-memory gets its own message.
    ''' </summary>
    Public Function load(xml_path As String, Optional ignore_error As Boolean = False) As XmlDocument
        Try
            'ガベージコレクション強制実行
            GC.Collect()
            Dim xml_doc As New XmlDocument
            xml_doc.Load(xml_path)
            Return xml_doc
        Catch ex As System.OutOfMemoryException
            If Not ignore_error Then
                MsgBox(My.Resources.mes_1101 & vbCrLf & vbCrLf & xml_path, MsgBoxStyle.Critical)
            End If
        Catch ex As Exception
            If Not ignore_error Then
                MsgBox(My.Resources.mes_1102 & vbCrLf & vbCrLf & xml_path, MsgBoxStyle.Critical)
            End If
        End Try
        Return Nothing
    End Function

    Public Function try_loading(xml_path As String) As XmlDocument
        Try
            Return load(xml_path)
        Catch

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The element and all its descendants are written with four-space indentation; the writer is
    ''' flushed and closed before the StringWriter is read, so no buffered output is lost.
    ''' </summary>
    Public Function format_xml(xml_elm As XmlElement) As String
        Dim sw As New StringWriter
        Dim xw As New XmlTextWriter(sw)
        xw.Formatting = Formatting.Indented
        xw.Indentation = 4
        With xw
            xml_elm.WriteTo(xw)
            .Flush()
            .Close()
        End With
        Return sw.ToString
    End Function


    ''' <summary>
    ''' A property is written only when its type, or an enum's underlying type, has a ToString
    ''' method whose declaring type has the same name. Types that only inherit ToString, such as
    ''' classes without an override, are skipped and get no element.
    ''' </summary>
    Public Sub get_property_elements(root As XmlElement, bean As Object)
        Dim xdoc As XmlDocument = root.OwnerDocument

        Dim prop As PropertyInfo
        For Each prop In bean.GetType.GetProperties
            Dim new_element As XmlElement = xdoc.CreateElement(prop.Name)
            Dim found_ToString As Boolean = False

            Dim prop_type As Type = prop.PropertyType

            Dim val_bean As Object = prop.GetValue(bean, Nothing)
            If prop_type.BaseType Is GetType(System.Enum) Then
                ' Enums are stored as numeric text, so a member whose value is 2 is written as
                ' "2", and the ToString check then runs against the underlying integer type.
                val_bean = System.Enum.Format(prop_type, val_bean, "d")
                prop_type = System.Enum.GetUnderlyingType(prop_type)
            End If

            Dim mi As MethodInfo
            For Each mi In prop_type.GetMethods
                If mi.Name = "ToString" AndAlso prop_type.Name = mi.DeclaringType.Name Then found_ToString = True : Exit For
            Next
            If found_ToString Then
                root.AppendChild(new_element)
                ' A property holding Nothing produces an empty element rather than being left out.
                new_element.InnerText = If(val_bean IsNot Nothing, val_bean.ToString, "")
            End If
        Next

    End Sub
    ''' <summary>
    ''' Without a name, the root element takes the bean's type name.
    ''' </summary>
    Public Function serialize_bean(bean As Object, xdoc As XmlDocument, Optional name As String = Nothing) As XmlElement
        Dim root_elm As XmlElement = xdoc.CreateElement(If(name Is Nothing, bean.GetType.Name, name))
        get_property_elements(root_elm, bean)
        Return root_elm
    End Function

    ''' <summary>
    ''' Only writable properties that pass the same ToString test used when writing are filled.
    ''' GetElementsByTagName searches all descendants, so the first element with a matching name
    ''' anywhere under elm is used.
    ''' </summary>
    Public Sub set_property_elements(elm As XmlElement, bean As Object)
        Dim prop_info As PropertyInfo
        For Each prop_info In bean.GetType.GetProperties()
            If Not prop_info.CanWrite Then Continue For
            Dim xmlnode_list As XmlNodeList = elm.GetElementsByTagName(prop_info.Name)
            ' A missing element yields "", which a String property takes as-is but numeric or
            ' Boolean conversion rejects.
            Dim val As String = If(xmlnode_list.Count > 0, xmlnode_list(0).InnerText, "")

            Dim found_ToString As Boolean = False
            Dim prop_type As Type = prop_info.PropertyType
            ' Enum properties were written as their numeric value, so they are read back as their
            ' underlying type.
            If prop_type.BaseType Is GetType(System.Enum) Then prop_type = [Enum].GetUnderlyingType(prop_type)
            Dim mi As MethodInfo
            For Each mi In prop_type.GetMethods
                If mi.Name = "ToString" AndAlso prop_type.Name = mi.DeclaringType.Name Then found_ToString = True : Exit For
            Next
            ' A conversion or set failure is swallowed, so that property keeps its current value
            ' and the loop continues with the next one.
            Try
                If found_ToString Then
                    prop_info.SetValue(bean, Convert.ChangeType(val, prop_type), Nothing)
                End If
            Catch
            End Try
        Next
    End Sub


    Public Function create_XML_doc_from_xml_text(xml_text As String, Optional show_message As Boolean = True) As XmlDocument
        Dim d As New XmlDocument
        Try
            ' Form feeds are not allowed in XML 1.0, so they become carriage returns before
            ' parsing; is_right_xml does the same, so both judge identical text.
            xml_text = Replace(xml_text, vbFormFeed, vbCr)
            d.LoadXml(xml_text)
        Catch ex As Exception
            If show_message Then MsgBox(My.Resources.mes_1103 & vbCrLf & vbCrLf & ex.Message)
            Return Nothing
        End Try
        Return d
    End Function

    ''' <summary>
    ''' 文字列がXMLとして正しいかをチェックする
    ''' </summary>
    ''' <param name="txt">チェック対象の文字列</param>
    ''' <returns>正しい場合：True、エラーの場合：False</returns>
    ''' <remarks></remarks>
    Public Function is_right_xml(ByVal txt As String) As Boolean
        ' Null, empty or whitespace-only text is rejected without attempting a parse.
        If String.IsNullOrWhiteSpace(txt) Then Return False
        Try
            txt = Replace(txt, vbFormFeed, vbCr)
            Dim d As New XmlDocument
            d.LoadXml(txt)
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Writes a root element named by the application code plus "Settings", with one child per
    ''' listed setting holding its text in a value attribute. Only properties declared on MySettings
    ''' itself are considered. Any failure shows the message with its stack trace and returns False.
    ''' </summary>
    Public Function save_my_setup(path_save As String) As Boolean
        Try
            Dim xml_doc As New XmlDocument()
            Dim root_elm As XmlElement = xml_doc.CreateElement(ModuleConstants.APPLICATION_NAME_CD & "Settings")
            xml_doc.AppendChild(root_elm)

            For Each prop_info As PropertyInfo In GetType(My.MySettings).GetProperties()
                If prop_info.DeclaringType Is GetType(My.MySettings) AndAlso _list_items_settings.Contains(prop_info.Name) Then
                    Dim val As Object = prop_info.GetValue(My.Settings, Nothing)
                    Dim new_elm As XmlElement = xml_doc.CreateElement(prop_info.Name)
                    root_elm.AppendChild(new_elm)
                    new_elm.SetAttribute("value", CStr(val))
                End If
            Next

            xml_doc.Save(path_save)
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Reads a file in the form save_my_setup writes. load already shows its own message on
    ''' failure, so Nothing here just returns False. Names that are not listed or have no matching
    ''' property are ignored.
    ''' </summary>
    Public Function load_my_setup(path_xml As String) As Boolean
        Try
            Dim xml_doc As XmlDocument = load(path_xml)
            If IsNothing(xml_doc) Then Return False
            Dim root_elm As XmlElement = CType(xml_doc.GetElementsByTagName(ModuleConstants.APPLICATION_NAME_CD & "Settings")(0), XmlElement)
            Dim t As Type = GetType(My.MySettings)
            For Each elm As XmlElement In root_elm.ChildNodes
                Dim prop As PropertyInfo = t.GetProperty(elm.Name)
                If Not IsNothing(prop) AndAlso _list_items_settings.Contains(elm.Name) Then
                    ' Only the exported settings are applied. The value is a string, so a
                    ' non-string property throws here. The settings set before it stay in memory
                    ' unsaved, and the call returns False.
                    prop.SetValue(My.Settings, elm.GetAttribute("value"), Nothing)
                End If
            Next
            ' The applied values are written to the user settings store only after every element
            ' has been processed.
            My.Settings.Save()
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical)
            Return False
        End Try
        Return True
    End Function

End Module
