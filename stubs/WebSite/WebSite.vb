' Stand-in for the publisher's web site (www.pricing.example, tarif.pricing.example).
' "serve" answers HTTP on 127.0.0.1 (the program reaches it through http_proxy) from <root>/<host>/<path>;
' "publish" writes the site files into <root> from catalogue files, in the formats the program reads.
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' Main chooses serve or publish from the arguments and exits with code 2 on any other form. When
''' serving, each connection gets its own background thread. The head is read byte by byte up to the
''' blank line. The target, whether absolute or relative to the Host header, becomes the host plus
''' the unescaped path. Find then maps it onto the root's folders ignoring case, and refuses empty,
''' dot or dot-dot segments. Any method gets the file as octet-stream with Connection close, HEAD
''' without the body, and a miss gets 404. Publishing reads word and value pairs after the chunk
''' size, then merges the new list lines by code into the existing lists.
''' </summary>
Module WebSite

    Sub Main(args As String())
        If args.Length = 3 AndAlso args(0) = "serve" Then
            Serve(CInt(args(1)), args(2))
        ElseIf args.Length >= 5 AndAlso args(0) = "publish" AndAlso args.Length Mod 2 = 1 Then
            Publish(args)
        Else
            Console.Error.WriteLine("usage: WebSite.exe serve <port> <root>" & vbLf &
                "       WebSite.exe publish <root> <tariffAddress> <configuratorAddress> <chunkSize>" &
                " [tarif Code|Name|yyyyMMdd|Version|file.qdb]... [grp Code|Name|yyyyMMdd|Version|file.GRP]..." &
                " [rebates Rebates.qdbr] [equiv Equiv_V2.xlsx] [basetemps ""Base temps.qdb""] [setup setup.exe]")
            Environment.Exit(2)
        End If
    End Sub

    ' ---------- serve ----------

    Sub Serve(port As Integer, root As String)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("WebSite: http://127.0.0.1:" & port & "/ sert " & Path.GetFullPath(root))
        Do
            Dim client = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Answer(client, root))
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

    Sub Answer(client As TcpClient, root As String)
        Try
            Using client
                Dim stream = client.GetStream()
                Dim lines = ReadHead(stream).Split({vbCrLf}, StringSplitOptions.None)
                Dim parts = lines(0).Split(" "c)
                Dim host = ""
                For Each l In lines.Skip(1)
                    If l.StartsWith("Host:", StringComparison.OrdinalIgnoreCase) Then host = l.Substring(5).Trim()
                Next
                Dim target = If(parts(1).StartsWith("/"), "http://" & host & parts(1), parts(1))
                Dim url As New Uri(target)
                Dim file = Find(root, url.Host & Uri.UnescapeDataString(url.AbsolutePath))
                Dim body = If(file Is Nothing, Encoding.ASCII.GetBytes("Not Found"), IO.File.ReadAllBytes(file))
                Dim head = If(file Is Nothing, "HTTP/1.1 404 Not Found", "HTTP/1.1 200 OK") & vbCrLf &
                    "Content-Type: " & If(file Is Nothing, "text/plain", "application/octet-stream") & vbCrLf &
                    "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf
                Console.WriteLine(parts(0) & " " & url.ToString() & " -> " & If(file Is Nothing, "404", "200 " & body.Length))
                Dim headBytes = Encoding.ASCII.GetBytes(head)
                stream.Write(headBytes, 0, headBytes.Length)
                If parts(0) <> "HEAD" Then stream.Write(body, 0, body.Length)
                stream.Flush()
                client.Client.Shutdown(SocketShutdown.Send)
            End Using
        Catch ex As Exception
            Console.WriteLine("erreur: " & ex.Message)
        End Try
    End Sub

    ' Reads the request line and headers, up to the empty line.
    Function ReadHead(stream As Stream) As String
        Dim sb As New StringBuilder
        Do Until sb.Length >= 4 AndAlso sb.ToString(sb.Length - 4, 4) = vbCrLf & vbCrLf
            Dim b = stream.ReadByte()
            If b < 0 Then Exit Do
            sb.Append(ChrW(b))
        Loop
        Return sb.ToString()
    End Function

    ' <root>/<host>/<path>, each part matched ignoring case; Nothing when no such file.
    Function Find(root As String, relative As String) As String
        Dim current = root
        Dim names = relative.Split("/"c)
        For i = 0 To names.Length - 1
            If names(i) = "" OrElse names(i) = "." OrElse names(i) = ".." Then Return Nothing
            Dim name = names(i)
            If Not Directory.Exists(current) Then Return Nothing
            Dim match = If(i = names.Length - 1, Directory.GetFiles(current), Directory.GetDirectories(current)).
                FirstOrDefault(Function(p) String.Equals(Path.GetFileName(p), name, StringComparison.OrdinalIgnoreCase))
            If match Is Nothing Then Return Nothing
            current = match
        Next
        Return current
    End Function

    ' ---------- publish ----------

    Sub Publish(args As String())
        Dim root = args(1)
        Dim tariffs = SiteFolder(root, args(2))
        Dim configurators = SiteFolder(root, args(3))
        Dim chunkSize = CInt(args(4))
        Dim tarifLines As New List(Of String), grpLines As New List(Of String)
        For i = 5 To args.Length - 1 Step 2
            Dim value = args(i + 1)
            Select Case args(i)
                Case "tarif" : tarifLines.Add(PublishCatalogue(tariffs, value, ".qdb", chunkSize))
                Case "grp" : grpLines.Add(PublishCatalogue(configurators, value, ".GRP", chunkSize) & ";GRP")
                Case "rebates" : WriteBase64(Path.Combine(tariffs, "Rebates.htm"), Zip(value, "Rebates.qdbr"))
                Case "equiv" : WriteBase64(Path.Combine(configurators, "Equiv_V2.htm"), File.ReadAllBytes(value))
                Case "basetemps" : File.WriteAllBytes(Path.Combine(configurators, "Base temps.htm"), Zip(value, "Base temps.qdb"))
                Case "setup"
                    Dim medias = SiteFolder(root, "http://www.pricing.example/medias/")
                    File.Copy(value, Path.Combine(medias, "winid_Setup.exe"), True)
                Case Else
                    Throw New ArgumentException("mot inconnu: " & args(i))
            End Select
            Console.WriteLine("publié: " & args(i) & " " & value)
        Next
        If tarifLines.Count > 0 Then MergeList(Path.Combine(tariffs, "Browser.htm"), tarifLines)
        If grpLines.Count > 0 Then MergeList(Path.Combine(configurators, "BrowserV2.htm"), grpLines)
    End Sub

    ' The folder <root>/<host>/<path> of a site address, created.
    Function SiteFolder(root As String, address As String) As String
        Dim url As New Uri(address)
        Dim folder = Path.Combine(root, url.Host, Uri.UnescapeDataString(url.AbsolutePath).Trim("/"c))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ' Zips the file as Code<ext>, cuts the zip into Code_1.htm..Code_n.htm and returns the list line (8 fields).
    Function PublishCatalogue(folder As String, spec As String, ext As String, chunkSize As Integer) As String
        Dim f = spec.Split("|"c)
        Dim code = f(0)
        Dim data = Zip(f(4), code & ext)
        For Each old In Directory.GetFiles(folder, code & "_*.htm")
            If IsNumeric(Path.GetFileNameWithoutExtension(old).Substring(code.Length + 1)) Then File.Delete(old)
        Next
        Dim count = Math.Max(1, CInt(Math.Ceiling(data.Length / chunkSize)))
        For j = 1 To count
            Dim start = (j - 1) * chunkSize
            Dim piece(Math.Min(chunkSize, data.Length - start) - 1) As Byte
            Array.Copy(data, start, piece, 0, piece.Length)
            File.WriteAllBytes(Path.Combine(folder, code & "_" & j & ".htm"), piece)
        Next
        Dim lastSize = data.Length - (count - 1) * chunkSize
        Return String.Join(";", code, f(1), f(2), f(3), data.Length, count, chunkSize, lastSize)
    End Function

    Function Zip(file As String, entryName As String) As Byte()
        Using ms As New MemoryStream
            Using archive As New ZipArchive(ms, ZipArchiveMode.Create, True)
                archive.CreateEntryFromFile(file, entryName)
            End Using
            Return ms.ToArray()
        End Using
    End Function

    Sub WriteBase64(file As String, data As Byte())
        IO.File.WriteAllText(file, Convert.ToBase64String(data), Encoding.ASCII)
    End Sub

    ' Rewrites a list (Base64 of UTF-8 lines, CRLF between lines): lines of the codes given replace
    ' those already on the site, other codes stay, new codes go at the end.
    Sub MergeList(file As String, newLines As List(Of String))
        Dim lines As New List(Of String)
        If IO.File.Exists(file) Then
            Dim text = Encoding.UTF8.GetString(Convert.FromBase64String(IO.File.ReadAllText(file)))
            lines.AddRange(text.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries))
        End If
        For Each l In newLines
            Dim code = l.Split(";"c)(0)
            Dim i = lines.FindIndex(Function(x) x.Split(";"c)(0) = code)
            If i >= 0 Then lines(i) = l Else lines.Add(l)
        Next
        WriteBase64(file, New UTF8Encoding(False).GetBytes(String.Join(vbCrLf, lines)))
    End Sub

End Module
