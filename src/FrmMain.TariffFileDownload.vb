' Downloads the tariff catalogs tagged for loading, together with a shared rebate file, into the
' V7 tariff folder, and turns each catalog into a dated, versioned SQLite database. For each
' catalog it fetches the numbered chunks, reassembles and unzips them, and merges in user data
' from the newest earlier copy. It then writes the rebate date and version, renames the file, runs
' the optional field-set remappings, may prune older copies and rewrites the local catalog list
' file. Most failures ask whether to go on: Yes jumps to the NextCatalog label and No jumps to
' EndOfDownload, whose cleanup runs on every exit. State is shared through ResCatalogList, the
' grid rows, LocCatalogList, the SqliteCnx and sqliteCmd fields and ThereAreOldFiles.
Imports System.Data.SQLite
Imports System.IO
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports WinID_V5.GeneralDeclarations

Partial Public Class FrmMain
    Inherits RadRibbonForm

    ''' <summary>
    ''' Catalog entries are matched to grid rows by position, so ResCatalogList must be in the same
    ''' order as GridView.Rows. TarifV7Folder is joined to file names with no separator added, so it
    ''' has to end with one.
    ''' </summary>
    Private Sub DownloadTarifIDV7()

        ProgressBar1.Minimum = 0
        ProgressBar1.Value1 = 0
        UpdateCounter()
        ' One step is added beyond ProgressbarCalculation's count. The rebate stage below advances
        ' Value1 once before the catalog loop, and each catalog tagged LOAD advances it once more.
        ProgressBar1.Maximum = ProgressbarCalculation() + 1
        Dim HasRebates As Boolean = False
        ' A local Rebates.qdbr turns on three steps: the timestamped backup, the .old snapshot
        ' around the web download and the per-catalog rebate merge.
        If File.Exists(IniElements.TarifV7Folder & "Rebates.qdbr") Then HasRebates = True

        Dim FieldList As New List(Of String)
        FieldList.Clear()
        ' These column names go unchanged to MixArticlesForSqlite for every catalog that has an
        ' earlier copy to merge from.
        FieldList.Add("ForcedSellingPricePerUnit") : FieldList.Add("CurrencyOfForcedPrice") : FieldList.Add("TakeForcedSellingPrice") : FieldList.Add("EmbeddedExcel") : FieldList.Add("EmbeddedWord") : FieldList.Add("MaterialKindID") : FieldList.Add("Rebate")
        FieldList.Add("CoefficientMT") : FieldList.Add("ForcedSellingCoefficientMT") : FieldList.Add("ForcedSellingPricePerUnitMT") : FieldList.Add("CurrencyOfForcedPriceMT") : FieldList.Add("TakeForcedSellingPriceMT")
        FieldList.Add("TimePerUnit") : FieldList.Add("TimeKind") : FieldList.Add("ExtendNum01")

        ProgressBar1.Text = "CHARGEMENT DES FAMILLES REMISES"
        ProgressBar1.Value1 += 1
        Application.DoEvents()
        If HasRebates Then
            Dim NewDate As DateTime = Now
            ' The 24-hour timestamp makes the backup names sort by time; a second run within the
            ' same second replaces the backup it made.
            Dim SaveFileName As String = NewDate.ToString("yyyy-MM-dd HH-mm-ss")
            File.Copy(IniElements.TarifV7Folder & "\Rebates.qdbr", IniElements.TarifV7Folder & "\Rebates " & SaveFileName & ".sav", True)
            Dim OldFilesInfo As New DirectoryInfo(IniElements.TarifV7Folder)
            Dim FileName As String = Nothing
            Dim OldFiles As New List(Of String)
            For Each OldFile As FileInfo In OldFilesInfo.GetFiles()
                FileName = OldFile.Name
                ' Every file in the folder whose name contains ".sav" is counted, not only rebate
                ' backups, so any such file takes part in the pruning below.
                If FileName.Contains(".sav") Then
                    OldFiles.Add(FileName)
                End If
            Next
            ' Sorting ascending and then reversing puts names that start with "Rebates " and a
            ' year-first timestamp newest first.
            OldFiles.Sort()
            OldFiles.Reverse()
            ' Walking down from the last index to 5 deletes everything past the first five
            ' entries, so the five newest backups remain. With eight .sav files, indexes 7, 6 and
            ' 5 (the three oldest) are removed. With five or fewer, the loop does not run.
            For i As Integer = OldFiles.Count - 1 To 5 Step -1
                File.Delete(IniElements.TarifV7Folder & OldFiles.Item(i))
            Next
            Try
                ' Rebates.qdbr is refreshed from this .old snapshot after a successful download.
                ' If the snapshot cannot be written, the whole run stops before anything is
                ' downloaded.
                File.Copy(IniElements.TarifV7Folder & "Rebates.qdbr", IniElements.TarifV7Folder & "Rebates.old", True)
            Catch ex As Exception
                RadMessageBox.Show("ERREUR SUR LE FICHIER REMISE", "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error, ex.Message)
                GoTo EndOfDownload
            End Try
        End If
        ' A failed rebate download is only reported. The Else branch holding the whole catalog
        ' loop is skipped, and control falls through to the end-of-download cleanup.
        ResultFromFunction = Functions.DownloadFile(IniElements.WebAdressForTarif & "Rebates.htm", IniElements.TarifV7Folder & "RebatesFromWeb.qdbr", True, True)
        If ResultFromFunction <> "OK" Then
            RadMessageBox.Show("ERREUR DE CHARGEMENT", "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error, ResultFromFunction)
        Else
            If HasRebates Then
                ' With a local rebate file, RebatesFromWeb.qdbr is overwritten with the content of
                ' Rebates.qdbr. Rebates.qdbr is then refreshed from the .old snapshot taken before
                ' the download. These two files are the pair given to MixRebatesForSqlite for each
                ' catalog.
                File.Copy(IniElements.TarifV7Folder & "Rebates.qdbr", IniElements.TarifV7Folder & "RebatesFromWeb.qdbr", True)
                File.Copy(IniElements.TarifV7Folder & "Rebates.old", IniElements.TarifV7Folder & "Rebates.qdbr", True)
                If File.Exists(IniElements.TarifV7Folder & "Rebates.old") Then File.Delete(IniElements.TarifV7Folder & "Rebates.old")
            End If
            Dim HasObsolete As Boolean = False
            Dim i As Short = 0
            ' i is the GridView row index of the current entry. It is advanced at NextCatalog for
            ' every entry, whatever its tag, so skips and failures keep it in step.
            For Each CurrentDesc As Description In ResCatalogList
                Dim SelectedDesc As Description = CurrentDesc
                ' Entries tagged DEL are only noted here; they are offered for removal once the
                ' loop ends.
                If SelectedDesc.Tag = "DEL" Then HasObsolete = True
                If SelectedDesc.Tag = "LOAD" Then
                    ' From i = 6 on, the grid scrolls to row i - 5 so the selected row stays in
                    ' view. Earlier rows are selected without scrolling.
                    If i > 5 Then GridView.TableElement.ScrollToRow(i - 5)
                    GridView.Rows(i).IsSelected = True
                    ProgressBar1.Value1 += 1
                    Dim Code As String = SelectedDesc.Code
                    Dim NameHtml As String = Code & ".htm"
                    Dim NameZip As String = Code & ".zip"
                    Dim NameQdb As String = Code & ".qdb"
                    ProgressBar1.Text = "CHARGEMENT DE " & SelectedDesc.Name
                    ProgressBar1.Refresh()
                    Application.DoEvents()
                    ' Leftover Code.htm and Code.zip files are removed first, so that reassembly
                    ' writes a fresh Code.zip.
                    If File.Exists(IniElements.TarifV7Folder & NameHtml) Then File.Delete(IniElements.TarifV7Folder & NameHtml)
                    If File.Exists(IniElements.TarifV7Folder & NameZip) Then File.Delete(IniElements.TarifV7Folder & NameZip)
                    ' ProgressBar2 shows chunk j of NumberOfChunks. When NumberOfChunks is 0 or
                    ' less, nothing is fetched, and Reassemble still runs with that count.
                    For j As Integer = 1 To SelectedDesc.NumberOfChunks
                        ProgressBar2.Maximum = SelectedDesc.NumberOfChunks : ProgressBar2.Value1 = j : ProgressBar2.Text = "Chargement partie " & j & "/" & SelectedDesc.NumberOfChunks
                        ProgressBar2.Refresh()
                        Application.DoEvents()
                        ' Chunk j is fetched from Code_j.htm under the tariff web address and
                        ' saved locally as Code_j.zip.
                        ResultFromFunction = Functions.DownloadFile(IniElements.WebAdressForTarif & SelectedDesc.Code & "_" & j & ".htm", IniElements.TarifV7Folder & SelectedDesc.Code & "_" & j & ".zip", False, False)
                        If ResultFromFunction <> "OK" Then
                            Dim rep As DialogResult = RadMessageBox.Show("ERREUR DE CHARGEMENT" &
                                                               vbCrLf & "Voulez-vous continuer ?", "ERROR", MessageBoxButtons.YesNo, RadMessageIcon.Error, ResultFromFunction)
                            ' Every failure prompt in the loop works the same way. Yes skips the
                            ' rest of this catalog and goes to NextCatalog, leaving its Tag
                            ' unchanged. No ends the run through EndOfDownload.
                            If rep = DialogResult.Yes Then
                                GoTo NextCatalog
                            Else
                                GoTo EndOfDownload
                            End If
                        End If
                    Next
                    ' Reassemble builds Code.zip from the chunk files, using the chunk count,
                    ' ChunkSize and LastChunkSize from the catalog description.
                    ResultFromFunction = Functions.Reassemble(IniElements.TarifV7Folder & SelectedDesc.Code & ".zip", SelectedDesc.NumberOfChunks, SelectedDesc.ChunkSize, SelectedDesc.LastChunkSize)
                    If ResultFromFunction <> "OK" Then
                        Dim rep As DialogResult = RadMessageBox.Show("ERREUR DE REASSEMBLAGE DES FICHERS" &
                                                           vbCrLf & "Voulez-vous continuer ?", "ERROR", MessageBoxButtons.YesNo, RadMessageIcon.Error, ResultFromFunction)
                        If rep = DialogResult.Yes Then
                            GoTo NextCatalog
                        Else
                            GoTo EndOfDownload
                        End If
                    End If
                    ' The archive is unpacked into the tariff folder itself, and the code that
                    ' follows expects it to have produced Code.qdb.
                    ResultFromFunction = Functions.UnzipFile(IniElements.TarifV7Folder & SelectedDesc.Code & ".zip", IniElements.TarifV7Folder)
                    If ResultFromFunction <> "OK" Then
                        Dim rep As DialogResult = RadMessageBox.Show("ERREUR DE DECOMPRESSION" &
                                                           vbCrLf & "Voulez-vous continuer ?", "ERREUR", MessageBoxButtons.YesNo, RadMessageIcon.Error, ResultFromFunction)
                        If rep = DialogResult.Yes Then
                            GoTo NextCatalog
                        Else
                            GoTo EndOfDownload
                        End If
                    End If

                    Dim TmpSQLite As New SQLiteConnection
                    If TmpSQLite.State = ConnectionState.Open Then TmpSQLite.Close()
                    TmpSQLite.ConnectionString = "datasource=" & IniElements.TarifV7Folder & NameQdb
                    Dim TmpSqliteCmd As New SQLiteCommand("", TmpSQLite)
                    Try
                        TmpSQLite.Open()
                        TmpSqliteCmd.CommandText = "SELECT VariableValue FROM SettingsTable WHERE VariableName = '#REBATESDATE#'"
                        ' The fresh file's rebate date and version go into the shared
                        ' GeneralDeclarations values. Only SQLiteException is caught; other errors
                        ' leave the method. Finally closes the connection however the block is
                        ' left, including the GoTo jumps.
                        GeneralDeclarations.DateOfRebates = TmpSqliteCmd.ExecuteScalar
                        TmpSqliteCmd.CommandText = "SELECT VariableValue FROM SettingsTable WHERE VariableName = '#REBATESVERSION#'"
                        '20230715 - modif integer en long car dépassement de capacité
                        GeneralDeclarations.VersionOfRebates = TmpSqliteCmd.ExecuteScalar
                    Catch ex As System.Data.SQLite.SQLiteException
                        Dim Rep As DialogResult = RadMessageBox.Show("ERREUR DE RECUPERATION." & dblcrlf & "Voulez-vous continuer ?", "WIN ID", MessageBoxButtons.YesNo, RadMessageIcon.Error, ex.Message)
                        If Rep = DialogResult.Yes Then
                            GoTo NextCatalog
                        Else
                            GoTo EndOfDownload
                        End If
                    Finally
                        TmpSQLite.Close()
                        TmpSqliteCmd.Dispose()
                    End Try
                    ' The pattern finds earlier renamed copies, named "Code [date - version].qdb"
                    ' further down. The fresh Code.qdb has no " [" and is not matched.
                    ' Directory.GetFiles treats only * and ? as wildcards, so "[" is literal.
                    Dim oldfiles() As String = System.IO.Directory.GetFiles(IniElements.TarifV7Folder, Code & " [*.qdb")
                    Dim CurrentFile As String = Nothing
                    If oldfiles.Count > 0 Then
                        ' Two or more earlier copies set ThereAreOldFiles. This method reads the
                        ' flag after the loop but never clears it.
                        If oldfiles.Count > 1 Then ThereAreOldFiles = True
                        ProgressBar1.Text = "RECUPERATION DES DONNEES UTILISATEUR POUR " & SelectedDesc.Name
                        ProgressBar1.Refresh()
                        Application.DoEvents()
                        ' Max compares names as text. The date is year first and the version is
                        ' zero-padded to seven digits, so the highest name has the latest date,
                        ' then the highest version. "X [d - 0000012].qdb" beats "X [d -
                        ' 0000009].qdb", whereas unpadded, "12" would lose to "9".
                        CurrentFile = oldfiles.Max
                        oldfiles = Nothing
                        Dim MixResult As String = Nothing
                        ' The mix works between the fresh Code.qdb and the chosen earlier copy,
                        ' using FieldList. The file kept afterwards is CurrentFile's content,
                        ' because it is later copied over Code.qdb.
                        MixResult = Mixing.MixArticlesForSqlite(IniElements.TarifV7Folder & NameQdb, CurrentFile, FieldList)
                        If MixResult <> "OK" Then
                            Dim rep As DialogResult = RadMessageBox.Show("ERREUR DE RECUPERATION DES DONNEES" & dblcrlf & "Voulez-vous continuer ?", "ERREUR", MessageBoxButtons.YesNo, RadMessageIcon.Error, MixResult)
                            If rep = DialogResult.No Then
                                GoTo EndOfDownload
                            Else
                                GoTo NextCatalog
                            End If
                        End If
                    End If
                    SqliteCnx = New SQLiteConnection("Data Source=" & IniElements.TarifV7Folder & NameQdb)
                    sqliteCmd = New SQLiteCommand("", SqliteCnx)
                    ' These locals are separate from the GeneralDeclarations values read above.
                    ' They start at 0 and stay 0 if their query fails.
                    Dim DateOfRebates As Double = 0
                    Dim VersionOfRebates As Long
                    Dim IsGaltenex As Boolean = False
                    'RECUPERATION DES INFORMATIONS TARIF POUR MODIFIER D'EVENTUEL CATALOGUES EXCEPTIONNELS (13/02/2023)
                    Try
                        ' Any failure in this block is swallowed. Values read before the failure
                        ' are kept, the rest stay 0 or False, and the run goes on with them.
                        SqliteCnx.Open()
                        sqliteCmd.CommandText = "SELECT VariableValue FROM SettingsTable WHERE VariableName = '#REBATESDATE#'"
                        DateOfRebates = sqliteCmd.ExecuteScalar
                        sqliteCmd.CommandText = "SELECT VariableValue FROM SettingsTable WHERE VariableName = '#REBATESVERSION#'"
                        '20230715 - modif integer en long car dépassement de capacité
                        VersionOfRebates = sqliteCmd.ExecuteScalar
                        sqliteCmd.CommandText = "SELECT VariableText FROM SettingsTable WHERE VariableName = '#PROVIDER#'"
                        ' Only this provider value gets the settings defaults inserted further
                        ' down.
                        If sqliteCmd.ExecuteScalar = "GALTENEX" Then IsGaltenex = True
                    Catch ex As Exception
                    Finally
                        sqliteCmd.Dispose()
                        SqliteCnx.Close()
                    End Try
                    ' When an earlier copy was merged, it replaces the fresh Code.qdb, so the file
                    ' renamed below carries the user data. The date and version read from the
                    ' fresh file are then written into it.
                    If Not IsNothing(CurrentFile) Then File.Copy(CurrentFile, IniElements.TarifV7Folder & NameQdb, True)
                    SqliteCnx = New SQLiteConnection("Data Source=" & IniElements.TarifV7Folder & NameQdb)
                    sqliteCmd = New SQLiteCommand("", SqliteCnx)
                    Try
                        SqliteCnx.Open()
                        ' The Double is written as a bare SQL literal, so a comma decimal
                        ' separator from the current culture is turned into a point: 2460141,5
                        ' becomes 2460141.5.
                        sqliteCmd.CommandText = "UPDATE SettingsTable SET VariableValue = " & DateOfRebates.ToString.Replace(",", ".") & " WHERE VariableName = '#REBATESDATE#'"
                        sqliteCmd.ExecuteNonQuery()
                        sqliteCmd.CommandText = "UPDATE SettingsTable SET VariableValue = " & VersionOfRebates & " WHERE VariableName = '#REBATESVERSION#'"
                        sqliteCmd.ExecuteNonQuery()
                    Catch ex As Exception
                        RadMessageBox.Show("Impossible de mettre à jour la date et/ou la version des remises " & vbCrLf & "Les remises risquent de ne pas être importées dans le devis" &
                                                dblcrlf & ex.Message, "ERROR", MessageBoxButtons.OK)
                        ' On this failure the user is not asked. The catalog is skipped, Code.qdb
                        ' keeps its temporary name and the Tag stays unchanged.
                        GoTo NextCatalog
                    Finally
                        sqliteCmd.Dispose()
                        SqliteCnx.Close()
                    End Try
                    ' DateOfRebates is treated as a Julian day number and converted to a calendar
                    ' date for the file name.
                    Dim CreationDate As DateTime = DateTreatment.DateTimeFromJulianDay(DateOfRebates, 0)
                    Dim CreationDateString As String = CreationDate.ToString("yyyy.MM.dd")
                    ' "D7" zero-pads the version to seven digits, so 42 becomes "0000042" and
                    ' names sort by version as text.
                    Dim VersionString As String = VersionOfRebates.ToString("D7")
                    ' This is the name that the " [*.qdb" searches match, both on later runs and
                    ' in the pruning below.
                    Dim NewFileName As String = SelectedDesc.Code & " [" & CreationDateString & " - " & VersionString & "].qdb"
                    Try
                        ' A file already holding the target name is deleted first, because
                        ' RenameFile throws when the destination exists. This can be the earlier
                        ' copy itself when date and version are unchanged; its content was already
                        ' copied into Code.qdb.
                        If File.Exists(IniElements.TarifV7Folder & NewFileName) Then File.Delete(IniElements.TarifV7Folder & NewFileName)
                        My.Computer.FileSystem.RenameFile(IniElements.TarifV7Folder & NameQdb, NewFileName)
                    Catch ex As Exception
                        Dim rep As DialogResult = RadMessageBox.Show("ERREUR SUR LE FICHIER " & NewFileName & dblcrlf & "Voulez vous continuer ?", "WINID", MessageBoxButtons.YesNo, RadMessageIcon.Error, ex.Message)
                        If rep = DialogResult.Yes Then
                            GoTo NextCatalog
                        Else
                            GoTo EndOfDownload
                        End If
                    End Try
                    ' The settings and field-set updates below work on the renamed copy.
                    SqliteCnx.ConnectionString = "Data Source=" & IniElements.TarifV7Folder & NewFileName
                    'MODIFICATION CONNEXION INTERNET GALTENEX V7 (02/02/2023)
                    'Modification connexion internet GALTENEX UNIQUEMENT
                    If IsGaltenex Then
                        ' For this provider, missing settings rows get fixed default values, and
                        ' rows already present keep theirs.
                        Dim SettingsCmd As New SQLiteCommand("", SqliteCnx)
                        Try
                            SqliteCnx.ConnectionString = "Data Source=" & IniElements.TarifV7Folder & NewFileName
                            SqliteCnx.Open()
                            SettingsCmd.CommandText = "SELECT VariableText FROM SettingsTable WHERE VariableName='#BASEKIND#'"
                            ' ExecuteScalar returns Nothing only when no row matches. A row that
                            ' exists with a NULL value is left as it is, and nothing is inserted
                            ' for it.
                            If IsNothing(SettingsCmd.ExecuteScalar) Then
                                SettingsCmd.CommandText = "INSERT INTO SettingsTable (VariableName, VariableText) VALUES ('#BASEKIND#', 'PUBLIC')"
                                SettingsCmd.ExecuteNonQuery()
                            End If
                            SettingsCmd.CommandText = "SELECT VariableText FROM SettingsTable WHERE VariableName='#REQUESTEDDLL#'"
                            If IsNothing(SettingsCmd.ExecuteScalar) Then
                                SettingsCmd.CommandText = "INSERT INTO SettingsTable (VariableName, VariableText) VALUES ('#REQUESTEDDLL#', 'EidClass.dll')"
                                SettingsCmd.ExecuteNonQuery()
                            End If
                            SettingsCmd.CommandText = "SELECT VariableText FROM SettingsTable WHERE VariableName='#PROVIDER#'"
                            If IsNothing(SettingsCmd.ExecuteScalar) Then
                                SettingsCmd.CommandText = "INSERT INTO SettingsTable (VariableName, VariableText) VALUES ('#PROVIDER#', 'GALTENEX')"
                                SettingsCmd.ExecuteNonQuery()
                            End If
                            SettingsCmd.CommandText = "SELECT VariableValue FROM SettingsTable WHERE VariableName='#PROTECTED#'"
                            If IsNothing(SettingsCmd.ExecuteScalar) Then
                                SettingsCmd.CommandText = "INSERT INTO SettingsTable (VariableName, VariableValue) VALUES ('#PROTECTED#', 0)"
                                SettingsCmd.ExecuteNonQuery()
                            End If
                            SettingsCmd.CommandText = "SELECT VariableText FROM SettingsTable WHERE VariableName='#PRODUCTID#'"
                            If IsNothing(SettingsCmd.ExecuteScalar) Then
                                SettingsCmd.CommandText = "INSERT INTO SettingsTable (VariableName, VariableText) VALUES ('#PRODUCTID#', 'TID')"
                                SettingsCmd.ExecuteNonQuery()
                            End If
                        Catch ex As Exception
                            ' A failure here is reported but does not stop the catalog.
                            RadMessageBox.Show("Impossible de mettre à jour les informations de sécurité", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Error, ex.Message)
                        Finally
                            SettingsCmd.Dispose()
                            SqliteCnx.Close()
                        End Try
                    End If
                    'FIN MODIFICATION CONNEXION INTERNET GALTENEX V7 (02/02/2023)

                    If chkApplyMTCorrespondance.Checked = True Then
                        Dim FieldNamesCmd As New SQLiteCommand("", SqliteCnx)
                        Dim FieldNamesReader As SQLiteDataReader
                        Dim queryList As New List(Of String)
                        Dim SuffixForFieldID As String
                        SqliteCnx.Open()
                        ' Rows of the original MT field set are read first, to build one ColumnID
                        ' rename per row. Quotes in text-box values are doubled to fit the SQL
                        ' literal.
                        FieldNamesCmd.CommandText = "SELECT ColumnId, SetOfFields FROM FieldNames WHERE SetOFFields = '" & txtOriginalMTSetOfField.Text.Trim.Replace("'", "''") & "'"
                        FieldNamesReader = FieldNamesCmd.ExecuteReader
                        Do While FieldNamesReader.Read
                            ' The suffix runs from the first underscore on. With original "MT1",
                            ' destination "MT2" and ColumnID "MT1_Price", the suffix is "_Price",
                            ' and "MT1_Price" is renamed to "MT2_Price". Every ColumnID in the set
                            ' needs an underscore: otherwise IndexOf returns -1 and Substring
                            ' throws.
                            SuffixForFieldID = FieldNamesReader.Item("ColumnID").ToString.Substring(FieldNamesReader.Item("ColumnID").ToString.IndexOf("_"))
                            queryList.Add("UPDATE FieldNames SET ColumnID = '" & (txtDestinationMTSetOfField.Text.Trim & SuffixForFieldID).Replace("'", "''") & "' WHERE ColumnID = '" & (txtOriginalMTSetOfField.Text.Trim & SuffixForFieldID).Replace("'", "''") & "'")
                        Loop
                        FieldNamesReader.Dispose()
                        FieldNamesCmd.Dispose()
                        ' The set itself is renamed after the per-column updates in the list.
                        ' Headers are matched with the "{FR}" prefix that the stored names carry.
                        queryList.Add("UPDATE FieldNames SET SetOfFields = '" & txtDestinationMTSetOfField.Text.Trim.Replace("'", "''") & "' WHERE SetOfFields = '" & txtOriginalMTSetOfField.Text.Trim.Replace("'", "''") & "'")
                        queryList.Add("UPDATE FieldNames SET SetOfFieldName = '{FR}" & txtMTDestinationHeader.Text.Trim.Replace("'", "''") & "' WHERE SetOfFieldName = '{FR}" & txtMTOriginalHeader.Text.Trim.Replace("'", "''") & "'")
                        queryList.Add("UPDATE FieldNames SET ParentName = '{FR}" & txtMTDestinationHeader.Text.Trim.Replace("'", "''") & "' WHERE ParentName = '{FR}" & txtMTOriginalHeader.Text.Trim.Replace("'", "''") & "'")
                        queryList.Add("UPDATE ColumnsDataMT SET SetOfFields = '" & txtDestinationMTSetOfField.Text.Trim.Replace("'", "''") & "' WHERE SetOfFields = '" & txtOriginalMTSetOfField.Text.Trim.Replace("'", "''") & "'")
                        ' All updates are run by one SqliteTransac call. On failure, the download
                        ' stops through the end-of-download cleanup.
                        ResultFromFunction = Functions.SqliteTransac(queryList, SqliteCnx.ConnectionString)
                        If ResultFromFunction <> "OK" Then
                            ' A failed transaction ends the whole run, not just this catalog, and
                            ' the user is not asked.
                            MessageBox.Show("ERREUR DE TRANSACTION" & dblcrlf & ResultFromFunction, "ERREUR", MessageBoxButtons.OK, MessageBoxIcon.Error) : SqliteCnx.Close() : GoTo EndOfDownload
                        End If
                        FieldNamesReader.Close()
                        SqliteCnx.Close()
                    End If

                    'modif 20230702
                    If chkApplyWFCorrespondance.Checked Then
                        ' This block repeats the MT remapping, driven by the WF text boxes and
                        ' applied to ColumnsDataWF. A failed transaction here also ends the run.
                        Dim FieldNamesCmd As New SQLiteCommand("", SqliteCnx)
                        Dim FieldNamesReader As SQLiteDataReader
                        Dim queryList As New List(Of String)
                        Dim SuffixForFieldID As String
                        SqliteCnx.Open()
                        FieldNamesCmd.CommandText = "SELECT ColumnId, SetOfFields FROM FieldNames WHERE SetOFFields = '" & txtOriginalWFSetOfField.Text.Trim.Replace("'", "''") & "'"
                        FieldNamesReader = FieldNamesCmd.ExecuteReader
                        Do While FieldNamesReader.Read
                            SuffixForFieldID = FieldNamesReader.Item("ColumnID").ToString.Substring(FieldNamesReader.Item("ColumnID").ToString.IndexOf("_"))
                            queryList.Add("UPDATE FieldNames SET ColumnID = '" & (txtDestinationWFSetOfField.Text.Trim & SuffixForFieldID).Replace("'", "''") & "' WHERE ColumnID = '" & (txtOriginalWFSetOfField.Text.Trim & SuffixForFieldID).Replace("'", "''") & "'")
                        Loop
                        FieldNamesReader.Dispose()
                        FieldNamesCmd.Dispose()
                        queryList.Add("UPDATE FieldNames SET SetOfFields = '" & txtDestinationWFSetOfField.Text.Trim.Replace("'", "''") & "' WHERE SetOfFields = '" & txtOriginalWFSetOfField.Text.Trim.Replace("'", "''") & "'")
                        queryList.Add("UPDATE FieldNames SET SetOfFieldName = '{FR}" & txtWFDestinationHeader.Text.Trim.Replace("'", "''") & "' WHERE SetOfFieldName = '{FR}" & txtWFOriginalHeader.Text.Trim.Replace("'", "''") & "'")
                        queryList.Add("UPDATE FieldNames SET ParentName = '{FR}" & txtWFDestinationHeader.Text.Trim.Replace("'", "''") & "' WHERE ParentName = '{FR}" & txtWFOriginalHeader.Text.Trim.Replace("'", "''") & "'")
                        queryList.Add("UPDATE ColumnsDataWF SET SetOfFields = '" & txtDestinationWFSetOfField.Text.Trim.Replace("'", "''") & "' WHERE SetOfFields = '" & txtOriginalWFSetOfField.Text.Trim.Replace("'", "''") & "'")
                        ResultFromFunction = Functions.SqliteTransac(queryList, SqliteCnx.ConnectionString)
                        If ResultFromFunction <> "OK" Then
                            MessageBox.Show("ERREUR DE TRANSACTION" & dblcrlf & ResultFromFunction, "ERREUR", MessageBoxButtons.OK, MessageBoxIcon.Error) : SqliteCnx.Close() : GoTo EndOfDownload
                        End If
                        FieldNamesReader.Close()
                        ' Here the shared connection and command are disposed rather than closed.
                        ' The next catalog builds new ones before using them.
                        SqliteCnx.Dispose()
                        sqliteCmd.Dispose()
                    End If
                    'FIN modif 20230702

                    'MODIFICATION SUPPRESSION ANCIEN TARIF (20-10-2022)
                    If IniElements.DeleteOldTarif = True Then
                        ' The search is repeated so that it includes the file just renamed.
                        oldfiles = System.IO.Directory.GetFiles(IniElements.TarifV7Folder, Code & " [*.qdb")
                        If oldfiles.Count > 0 Then
                            ' After the ascending sort, every file but the last is deleted. With
                            ' three copies, indexes 0 and 1 go and the highest name stays; a
                            ' single copy deletes nothing.
                            Array.Sort(oldfiles)
                            For u As Integer = 0 To oldfiles.Count - 2
                                Try
                                    File.Delete(oldfiles(u))
                                Catch ex As Exception
                                    Dim testcnx As New SQLiteConnection("Datasource=" & oldfiles(u))
                                    If testcnx.State = ConnectionState.Open Then MsgBox("la connection est ouverte")
                                Finally
                                    ' The second attempt is reported, not thrown: the download goes on.
                                    Try
                                        ' Finally also runs after a first delete that worked.
                                        ' File.Delete does not throw for a missing file, so in
                                        ' that case this retry does nothing.
                                        File.Delete(oldfiles(u))
                                    Catch ex As Exception
                                        RadMessageBox.Show("ERREUR SUR LE FICHIER " & oldfiles(u), "WINID", MessageBoxButtons.OK, RadMessageIcon.Error, ex.Message)
                                    End Try
                                End Try
                            Next
                        End If
                    End If
                    'FIN MODIFICATION SUPPRESSION ANCIEN TARIF

                    If File.Exists(IniElements.TarifV7Folder & NameHtml) Then File.Delete(IniElements.TarifV7Folder & NameHtml)
                    If File.Exists(IniElements.TarifV7Folder & NameZip) Then File.Delete(IniElements.TarifV7Folder & NameZip)
                    If HasRebates Then
                        ProgressBar1.Text = "TRAITEMENT DES REMISES POUR " & SelectedDesc.Name
                        ProgressBar1.Refresh()
                        Application.DoEvents()
                        ' Rebates are mixed between RebatesFromWeb.qdbr and Rebates.qdbr for this
                        ' catalog's code, once per catalog. A failure is shown, and the catalog is
                        ' still marked as loaded below.
                        ResultFromFunction = Mixing.MixRebatesForSqlite(IniElements.TarifV7Folder & "RebatesFromWeb.qdbr", IniElements.TarifV7Folder & "Rebates.qdbr", SelectedDesc.Code)
                        If ResultFromFunction <> "OK" Then
                            RadMessageBox.Show("ERREUR DANS LA RECUPERATION DES REMISES", "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error, ResultFromFunction)
                        End If
                    End If
                    'modif 20230717
                    Dim indexResCatList As Short = LocCatalogList.FindIndex(Function(x) x.Code = Code)
                    ' A new code is added, while an existing entry only receives the new TarifDate
                    ' and Version.
                    If indexResCatList = -1 Then
                        LocCatalogList.Add(SelectedDesc)
                    Else
                        Dim NewLocCat As Description = LocCatalogList(indexResCatList)
                        NewLocCat.TarifDate = SelectedDesc.TarifDate : NewLocCat.Version = SelectedDesc.Version
                    End If
                    ' Code equals SelectedDesc.Code, so this second lookup always finds the entry
                    ' handled just above and never adds a duplicate.
                    Dim IndexSelectedDesc As Short = LocCatalogList.FindIndex(Function(x) x.Code = SelectedDesc.Code)
                    If IndexSelectedDesc = -1 Then
                        LocCatalogList.Add(SelectedDesc)
                    Else
                        Dim NewLocCat As Description = LocCatalogList(IndexSelectedDesc)
                        NewLocCat.TarifDate = SelectedDesc.TarifDate : NewLocCat.Version = SelectedDesc.Version
                    End If
                    LocCatalogList = LocCatalogList.OrderBy(Function(x) x.Code).ToList
                    ' The list is sorted by code before it is written to BrowserFromLocal.txt.
                    Functions.WriteBrowser(IniElements.TarifV7Folder & "BrowserFromLocal.txt", LocCatalogList)
                    ' Setting Tag to NOTHING and clearing Selected keep this catalog from being
                    ' loaded again by a later pass over the list.
                    SelectedDesc.CatIcone = My.Resources.NothingBase
                    SelectedDesc.Selected = False
                    SelectedDesc.Tag = "NOTHING"
                    GridView.MasterTemplate.Refresh()
                End If
NextCatalog:
                i += 1
                UpdateCounter()
            Next

            If HasObsolete = True Then
                ' With Yes, FrmDeleteObsoletes lets the user choose which obsolete catalogs to
                ' remove; nothing is deleted automatically.
                Dim rep2 As DialogResult = RadMessageBox.Show("FABRICANTS OBSOLETES DETECTES" & dblcrlf & "Cliquer sur détails pour voir comment faire", "Win ID", MessageBoxButtons.YesNo, RadMessageIcon.Info, "Les fabricants non publiés (ou obsolètes) ne sont pas supprimés automatiquement du répertoire de téléchargement permettant à l'utilisateur de conserver certains catalogues même si les prix ne sont plus à jour." & vbCrLf & "Si vous choisissez OUI, vous aurez la possibilité de sélectionner les fabricants à supprimer ou à conserver.")
                If rep2 = DialogResult.Yes Then
                    Dim FrmDel As New FrmDeleteObsoletes
                    FrmDel.ShowDialog()
                End If
            End If
            ' The flag is set when any catalog in this or an earlier run had more than one earlier
            ' copy.
            If ThereAreOldFiles Then
                RadMessageBox.Show("ATTENTION : TARIFS EN PLUSIEURS EXEMPLAIRES", "Win ID", MessageBoxButtons.OK, RadMessageIcon.Info)
            End If
        End If
EndOfDownload:
        ' Every path ends here, including failures before the catalog loop, so the temporary web
        ' rebate file is removed and both progress bars are reset.
        If File.Exists(IniElements.TarifV7Folder & "RebatesFromWeb.qdbr") Then File.Delete(IniElements.TarifV7Folder & "RebatesFromWeb.qdbr")
        ProgressBar1.Text = "FIN DE TELECHARGEMENT"
        ProgressBar1.Value1 = 0
        ProgressBar2.Value1 = 0 : ProgressBar2.Text = Nothing

    End Sub

End Class
