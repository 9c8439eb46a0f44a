Imports Xunit

Public Class PdfTests

    ''' <summary>A PDF of pages of one-line paragraphs (Helvetica 12 pt), set apart by the leading.</summary>
    Private Shared Function make_pdf(ByVal pages As String()(), Optional ByVal leading As Integer = 40) As String
        ' Object numbers are list index plus 1: 1 is the catalog, 2 is the pages tree (filled in
        ' after the loop), and 3 is the font.
        Dim objects As New List(Of String) From {"<< /Type /Catalog /Pages 2 0 R >>", "", "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>"}
        Dim kids As New List(Of String)
        For Each page In pages
            ' Paragraph i is drawn at x 72, y 720 − i × leading; with the default 40 that gives
            ' 720, then 680.
            Dim content = String.Concat(page.Select(Function(p, i) "BT /F1 12 Tf 72 " & (720 - i * leading) & " Td (" & p & ") Tj ET" & vbLf))
            ' /Length counts characters, which equals bytes because the file is written as ASCII.
            objects.Add("<< /Length " & content.Length & " >>" & vbLf & "stream" & vbLf & content & "endstream")
            ' After the content stream is added, objects.Count equals that stream's object number,
            ' so the page refers to it.
            objects.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Resources << /Font << /F1 3 0 R >> >> /Contents " & objects.Count & " 0 R >>")
            ' After the page is added, the count equals the page's own object number.
            kids.Add(objects.Count & " 0 R")
        Next
        objects(1) = "<< /Type /Pages /Kids [" & String.Join(" ", kids) & "] /Count " & pages.Length & " >>"
        Dim sb As New Text.StringBuilder("%PDF-1.4" & vbLf)
        Dim offsets As New List(Of Integer)
        For i As Integer = 0 To objects.Count - 1
            ' Each object's byte offset is recorded before it is appended; the offsets are
            ' character counts, which is correct only for ASCII.
            offsets.Add(sb.Length)
            sb.Append((i + 1) & " 0 obj" & vbLf & objects(i) & vbLf & "endobj" & vbLf)
        Next
        Dim xref = sb.Length
        ' The xref table starts at object 0, so its count is the number of objects + 1. Each
        ' entry, with the trailing line feed, is 20 bytes.
        sb.Append("xref" & vbLf & "0 " & (objects.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
        offsets.ForEach(Sub(o) sb.Append(o.ToString("0000000000") & " 00000 n " & vbLf))
        sb.Append("trailer << /Size " & (objects.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
        ' Appending .pdf gives a new path; the empty file GetTempFileName created stays where it
        ' is.
        Dim path = IO.Path.GetTempFileName() & ".pdf"
        IO.File.WriteAllText(path, sb.ToString, Text.Encoding.ASCII)
        Return path
    End Function

    Private Shared Function paragraphs_of(ByVal form As TexTraWord.FormPDF読込み, ByVal pdf As String) As String()
        ' Calls the form's private load_pdf_file and enumerates the pages it returns.
        Dim pages = CType(form.GetType.GetMethod("load_pdf_file", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {pdf}), IEnumerable).Cast(Of Object).ToList
        ' list_paragraph_info and text are read by late binding; each page becomes its paragraphs
        ' joined by "|".
        Return pages.Select(Function(p) String.Join("|", CType(p.list_paragraph_info, IEnumerable).Cast(Of Object).Select(Function(x) CStr(x.text)))).ToArray
    End Function

    <Fact>
    Public Sub PDFの段落をページごとに読み取る()
        Dialogs.watch()
        Environment.SetEnvironmentVariable("ComSpec", IO.Path.Combine(Host.AddinHost.repository_root(), "stubs", "bin", "cmd"))
        Dim pdf = make_pdf({New String() {"First paragraph.", "Second paragraph."}, New String() {"Third paragraph.", "Fourth paragraph."}})
        Dim form As New TexTraWord.FormPDF読込み
        Assert.Equal({"First paragraph.|Second paragraph.", "Third paragraph.|Fourth paragraph."}, paragraphs_of(form, pdf))
        ' Lines 20 pt apart make one paragraph under the 行間 the dialog shows, not the stored one.
        TexTraWord.My.Settings.PDF_行間 = 1
        form.Numeric行間.Value = 3
        ' The two lines are joined with no space between them.
        Assert.Equal({"First lineSecond line"}, paragraphs_of(form, make_pdf({New String() {"First line", "Second line"}}, 20)))
        ' A character raised a little above the others stays in their line.
        Assert.Equal({"RaisedX"}, paragraphs_of(form, make_pdf({New String() {"Raised) Tj 1 Ts (X"}})))
    End Sub

    <Fact>
    Public Sub 文字のないPDFはクリップボードに何も出さず終わる()
        Dialogs.watch()
        Environment.SetEnvironmentVariable("ComSpec", IO.Path.Combine(Host.AddinHost.repository_root(), "stubs", "bin", "cmd"))
        Dim form As New TexTraWord.FormPDF読込み
        ' The PDF has one page with an empty content stream.
        Dim pdf = make_pdf({New String() {}})
        ' Sets the private path directly, so no file dialog is needed.
        form.GetType.GetField("_path_pdf", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(form, pdf)
        form.RadioOutputClipBoard.Checked = True
        ' Calls the read button's private Click handler with the button as sender.
        form.GetType.GetMethod("Button読込み_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {form.Button読込み, EventArgs.Empty})
        ' The import is stored as done.
        Assert.Equal(pdf, TexTraWord.My.Settings.PDF_path)
    End Sub

End Class
