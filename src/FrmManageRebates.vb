' Loads manufacturer rebates into a spreadsheet view from either a local SQLite file or a SQL
' Server database, lets the user edit only the rebate column, and writes the rebates back. Loading
' fills a template workbook from row 4 and writes the manufacturer code and name only on the first
' row of each manufacturer. Saving and the integrity check depend on that layout: they carry the
' last seen code down through blank rows using the shared ManCode field. An exported workbook can
' be edited outside and imported again, but only after a key check shows it matches the current
' sheet row for row. Edits in the view set flgSave, and quitting offers to save when it is set.
Imports System.Data.SQLite
Imports System.Data.SqlClient
Imports Telerik.WinControls

Public Class FrmManageRebates
    ''' <summary>
    ''' Points at Rebates.qdbr in the configured folder. Each method opens and closes it around its
    ''' own work instead of keeping it open.
    ''' </summary>
    Dim cnxRebatesForSqlite As New SQLiteConnection("Datasource= " & IniElements.TarifV7Folder & "Rebates.qdbr")
    Dim SqliteCmdForRebates As New SQLiteCommand("", cnxRebatesForSqlite)
    ''' <summary>
    ''' Wb and Ws start as the blank template. Loading, switching source and importing replace them,
    ''' and every other method reads whatever sheet they hold at that moment.
    ''' </summary>
    Dim Wb As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook(IO.Path.Combine(AppFolder, "Rebates.xlsx"))
    Dim Ws As SpreadsheetGear.IWorksheet = Wb.Sheets(0)
    ''' <summary>
    ''' Last manufacturer code met while walking the rows. It is kept between calls and is reused
    ''' for any row whose column B is empty.
    ''' </summary>
    Dim ManCode As String = Nothing
    ''' <summary>
    ''' Set by every finished cell edit and by a failed import save. btnQuit prompts to save only
    ''' when it is True.
    ''' </summary>
    Dim flgSave As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub FrmManageRebates_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The real work waits for the timer so the form can appear before the connection probes
        ' block.
        TimerLoad.Enabled = True
    End Sub
    Private Sub TimerLoad_Tick(sender As Object, e As EventArgs) Handles TimerLoad.Tick
        ' Disabled first so the probe runs only once.
        TimerLoad.Enabled = False
        wbView.ActiveSheet.Name = "Remises"
        wbView.ActiveWorkbookSet.BackgroundCalculation = False
        lblWait.Visible = True
        lblWait.BringToFront()
        ' DoEvents lets the wait label paint before the blocking Open calls below.
        Application.DoEvents()
        Try
            ' Opening and then closing only probes the source. On failure the matching radio
            ' button is disabled so that source cannot be chosen.
            cnxRebatesForSqlite.Open()
            rbnSqlite.Text = IniElements.TarifV7Folder
        Catch ex As Exception
            rbnSqlite.Enabled = False
            rbnSqlite.Text = "Répertoire ou fichier remises introuvable"
        Finally
            cnxRebatesForSqlite.Close()
        End Try
        Try
            If Trim(IniElements.TarifV7_DB_Server <> "") Then
                cnxTarifV7.Open()
                rbnSqlServer.Text = "Instance :  " & IniElements.TarifV7_DB_Server & " - Base de données : " & IniElements.TarifV7_DB_Name
            Else
                rbnSqlServer.Enabled = False
                rbnSqlServer.Text = "N/A"
            End If
        Catch ex As Exception
            rbnSqlServer.Enabled = False
            rbnSqlServer.Text = "Base de données introuvable ou connexion impossible"
        Finally
            cnxTarifV7.Close()
        End Try
        lblWait.SendToBack()
        lblWait.Visible = False
        Application.DoEvents()
    End Sub
    Private Sub rbnSqlite_CheckStateChanged(sender As Object, e As EventArgs) Handles rbnSqlite.CheckStateChanged
        ' Switching source reloads the blank template and disables the buttons that need loaded
        ' data, so Load must be clicked again before export, import, check or save.
        Wb = SpreadsheetGear.Factory.GetWorkbook(IO.Path.Combine(AppFolder, "Rebates.xlsx"))
        Ws = Wb.Sheets(0)
        btnExportExcel.Enabled = False
        btnImportExcel.Enabled = False
        btnIntegrity.Enabled = False
        btnSave.Enabled = False
    End Sub
    Private Sub btnLoadRebates_Click(sender As Object, e As EventArgs) Handles btnLoadRebates.Click
        ' A fresh template on each load keeps rows from an earlier, longer load from surviving
        ' below the new data.
        Wb = SpreadsheetGear.Factory.GetWorkbook(IO.Path.Combine(AppFolder, "Rebates.xlsx"), System.Globalization.CultureInfo.InvariantCulture)
        Ws = Wb.Sheets(0)
        Wb.WorkbookSet.BackgroundCalculation = False
        ' Data starts at row 4. Saving and the integrity check also start scanning there.
        Dim CurrentRow As Integer = 4
        Dim PreviousManCode As String = Nothing
        ' The view lock is held while the sheet is filled. The Finally block releases it even when
        ' a query throws.
        wbView.GetLock()
        Try
            If rbnSqlite.IsChecked = True Then
                cnxRebatesForSqlite.Open()
                SqliteCmdForRebates = New SQLiteCommand("", cnxRebatesForSqlite)
                SqliteCmdForRebates.CommandText = "SELECT reb.ManufacturerCode, head.ManufacturerName, reb.RebateCode, reb.RebateLabel, reb.Rebate " &
                                             "FROM Rebates AS reb INNER JOIN Rebates_Header AS head ON reb.ManufacturerCode = head.ManufacturerCode " &
                                             "ORDER BY reb.ManufacturerCode"
                SqliteReader = SqliteCmdForRebates.ExecuteReader
                Do While SqliteReader.Read
                    ' The code and name are written only when the code changes. For example, rows
                    ' A, A, B give B4="A", B5 empty and B6="B". The carry-forward in SaveRebates
                    ' and RebatesIntégrity relies on this and on the ORDER BY.
                    If PreviousManCode <> SqliteReader.Item("ManufacturerCode") Then
                        PreviousManCode = CStr(SqliteReader.Item("ManufacturerCode"))
                        Ws.Cells("$B$" & CurrentRow).Value = PreviousManCode
                        Ws.Cells("$C$" & CurrentRow).Value = SqliteReader.Item("ManufacturerName")
                    End If
                    Ws.Cells("$E$" & CurrentRow).Value = SqliteReader.Item("RebateCode")
                    Ws.Cells("$F$" & CurrentRow).Value = SqliteReader.Item("RebateLabel")
                    Ws.Cells("$G$" & CurrentRow).Value = SqliteReader.Item("Rebate")
                    CurrentRow += 1
                Loop
                SqliteReader.Close()
                cnxRebatesForSqlite.Close()
            Else
                cnxTarifV7.Open()
                ' Unlike the SQLite query, this one also orders by RebateCode, so row order within
                ' a manufacturer can differ between the two sources.
                SqlcmdForTarifV7.CommandText = "SELECT reb.ManufacturerCode, head.ManufacturerName, reb.RebateCode, reb.RebateLabel, reb.Rebate " &
                                             "FROM Rebates AS reb INNER JOIN Rebates_Header AS head ON reb.ManufacturerCode = head.ManufacturerCode " &
                                             "ORDER BY reb.ManufacturerCode, reb.RebateCode"
                SqlReaderForTarifV7 = SqlcmdForTarifV7.ExecuteReader()
                Do While SqlReaderForTarifV7.Read
                    If PreviousManCode <> SqlReaderForTarifV7.Item("ManufacturerCode") Then
                        PreviousManCode = SqlReaderForTarifV7.Item("ManufacturerCode")
                        Ws.Cells("$B$" & CurrentRow).Value = PreviousManCode
                        Ws.Cells("$C$" & CurrentRow).Value = SqlReaderForTarifV7.Item("ManufacturerName")
                    End If
                    Ws.Cells("$E$" & CurrentRow).Value = SqlReaderForTarifV7.Item("RebateCode")
                    Ws.Cells("$F$" & CurrentRow).Value = SqlReaderForTarifV7.Item("RebateLabel")
                    Ws.Cells("$G$" & CurrentRow).Value = SqlReaderForTarifV7.Item("Rebate")
                    CurrentRow += 1
                Loop
            End If
            ' Every cell is locked, then column G from row 4 to the last used row is unlocked.
            ' With protection on, only the rebate values can be edited. UsedRange.RowCount serves
            ' as the last row number here and in the methods below.
            Ws.Cells.Locked = True
            Ws.Cells("$G$4:$G$" & Ws.UsedRange.RowCount).Locked = False
            Ws.ProtectContents = True
        Finally
            ' If a query throws, the exception leaves the handler after this block, so the buttons
            ' below stay disabled.
            wbView.ReleaseLock()
            cnxTarifV7.Close()
            cnxRebatesForSqlite.Close()
        End Try
        wbView.ActiveWorkbook = Wb
        btnExportExcel.Enabled = True
        btnImportExcel.Enabled = True
        btnIntegrity.Enabled = True
        btnSave.Enabled = True
    End Sub

    Private Sub btnQuit_Click(sender As Object, e As EventArgs) Handles btnQuit.Click
        ' The form is disposed whatever the answer is and whether or not the save succeeds.
        If flgSave <> False Then
            Dim QuestForSaveRebates = RadMessageBox.Show("Voulez- vous sauvegarder ?", "WIN ID", MessageBoxButtons.YesNo, RadMessageIcon.Exclamation)
            If QuestForSaveRebates = DialogResult.Yes Then
                ResultFromFunction = SaveRebates()
                If ResultFromFunction <> "OK" Then
                    If ResultFromFunction <> "OK" Then
                        RadMessageBox.Show("ERREUR DE SAUVEGARDE", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Error, ResultFromFunction)
                    End If
                End If
            End If
        End If
        Me.Dispose()
    End Sub
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' SaveRebates returns "OK" or the exception message, which is shown as the detail text.
        ResultFromFunction = SaveRebates()
        If ResultFromFunction <> "OK" Then
            RadMessageBox.Show("ERREUR DE SAUVEGARDE", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Error, ResultFromFunction)
            Exit Sub
        End If
        RadMessageBox.Show("SAUVEGARDE OK", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Info)
    End Sub
    ''' <summary>
    ''' Writes column G back to whichever source is selected, one UPDATE per sheet row inside a
    ''' single transaction. Returns "OK" or the error message.
    ''' </summary>
    Public Function SaveRebates() As String
        Dim NumberOfTreatedRecords As Short = 100
        ' Example: 253 used rows give Ceiling(2.53) = 3, so 3 * 100 + 20 = 320. The bar then
        ' advances by 100 at rows 100 and 200.
        ProgressBar.Maximum = (Math.Ceiling(Ws.UsedRange.RowCount / NumberOfTreatedRecords)) * NumberOfTreatedRecords + 20
        ProgressBar.Value1 = 0
        ' Closed first because calling Open on an already open connection throws.
        If cnxRebatesForSqlite.State = ConnectionState.Open Then cnxRebatesForSqlite.Close()
        If rbnSqlite.IsChecked = True Then
            Dim SqliteTrnForRebates As SQLiteTransaction = Nothing
            Try
                cnxRebatesForSqlite.Open()
                SqliteCmdForRebates = New SQLiteCommand("", cnxRebatesForSqlite)
                SqliteCmdForRebates.Transaction = SqliteTrnForRebates
                SqliteTrnForRebates = cnxRebatesForSqlite.BeginTransaction
                ' Indexes the pair used in the UPDATE's WHERE clause so each row's lookup avoids a
                ' table scan. IF NOT EXISTS makes this a no-op on later saves.
                SqliteCmdForRebates.CommandText = "CREATE INDEX IF NOT EXISTS RebIndex ON Rebates (ManufacturerCode, RebateCode)"
                SqliteCmdForRebates.ExecuteNonQuery()
                Dim EndOfWorkbookLoop As Integer = Ws.UsedRange.RowCount
                For CurrentRow As Integer = 4 To EndOfWorkbookLoop
                    ' When column B is empty, ManCode keeps the code from the rows above, which
                    ' matches the grouped layout written at load.
                    If Ws.Cells("$B$" & CurrentRow).Value <> ManCode And Not IsNothing(Ws.Cells("$B$" & CurrentRow).Value) Then
                        ManCode = Ws.Cells("$B$" & CurrentRow).Value
                        ProgressBar.Text = "TRAITEMENT DE : " & Ws.Cells("$C$" & CurrentRow).Value
                        Application.DoEvents()
                    End If
                    ' An empty E cell makes ToString throw. The Catch then rolls back the whole
                    ' save.
                    Dim RebateCode As String = Ws.Cells("$E$" & CurrentRow).Value.ToString
                    ' Only Rebate is written, so changes to codes, labels or names in the sheet
                    ' are not saved. A row whose keys match nothing updates zero rows and raises
                    ' no error.
                    SqliteCmdForRebates.CommandText = "UPDATE Rebates SET Rebate = @Rebate WHERE ManufacturerCode = @ManCode AND RebateCode = @RebateCode"
                    ' The command is reused for every row, so its parameters are cleared first to
                    ' keep AddWithValue from piling up duplicates.
                    SqliteCmdForRebates.Parameters.Clear()
                    SqliteCmdForRebates.Parameters.AddWithValue("@Rebate", Ws.Cells("$G$" & CurrentRow).Value)
                    ' An empty string is sent while no manufacturer code has been seen yet.
                    SqliteCmdForRebates.Parameters.AddWithValue("@ManCode", If(ManCode, ""))
                    SqliteCmdForRebates.Parameters.AddWithValue("@RebateCode", RebateCode)
                    SqliteCmdForRebates.ExecuteNonQuery()
                    If CurrentRow < ProgressBar.Maximum AndAlso CurrentRow Mod NumberOfTreatedRecords = 0 Then
                        ProgressBar.Value1 += NumberOfTreatedRecords
                        Application.DoEvents()
                    End If
                Next
                ' The commit happens only after every row succeeds, so a failure on any row undoes
                ' all updates from this save.
                SqliteTrnForRebates.Commit()
            Catch ex As Exception
                ' The transaction is still Nothing when the file could not be opened.
                If SqliteTrnForRebates IsNot Nothing Then SqliteTrnForRebates.Rollback()
                Return ex.Message
            Finally
                cnxRebatesForSqlite.Close()
                SqliteCmdForRebates = Nothing
            End Try
        Else
            Dim SqlServerTrnForRebates As SqlTransaction = Nothing
            Try
                cnxTarifV7.Open()
                SqlServerTrnForRebates = cnxTarifV7.BeginTransaction
                ' The command must be attached to the open local transaction, or SqlClient refuses
                ' to execute it on this connection.
                SqlcmdForTarifV7.Transaction = SqlServerTrnForRebates
                Dim EndOfWorkbookLoop As Integer = Ws.UsedRange.RowCount
                For CurrentRow As Integer = 4 To EndOfWorkbookLoop
                    If Ws.Cells("$B$" & CurrentRow).Value <> ManCode And Not IsNothing(Ws.Cells("$B$" & CurrentRow).Value) Then
                        ManCode = Ws.Cells("$B$" & CurrentRow).Value
                        ProgressBar.Text = "TRAITEMENT DE : " & Ws.Cells("$C$" & CurrentRow).Value
                        Application.DoEvents()
                    End If
                    Dim RebateCode As String = Ws.Cells("$E$" & CurrentRow).Value.ToString
                    SqlcmdForTarifV7.CommandText = "UPDATE Rebates SET Rebate = @Rebate" &
                    " WHERE ManufacturerCode = @ManCode " & "AND RebateCode = @RebateCode"
                    SqlcmdForTarifV7.Parameters.Clear()
                    SqlcmdForTarifV7.Parameters.AddWithValue("@Rebate", Ws.Cells("$G$" & CurrentRow).Value)
                    SqlcmdForTarifV7.Parameters.AddWithValue("@ManCode", If(ManCode, ""))
                    SqlcmdForTarifV7.Parameters.AddWithValue("@RebateCode", RebateCode)
                    SqlcmdForTarifV7.ExecuteNonQuery()
                    If CurrentRow < ProgressBar.Maximum AndAlso CurrentRow Mod NumberOfTreatedRecords = 0 Then
                        ProgressBar.Value1 += NumberOfTreatedRecords
                        Application.DoEvents()
                    End If
                Next
                SqlServerTrnForRebates.Commit()
            Catch ex As Exception
                If SqlServerTrnForRebates IsNot Nothing Then SqlServerTrnForRebates.Rollback()
                Return ex.Message
            Finally
                cnxTarifV7.Close()
            End Try
        End If
        ' The bar is reset for the next run. Both error returns leave the bar and its text as they
        ' were.
        ProgressBar.Text = "FIN DE TRAITEMENT"
        ProgressBar.Value1 = 0
        Return "OK"
    End Function

    Private Sub btnExportExcel_Click(sender As Object, e As EventArgs) Handles btnExportExcel.Click
        Dim SaveExcelFile As New SaveFileDialog
        SaveExcelFile.Filter = "Fichier Excel|*.xlsx"
        ' Any result other than Cancel writes the file.
        If SaveExcelFile.ShowDialog() <> DialogResult.Cancel Then
            Try
                ' The displayed workbook is saved as xlsx, protection included, so it can be
                ' edited outside and imported back.
                Wb.SaveAs(SaveExcelFile.FileName, SpreadsheetGear.FileFormat.OpenXMLWorkbook)
            Catch ex As Exception
                RadMessageBox.Show("ERREUR DE SAUVEGARDE" & dblcrlf & ex.Message, "WIN ID")
            End Try
        End If
    End Sub

    Private Sub btnImportExcel_Click(sender As Object, e As EventArgs) Handles btnImportExcel.Click
        ' An empty B4 means nothing has been loaded, because a load writes a code on row 4
        ' whenever the query returns rows.
        If Ws.Cells("$B$4").Value = Nothing Then
            MsgBox("Veuillez d'abord charger un fichier remise")
            Exit Sub
        End If
        Dim ExcelFile As New OpenFileDialog
        ExcelFile.Filter = "Fichier Excel|*.xlsx"
        If ExcelFile.ShowDialog() <> DialogResult.Cancel Then
            Dim ImportedWB As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook(ExcelFile.FileName)
            Dim ImportedWS As SpreadsheetGear.IWorksheet = ImportedWB.Sheets(0)
            ImportedWB.WorkbookSet.BackgroundCalculation = False
            ' The key check runs against the current sheet before anything is replaced.
            ResultFromFunction = RebatesIntégrity(ImportedWS)
            If ResultFromFunction <> "OK" Then
                RadMessageBox.Show("ERREUR" & dblcrlf & "le test d'intégrité a détecté des erreurs", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Error, "Veuillez exporter le fichier remise avant toute autre opération afin de faire correspondre les remises courantes et le classeur Excel")
                Exit Sub
            Else
                ' On success the imported workbook replaces the current one, so SaveRebates reads
                ' the rebates from the imported sheet.
                Ws = ImportedWS
                Wb = ImportedWB
                wbView.ActiveWorkbook = ImportedWB
                ResultFromFunction = SaveRebates()
                If ResultFromFunction <> "OK" Then
                    RadMessageBox.Show("ERREUR DE SAUVEGARDE", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Error, ResultFromFunction)
                    ' The flag stays set so that quitting offers the save again.
                    flgSave = True
                    Exit Sub
                End If
                flgSave = False
                RadMessageBox.Show("Import OK", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Info)
            End If
        End If
    End Sub
    Private Sub btnIntegrity_Click(sender As Object, e As EventArgs) Handles btnIntegrity.Click
        ' Same guard as import. This path only checks the keys and changes neither the sheet nor
        ' the data source.
        If Ws.Cells("$B$4").Value = Nothing Then
            MsgBox("Veuillez d'abord charger un fichier remise")
            Exit Sub
        End If
        Dim ExcelFile As New OpenFileDialog
        ExcelFile.Filter = "Fichier Excel|*.xlsx"
        If ExcelFile.ShowDialog() <> DialogResult.Cancel Then
            Dim ImportedWB As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook(ExcelFile.FileName)
            Dim ImportedWS As SpreadsheetGear.IWorksheet = ImportedWB.Sheets(0)
            ImportedWB.WorkbookSet.BackgroundCalculation = False
            ResultFromFunction = RebatesIntégrity(ImportedWS)
            If ResultFromFunction <> "OK" Then
                RadMessageBox.Show("ERREUR" & dblcrlf & "le test d'intégrité a détecté des erreurs", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Error, "Veuillez exporter le fichier remise avant toute autre opération afin de faire correspondre les remises courantes et le classeur Excel")
                Exit Sub
            Else
                RadMessageBox.Show("Intégrité OK", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Info)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds a key of manufacturer code plus rebate code for each row of both sheets and compares
    ''' the keys row by row. Returns "OK" when every row matches and "ERROR" at the first row that
    ''' differs.
    ''' </summary>
    Private Function RebatesIntégrity(ImportedWS As SpreadsheetGear.IWorksheet) As String
        ' Protection is lifted because the key columns AA and AB were locked with every other cell
        ' at load. Both are cleared and protection is set back before each return.
        Ws.ProtectContents = False
        Dim NumberOfTreatedRecords As Short = 100
        Dim LoopLevel As Long = 0
        ProgressBar.Maximum = (Math.Ceiling(Ws.UsedRange.RowCount / NumberOfTreatedRecords)) * NumberOfTreatedRecords + 20
        ProgressBar.Value1 = 0
        LoopLevel = 0
        ProgressBar.Value1 = 0
        ProgressBar.Text = "CHARGEMENT DES REMISES COURANTES"
        Application.DoEvents()
        ' Example: B4="X1" and E4="R01" give "X1R01". If B5 is empty and E5="R02", row 5 gets
        ' "X1R02".
        For CurrentRow As Integer = 4 To Ws.UsedRange.RowCount
            If Not IsNothing(Ws.Cells("$B$" & CurrentRow).Value) Then ManCode = Ws.Cells("$B$" & CurrentRow).Value
            Ws.Cells("$AA$" & CurrentRow).Value = ManCode & Ws.Cells("$E$" & CurrentRow).Value
            ' LoopLevel counts iterations from 0. The > 0 test skips the first one, so the bar
            ' moves after each full hundred rows.
            If LoopLevel < ProgressBar.Maximum And LoopLevel > 0 AndAlso LoopLevel Mod NumberOfTreatedRecords = 0 Then
                ProgressBar.Value1 += NumberOfTreatedRecords
                Application.DoEvents()
            End If
            LoopLevel += 1
        Next
        LoopLevel = 0
        ProgressBar.Value1 = 0
        ProgressBar.Text = "CHARGEMENT DU CLASSEUR EXCEL"
        Application.DoEvents()
        For CurrentRow As Integer = 4 To ImportedWS.UsedRange.RowCount
            ' The same rule applies to the imported sheet, but its keys are written into AB of the
            ' current sheet so both keys sit side by side. ManCode carries over from the first
            ' pass, so an import whose B4 is blank starts with the current sheet's last code.
            If Not IsNothing(ImportedWS.Cells("$B$" & CurrentRow).Value) Then ManCode = ImportedWS.Cells("$B$" & CurrentRow).Value
            Ws.Cells("$AB$" & CurrentRow).Value = ManCode & ImportedWS.Cells("$E$" & CurrentRow).Value
            If LoopLevel < ProgressBar.Maximum And LoopLevel > 0 AndAlso LoopLevel Mod NumberOfTreatedRecords = 0 Then
                ProgressBar.Value1 += NumberOfTreatedRecords
                Application.DoEvents()
            End If
            LoopLevel += 1
        Next
        ' The range is taken after AB is filled, so it spans the longer of the two lists. Inside
        ' it, column A means AA and column B means AB.
        Dim KeyRange As SpreadsheetGear.IRange = Ws.Cells("$AA$1:$AB$" & Ws.UsedRange.RowCount)
        LoopLevel = 0
        ProgressBar.Value1 = 0
        ProgressBar.Text = "COMPARAISON CLASSEUR EXCEL --> FICHIER REMISES"
        Application.DoEvents()
        For CurrentRow As Integer = 4 To KeyRange.RowCount
            ' This pass tests A < B and the next tests B < A. Together they flag any row whose
            ' keys differ, so the order of the keys must match and not just the set of keys.
            If KeyRange.Cells("$A$" & CurrentRow).Value < KeyRange.Cells("$B$" & CurrentRow).Value Then
                ProgressBar.Value1 = 0
                ProgressBar.Text = "FIN DE TRAITEMENT"
                Application.DoEvents()
                ' The helper keys are cleared and protection is restored before each return, so AA
                ' and AB do not stay in the sheet that gets saved or exported.
                Ws.Cells("$AA$1:$AB$" & Ws.UsedRange.RowCount).Value = Nothing : Ws.ProtectContents = True
                Return "ERROR"
            End If
            If LoopLevel < ProgressBar.Maximum And LoopLevel > 0 AndAlso LoopLevel Mod NumberOfTreatedRecords = 0 Then
                ProgressBar.Value1 += NumberOfTreatedRecords
                Application.DoEvents()
            End If
            LoopLevel += 1
        Next
        LoopLevel = 0
        ProgressBar.Value1 = 0
        ProgressBar.Text = "COMPARAISON FICHIER REMISES --> CLASSEUR EXCEL "
        Application.DoEvents()
        For CurrentRow As Integer = 4 To KeyRange.RowCount
            If KeyRange.Cells("$B$" & CurrentRow).Value < KeyRange.Cells("$A$" & CurrentRow).Value Then
                ProgressBar.Value1 = 0
                ProgressBar.Text = "FIN DE TRAITEMENT"
                Application.DoEvents()
                Ws.Cells("$AA$1:$AB$" & Ws.UsedRange.RowCount).Value = Nothing : Ws.ProtectContents = True
                Return "ERROR"
            End If
            If LoopLevel < ProgressBar.Maximum And LoopLevel > 0 AndAlso LoopLevel Mod NumberOfTreatedRecords = 0 Then
                ProgressBar.Value1 += NumberOfTreatedRecords
                Application.DoEvents()
            End If
            LoopLevel += 1
        Next
        ProgressBar.Value1 = 0
        ProgressBar.Text = "FIN DE TRAITEMENT"
        Application.DoEvents()
        Ws.Cells("$AA$1:$AB$" & Ws.UsedRange.RowCount).Value = Nothing : Ws.ProtectContents = True
        Return "OK"
    End Function

    Private Sub wbView_CellEndEdit(sender As Object, e As SpreadsheetGear.Windows.Forms.CellEndEditEventArgs) Handles wbView.CellEndEdit
        ' Any finished cell edit marks the sheet as needing a save.
        flgSave = True
    End Sub
End Class
