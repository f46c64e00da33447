' Stand-in for Microsoft SQL Server (the TarifV7 and ElecIDV7 databases and the linked server
' SOURCE_TARIF): a TDS listener on 127.0.0.1 backed by SQLite files. It is no database server:
' it translates only the T-SQL forms the program sends (see Translator.vb).
'   SqlServer.exe <port> <dataFolder> <user> <password>      serve the folder
'   SqlServer.exe add <dataFolder> <name> <sqliteFile> [collation]   copy a SQLite file in as database <name>
' Database X is the SQLite file <dataFolder>/X.db; its collation is the text of <dataFolder>/X.collation
' (French_CI_AS when that file is missing).
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    Public DataFolder As String, UserName As String, Password As String
    ' Linked servers are server-wide, as in SQL Server; each one reaches the databases of DataFolder.
    Public LinkedServers As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    Function Main(args As String()) As Integer
        If args.Length >= 4 AndAlso args(0).ToLower = "add" Then
            Directory.CreateDirectory(args(1))
            File.Copy(args(3), Path.Combine(args(1), args(2) & ".db"), True)
            File.WriteAllText(Path.Combine(args(1), args(2) & ".collation"), If(args.Length > 4, args(4), "French_CI_AS"))
            Console.WriteLine("Base " & args(2) & " ajoutée")
            Return 0
        End If
        If args.Length < 4 Then
            Console.WriteLine("SqlServer.exe <port> <dataFolder> <user> <password> | add <dataFolder> <name> <sqliteFile> [collation]")
            Return 1
        End If
        DataFolder = Path.GetFullPath(args(1))
        Directory.CreateDirectory(DataFolder)
        UserName = args(2) : Password = args(3)
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("SqlServer: 127.0.0.1," & args(0) & " -> " & DataFolder)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Call New Session(client).Run())
            t.IsBackground = True
            t.Start()
        Loop
    End Function

    ' The file of database Name, matched ignoring case like SQL Server names; Nothing if absent.
    Function DbPath(name As String) As String
        For Each f In Directory.GetFiles(DataFolder, "*.db")
            If String.Equals(Path.GetFileNameWithoutExtension(f), name, StringComparison.OrdinalIgnoreCase) Then Return f
        Next
        Return Nothing
    End Function

    Function Collation(dbFile As String) As String
        Dim f = Path.ChangeExtension(dbFile, ".collation")
        Return If(File.Exists(f), File.ReadAllText(f).Trim, "French_CI_AS")
    End Function
End Module
