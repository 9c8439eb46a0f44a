' Stand-in for Word's object model (Microsoft.Office.Interop.Word), held in memory: documents of
' text ("\r" ends a paragraph, "\f" a page, Chr(2) marks a footnote, Chr(1) an inline shape) with
' comments, footnotes and tables of contents, and ranges that follow the edits as Word's do.
' Documents load and save as the plain text format of the host stand-in (Document.load / save,
' README). Only the members the add-in calls.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Word

    Public Enum WdUnits
        wdCharacter = 1
        wdWord = 2
        wdParagraph = 4
    End Enum

    Public Enum WdInformation
        wdActiveEndPageNumber = 3
    End Enum

    Public Enum WdFindWrap
        wdFindStop = 0
        wdFindContinue = 1
        wdFindAsk = 2
    End Enum

    <ProgId("Word.Application")>
    Public Class Application
        Public ReadOnly Property Documents As New Documents(Me)
        Public ReadOnly Property Selection As New Selection
        Public ReadOnly Property LanguageSettings As New Global.Microsoft.Office.Core.LanguageSettings
        ''' <summary>
        ''' This stub always reports 14.0, whereas Word reports the version that is installed.
        ''' </summary>
        Public ReadOnly Property Version As String = "14.0"
        Public Property Visible As Boolean = True
        Public Property DisplayAlerts As Object

        Public ReadOnly Property ActiveDocument As Document
            Get
                Return Documents.Item(Documents.Count)
            End Get
        End Property

        ''' <summary>
        ''' Activate and Quit do nothing here, whereas Word brings its window to the front, and Quit
        ''' closes Word together with its open documents.
        ''' </summary>
        Public Sub Activate()
        End Sub

        Public Sub Quit()
        End Sub
    End Class

    Public Class Selection
        Private _range As Range

        ''' <summary>The selected part of the active document.</summary>
        Public Property Range As Range
            Get
                Return _range
            End Get
            Friend Set(ByVal value As Range)
                _range = value
            End Set
        End Property

        ''' <summary>
        ''' This property is read-only in this stub, whereas setting Word's Selection.Text replaces
        ''' the selected text.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return _range.Text
            End Get
        End Property
    End Class

    Public Class Documents
        Inherits Global.Microsoft.Office.StandIn.Items(Of Document)
        Private ReadOnly _app As Application

        Friend Sub New(ByVal app As Application)
            _app = app
        End Sub

        ''' <summary>A new empty document, which becomes the active one.</summary>
        Public Function Add() As Document
            Dim doc As New Document(_app) With {.Name = "Document" & (list.Count + 1)}
            list.Add(doc)
            doc.Range(0, 0).Select()
            Return doc
        End Function

        Public Function Open(ByVal FileName As String) As Document
            Dim doc = Add()
            doc.load(FileName)
            doc.Range(0, 0).Select()
            Return doc
        End Function
    End Class

    Public Class Document
        ''' <summary>Paragraphs a page holds when no "\f" ends it first.</summary>
        Public Const PARAGRAPHS_PER_PAGE As Integer = 30
        Public ReadOnly Property Application As Application
        Public Property Name As String
        Public Property FullName As String
        Public ReadOnly Property Comments As New Comments(Me)
        Public ReadOnly Property Footnotes As New Footnotes(Me)
        Public ReadOnly Property TablesOfContents As New List(Of TableOfContents)
        Friend ReadOnly content As New StringBuilder(vbCr)
        Private ReadOnly _ranges As New List(Of WeakReference(Of Range))

        Friend Sub New(ByVal app As Application)
            Application = app
        End Sub

        ''' <summary>Makes it the active document, the last of the list, selected at its start.</summary>
        Public Sub Activate()
            Application.Documents.list.Remove(Me)
            Application.Documents.list.Add(Me)
            Range(0, 0).Select()
        End Sub

        ''' <summary>The whole document, or the part from Start to End.</summary>
        Public Function Range(Optional ByVal Start As Object = Nothing, Optional ByVal [End] As Object = Nothing) As Range
            Return New Range(Me, If(Start Is Nothing, 0, CInt(Start)), If([End] Is Nothing, content.Length, CInt([End])))
        End Function

        Friend Sub track(ByVal rng As Range)
            _ranges.Add(New WeakReference(Of Range)(rng))
        End Sub

        ''' <summary>Replaces the text from s to e; every range moves as Word's do: a position at
        ''' or before s stays, one after the replaced text shifts, one inside it goes to its end.</summary>
        Friend Sub replace(ByVal s As Integer, ByVal e As Integer, ByVal text As String)
            content.Remove(s, e - s).Insert(s, text)
            Dim delta = text.Length - (e - s)
            Dim move = Function(p As Integer) If(p <= s, p, If(p >= e, p + delta, Math.Min(p, s + text.Length)))
            _ranges.RemoveAll(Function(w) Not w.TryGetTarget(Nothing))
            For Each w In _ranges
                Dim r As Range = Nothing
                If Not w.TryGetTarget(r) Then Continue For
                ' A range within the replaced text (a footnote's mark, say) goes with it.
                If r.Start > s AndAlso r.End <= e Then r.move_to(s + text.Length, s + text.Length) Else r.move_to(move(r.Start), move(r.End))
            Next
        End Sub

        Friend Function page_at(ByVal position As Integer) As Integer
            Dim page As Integer = 1, paragraphs As Integer = 0
            For i As Integer = 0 To Math.Min(position, content.Length) - 1
                If content(i) = vbFormFeed Then
                    page += 1 : paragraphs = 0
                ElseIf content(i) = vbCr Then
                    paragraphs += 1
                    If paragraphs = PARAGRAPHS_PER_PAGE Then page += 1 : paragraphs = 0
                End If
            Next
            Return page
        End Function

        ''' <summary>Reads the plain text form: a line a paragraph, a form feed a page break,
        ''' "{#}" an inline shape, "{^text}" a footnote; then lines "@comment&lt;TAB&gt;start&lt;TAB&gt;end
        ''' &lt;TAB&gt;author&lt;TAB&gt;text" and "@toc&lt;TAB&gt;start&lt;TAB&gt;end" at positions of the text.</summary>
        Public Sub load(ByVal path As String)
            Dim body As New List(Of String)
            Dim marks As New List(Of String())
            For Each line In File.ReadAllLines(path, Encoding.UTF8)
                If line.StartsWith("@comment" & vbTab) OrElse line.StartsWith("@toc" & vbTab) Then marks.Add(line.Split(vbTab)) Else body.Add(line)
            Next
            Dim notes As New List(Of String)
            Dim text = Regex.Replace(String.Join(vbCr, body), "\{#\}|\{\^([^}]*)\}",
                                     Function(m)
                                         If m.Value = "{#}" Then Return ChrW(1)
                                         notes.Add(m.Groups(1).Value)
                                         Return ChrW(2)
                                     End Function)
            content.Clear().Append(text.Replace(vbFormFeed & vbCr, vbFormFeed) & vbCr)
            Dim n As Integer = 0
            For i As Integer = 0 To content.Length - 1
                If content(i) = ChrW(2) Then Footnotes.list.Add(New Footnote(Range(i, i + 1), notes(n))) : n += 1
            Next
            For Each m In marks
                If m(0) = "@toc" Then
                    TablesOfContents.Add(New TableOfContents With {.Range = Range(CInt(m(1)), CInt(m(2)))})
                Else
                    Comments.Add(Range(CInt(m(1)), CInt(m(2))), m(4)).Author = m(3)
                End If
            Next
            FullName = IO.Path.GetFullPath(path)
            Name = IO.Path.GetFileName(path)
        End Sub

        Public Sub save(ByVal path As String)
            Dim sb As New StringBuilder
            Dim text = content.ToString
            For i As Integer = 0 To text.Length - 2
                Select Case text(i)
                    Case vbCr : sb.Append(vbLf)
                    Case vbFormFeed : sb.Append(vbFormFeed & vbLf)
                    Case ChrW(1) : sb.Append("{#}")
                    Case ChrW(2) : sb.Append("{^" & Footnotes.list.First(Function(f) f.mark.Start = i).Range.Text & "}")
                    Case Else : sb.Append(text(i))
                End Select
            Next
            sb.Append(vbLf)
            For Each toc In TablesOfContents
                sb.Append("@toc" & vbTab & toc.Range.Start & vbTab & toc.Range.End & vbLf)
            Next
            For Each c As Comment In Comments
                sb.Append(String.Join(vbTab, "@comment", c.Scope.Start, c.Scope.End, c.Author, c.Range.Text.Replace(vbCr, " ")) & vbLf)
            Next
            File.WriteAllText(path, sb.ToString, New UTF8Encoding(False))
        End Sub
    End Class

    Public Class TextRetrievalMode
        Public Property IncludeHiddenText As Boolean
    End Class

    Public Class Range
        Public ReadOnly Property Document As Document
        Public ReadOnly Property TextRetrievalMode As New TextRetrievalMode
        Private _start, _end As Integer

        Friend Sub New(ByVal doc As Document, ByVal s As Integer, ByVal e As Integer)
            Document = doc
            check(s) : check(e)
            _start = s : _end = Math.Max(s, e)
            doc.track(Me)
        End Sub

        Private Sub check(ByVal p As Integer)
            If p < 0 OrElse p > Document.content.Length Then Throw New COMException("The value is out of range.")
        End Sub

        Friend Sub move_to(ByVal s As Integer, ByVal e As Integer)
            _start = s : _end = e
        End Sub

        Public Property Start As Integer
            Get
                Return _start
            End Get
            Set(ByVal value As Integer)
                check(value)
                _start = value : _end = Math.Max(_end, value)
            End Set
        End Property

        Public Property [End] As Integer
            Get
                Return _end
            End Get
            Set(ByVal value As Integer)
                check(value)
                _end = value : _start = Math.Min(_start, value)
            End Set
        End Property

        ''' <summary>The text; a new text replaces it, CRLF and LF becoming paragraph ends.</summary>
        Public Property Text As String
            Get
                Return Document.content.ToString(_start, _end - _start)
            End Get
            Set(ByVal value As String)
                value = If(value, "").Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
                Dim s = _start
                ' The document's last paragraph mark always stays.
                Document.replace(_start, If(_end = Document.content.Length AndAlso _end > _start, _end - 1, _end), value)
                _start = s : _end = s + value.Length
            End Set
        End Property

        Public ReadOnly Property Information(ByVal Type As WdInformation) As Object
            Get
                ' The Type argument is ignored, so every query returns the page of End, counted by
                ' form feeds and PARAGRAPHS_PER_PAGE, whereas Word takes pages from its layout.
                ' For example, with no form feed, a range ending after the 31st paragraph mark is
                ' on page 2.
                Return Document.page_at(_end)
            End Get
        End Property

        Public ReadOnly Property InlineShapes As ICollection
            Get
                ' Word's InlineShapes holds shape objects, but this list holds one Chr(1)
                ' character for each inline shape, so only its count means anything.
                Return Text.Where(Function(c) c = ChrW(1)).ToList
            End Get
        End Property

        ''' <summary>The footnotes whose reference mark lies in the range.</summary>
        Public ReadOnly Property Footnotes As IEnumerable
            Get
                Return Document.Footnotes.list.Where(Function(f) f.mark.Start >= _start AndAlso f.mark.End <= _end).ToList
            End Get
        End Property

        Public Function MoveStart(Optional ByVal Unit As WdUnits = WdUnits.wdCharacter, Optional ByVal Count As Integer = 1) As Integer
            ' Unit is ignored here, so the start always moves by Count characters, clamped to the
            ' document, whereas Word moves by words or paragraphs for wdWord and wdParagraph.
            Dim s = Math.Max(0, Math.Min(Document.content.Length, _start + Count))
            Dim moved = s - _start
            _start = s : _end = Math.Max(_end, s)
            Return moved
        End Function

        Public Function MoveEnd(Optional ByVal Unit As WdUnits = WdUnits.wdCharacter, Optional ByVal Count As Integer = 1) As Integer
            ' As in MoveStart, Unit is ignored and the end always moves by characters, unlike in
            ' Word.
            Dim e = Math.Max(0, Math.Min(Document.content.Length, _end + Count))
            Dim moved = e - _end
            _end = e : _start = Math.Min(_start, e)
            Return moved
        End Function

        Public Sub [Select]()
            Dim s = _start, e = _end
            ' As in Word, an insertion point stays before the document's last paragraph mark.
            If s = e AndAlso s > 0 AndAlso s = Document.content.Length Then s -= 1 : e = s
            Document.Application.Selection.Range = New Range(Document, s, e)
        End Sub
    End Class

    Public Class Comments
        Implements IEnumerable
        Private ReadOnly _list As New List(Of Comment)
        Private ReadOnly _doc As Document

        Friend Sub New(ByVal doc As Document)
            _doc = doc
        End Sub

        Public Function Add(ByVal Range As Range, Optional ByVal Text As Object = Nothing) As Comment
            Dim c As New Comment With {.Scope = New Range(_doc, Range.Start, Range.End), .Range = text_range(CStr(Text))}
            _list.Add(c)
            Return c
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.ToList.GetEnumerator
        End Function

        ''' <summary>A text of its own, as a comment's or a footnote's.</summary>
        Friend Function text_range(ByVal text As String) As Range
            Dim d As New Document(_doc.Application)
            Dim r = d.Range(0, 0)
            r.Text = If(text, "")
            Return r
        End Function
    End Class

    Public Class Comment
        Public Property Author As String = ""
        Public Property Scope As Range
        Public Property Range As Range
    End Class

    Public Class Footnotes
        Implements IEnumerable
        Private ReadOnly _list As New List(Of Footnote)

        ''' <summary>The footnotes whose reference mark is still in the text.</summary>
        Friend ReadOnly Property list As List(Of Footnote)
            Get
                _list.RemoveAll(Function(f) f.mark.Start = f.mark.End)
                Return _list
            End Get
        End Property
        Private ReadOnly _doc As Document

        Friend Sub New(ByVal doc As Document)
            _doc = doc
        End Sub

        ''' <summary>Inserts a reference mark at the end of the range.</summary>
        Public Function Add(ByVal Range As Range, Optional ByVal Reference As Object = Nothing, Optional ByVal Text As Object = Nothing) As Footnote
            ' Reference is ignored in this stub, so the mark is always the automatic Chr(2),
            ' whereas Word uses Reference as a custom reference mark.
            Dim mark = New Range(_doc, Range.End, Range.End)
            mark.Text = ChrW(2)
            Dim fn As New Footnote(mark, CStr(Text))
            list.Add(fn)
            Return fn
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.ToList.GetEnumerator
        End Function
    End Class

    Public Class Footnote
        Friend ReadOnly mark As Range
        Public ReadOnly Property Range As Range

        Friend Sub New(ByVal mark As Range, ByVal text As String)
            Me.mark = mark
            Range = mark.Document.Comments.text_range(text)
        End Sub
    End Class

    Public Class TableOfContents
        Public Property Range As Range

        ''' <summary>
        ''' This does nothing here, whereas Word rebuilds the table's entries from the document.
        ''' </summary>
        Public Sub Update()
        End Sub
    End Class

    ''' <summary>Word's search options; the add-in only resets them.</summary>
    Public Class Find
        Public Property Text As String
        Public ReadOnly Property Replacement As New Replacement
        Public Property Wrap As WdFindWrap
        Public Property Forward As Boolean
        Public Property Format As Boolean
        Public Property MatchAllWordForms As Boolean
        Public Property MatchByte As Boolean
        Public Property MatchCase As Boolean
        Public Property MatchControl As Boolean
        Public Property MatchFuzzy As Boolean
        Public Property MatchSoundsLike As Boolean
        Public Property MatchWholeWord As Boolean
        Public Property MatchWildcards As Boolean

        Public Sub ClearFormatting()
        End Sub

        Public Sub ClearAllFuzzyOptions()
        End Sub
    End Class

    Public Class Replacement
        Public Property Text As String
    End Class

End Namespace
