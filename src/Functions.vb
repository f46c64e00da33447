Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization
Imports SpreadsheetGear

''' <summary>
''' Shared helpers of the program: settings file, web downloads, catalogue lists, reassembly of the
''' downloaded pieces, SQL Server tariff database and configurator transfers. Every function
''' returns "OK" or the error text.
''' </summary>
Module Functions

#Region "Fichier de paramètres"

    Public Function SerializeIni() As String
        Try
            Using Writer As New StreamWriter(AppDataFolderForWinID & "WinIDini.xml", False)
                Dim Serializer As New XmlSerializer(GetType(WinIDCommonSettings))
                Serializer.Serialize(Writer, IniElements)
            End Using
            Return "OK"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Public Function DeserializeIni() As String
        Try
            Using Reader As New StreamReader(AppDataFolderForWinID & "WinIDini.xml")
                Dim Serializer As New XmlSerializer(GetType(WinIDCommonSettings))
                IniElements = CType(Serializer.Deserialize(Reader), WinIDCommonSettings)
            End Using
            Return "OK"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Compares the file version of the setup that Main has just downloaded with the program's own
    ''' version: "NEW_VERS" when the setup is newer, a text holding "ERROR" when it cannot tell.
    ''' </summary>
    Public Function VerifyNewVersion() As String
        Try
            Dim Info As FileVersionInfo = FileVersionInfo.GetVersionInfo(TempFolder & "WinID_setup.exe")
            Dim SetupVersion As New Version(Info.FileMajorPart, Info.FileMinorPart, Info.FileBuildPart, Info.FilePrivatePart)
            If SetupVersion = New Version(0, 0, 0, 0) Then Return "ERROR : le fichier d'installation n'a pas de numéro de version"
            If SetupVersion > Reflection.Assembly.GetExecutingAssembly().GetName().Version Then Return "NEW_VERS"
            Return "OK"
        Catch ex As Exception
            Return "ERROR : " & ex.Message
        End Try
    End Function

#End Region

#Region "Web"

    Private Function NewWebClient() As WebClient
        Dim Client As New WebClient
        If Not String.IsNullOrEmpty(IniElements.WebUserForTarif) Then
            Client.Credentials = New NetworkCredential(IniElements.WebUserForTarif, IniElements.WebPassForTarif)
        End If
        Return Client
    End Function

    ''' <summary>
    ''' The folder part of a path, with its final separator ("\" or "/").
    ''' </summary>
    Private Function FolderOf(FilePath As String) As String
        Return FilePath.Substring(0, FilePath.LastIndexOfAny({"\"c, "/"c}) + 1)
    End Function

    ''' <summary>
    ''' Gets Url. Decode: the body is Base64 text. Unzip: the bytes are a zip, saved as Destination
    ''' with the extension .zip, extracted into Destination's folder, then removed. Otherwise the
    ''' bytes are saved as Destination.
    ''' </summary>
    Public Function DownloadFile(Url As String, Destination As String, Decode As Boolean, Unzip As Boolean) As String
        Dim Target As String = Destination
        If Unzip Then Target = Destination.Substring(0, Destination.LastIndexOf("."c)) & ".zip"
        Dim Result As String = "OK"
        Try
            Using Client As WebClient = NewWebClient()
                File.WriteAllBytes(Target, Client.DownloadData(Url))
            End Using
            If Decode Then Result = DecodeFromBase64(Target, Target)
            If Unzip And Result = "OK" Then Result = UnzipFile(Target, FolderOf(Destination))
            If Unzip Then File.Delete(Target)
            Return Result
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Decodes the Base64 text of Source into the bytes of Destination (both may be the same file).
    ''' </summary>
    Public Function DecodeFromBase64(Source As String, Destination As String) As String
        Try
            File.WriteAllBytes(Destination, Convert.FromBase64String(File.ReadAllText(Source)))
            Return "OK"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Public Function TestWebAddress(Url As String) As String
        Try
            Using Client As WebClient = NewWebClient()
                Client.DownloadData(Url)
            End Using
            Return "OK"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

#End Region

#Region "Listes de catalogues"

    ''' <summary>
    ''' Reads a catalogue list: one catalogue a line,
    ''' Code;Name;TarifDate;Version;TotalSize;NumberOfChunks;ChunkSize;LastChunkSize, and for
    ''' configurators a ninth field, the file kind "GRP".
    ''' </summary>
    Public Function ReadBrowser(FilePath As String, CatalogList As List(Of Description)) As String
        CatalogList.Clear()
        Try
            Dim LineNumber As Integer = 0
            For Each Line As String In File.ReadAllLines(FilePath, Encoding.UTF8)
                LineNumber += 1
                If Line.Trim = "" Then Continue For
                Dim Fields() As String = Line.Split(";"c)
                If Fields.Length <> 8 And Fields.Length <> 9 Then
                    Return "Ligne " & LineNumber & " de " & FilePath & " : " & Fields.Length & " champs au lieu de 8"
                End If
                CatalogList.Add(New Description With {.Code = Fields(0).Trim, .Name = Fields(1).Trim, .TarifDate = Fields(2).Trim,
                    .Version = Fields(3).Trim, .TotalSize = CInt(Fields(4)), .NumberOfChunks = CInt(Fields(5)),
                    .ChunkSize = CInt(Fields(6)), .LastChunkSize = CInt(Fields(7))})
            Next
            Return "OK"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Writes a list in ReadBrowser's format; configurator lists (ELECIDV7) get the ninth field "GRP".
    ''' </summary>
    Public Function WriteBrowser(FilePath As String, CatalogList As List(Of Description)) As String
        Try
            Dim Text As New StringBuilder
            For Each Cat As Description In CatalogList
                Text.Append(String.Join(";", Cat.Code, Cat.Name, Cat.TarifDate, Cat.Version, Cat.TotalSize, Cat.NumberOfChunks, Cat.ChunkSize, Cat.LastChunkSize))
                If CurrentProduct = "ELECIDV7" Then Text.Append(";GRP")
                Text.Append(vbCrLf)
            Next
            File.WriteAllText(FilePath, Text.ToString, New UTF8Encoding(False))
            Return "OK"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Rewrites a local list of the older format (Code;Name;TarifDate;... with another field count)
    ''' in the current format. A manufacturer still on the web takes the web entry, with the web
    ''' version when its date is the web date (up to date) or version "0" otherwise (to update); one
    ''' no longer on the web keeps its code, name and date (obsolete).
    ''' </summary>
    Public Function BrowserV4toV5(FilePath As String, WebList As List(Of Description)) As String
        Try
            Dim NewList As New List(Of Description)
            For Each Line As String In File.ReadAllLines(FilePath, Encoding.UTF8)
                Dim Fields() As String = Line.Split(";"c)
                If Fields.Length < 3 Then Continue For
                Dim Cat As New Description With {.Code = Fields(0).Trim, .Name = Fields(1).Trim, .TarifDate = Fields(2).Trim, .Version = "0"}
                Dim Web As Description = WebList.Find(Function(x) x.Code = Cat.Code)
                Dim DateIsValid As Boolean = Date.TryParseExact(Cat.TarifDate, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, Nothing)
                If Web IsNot Nothing Then
                    Cat.Name = Web.Name : Cat.TotalSize = Web.TotalSize : Cat.NumberOfChunks = Web.NumberOfChunks
                    Cat.ChunkSize = Web.ChunkSize : Cat.LastChunkSize = Web.LastChunkSize
                    If Cat.TarifDate = Web.TarifDate Then Cat.Version = Web.Version
                    If Not DateIsValid Then Cat.TarifDate = Web.TarifDate
                ElseIf Not DateIsValid Then
                    Continue For
                End If
                NewList.Add(Cat)
            Next
            Return WriteBrowser(FilePath, NewList)
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Public Function TryToWriteATestfile(Folder As String) As String
        Try
            File.WriteAllText(Folder & "WinID_Test.tmp", "WinID")
            File.Delete(Folder & "WinID_Test.tmp")
            Return "OK"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Private Sub SetState(Cat As Description, Icon As Image, IconTag As String, Tag As String)
        Cat.CatIcone = Icon
        Cat.CatIcone.Tag = IconTag
        Cat.Tag = Tag
        Cat.Selected = (Tag = "LOAD")
    End Sub

    ''' <summary>
    ''' Fills ResCatalogList with the web catalogues (new, to update or up to date) followed by the
    ''' local ones no longer on the web (obsolete, also put in TodeleteCatalogList). Configurators
    ''' are compared on their version only, as their download updates only the version of the local
    ''' list.
    ''' </summary>
    Public Function CompareWebAndLocal() As String
        Try
            ResCatalogList.Clear()
            TodeleteCatalogList.Clear()
            For Each Web As Description In WebCatalogList
                Dim Loc As Description = LocCatalogList.Find(Function(x) x.Code = Web.Code)
                If Loc Is Nothing Then
                    SetState(Web, My.Resources.NewBase, "NEW", "LOAD")
                ElseIf Loc.Version <> Web.Version OrElse (CurrentProduct <> "ELECIDV7" AndAlso Loc.TarifDate <> Web.TarifDate) Then
                    SetState(Web, My.Resources.ToUpdateBase, "TOUPD", "LOAD")
                Else
                    SetState(Web, My.Resources.NothingBase, "NOTHING", "NOTHING")
                End If
                ResCatalogList.Add(Web)
            Next
            For Each Loc As Description In LocCatalogList
                If WebCatalogList.Exists(Function(x) x.Code = Loc.Code) Then Continue For
                SetState(Loc, My.Resources.Cancel, "DEL", "DEL")
                ResCatalogList.Add(Loc)
                TodeleteCatalogList.Add(Loc)
            Next
            Return "OK"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Counts the grid's rows still checked for loading into cntBaseToLoad.
    ''' </summary>
    Public Sub CountBaseToLoadInGrid(Grid As Telerik.WinControls.UI.RadGridView)
        cntBaseToLoad = 0
        For i As Integer = 0 To Grid.Rows.Count - 1
            If CBool(Grid.Rows(i).Cells("Checked").Value) Then cntBaseToLoad += 1
        Next
    End Sub

#End Region

#Region "Fichiers"

    ''' <summary>
    ''' Joins the pieces "Code_1.zip" ... "Code_n.zip" beside ZipPath ("Code.zip") into ZipPath after
    ''' checking their sizes, then removes the pieces.
    ''' </summary>
    Public Function Reassemble(ZipPath As String, NumberOfChunks As Integer, ChunkSize As Integer, LastChunkSize As Integer) As String
        Dim Prefix As String = ZipPath.Substring(0, ZipPath.LastIndexOf("."c)) & "_"
        Try
            For j As Integer = 1 To NumberOfChunks
                Dim Expected As Long = If(j = NumberOfChunks, LastChunkSize, ChunkSize)
                Dim Size As Long = New FileInfo(Prefix & j & ".zip").Length
                If Size <> Expected Then Return "La partie " & j & " fait " & Size & " octets au lieu de " & Expected
            Next
            Using Output As New FileStream(ZipPath, FileMode.Create)
                For j As Integer = 1 To NumberOfChunks
                    Dim Bytes() As Byte = File.ReadAllBytes(Prefix & j & ".zip")
                    Output.Write(Bytes, 0, Bytes.Length)
                Next
            End Using
            Return "OK"
        Catch ex As Exception
            Return ex.Message
        Finally
            For j As Integer = 1 To NumberOfChunks
                If File.Exists(Prefix & j & ".zip") Then File.Delete(Prefix & j & ".zip")
            Next
        End Try
    End Function

    ''' <summary>
    ''' Extracts every file of the zip into Folder (which ends with a separator), replacing files.
    ''' </summary>
    Public Function UnzipFile(ZipPath As String, Folder As String) As String
        Try
            Using Archive As ZipArchive = ZipFile.OpenRead(ZipPath)
                For Each Entry As ZipArchiveEntry In Archive.Entries
                    If Entry.Name <> "" Then Entry.ExtractToFile(Folder & Entry.Name, True)
                Next
            End Using
            Return "OK"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Runs the queries on one SQLite file in one transaction, rolled back on error.
    ''' </summary>
    Public Function SqliteTransac(Queries As List(Of String), ConnectionString As String) As String
        Try
            Using Cnx As New SQLiteConnection(ConnectionString)
                Cnx.Open()
                Using Trans As SQLiteTransaction = Cnx.BeginTransaction, Cmd As New SQLiteCommand("", Cnx, Trans)
                    For Each Query As String In Queries
                        Cmd.CommandText = Query
                        Cmd.ExecuteNonQuery()
                    Next
                    Trans.Commit()
                End Using
            End Using
            Return "OK"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Fills ListOfFiles with the dated copies "Code [yyyy.MM.dd - 0000000].qdb" of Folder that
    ''' are not the newest of their code.
    ''' </summary>
    Public Function BuildListOfObsoleteTarif(Folder As String) As String
        ListOfFiles.Clear()
        Try
            Dim Dated As New Regex("^(.+) \[\d{4}\.\d{2}\.\d{2} - \d{7,}\]\.qdb$", RegexOptions.IgnoreCase)
            Dim Files As List(Of FileInfo) = New DirectoryInfo(Folder).GetFiles("*.qdb").Where(Function(f) Dated.IsMatch(f.Name)).OrderBy(Function(f) f.Name, StringComparer.Ordinal).ToList
            For i As Integer = 0 To Files.Count - 2
                If Dated.Match(Files(i).Name).Groups(1).Value = Dated.Match(Files(i + 1).Name).Groups(1).Value Then ListOfFiles.Add(Files(i))
            Next
            Return "OK"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

#End Region

#Region "SQL Server et configurateurs"

    ''' <summary>
    ''' The collation of a database of the tariff server.
    ''' </summary>
    Public Function VerifyCollation(DatabaseName As String) As String
        Try
            Using Cnx As New SqlConnection(cnxTarifV7.ConnectionString), Cmd As New SqlCommand("SELECT collation_name FROM sys.databases WHERE name = @name", Cnx)
                Cmd.Parameters.AddWithValue("@name", DatabaseName)
                Cnx.Open()
                Return Convert.ToString(Cmd.ExecuteScalar)
            End Using
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Removes one manufacturer (articles, MT/WF rows, rebates, published entry and its tree) from
    ''' the tariff SQL Server database in one transaction.
    ''' </summary>
    Public Function DeleteManFromSQLDatabase(Code As String) As String
        Try
            Using Cnx As New SqlConnection(cnxTarifV7.ConnectionString)
                Cnx.Open()
                Using Trans As SqlTransaction = Cnx.BeginTransaction
                    Dim Cmd As New SqlCommand("", Cnx, Trans)
                    Cmd.CommandTimeout = IniElements.SqlTimeOut
                    Cmd.Parameters.AddWithValue("@code", Code)
                    For Each Query As String In {
                        "DELETE FROM ColumnsDataMT WHERE IDInArticles IN (SELECT RowID FROM Articles WHERE Manufacturer = @code)",
                        "DELETE FROM ColumnsDataWF WHERE IDInArticles IN (SELECT RowID FROM Articles WHERE Manufacturer = @code)",
                        "DELETE FROM Articles WHERE Manufacturer = @code",
                        "DELETE FROM Rebates WHERE ManufacturerCode = @code",
                        "DELETE FROM Rebates_Header WHERE ManufacturerCode = @code",
                        "DELETE FROM TreeTable WHERE TreeID IN (SELECT TreeID FROM QDVPublishedDatabases WHERE name = @code)",
                        "DELETE FROM QDVPublishedDatabases WHERE name = @code"}
                        Cmd.CommandText = Query
                        Cmd.ExecuteNonQuery()
                    Next
                    Trans.Commit()
                End Using
            End Using
            Return "OK"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Applies the equivalence table ElecIDV7Folder\Equiv_V2.xlsx (from row 5: column C a
    ''' manufacturer code, column D the code to use instead) to the table GroupArticles of a
    ''' configurator file, and notes each change in Equiv_LogV7.txt.
    ''' </summary>
    Public Function ApplyEquiv_V7(GrpPath As String) As String
        Try
            Dim Equiv As New Dictionary(Of String, String)
            Dim Wb As IWorkbook = Factory.GetWorkbook(IniElements.ElecIDV7Folder & "Equiv_V2.xlsx")
            Dim Ws As IWorksheet = Wb.Sheets(0)
            For Row As Integer = 5 To Ws.UsedRange.Rows.Row + Ws.UsedRange.RowCount
                Dim OldCode As String = Convert.ToString(Ws.Cells("C" & Row).Value).Trim
                Dim NewCode As String = Convert.ToString(Ws.Cells("D" & Row).Value).Trim
                If OldCode <> "" AndAlso NewCode <> "" AndAlso NewCode <> OldCode Then Equiv(OldCode) = NewCode
            Next
            Wb.Close()

            Dim Log As New StringBuilder
            Using Cnx As New SQLiteConnection("Data Source=" & GrpPath & ";FailIfMissing=True")
                Cnx.Open()
                Dim Changes As New Dictionary(Of Long, String)
                Using Cmd As New SQLiteCommand("SELECT rowid, Manufacturer, Reference FROM GroupArticles", Cnx), Reader As SQLiteDataReader = Cmd.ExecuteReader
                    While Reader.Read
                        Dim Man As String = Convert.ToString(Reader(1)).Trim
                        If Not Equiv.ContainsKey(Man) Then Continue While
                        Changes(Reader.GetInt64(0)) = Equiv(Man)
                        Log.AppendLine(GrpPath & " : " & Convert.ToString(Reader(2)) & " " & Man & " -> " & Equiv(Man))
                    End While
                End Using
                Using Trans As SQLiteTransaction = Cnx.BeginTransaction, Cmd As New SQLiteCommand("UPDATE GroupArticles SET Manufacturer = @man WHERE rowid = @id", Cnx, Trans)
                    For Each Change As KeyValuePair(Of Long, String) In Changes
                        Cmd.Parameters.Clear()
                        Cmd.Parameters.AddWithValue("@man", Change.Value)
                        Cmd.Parameters.AddWithValue("@id", Change.Key)
                        Cmd.ExecuteNonQuery()
                    Next
                    Trans.Commit()
                End Using
            End Using
            If Log.Length > 0 Then File.AppendAllText(AppDataFolderForWinID & "Equiv_LogV7.txt", Log.ToString)
            Return "OK"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Copies the rows of a SQLite query into a table of the configurator SQL Server database in one
    ''' transaction, after running DeleteSql. Fixed gives the columns whose value is the same on every
    ''' row (also the parameters of DeleteSql).
    ''' </summary>
    Private Function CopyToElecIDDatabase(SourceFile As String, SelectSql As String, DeleteSql As String, Table As String, Fixed As Dictionary(Of String, Object)) As String
        Try
            Using Src As New SQLiteConnection("Data Source=" & SourceFile & ";FailIfMissing=True"), Dst As New SqlConnection(cnxElecIDV7.ConnectionString)
                Src.Open()
                Dst.Open()
                Using Trans As SqlTransaction = Dst.BeginTransaction
                    Dim Cmd As New SqlCommand(DeleteSql, Dst, Trans)
                    Cmd.CommandTimeout = IniElements.SqlTimeOut
                    For Each Value As KeyValuePair(Of String, Object) In Fixed
                        Cmd.Parameters.AddWithValue("@" & Value.Key, Value.Value)
                    Next
                    Cmd.ExecuteNonQuery()
                    Using SrcCmd As New SQLiteCommand(SelectSql, Src), Reader As SQLiteDataReader = SrcCmd.ExecuteReader
                        Dim Columns As New List(Of String)(Fixed.Keys)
                        For i As Integer = 0 To Reader.FieldCount - 1
                            Columns.Add(Reader.GetName(i))
                        Next
                        Cmd.CommandText = "INSERT INTO " & Table & " (" & String.Join(", ", Columns) & ") VALUES (@" & String.Join(", @", Columns) & ")"
                        While Reader.Read
                            Cmd.Parameters.Clear()
                            For Each Value As KeyValuePair(Of String, Object) In Fixed
                                Cmd.Parameters.AddWithValue("@" & Value.Key, Value.Value)
                            Next
                            For i As Integer = 0 To Reader.FieldCount - 1
                                Cmd.Parameters.AddWithValue("@" & Reader.GetName(i), Reader.GetValue(i))
                            Next
                            Cmd.ExecuteNonQuery()
                        End While
                    End Using
                    Trans.Commit()
                End Using
            End Using
            Return "OK"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Copies the configurator ElecIDV7Folder\Name.GRP into the table GroupArticles of the
    ''' configurator database, replacing the earlier copy of the same configurator code.
    ''' </summary>
    Public Function TransfertElecIDV7(Name As String, Code As String) As String
        Return CopyToElecIDDatabase(IniElements.ElecIDV7Folder & Name & ".GRP",
            "SELECT Manufacturer, Reference, Description, Quantity FROM GroupArticles",
            "DELETE FROM GroupArticles WHERE ConfiguratorCode = @ConfiguratorCode", "GroupArticles",
            New Dictionary(Of String, Object) From {{"ConfiguratorCode", Code}, {"ConfiguratorName", Name}})
    End Function

    ''' <summary>
    ''' Copies the articles of TarifV7Folder\Base temps.qdb with their workforce data into the table
    ''' BaseTemps of the configurator database, replacing the earlier copy.
    ''' </summary>
    Public Function TransfertBaseTemps() As String
        Return CopyToElecIDDatabase(IniElements.TarifV7Folder & "Base temps.qdb",
            "SELECT A.Reference, A.Description, A.Family, A.Unit, WF.SetOfFields, WF.TimePerUnit, WF.TimeKindID, WF.CoefficientWF, " &
            "WF.ForcedSellingCoefficientWF, WF.ForcedSellingPricePerUnitWF, WF.CurrencyOfForcedPriceWF, WF.TakeForcedSellingPriceWF " &
            "FROM Articles AS A LEFT JOIN ColumnsDataWF AS WF ON WF.IDInArticles = A.RowID",
            "DELETE FROM BaseTemps", "BaseTemps", New Dictionary(Of String, Object))
    End Function

#End Region

End Module
