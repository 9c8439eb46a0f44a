' Stand-in for the machine-translation web API the add-ins call (see README): an HTTP server on
' 127.0.0.1 that checks each request's account and OAuth 1.0 HMAC-SHA1 signature and answers
' split, mt, list/term, list/bilingual, lookup, search/bilingual and register/bilingual from the
' dictionaries in its data folder (users.tsv, dictionaries.tsv, <id>.tsv; registered pairs are
' appended to registered.tsv).
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions

Public Module Server

    ''' <summary>A glossary ("term") or translation memory ("bilingual") with its (source, target) entries.</summary>
    Public Class Dic
        Public id, kind, name, owner, source_language, target_language As String
        Public writable As Boolean
        Public ReadOnly entries As New List(Of String())
    End Class

    ''' <summary>key → {name, secret}</summary>
    Private ReadOnly users As New Dictionary(Of String, String())
    Private ReadOnly dics As New List(Of Dic)
    Private data_dir As String
    Private ReadOnly GENERAL_IDS As String() = {"ld.ja-en", "ld.en-ja", "er.ja-zh-CN", "er.zh-CN-ja", "kj.ja-ko", "kj.ko-ja"}
    Private ReadOnly LATIN As String() = {"en", "de", "fr", "id", "tr", "es", "vi", "pt", "pt-br"}
    Private ReadOnly UNSPACED As String() = {"ja", "zh-cn", "zh-tw", "th", "my"}
    Private ReadOnly CODES As String() = {"ja", "en", "zh-cn", "zh-tw", "ko", "de", "fr", "id", "tr", "es", "vi", "my", "th", "pt", "pt-br"}
    Private ReadOnly PLACEHOLDER As New Regex("BBBBB[A-J]{4}")

    Public Sub Main(ByVal args As String())
        Dim port As Integer = 8765
        data_dir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
        For i As Integer = 0 To args.Length - 2
            If args(i) = "--port" Then port = CInt(args(i + 1))
            If args(i) = "--data" Then data_dir = args(i + 1)
        Next
        load(data_dir)
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("listening on http://127.0.0.1:" & port & "/ with " & data_dir)
        Do
            Dim ctx = listener.GetContext()
            Dim body = Encoding.UTF8.GetBytes(answer(ctx.Request))
            ctx.Response.ContentType = "text/xml; charset=UTF-8"
            ctx.Response.ContentLength64 = body.Length
            ctx.Response.OutputStream.Write(body, 0, body.Length)
            ctx.Response.Close()
        Loop
    End Sub

    Private Function read_tsv(ByVal file As String) As IEnumerable(Of String())
        If Not IO.File.Exists(file) Then Return New List(Of String())
        Return IO.File.ReadAllLines(file, Encoding.UTF8).Where(Function(l) l.Trim <> "" AndAlso Not l.StartsWith("#")).
            Select(Function(l) l.Split(vbTab).Select(Function(f) Regex.Replace(f, "\\([tnr\\])", Function(m) If(m.Groups(1).Value = "t", vbTab, If(m.Groups(1).Value = "n", vbLf, If(m.Groups(1).Value = "r", vbCr, "\"))))).ToArray)
    End Function

    Public Sub load(ByVal dir As String)
        data_dir = dir
        users.Clear()
        dics.Clear()
        For Each u In read_tsv(Path.Combine(dir, "users.tsv"))
            users(u(1)) = {u(0), u(2)}
        Next
        For Each d In read_tsv(Path.Combine(dir, "dictionaries.tsv"))
            Dim dic As New Dic With {.id = d(0), .kind = d(1), .name = d(2), .owner = d(3), .source_language = d(4), .target_language = d(5), .writable = d.Length > 6 AndAlso d(6) = "1"}
            dic.entries.AddRange(read_tsv(Path.Combine(dir, dic.id & ".tsv")))
            dics.Add(dic)
        Next
        For Each r In read_tsv(Path.Combine(dir, "registered.tsv"))
            dics.First(Function(d) d.id = r(0)).entries.Add({r(1), r(2)})
        Next
    End Sub

#Region "HTTP, OAuth and XML"
    ''' <summary>The client's percent-encoding: UTF-8, unreserved characters kept, %XX upper case.</summary>
    Public Function url_encode(ByVal s As String) As String
        Dim sb As New StringBuilder
        For Each b As Byte In Encoding.UTF8.GetBytes(s)
            Dim c = ChrW(b)
            If (c >= "A"c AndAlso c <= "Z"c) OrElse (c >= "a"c AndAlso c <= "z"c) OrElse (c >= "0"c AndAlso c <= "9"c) OrElse "-_.~".Contains(c) Then sb.Append(c) Else sb.Append("%" & b.ToString("X2"))
        Next
        Return sb.ToString
    End Function

    ''' <summary>The OAuth 1.0 HMAC-SHA1 signature of a request, as the client computes it.</summary>
    Public Function signature(ByVal url As String, ByVal params As IEnumerable(Of KeyValuePair(Of String, String)), ByVal secret As String) As String
        ' Sorting the joined name=value strings can put two parameters in a different order than
        ' OAuth 1.0, which sorts by name and then by value. With names a and a1, a1=... comes
        ' first here because 1 sorts below =.
        Dim norm = String.Join("&", params.Select(Function(p) url_encode(p.Key) & "=" & url_encode(p.Value)).OrderBy(Function(s) s, StringComparer.Ordinal))
        ' The base string always starts with POST, whereas OAuth 1.0 uses the request's own
        ' method.
        Dim base = "POST&" & url_encode(url) & "&" & url_encode(norm)
        Using h As New HMACSHA1(Encoding.ASCII.GetBytes(url_encode(secret) & "&"))
            Return Convert.ToBase64String(h.ComputeHash(Encoding.ASCII.GetBytes(base)))
        End Using
    End Function

    Private Function answer(ByVal req As HttpListenerRequest) As String
        Dim form As New Dictionary(Of String, String)
        Using r As New StreamReader(req.InputStream, Encoding.UTF8)
            For Each pair In r.ReadToEnd.Split("&"c).Where(Function(p) p <> "")
                Dim kv = pair.Split({"="c}, 2)
                ' Uri.UnescapeDataString leaves + as a plus sign, whereas a form-urlencoded body
                ' uses + for a space.
                form(Uri.UnescapeDataString(kv(0))) = If(kv.Length > 1, Uri.UnescapeDataString(kv(1)), "")
            Next
        End Using
        Dim raw_path = req.RawUrl.Split("?"c)(0)
        Try
            ' Only the host and the path go into the signed URL, so the port and the query string
            ' are left out. OAuth 1.0 keeps a non-default port, which is 8765 by default here, and
            ' signs query parameters along with the body's.
            Dim base_url = "http://" & req.Url.Host.ToLower & raw_path
            Return handle(raw_path, form, req.Headers("Authorization"), base_url)
        Catch ex As Exception
            Return envelope("520", ex.Message, form, "")
        End Try
    End Function

    ''' <summary>Checks the account and the signature, then does the endpoint's work.</summary>
    Public Function handle(ByVal path As String, ByVal form As Dictionary(Of String, String), ByVal authorization As String, ByVal base_url As String) As String
        Dim i = path.IndexOf("/api/")
        Dim oauth As New Dictionary(Of String, String)
        If authorization IsNot Nothing AndAlso authorization.StartsWith("OAuth ", StringComparison.OrdinalIgnoreCase) Then
            For Each m As Match In Regex.Matches(authorization.Substring(6), "(\w+)=""([^""]*)""")
                oauth(m.Groups(1).Value) = Uri.UnescapeDataString(m.Groups(2).Value)
            Next
        End If
        Dim user As String() = Nothing
        If Not oauth.ContainsKey("oauth_consumer_key") OrElse Not oauth.ContainsKey("oauth_signature") OrElse Not oauth.ContainsKey("oauth_timestamp") OrElse
           field(oauth, "oauth_signature_method") <> "HMAC-SHA1" OrElse Not users.TryGetValue(oauth("oauth_consumer_key"), user) OrElse
           field(form, "key") <> oauth("oauth_consumer_key") OrElse field(form, "name") <> user(0) OrElse
           Math.Abs(DateTimeOffset.UtcNow.ToUnixTimeSeconds - CLng(oauth("oauth_timestamp"))) > 600 Then
            Return envelope("500", "authentication failed", form, "")
        End If
        Dim signed = form.Concat(oauth.Where(Function(p) p.Key <> "oauth_signature" AndAlso p.Key <> "realm"))
        If signature(base_url, signed, user(1)) <> oauth("oauth_signature") Then Return envelope("500", "bad signature", form, "")
        If field(form, "type") <> "xml" Then Return envelope("501", "type must be xml", form, "")
        If i < 0 Then Return envelope("502", "unknown path", form, "")
        Dim route = path.Substring(i + 5)
        Dim text = field(form, "text", "")
        If text.Length > 65536 Then Return envelope("511", "text too large", form, "")
        Dim name = user(0)
        Select Case route
            Case "split/"
                Return envelope("0", "", form, "<text>" & String.Concat(split(text).Select(Function(s) leaf("item", s))) & "</text>")
            Case "list/term/", "list/bilingual/"
                Dim kind = If(route = "list/term/", "term", "bilingual")
                Dim s = field(form, "lang_s"), t = field(form, "lang_t")
                If (s IsNot Nothing AndAlso Not CODES.Contains(s.ToLower)) OrElse (t IsNot Nothing AndAlso Not CODES.Contains(t.ToLower)) Then Return envelope("501", "unknown language", form, "")
                Dim list = dics.Where(Function(d) d.kind = kind AndAlso visible(d, name) AndAlso Not GENERAL_IDS.Contains(d.id) AndAlso
                                                (s Is Nothing OrElse same(d.source_language, s)) AndAlso (t Is Nothing OrElse same(d.target_language, t)))
                Return envelope("0", "", form, "<list>" & String.Concat(list.Select(Function(d) "<item>" & leaf("id", d.id) & leaf("name", d.name) & leaf("source_language", d.source_language) & leaf("target_language", d.target_language) & "</item>")) & "</list>")
            Case "lookup/"
                Return envelope("0", "", form, "<lookup>" & lookup(text, field(form, "lang_s", ""), selected(form, "term", name)) & "</lookup>")
            Case "search/bilingual/"
                Dim mt = field(form, "match_type", "partial")
                If Not {"full", "forward", "backward", "partial"}.Contains(mt) Then Return envelope("501", "unknown match_type", form, "")
                Dim q = text.Trim
                Dim hits = From d In selected(form, "bilingual", name) From e In d.entries
                           Where If(mt = "full", same(e(0).Trim, q) AndAlso q <> "", If(mt = "forward", e(0).ToLower.StartsWith(q.ToLower), If(mt = "backward", e(0).ToLower.EndsWith(q.ToLower), e(0).ToLower.Contains(q.ToLower))))
                           Select "<item>" & leaf("pid", d.id) & leaf("source", e(0)) & leaf("target", e(1)) & "</item>"
                Return envelope("0", "", form, "<bilingual>" & String.Concat(hits.Take(1000)) & "</bilingual>")
            Case "register/bilingual/"
                Dim dic = dics.FirstOrDefault(Function(d) d.id = field(form, "pid") AndAlso d.kind = "bilingual" AndAlso d.writable AndAlso d.owner = name)
                If dic Is Nothing Then Return envelope("510", "no writable dictionary", form, "")
                Dim src = field(form, "text_s"), tgt = field(form, "text_t")
                If String.IsNullOrEmpty(src) OrElse String.IsNullOrEmpty(tgt) Then Return envelope("501", "text_s and text_t are required", form, "")
                If Not dic.entries.Any(Function(e) e(0) = src AndAlso e(1) = tgt) Then
                    dic.entries.Add({src, tgt})
                    Dim esc = Function(s As String) s.Replace("\", "\\").Replace(vbTab, "\t").Replace(vbLf, "\n").Replace(vbCr, "\r")
                    File.AppendAllText(IO.Path.Combine(data_dir, "registered.tsv"), dic.id & vbTab & esc(src) & vbTab & esc(tgt) & vbLf, New UTF8Encoding(False))
                End If
                Return envelope("0", "", form, "")
        End Select
        Dim engine = Regex.Match(route, "^mt/(.+)_([A-Za-z-]+)_([A-Za-z-]+)/?$")
        If Not engine.Success OrElse Not CODES.Contains(engine.Groups(2).Value.ToLower) OrElse Not CODES.Contains(engine.Groups(3).Value.ToLower) Then Return envelope("502", "unknown path", form, "")
        Return envelope("0", "", form, leaf("text", translate(text, engine.Groups(2).Value, engine.Groups(3).Value, name, field(form, "split") = "1")))
    End Function

    ''' <summary>Text fit for XML: vertical tab and form feed become LF, other forbidden characters go.</summary>
    Private Function xml_text(ByVal s As String) As String
        s = Regex.Replace(s.Replace(ChrW(11), vbLf).Replace(ChrW(12), vbLf), "[\x00-\x08\x0E-\x1F\uFFFE\uFFFF]", "")
        Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace(vbCr, "&#13;")
    End Function

    Private Function leaf(ByVal tag As String, ByVal value As String) As String
        Return "<" & tag & " xml:space=""preserve"">" & xml_text(If(value, "")) & "</" & tag & ">"
    End Function

    Private Function envelope(ByVal code As String, ByVal message As String, ByVal form As Dictionary(Of String, String), ByVal result As String) As String
        Dim request = String.Concat(form.Where(Function(p) p.Key <> "key" AndAlso Regex.IsMatch(p.Key, "^[a-z_]+$")).Select(Function(p) leaf(p.Key, p.Value)))
        Return "<?xml version=""1.0"" encoding=""UTF-8""?><resultset><code>" & code & "</code><message>" & xml_text(message) & "</message><request>" & request & "</request>" &
               If(code = "0", "<result>" & result & "</result>", "") & "</resultset>"
    End Function
#End Region

#Region "dictionaries and matching"
    Private Function field(ByVal d As Dictionary(Of String, String), ByVal key As String, Optional ByVal [default] As String = Nothing) As String
        Dim v As String = Nothing
        Return If(d.TryGetValue(key, v), v, [default])
    End Function

    Private Function same(ByVal a As String, ByVal b As String) As Boolean
        Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Function visible(ByVal d As Dic, ByVal name As String) As Boolean
        Return d.owner = "*" OrElse d.owner = name
    End Function

    ''' <summary>The visible dictionaries of a kind named in pid, in its order; others are ignored.</summary>
    Private Function selected(ByVal form As Dictionary(Of String, String), ByVal kind As String, ByVal name As String) As List(Of Dic)
        Return field(form, "pid", "").Split(","c).Select(Function(p) p.Trim).Where(Function(p) p <> "").Distinct.
            Select(Function(p) dics.FirstOrDefault(Function(d) d.id = p AndAlso d.kind = kind AndAlso visible(d, name))).Where(Function(d) d IsNot Nothing).ToList
    End Function

    Private Function word_char(ByVal s As String, ByVal i As Integer) As Boolean
        Return i >= 0 AndAlso i < s.Length AndAlso Char.IsLetterOrDigit(s(i))
    End Function

    ''' <summary>Whether source occurs at i: ASCII letters in any case; for Latin-script languages
    ''' not inside a word; never across a placeholder.</summary>
    Private Function matches_at(ByVal text As String, ByVal i As Integer, ByVal source As String, ByVal lang As String) As Boolean
        If source = "" OrElse i + source.Length > text.Length Then Return False
        For k As Integer = 0 To source.Length - 1
            Dim a = text(i + k), b = source(k)
            If a <> b AndAlso Not (AscW(a) < 128 AndAlso AscW(b) < 128 AndAlso Char.ToLowerInvariant(a) = Char.ToLowerInvariant(b)) Then Return False
        Next
        If LATIN.Contains(lang.ToLower) AndAlso ((Char.IsLetterOrDigit(source(0)) AndAlso word_char(text, i - 1)) OrElse
                                                 (Char.IsLetterOrDigit(source(source.Length - 1)) AndAlso word_char(text, i + source.Length))) Then Return False
        Return Not PLACEHOLDER.Matches(text).Cast(Of Match).Any(Function(m) m.Index < i + source.Length AndAlso i < m.Index + m.Length)
    End Function

    Private Function lookup(ByVal text As String, ByVal lang As String, ByVal selected_dics As List(Of Dic)) As String
        Dim hits As New List(Of Tuple(Of Integer, Integer, String))
        For Each d In selected_dics
            For Each e In d.entries
                For i As Integer = 0 To text.Length - 1
                    If matches_at(text, i, e(0), lang) Then hits.Add(Tuple.Create(i, e(0).Length, "<item>" & leaf("pid", d.id) & leaf("source", e(0)) & leaf("target", e(1)) & "</item>"))
                Next
            Next
        Next
        Return String.Concat(From h In hits Group By h.Item1, h.Item2 Into g = Group Order By Item1, Item2 Descending
                             Select "<item><position>" & Item1 & "</position><length>" & Item2 & "</length>" & leaf("hit", text.Substring(Item1, Item2)) & "<term>" & String.Concat(g.Select(Function(x) x.Item3)) & "</term></item>")
    End Function

    ''' <summary>Splits a text into sentences without losing a character (see README).</summary>
    Public Function split(ByVal text As String) As List(Of String)
        Dim items As New List(Of String)
        Dim start As Integer = 0, i As Integer = 0
        Dim closers = "」』）】〉》”’""')]"
        While i < text.Length
            Dim c = text(i)
            Dim [end] As Integer = -1
            If (vbCr & vbLf & ChrW(&H2028) & ChrW(&H2029)).Contains(c) Then
                [end] = If(c = vbCr AndAlso i + 1 < text.Length AndAlso text(i + 1) = vbLf, i + 2, i + 1)
            ElseIf "。！？．".Contains(c) OrElse ".!?…".Contains(c) Then
                Dim j = i + 1
                While j < text.Length AndAlso ".!?…。！？．".Contains(text(j)) : j += 1 : End While
                While j < text.Length AndAlso closers.Contains(text(j)) : j += 1 : End While
                Dim token = Regex.Match(text.Substring(0, i), "(\w+)$").Value
                Dim western = ".!?…".Contains(c)
                If Not western OrElse ((j = text.Length OrElse Char.IsWhiteSpace(text(j))) AndAlso
                    Not (c = "."c AndAlso (Regex.IsMatch(token, "^[A-Z]$") OrElse {"Mr", "Mrs", "Ms", "Dr", "Prof", "St", "No", "vs", "etc", "e.g", "i.e", "Inc", "Ltd", "Co", "Fig", "g", "e"}.Contains(token)))) Then
                    While j < text.Length AndAlso Char.IsWhiteSpace(text(j)) : j += 1 : End While
                    [end] = j
                End If
            End If
            If [end] > 0 Then
                items.Add(text.Substring(start, [end] - start))
                start = [end] : i = [end]
            Else
                i += 1
            End If
        End While
        If start < text.Length Then items.Add(text.Substring(start))
        ' A run of whitespace alone belongs to the sentence before it.
        For k As Integer = items.Count - 1 To 1 Step -1
            If items(k).Trim = "" Then items(k - 1) &= items(k) : items.RemoveAt(k)
        Next
        If items.Count > 1 AndAlso items(0).Trim = "" Then items(1) = items(0) & items(1) : items.RemoveAt(0)
        Return items
    End Function

    ''' <summary>Translates with the stored data: a whole sentence from a translation memory, else
    ''' the longest glossary entries at each place, unknown text copied through.</summary>
    Public Function translate(ByVal text As String, ByVal src As String, ByVal tgt As String, ByVal name As String, ByVal split_first As Boolean) As String
        If same(src, tgt) Then Return text
        Dim pair = Function(kind As String) dics.Where(Function(d) d.kind = kind AndAlso visible(d, name) AndAlso same(d.source_language, src) AndAlso same(d.target_language, tgt))
        Dim memory = pair("bilingual").SelectMany(Function(d) d.entries).ToList
        Dim glossary = memory.Concat(pair("term").Where(Function(d) Not GENERAL_IDS.Contains(d.id)).SelectMany(Function(d) d.entries)).
                       Concat(pair("term").Where(Function(d) GENERAL_IDS.Contains(d.id)).SelectMany(Function(d) d.entries)).ToList
        Dim collapse = Function(s As String) Regex.Replace(s.Trim, "\s+", " ").ToLowerInvariant
        Dim sb As New StringBuilder
        For Each segment In If(split_first, split(text), {text}.ToList)
            Dim m = Regex.Match(segment, "^(\s*)(.*?)(\s*)$", RegexOptions.Singleline)
            Dim core = m.Groups(2).Value
            sb.Append(m.Groups(1).Value)
            Dim hit = memory.LastOrDefault(Function(e) collapse(e(0)) = collapse(core) AndAlso core <> "")
            Dim translated = If(hit IsNot Nothing, hit(1), substitute(core, src, tgt, glossary))
            ' Sentences of a space-delimited language are set apart by a space.
            If Not UNSPACED.Contains(tgt.ToLower) AndAlso sb.Length > 0 AndAlso Not Char.IsWhiteSpace(sb(sb.Length - 1)) AndAlso translated <> "" Then sb.Append(" ")
            sb.Append(translated)
            sb.Append(m.Groups(3).Value)
        Next
        Return sb.ToString
    End Function

    Private Function substitute(ByVal core As String, ByVal src As String, ByVal tgt As String, ByVal glossary As List(Of String())) As String
        Dim parts As New List(Of Tuple(Of String, Boolean))
        Dim i As Integer = 0
        While i < core.Length
            Dim ph = PLACEHOLDER.Match(core, i)
            Dim best As String() = Nothing
            If Not (ph.Success AndAlso ph.Index = i) Then
                For Each e In glossary
                    If (best Is Nothing OrElse e(0).Length > best(0).Length) AndAlso matches_at(core, i, e(0), src) Then best = e
                Next
            End If
            If best IsNot Nothing Then
                parts.Add(Tuple.Create(best(1), True))
                i += best(0).Length
            Else
                Dim unit = If(ph.Success AndAlso ph.Index = i, ph.Value, If(LATIN.Contains(src.ToLower) AndAlso Char.IsLetterOrDigit(core(i)), Regex.Match(core.Substring(i), "^\w+").Value, core(i).ToString))
                parts.Add(Tuple.Create(unit, False))
                i += unit.Length
            End If
        End While
        Dim out As New StringBuilder
        For k As Integer = 0 To parts.Count - 1
            Dim p = parts(k).Item1
            If p = "" Then Continue For
            If UNSPACED.Contains(tgt.ToLower) Then
                If p = " " AndAlso k > 0 AndAlso k < parts.Count - 1 AndAlso parts(k - 1).Item2 AndAlso parts(k + 1).Item2 Then Continue For
            ElseIf out.Length > 0 AndAlso Char.IsLetterOrDigit(out(out.Length - 1)) AndAlso Char.IsLetterOrDigit(p(0)) Then
                out.Append(" ")
            End If
            out.Append(p)
        Next
        Return out.ToString
    End Function
#End Region

End Module
