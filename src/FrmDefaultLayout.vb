' Restores the standard field layout into tariff databases by copying the FieldNames table of
' GenericQDV7.qdb, taken from the program folder. On load, a one-shot timer checks whether the
' tariff folder exists and whether the SQL Server tariff database opens, and disables the matching
' radio button when a check fails. The update button then sends one chosen .qdb file, every .qdb
' file of the folder, or the SQL Server database through RestoreDefaultLayout. That function
' returns "OK" or an error message, which the button shows. The SQL Server path opens cnxTarifV7
' and SqliteReader itself and closes each connection and the reader before it returns.
Imports WinID_V5.GeneralDeclarations
Imports System.IO
Imports Telerik.WinControls
Imports System.Data.SQLite

Public Class FrmDefaultLayout
    ''' <summary>
    ''' This connection reads the reference layout from GenericQDV7.qdb in the program's folder,
    ''' like the ATTACH below, whatever the current directory.
    ''' </summary>
    Dim cnxForDefaultLayout As New SQLiteConnection("Datasource=" & Path.Combine(AppFolder, "GenericQDV7.qdb"))
    ''' <summary>
    ''' Command on the GenericQDV7.qdb connection; only the SQL Server branch of
    ''' RestoreDefaultLayout uses it, to read the standard FieldNames rows.
    ''' </summary>
    Dim cmdForDefaultLayout As New SQLiteCommand("", cnxForDefaultLayout)

    Private Sub FrmDefaultLayout_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The checks run from the timer rather than here, so the form can show first.
        TimerLoad.Enabled = True
    End Sub

    Private Sub TimerLoad_Tick(sender As Object, e As EventArgs) Handles TimerLoad.Tick
        ' Switching the timer off first makes the checks run once per load.
        TimerLoad.Enabled = False

        lblWait.Visible = True
        ' DoEvents lets lblWait paint before the blocking directory and database checks.
        Application.DoEvents()

        'ON VERIFIE QUE LE REPERTOIRE DES TARIFS EXISTE SINON ON DESACTIVE LE RADIOBOUTON CORRESPONDANT
        If Not Directory.Exists(IniElements.TarifV7Folder) Then
            rbnTarifV7Folder.Text = "Répertoire Tarif introuvable"
            rbnTarifV7Folder.Enabled = False
            ' With the folder missing, the SQL option becomes the choice, so btnUpdate_Click takes
            ' its SQL Server branch.
            rbnTarifV7SQL.IsChecked = True
        Else
            rbnTarifV7Folder.Text = "Répertoire des tarifs : " & IniElements.TarifV7Folder
            rbnTarifV7Folder.RootElement.ToolTipText = IniElements.TarifV7Folder
        End If

        'IDEM POUR LA BASE SQL DES TARIFS 
        Try
            ' When cnxTarifV7 is Nothing, the SQL option keeps its current text and stays enabled;
            ' only a failed Open disables it.
            If Not IsNothing(cnxTarifV7) Then
                ' The connection is opened only to test that it can be reached, and Finally closes
                ' it again.
                cnxTarifV7.Open()
                rbnTarifV7SQL.Text = "Instance :  " & IniElements.TarifV7_DB_Server & " - Base de données : " & IniElements.TarifV7_DB_Name
                rbnTarifV7SQL.RootElement.ToolTipText = "Instance :  " & IniElements.TarifV7_DB_Server & " - Base de données : " & IniElements.TarifV7_DB_Name
            End If
        Catch ex As Exception
            rbnTarifV7SQL.Enabled = False
            rbnTarifV7SQL.Text = "Base de données introuvable ou connexion impossible"
        Finally
            If Not IsNothing(cnxTarifV7) Then
                cnxTarifV7.Close()
            End If
        End Try

        lblWait.Visible = False

    End Sub

    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        Dim CntErrors As Integer = 0

        ' The checked radio button picks the branch: folder mode calls RestoreDefaultLayout with
        ' file paths and "SQLITE", otherwise it passes the SQL database name and "SQLSERVER".
        If rbnTarifV7Folder.IsChecked Then

            ' Answering No lets the user pick a single file; Yes processes every .qdb file of the
            ' folder.
            If RadMessageBox.Show("Voulez vous mettre à jour toutes les bases du répertoire ?", "WIN ID", MessageBoxButtons.YesNo, Telerik.WinControls.RadMessageIcon.Question) = DialogResult.No Then

                'ON PROPOSE DE DESIGNER UN TARIF
                Dim OpenFile As New OpenFileDialog
                Dim DbName As String

                OpenFile.Filter = "Bases QDV|*.qdb"
                OpenFile.InitialDirectory = IniElements.TarifV7Folder
                OpenFile.Title = "Designer le tarif a traiter"

                ' Cancelling leaves every database untouched.
                If OpenFile.ShowDialog() = DialogResult.Cancel Then
                    Exit Sub
                End If

                DbName = OpenFile.FileName

                ' In single-file mode an error ends the handler at once, so CntErrors stays 0 and
                ' no summary message is shown.
                ResultFromFunction = RestoreDefaultLayout(DbName, "SQLITE")
                If ResultFromFunction <> "OK" Then
                    RadMessageBox.Show("ERREUR (Voir détails)", "WIN ID", MessageBoxButtons.OK, Telerik.WinControls.RadMessageIcon.Error, ResultFromFunction)
                    Exit Sub
                End If

            Else

                'ON PROCEDE A LA MISE A JOUR DE TOUTES LES BASES DU REPERTOIRE SPECIFIE DANS LES INI
                'Chargement de la barre de progression
                ProgressBar.Maximum = Directory.GetFiles(IniElements.TarifV7Folder, "*.qdb").Count + 5
                ' The maximum is the file count plus 5, so with 10 files it is 15 and the bar
                ' stops at 10 of 15 before being reset to 0 below.
                ProgressBar.Value1 = 0

                'LECTURE DES BASES A SOUMETTRE A LA MISE A JOUR
                For Each DB In Directory.GetFiles(IniElements.TarifV7Folder, "*.qdb")
                    ProgressBar.Text = DB
                    Application.DoEvents()
                    ' Each file is processed in its own call, so a failure in one leaves the files
                    ' already processed updated.
                    ResultFromFunction = RestoreDefaultLayout(DB, "SQLITE")
                    If ResultFromFunction <> "OK" Then
                        CntErrors += 1
                        ' The failure is counted before the question; answering No stops the loop
                        ' with the bar at its current value and skips both summary messages.
                        If RadMessageBox.Show("ERREUR" & dblcrlf & "Voulez vous continuer ?", "WIN ID", MessageBoxButtons.YesNo, Telerik.WinControls.RadMessageIcon.Error, ResultFromFunction) = DialogResult.No Then
                            Exit Sub
                        End If
                    End If
                    ProgressBar.Value1 += 1
                Next
            End If

            ProgressBar.Value1 = 0
            ProgressBar.Text = "FIN DE TRAITEMENT"

        Else

            'ON PROCEDE A LA MISE A JOUR DE LA BASE SQL DES TARIFS
            ResultFromFunction = RestoreDefaultLayout(IniElements.TarifV7_DB_Name, "SQLSERVER")
            If ResultFromFunction <> "OK" Then
                RadMessageBox.Show("ERREUR", "WIN ID", MessageBoxButtons.OK, Telerik.WinControls.RadMessageIcon.Error, ResultFromFunction)
                Exit Sub
            End If
        End If

        ' Only folder-wide mode reaches here with errors; for example, 3 failed files out of 10
        ' give "... POUR 3 BASE(S)".
        If CntErrors > 0 Then
            RadMessageBox.Show("LA PRESENTATION STANDARD N'A PAS ETE RETABLIE POUR " & CntErrors & " BASE(S)", "WIN ID", MessageBoxButtons.OK, Telerik.WinControls.RadMessageIcon.Exclamation)
            Exit Sub
        End If
        RadMessageBox.Show("LA PRESENTATION STANDARD A ETE RETABLIE", "WIN ID", MessageBoxButtons.OK, Telerik.WinControls.RadMessageIcon.Info)
    End Sub

    ''' <summary>
    ''' Replaces every row of the target's FieldNames with the 30 layout columns of the standard
    ''' FieldNames and returns "OK", or the exception message that callers show as the error
    ''' details. For "SQLITE", DbName is the path of a .qdb file; for "SQLSERVER", the target is
    ''' cnxTarifV7 and DbName plays no part in the copy. Any other DBType does nothing and still
    ''' returns "OK".
    ''' </summary>
    Function RestoreDefaultLayout(DbName As String, DBType As String) As String

        'FONCTION POUR REBASCULER UNE PRESENTATION VERS LA PRESENTATION DEFAUT
        'Cette fonction recoit le nom de la base et le type (SQLITE,SQLSERVER)

        Dim cnx As New SQLiteConnection("Datasource= " & DbName)
        Dim cmdSqlite As New SQLiteCommand("", cnx)

        If DBType = "SQLITE" Then

            'ON CHARGE EN TABLE TEMPORAIRE LA TABLE FIELDNAMES DE LA PRESENTATION STANDARD 
            'ELLE SERVIRA A REMPLACER LA TABLE DE PRESENTATION DE LA BASE A TRAITER

            Dim SqliteTrans As SQLiteTransaction = Nothing

            Try
                cnx.Open()

                ' GenericQDV7.qdb is taken from the program's folder: the file dialog may have changed
                ' the current directory.
                cmdSqlite.CommandText = "ATTACH DATABASE '" & Replace(Path.Combine(AppFolder, "GenericQDV7.qdb"), "'", "''") & "' AS 'LayoutDB'"
                ' Quotes in the path are doubled for the SQL literal, e.g.
                ' D:\App's\GenericQDV7.qdb becomes 'D:\App''s\GenericQDV7.qdb'; the attachment
                ' lasts until cnx is closed in Finally.
                cmdSqlite.ExecuteNonQuery()

                'ON COPIE LA TABLE DE PRESENTATION STANDARD DANS UNE TABLE TEMPORAIRE
                cmdSqlite.CommandText = "DROP TABLE IF EXISTS FieldNames_Temp"
                ' FieldNames_Temp is created in the target file itself, because an unqualified
                ' CREATE TABLE goes to the main database, and it is left there afterwards, so a
                ' repeated run must drop it before rebuilding it.
                cmdSqlite.ExecuteNonQuery()
                cmdSqlite.CommandText = "CREATE TABLE FieldNames_Temp AS SELECT HardColumnName, ColumnId, FromWhichTable, SetOfFields, SetOfFieldName, FieldBehavior, UseWhat, ShownFieldName, ParentName, DefaultValueTextField, DefaultValueNumericField, FieldFormat, FieldSize, PositionOfField, NumberFormat, HAlign, VAlign, Width, BackColor, ForeColor, AllowEntry, DoNotWordWrap, FontShape, FontSize, FontName, Allowed, AllowFormat, Visible, ReservedForSystem, ColumnXLFormula FROM LayoutDB.FieldNames"
                cmdSqlite.ExecuteNonQuery()

                'ON LANCE UNE TRANSACTION POUR LA MISE A JOUR DE LA TABLE
                SqliteTrans = cnx.BeginTransaction

                ' Only the DELETE and the INSERT run inside the transaction, so a failure in
                ' either restores the original FieldNames rows; the attach and the staging copy
                ' happen before it.
                cmdSqlite.Transaction = SqliteTrans

                cmdSqlite.CommandText = "DELETE FROM FieldNames"
                cmdSqlite.ExecuteNonQuery()

                cmdSqlite.CommandText = "INSERT INTO FieldNames (HardColumnName, ColumnId, FromWhichTable, SetOfFields, SetOfFieldName, FieldBehavior, UseWhat, ShownFieldName, ParentName, DefaultValueTextField, DefaultValueNumericField, FieldFormat, FieldSize, PositionOfField, NumberFormat, HAlign, VAlign, Width, BackColor, ForeColor, AllowEntry, DoNotWordWrap, FontShape, FontSize, FontName, Allowed, AllowFormat, Visible, ReservedForSystem, ColumnXLFormula) SELECT HardColumnName, ColumnId, FromWhichTable, SetOfFields, SetOfFieldName, FieldBehavior, UseWhat, ShownFieldName, ParentName, DefaultValueTextField, DefaultValueNumericField, FieldFormat, FieldSize, PositionOfField, NumberFormat, HAlign, VAlign, Width, BackColor, ForeColor, AllowEntry, DoNotWordWrap, FontShape, FontSize, FontName, Allowed, AllowFormat, Visible, ReservedForSystem, ColumnXLFormula FROM FieldNames_Temp"
                ' Naming the columns on both sides matches them by name, so the target's column
                ' order does not matter and any other columns there get their defaults.
                cmdSqlite.ExecuteNonQuery()

                SqliteTrans.Commit()

                Return "OK"

            Catch ex As Exception
                If SqliteTrans IsNot Nothing Then
                    ' SqliteTrans is still Nothing when the failure comes before BeginTransaction
                    ' (open, attach or staging copy), and then there is nothing to roll back.
                    SqliteTrans.Rollback()
                End If
                Return (ex.Message)
            Finally
                cnx.Close()
                cmdSqlite = Nothing
            End Try
        End If

        ' The SQL Server copy runs in three steps: open a reader on the standard rows, open
        ' cnxTarifV7 with a transaction, then delete and insert row by row; a failure at each step
        ' closes what the earlier steps opened.
        If DBType = "SQLSERVER" Then

            Try
                cnxForDefaultLayout.Open()
                cmdForDefaultLayout.CommandText = "SELECT HardColumnName, ColumnId, FromWhichTable, SetOfFields, SetOfFieldName, FieldBehavior, UseWhat, ShownFieldName, ParentName, DefaultValueTextField, DefaultValueNumericField, FieldFormat, FieldSize, PositionOfField, NumberFormat, HAlign, VAlign, Width, BackColor, ForeColor, AllowEntry, DoNotWordWrap, FontShape, FontSize, FontName, Allowed, AllowFormat, Visible, ReservedForSystem, ColumnXLFormula FROM FieldNames"
                SqliteReader = cmdForDefaultLayout.ExecuteReader
            Catch ex As Exception
                ' Only the layout connection can be open at this point, so it is the only one
                ' closed.
                cnxForDefaultLayout.Close()
                Return (ex.Message)
            End Try

            Dim SqlTransfo As SqlClient.SqlTransaction
            Try
                cnxTarifV7.Open()
                SqlTransfo = cnxTarifV7.BeginTransaction()
            Catch ex As Exception
                SqliteReader.Close()
                cnxForDefaultLayout.Close()
                cnxTarifV7.Close()
                Return (ex.Message)
            End Try

            Try
                SqlcmdForTarifV7.Transaction = SqlTransfo
                ' CommandTimeout applies to each statement, so the configured timeout limits each
                ' DELETE or INSERT, not the whole copy.
                SqlcmdForTarifV7.CommandTimeout = IniElements.SqlTimeOut

                SqlcmdForTarifV7.CommandText = "DELETE FROM FieldNames"
                SqlcmdForTarifV7.ExecuteNonQuery()

                'Lecture Des Champs
                While SqliteReader.Read()
                    ' AddWithValue appends, so clearing for each row keeps one set of 30
                    ' parameters instead of piling up duplicates.
                    SqlcmdForTarifV7.Parameters.Clear()
                    SqlcmdForTarifV7.CommandText = "INSERT INTO FieldNames (HardColumnName, ColumnId, FromWhichTable, SetOfFields, SetOfFieldName, FieldBehavior, UseWhat, ShownFieldName, ParentName, DefaultValueTextField, DefaultValueNumericField, FieldFormat, FieldSize, PositionOfField, NumberFormat, HAlign, VAlign, Width, BackColor, ForeColor, AllowEntry, DoNotWordWrap, FontShape, FontSize, FontName, Allowed, AllowFormat, Visible, ReservedForSystem, ColumnXLFormula) " &
                                                   "VALUES (@HardColumnName, @ColumnId, @FromWhichTable, @SetOfFields, @SetOfFieldName, @FieldBehavior, @UseWhat, @ShownFieldName, @ParentName, @DefaultValueTextField, @DefaultValueNumericField, @FieldFormat, @FieldSize, @PositionOfField, @NumberFormat, @HAlign, @VAlign, @Width, @BackColor, @ForeColor, @AllowEntry, @DoNotWordWrap, @FontShape, @FontSize, @FontName, @Allowed, @AllowFormat, @Visible, @ReservedForSystem, @ColumnXLFormula)"
                    ' Text columns go through ToString, which turns a NULL (DBNull) into an empty
                    ' string; the other columns pass the reader value as is, so DBNull there is
                    ' sent as SQL NULL.
                    SqlcmdForTarifV7.Parameters.AddWithValue("@HardColumnName", SqliteReader("HardColumnName").ToString)
                    SqlcmdForTarifV7.Parameters.AddWithValue("@ColumnId", SqliteReader("ColumnId").ToString)
                    SqlcmdForTarifV7.Parameters.AddWithValue("@FromWhichTable", SqliteReader("FromWhichTable"))
                    SqlcmdForTarifV7.Parameters.AddWithValue("@SetOfFields", SqliteReader("SetOfFields").ToString)
                    SqlcmdForTarifV7.Parameters.AddWithValue("@SetOfFieldName", SqliteReader("SetOfFieldName").ToString)
                    SqlcmdForTarifV7.Parameters.AddWithValue("@FieldBehavior", SqliteReader("FieldBehavior").ToString)
                    SqlcmdForTarifV7.Parameters.AddWithValue("@UseWhat", SqliteReader("UseWhat"))
                    SqlcmdForTarifV7.Parameters.AddWithValue("@ShownFieldName", SqliteReader("ShownFieldName").ToString)
                    SqlcmdForTarifV7.Parameters.AddWithValue("@ParentName", SqliteReader("ParentName").ToString)
                    SqlcmdForTarifV7.Parameters.AddWithValue("@DefaultValueTextField", SqliteReader("DefaultValueTextField").ToString)
                    SqlcmdForTarifV7.Parameters.AddWithValue("@DefaultValueNumericField", SqliteReader("DefaultValueNumericField"))
                    SqlcmdForTarifV7.Parameters.AddWithValue("@FieldFormat", SqliteReader("FieldFormat"))
                    SqlcmdForTarifV7.Parameters.AddWithValue("@FieldSize", SqliteReader("FieldSize"))
                    SqlcmdForTarifV7.Parameters.AddWithValue("@PositionOfField", SqliteReader("PositionOfField"))
                    SqlcmdForTarifV7.Parameters.AddWithValue("@NumberFormat", SqliteReader("NumberFormat").ToString)
                    SqlcmdForTarifV7.Parameters.AddWithValue("@HAlign", SqliteReader("HAlign"))
                    SqlcmdForTarifV7.Parameters.AddWithValue("@VAlign", SqliteReader("VAlign"))
                    SqlcmdForTarifV7.Parameters.AddWithValue("@Width", SqliteReader("Width"))
                    SqlcmdForTarifV7.Parameters.AddWithValue("@BackColor", SqliteReader("BackColor"))
                    SqlcmdForTarifV7.Parameters.AddWithValue("@ForeColor", SqliteReader("ForeColor"))
                    SqlcmdForTarifV7.Parameters.AddWithValue("@AllowEntry", SqliteReader("AllowEntry"))
                    SqlcmdForTarifV7.Parameters.AddWithValue("@DoNotWordWrap", SqliteReader("DoNotWordWrap"))
                    SqlcmdForTarifV7.Parameters.AddWithValue("@FontShape", SqliteReader("FontShape"))
                    SqlcmdForTarifV7.Parameters.AddWithValue("@FontSize", SqliteReader("FontSize"))
                    SqlcmdForTarifV7.Parameters.AddWithValue("@FontName", SqliteReader("FontName").ToString)
                    SqlcmdForTarifV7.Parameters.AddWithValue("@Allowed", SqliteReader("Allowed"))
                    SqlcmdForTarifV7.Parameters.AddWithValue("@AllowFormat", SqliteReader("AllowFormat"))
                    SqlcmdForTarifV7.Parameters.AddWithValue("@Visible", SqliteReader("Visible"))
                    SqlcmdForTarifV7.Parameters.AddWithValue("@ReservedForSystem", SqliteReader("ReservedForSystem"))
                    SqlcmdForTarifV7.Parameters.AddWithValue("@ColumnXLFormula", SqliteReader("ColumnXLFormula").ToString)
                    SqlcmdForTarifV7.ExecuteNonQuery()

                End While

                ' The commit covers the DELETE and every INSERT, so a failing row rolls back to
                ' the previous FieldNames contents.
                SqlTransfo.Commit()
                Return "OK"

            Catch ex As Exception
                SqlTransfo.Rollback()
                Return (ex.Message)
            Finally
                ' Clearing again leaves the command without this copy's parameters for its other
                ' uses.
                SqlcmdForTarifV7.Parameters.Clear()
                SqliteReader.Close()
                cnxForDefaultLayout.Close()
                cnxTarifV7.Close()
            End Try
        End If

        ' Reached only when DBType is neither "SQLITE" nor "SQLSERVER", since both branches return
        ' on every path.
        Return "OK"

    End Function

    ''' <summary>
    ''' The same handler runs on the quit button and when the form closes, disposing the form either
    ''' way.
    ''' </summary>
    Private Sub btnQuit_Click(sender As Object, e As EventArgs) Handles btnQuit.Click, Me.Closed
        Me.Dispose()
    End Sub

End Class
