' Stands in for the web services WebDict calls and for the HFS share it imports recordings from: the
' online dictionary (fanyiapi.do), answered from words.txt; the example sentences
' (TranslatorSentenceString), answered from sentences.txt; and a folder shared as an HFS server
' shares it. It listens on a loopback port and also answers as an HTTP proxy, so the app reaches the
' two services under their own addresses. Usage: Servers PORT FOLDER
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web

Module Servers
    ' Each line of words.txt: the entry, its phonetic (empty for a phrase), then its meanings.
    ReadOnly entries As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)
    Dim sentences As String()
    Dim folder As String

    Sub Main(args As String())
        For Each line In File.ReadAllLines(Path.Combine(AppContext.BaseDirectory, "words.txt"))
            Dim fields = line.Split("|"c).Select(Function(f) f.Trim()).ToArray()
            entries(fields(0)) = fields
        Next
        sentences = File.ReadAllLines(Path.Combine(AppContext.BaseDirectory, "sentences.txt"))
        folder = Path.GetFullPath(args(1))
        Dim listener As New TcpListener(IPAddress.Loopback, Integer.Parse(args(0)))
        listener.Start()
        Console.WriteLine("listening on http://127.0.0.1:" & args(0) & ", sharing " & folder)
        Do
            Using client = listener.AcceptTcpClient(), stream = client.GetStream()
                Answer(stream)
            End Using
        Loop
    End Sub

    Sub Answer(stream As NetworkStream)
        Dim reader As New StreamReader(stream)
        ' A proxy request names the whole URL; a direct one only the path, with the host in a header.
        Dim target = reader.ReadLine().Split(" "c)(1)
        Dim host = ""
        Dim header = reader.ReadLine()
        Do While header <> ""
            If header.StartsWith("Host:", StringComparison.OrdinalIgnoreCase) Then host = header.Substring(5).Trim()
            header = reader.ReadLine()
        Loop
        Dim url As New Uri(New Uri("http://" & host & "/"), target)
        Dim query = HttpUtility.ParseQueryString(url.Query)
        Select Case url.AbsolutePath
            Case "/fanyiapi.do"
                Send(stream, "200 OK", "text/xml; charset=utf-8", Encoding.UTF8.GetBytes(Lookup(query("q")).ToString()))
            Case "/webservices/EnglishChinese.asmx/TranslatorSentenceString"
                Send(stream, "200 OK", "text/xml; charset=utf-8", Encoding.UTF8.GetBytes(Examples(query("wordKey")).ToString()))
            Case "/~files.lst"
                Dim files = Directory.GetFiles(folder, "*", SearchOption.AllDirectories).Select(
                    Function(f) New Uri(url, Path.GetRelativePath(folder, f).Replace("\", "/")).AbsoluteUri)
                Send(stream, "200 OK", "text/plain; charset=utf-8", Encoding.UTF8.GetBytes(String.Join(vbLf, files)))
            Case Else
                Dim file = Path.Combine(folder, Uri.UnescapeDataString(url.AbsolutePath).TrimStart("/"c))
                If IO.File.Exists(file) Then
                    Send(stream, "200 OK", "application/octet-stream", IO.File.ReadAllBytes(file))
                Else
                    Send(stream, "404 Not Found", "text/plain", {})
                End If
        End Select
    End Sub

    ' The dictionary's answer for q, as the app reads it.
    Function Lookup(q As String) As XElement
        Dim words = q.Split(" "c, StringSplitOptions.RemoveEmptyEntries)
        ' The translation gives each word's first meaning without its part of speech, or the word.
        Dim result As New XElement("result",
            New XElement("ErrorCode", If(words.Any(Function(w) entries.ContainsKey(w)), 0, 60)),
            New XElement("translation", String.Join(" ", words.Select(Function(w) If(entries.ContainsKey(w), Split(entries(w)(2), ". ").Last(), w)))))
        If entries.ContainsKey(q) Then
            Dim entry = entries(q)
            result.Add(New XElement("basic", If(entry(1) = "", Nothing, New XElement("phonetic", entry(1))),
                                    New XElement("explains", Meanings(entry))))
        End If
        ' Web meanings: the other entries that hold q as a word.
        Dim web = entries.Values.Where(Function(e) String.Compare(e(0), q, True) <> 0 AndAlso
                                           (" " & e(0) & " ").Contains(" " & q & " ", StringComparison.OrdinalIgnoreCase))
        If web.Any() Then
            result.Add(New XElement("web", web.Select(Function(e) New XElement("explain", New XElement("key", e(0)), New XElement("value", Meanings(e))))))
        End If
        Return result
    End Function

    Function Meanings(entry As String()) As IEnumerable(Of XElement)
        Return entry.Skip(2).Select(Function(m) New XElement("ex", m))
    End Function

    ' The sentences that hold the word, each "English | Chinese" and HTML-encoded.
    Function Examples(word As String) As XElement
        Return New XElement("ArrayOfString", sentences.Where(Function(s) Regex.IsMatch(s, "\b" & Regex.Escape(word) & "\b", RegexOptions.IgnoreCase)).Select(
                                Function(s) New XElement("string", WebUtility.HtmlEncode(s))))
    End Function

    Sub Send(stream As Stream, status As String, type As String, body As Byte())
        stream.Write(Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Type: " & type & vbCrLf &
                                             "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf))
        stream.Write(body)
    End Sub
End Module
