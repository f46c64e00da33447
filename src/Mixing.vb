' Merges article, rebate and reference data from a source database into a destination database,
' with one path for SQLite files and one for SQL Server. The SQLite article merge attaches the
' source as NewDB and flattens each side's articles, with their MT, WF and extended-field rows,
' into wide work tables. It reconciles those tables by LReference and rebuilds the parent and
' child tables from the result, while the SQLite rebate merge reconciles one manufacturer's
' rebates by RebateCode inside a transaction. MixArticlesForSqlServer does the article, rebate and
' tree merge for one manufacturer in a single transaction, building its column lists from
' sys.columns at run time, and MixGeneralDataForSqlServer overwrites the settings and field-name
' tables from the remote side. The SQL Server functions share one connection, command and reader
' declared elsewhere, so their calls must not overlap, and each function reports "OK" or message
' text as its string result.
Imports System.Data.SQLite

Module Mixing

    ''' <summary>
    ''' Rebuilds Articles, ColumnsDataMT, ColumnsDataWF and XtendedFieldData in DestinationFile so
    ''' that its articles follow those of SourceFile, matched by LReference. For articles present on
    ''' both sides, the update below takes a fixed set of columns from the source and leaves the
    ''' rest as they were locally. Returns "OK", or the message of the first exception; the
    ''' connection is closed either way.
    ''' </summary>
    Friend Function MixArticlesForSqlite(SourceFile As String, DestinationFile As String, KeepColumnsNames As List(Of String)) As String

        Dim cnxSqliteDB As New SQLiteConnection
        If cnxSqliteDB.State = ConnectionState.Open Then
            cnxSqliteDB.Close()
        End If
        ' The destination is the main database of this connection and the source only appears as
        ' the attached NewDB, so unqualified table names below mean the destination and NewDB.*
        ' names mean the source.
        cnxSqliteDB.ConnectionString = "datasource=" & DestinationFile
        Dim sqlcmd As New SQLiteCommand("", cnxSqliteDB)
        ' CommandTimeout is in seconds, so each statement of the rebuild may run up to 3000 s (50
        ' minutes) before it is abandoned.
        sqlcmd.CommandTimeout = 3000
        Try
            cnxSqliteDB.Open()

            ' The path is made absolute and its single quotes doubled so it fits inside the quoted
            ' SQL literal; for example a folder named it's is written as it''s.
            sqlcmd.CommandText = "ATTACH DATABASE '" & Replace(IO.Path.GetFullPath(SourceFile), "'", "''") & "' AS 'NewDB'"
            sqlcmd.ExecuteNonQuery()

            ' CREATE TABLE ... AS fails when the table already exists. The work tables are
            ' ordinary tables in the destination file and stay there after the merge, so these
            ' drops clear the previous run's copies.
            sqlcmd.CommandText = "DROP TABLE IF EXISTS BigLocalTable;" _
                            & "DROP TABLE IF EXISTS BigWebTable;"
            sqlcmd.ExecuteNonQuery()

            '----------------------
            ' On cree les grandes tables locales et les grandes tables web
            '-----------------------------------
            sqlcmd.CommandText = "CREATE  TABLE BigLocalTable AS SELECT Art.Description, Art.Reference, Art.Family, Art.UserDefinedField, Art.Manufacturer, Art.Unit, Art.ForcedSellingPricePerUnit, Art.CurrencyOfForcedPrice, Art.TakeForcedSellingPrice, " _
                                & "Art.ArticleDate, Art.AlterDate, Art.LastUserInformation, Art.DatabasePath, Art.DatabaseSource, Art.EmbeddedExcel, Art.EmbeddedWord, " _
                                & "Art.LReference, Art.LDescription, " _
                                & "MT.SetOfFields AS SetOfFieldsMT, MT.CostPerUnitMT, MT.CurrencyMT, MT.MaterialKindID, MT.Rebate, MT.RebateCode, MT.CoefficientMT, MT.ForcedSellingCoefficientMT, MT.ForcedSellingPricePerUnitMT, MT.CurrencyOfForcedPriceMT, MT.TakeForcedSellingPriceMT, " _
                                & "WF.SetOfFields AS SetOfFieldsWF, WF.TimePerUnit, WF.TimeKindID, WF.CoefficientWF, WF.ForcedSellingCoefficientWF, WF.ForcedSellingPricePerUnitWF, WF.CurrencyOfForcedPriceWF, WF.TakeForcedSellingPriceWF, " _
                                & "XT.ColumnID, NumericValues, TextValue, AnyDocument " _
                                & "FROM Articles AS ART " _
                                & "LEFT JOIN ColumnsDataMT AS MT ON MT.IDInArticles = ART.RowID LEFT JOIN ColumnsDataWF AS WF ON ART.RowID = WF.IDInArticles LEFT JOIN XtendedFieldData AS XT ON ART.RowID = XT.IDInArticles"
            ' The work table holds one row per article per combination of its MT, WF and
            ' extended-field rows: an article with 2 MT rows, 1 WF row and 3 extended fields gives
            ' 2 × 1 × 3 = 6 rows. The LEFT JOINs keep articles with no child rows, whose child
            ' columns are then NULL.
            sqlcmd.ExecuteNonQuery()

            ' LReference is the key every later step compares on, in the NOT IN lists and in the
            ' correlated subqueries of the update, so both work tables are indexed on it.
            sqlcmd.CommandText = "CREATE INDEX IF NOT EXISTS LocalRef_IDX ON BigLocalTable(LReference)"
            sqlcmd.ExecuteNonQuery()

            ' Same column list in the same order as the local table, but read from the attached
            ' source. The matching order is what lets the INSERT ... SELECT * further down copy
            ' rows by position.
            sqlcmd.CommandText = "CREATE TABLE BigWebTable AS SELECT Art.Description, Art.Reference, Art.Family, Art.UserDefinedField, Art.Manufacturer, Art.Unit, Art.ForcedSellingPricePerUnit, Art.CurrencyOfForcedPrice, Art.TakeForcedSellingPrice, " _
                                & "Art.ArticleDate, Art.AlterDate, Art.LastUserInformation, Art.DatabasePath, Art.DatabaseSource, Art.EmbeddedExcel, Art.EmbeddedWord, " _
                                & "Art.LReference, Art.LDescription, " _
                                & "MT.SetOfFields AS SetOfFieldsMT, MT.CostPerUnitMT, MT.CurrencyMT, MT.MaterialKindID, MT.Rebate, MT.RebateCode, MT.CoefficientMT, MT.ForcedSellingCoefficientMT, MT.ForcedSellingPricePerUnitMT, MT.CurrencyOfForcedPriceMT, MT.TakeForcedSellingPriceMT, " _
                                & "WF.SetOfFields AS SetOfFieldsWF, WF.TimePerUnit, WF.TimeKindID, WF.CoefficientWF, WF.ForcedSellingCoefficientWF, WF.ForcedSellingPricePerUnitWF, WF.CurrencyOfForcedPriceWF, WF.TakeForcedSellingPriceWF, " _
                                & "XT.ColumnID, NumericValues, TextValue, AnyDocument " _
                                & "FROM NewDB.Articles AS ART " _
                                & "LEFT JOIN NewDB.ColumnsDataMT AS MT ON ART.RowID = MT.IDInArticles LEFT JOIN NewDB.ColumnsDataWF AS WF ON ART.RowID = WF.IDInArticles LEFT JOIN NewDB.XtendedFieldData AS XT ON ART.RowID = XT.IDInArticles"
            sqlcmd.ExecuteNonQuery()

            sqlcmd.CommandText = "CREATE  INDEX IF NOT EXISTS WebRef_IDX ON BigWebTable(LReference)"
            sqlcmd.ExecuteNonQuery()

            '------------------------
            ' On efface dans la BigLocal les articles qui ne sont plus dans le web
            '------------------------------
            sqlcmd.CommandText = "DELETE FROM BigLocalTable WHERE LReference Not IN (SELECT LReference FROM BigWebTable)"
            ' Removes all flat rows of local articles whose LReference the web no longer has.
            ' Under SQL's NOT IN rules, one NULL LReference in the web table makes the test
            ' unknown for every row, and then no row is deleted.
            sqlcmd.ExecuteNonQuery()

            '--------------------------
            ' on insert les nouveaux articles web dans la big local
            '---------------------------------
            sqlcmd.CommandText = "INSERT INTO BigLocalTable SELECT * FROM BigWebTable WHERE LReference Not IN (SELECT LReference FROM BigLocalTable)"
            ' Adds all flat rows of web articles the destination lacks, with web values in every
            ' column, including those the update below leaves local. Example: local {A, B} and web
            ' {B, C} give, after the delete and this insert, B (local rows) and C (web rows).
            sqlcmd.ExecuteNonQuery()

            '----------------------------------------
            ' On met à jour les articles
            '-------------------------------
            sqlcmd.CommandText = "UPDATE BigLocalTable SET Description = (SELECT Description FROM BigWebTable WHERE BigLocalTable.LReference = BigWebTable.LReference), Reference = (SELECT Reference FROM BigWebTable WHERE BigLocalTable.LReference = BigWebTable.LReference), Family = (SELECT Family FROM BigWebTable WHERE BigLocalTable.LReference = BigWebTable.LReference), UserDefinedField = (SELECT UserDefinedField FROM BigWebTable WHERE BigLocalTable.LReference = BigWebTable.LReference), Manufacturer = (SELECT Manufacturer FROM BigWebTable WHERE BigLocalTable.LReference = BigWebTable.LReference), Unit = (SELECT Unit FROM BigWebTable WHERE BigLocalTable.LReference = BigWebTable.LReference), ArticleDate = (SELECT ArticleDate FROM BigWebTable WHERE BigLocalTable.LReference = BigWebTable.LReference), DatabasePath = (SELECT DatabasePath FROM BigWebTable WHERE BigLocalTable.LReference = BigWebTable.LReference), DatabaseSource = (SELECT DatabaseSource FROM BigWebTable WHERE BigLocalTable.LReference = BigWebTable.LReference), LDescription = (SELECT LDescription FROM BigWebTable WHERE BigLocalTable.LReference = BigWebTable.LReference), SetOfFieldsMT = (SELECT SetOfFieldsMT FROM BigWebTable WHERE BigLocalTable.LReference = BigWebTable.LReference), CostPerUnitMT = (SELECT CostPerUnitMT FROM BigWebTable WHERE BigLocalTable.LReference = BigWebTable.LReference), CurrencyMT = (SELECT CurrencyMT FROM BigWebTable WHERE BigLocalTable.LReference = BigWebTable.LReference), RebateCode = (SELECT RebateCode FROM BigWebTable WHERE BigLocalTable.LReference = BigWebTable.LReference), ColumnID = (SELECT ColumnID FROM BigWebTable WHERE BigLocalTable.LReference = BigWebTable.LReference), NumericValues = (SELECT NumericValues FROM BigWebTable WHERE BigLocalTable.LReference = BigWebTable.LReference), TextValue = (SELECT TextValue FROM BigWebTable WHERE BigLocalTable.LReference = BigWebTable.LReference), AnyDocument = (SELECT AnyDocument FROM BigWebTable WHERE BigLocalTable.LReference = BigWebTable.LReference)"
            ' Only the columns listed here take the web value. ForcedSellingPricePerUnit,
            ' CurrencyOfForcedPrice, TakeForcedSellingPrice, AlterDate, LastUserInformation,
            ' EmbeddedExcel, EmbeddedWord, MaterialKindID, Rebate, the MT coefficients and forced
            ' MT fields, and every WF column keep their local value. When several web rows share
            ' an LReference, each subquery takes one of them, and SQLite does not define which, so
            ' the extended fields are written further down from the web rows themselves.
            sqlcmd.ExecuteNonQuery()

            '------------------------------
            ' On efface l'ancienne table des articles locale
            '-------------------------------
            sqlcmd.CommandText = "DELETE FROM Articles"
            ' From here BigLocalTable is the only copy of the merged data; Articles is emptied and
            ' refilled from it, then each child table in turn.
            sqlcmd.ExecuteNonQuery()

            '-----------------------------------
            ' On insert la nouvelle table d'articles
            '-----------------------------
            sqlcmd.CommandText = "INSERT INTO Articles (RowID, Description, Reference, Family, UserDefinedField, Manufacturer, Unit, ForcedSellingPricePerUnit, CurrencyOfForcedPrice, TakeForcedSellingPrice, " _
                                & "ArticleDate, AlterDate, LastUserInformation, DatabasePath, DatabaseSource, EmbeddedExcel, EmbeddedWord, LReference, LDescription) " _
                                & "SELECT RowID, Description, Reference, Family, UserDefinedField, Manufacturer, Unit, ForcedSellingPricePerUnit, CurrencyOfForcedPrice, TakeForcedSellingPrice, " _
                                & "ArticleDate, AlterDate, LastUserInformation, DatabasePath, DatabaseSource, EmbeddedExcel, EmbeddedWord, LReference, LDescription FROM BigLocalTable " _
                                & "WHERE RowID IN (SELECT MIN(RowID) FROM BigLocalTable GROUP BY LReference)"
            ' RowID here is BigLocalTable's own implicit rowid, because the articles' former RowID
            ' was never selected into it. An article has one row per combination of its child rows,
            ' so it is written once, under the lowest rowid of its LReference, and the child inserts
            ' below take that value so their IDInArticles still point at the right article.
            sqlcmd.ExecuteNonQuery()

            '------------------------------------
            ' On efface l'ancienne table columnsdataMT
            '-----------------------------------
            sqlcmd.CommandText = "DELETE FROM ColumnsDataMT"
            ' Emptied so the insert below is the only source of MT rows; the old rows point at
            ' article RowIDs deleted just above.
            sqlcmd.ExecuteNonQuery()

            '-----------------------------------------
            ' On insert la nouvelle table columnsdataMT
            '------------------------------------
            sqlcmd.CommandText = "INSERT INTO ColumnsDataMT (SetOfFields, IDInArticles, CostPerUnitMT, CurrencyMT, MaterialKindID, Rebate, RebateCode, CoefficientMT, ForcedSellingCoefficientMT, ForcedSellingPricePerUnitMT, CurrencyOfForcedPriceMT, TakeForcedSellingPriceMT) " _
                                & "SELECT DISTINCT SetOfFieldsMT, (SELECT MIN(B.RowID) FROM BigLocalTable AS B WHERE B.LReference = BigLocalTable.LReference), CostPerUnitMT, CurrencyMT, MaterialKindID, Rebate, RebateCode, CoefficientMT, ForcedSellingCoefficientMT, ForcedSellingPricePerUnitMT, CurrencyOfForcedPriceMT, TakeForcedSellingPriceMT FROM BigLocalTable WHERE SetOfFieldsMT IS NOT NULL"
            ' The flat table repeats each MT row once per WF and extended-field combination, and
            ' DISTINCT folds those copies back: 2 MT rows × 3 extended fields gives 6 rows, and
            ' DISTINCT returns 2. Rows with a NULL SetOfFieldsMT come from articles where the LEFT
            ' JOIN found no MT row, or whose MT row had none, and they are skipped.
            sqlcmd.ExecuteNonQuery()

            '------------------------------------
            ' On efface l'ancienne table columnsdataWF
            '-----------------------------------
            sqlcmd.CommandText = "DELETE FROM ColumnsDataWF"
            sqlcmd.ExecuteNonQuery()

            '-----------------------------------------
            ' On insert la nouvelle table columnsdataWF
            '------------------------------------
            sqlcmd.CommandText = "INSERT INTO ColumnsDataWF (SetOfFields, IDInArticles, TimePerUnit, TimeKindID, CoefficientWF, ForcedSellingCoefficientWF, ForcedSellingPricePerUnitWF, CurrencyOfForcedPriceWF, TakeForcedSellingPriceWF) " _
                                & "SELECT DISTINCT SetOfFieldsWF, (SELECT MIN(B.RowID) FROM BigLocalTable AS B WHERE B.LReference = BigLocalTable.LReference), TimePerUnit, TimeKindID, CoefficientWF, ForcedSellingCoefficientWF, ForcedSellingPricePerUnitWF, CurrencyOfForcedPriceWF, TakeForcedSellingPriceWF FROM BigLocalTable WHERE SetOfFieldsWF IS NOT NULL"
            ' Built the same way as the MT rows: DISTINCT folds the repetition caused by the MT
            ' and extended-field joins, IDInArticles takes the lowest rowid of the LReference, and
            ' a NULL SetOfFieldsWF marks an article with no WF row.
            sqlcmd.ExecuteNonQuery()

            '------------------------------------
            ' On efface l'ancienne table xtendedfield
            '-----------------------------------
            sqlcmd.CommandText = "DELETE FROM XtendedFieldData"
            ' Unlike MT and WF, the extended fields are not read from BigLocalTable, so local
            ' extended values are replaced by the web's; a web article with none leaves its local
            ' article with none. Every web LReference has local rows by now, so the MIN(rowid)
            ' lookup finds an article for each.
            sqlcmd.ExecuteNonQuery()

            '-----------------------------------------
            ' On insert la nouvelle table xtendedfield
            '------------------------------------
            sqlcmd.CommandText = "INSERT INTO XtendedFieldData (ColumnID, IDInArticles, NumericValues, TextValue, AnyDocument) " _
                                & "SELECT DISTINCT W.ColumnID, (SELECT MIN(B.RowID) FROM BigLocalTable AS B WHERE B.LReference = W.LReference), W.NumericValues, W.TextValue, W.AnyDocument FROM BigWebTable AS W WHERE W.ColumnID IS NOT NULL"
            ' Every web row's extended field goes to the local article of its LReference. ColumnID
            ' is NULL for articles that had no extended field row.
            sqlcmd.ExecuteNonQuery()

        Catch ex As Exception
            ' The message is returned, but statements that already ran stay applied, since no
            ' transaction groups them; the work tables keep whatever state they reached.
            Return ex.Message
        Finally
            ' Finally runs after the Return in Catch as well, so the connection is closed on both
            ' outcomes; closing it also detaches NewDB.
            Call cnxSqliteDB.Close()
            Call sqlcmd.Dispose()
        End Try

        ' Reached only when no exception was caught.
        Return "OK"

    End Function

    ''' <summary>
    ''' Replaces one manufacturer's rows in Rebates and Rebates_Header of DestinationFile with those
    ''' of SourceFile: codes missing from the source are dropped, new source codes are added, and
    ''' codes on both sides keep their local row. All of that manufacturer's rows then get the Date
    ''' and Version held in DateOfRebates and VersionOfRebates. Everything after the ATTACH is
    ''' all-or-nothing.
    ''' </summary>
    Friend Function MixRebatesForSqlite(SourceFile As String, DestinationFile As String, ManCode As String) As String

        Dim cnxSqliteDB As New SQLiteConnection
        If cnxSqliteDB.State = ConnectionState.Open Then
            cnxSqliteDB.Close()
        End If
        Dim sqlcmd As New SQLiteCommand("", cnxSqliteDB)
        ' Doubling single quotes lets ManCode sit inside the '...' literals below; a code AB'C
        ' becomes 'AB''C'.
        Dim SqlManCode As String = Replace(ManCode, "'", "''")
        cnxSqliteDB.ConnectionString = "datasource=" & DestinationFile
        ' Opened outside any Try, so a failure to open throws to the caller instead of coming back
        ' as text.
        cnxSqliteDB.Open()

        ' SQLite refuses ATTACH inside an open transaction, so this must stay before
        ' BeginTransaction. A bad path is returned as text, the connection closed.
        sqlcmd.CommandText = "ATTACH DATABASE '" & Replace(IO.Path.GetFullPath(SourceFile), "'", "''") & "' AS 'NewDB'"
        Try
            sqlcmd.ExecuteNonQuery()
        Catch ex As Exception
            sqlcmd.Dispose()
            cnxSqliteDB.Dispose()
            Return "Erreur dans la mise à jour des remises" & vbCrLf & ex.Message
        End Try

        ' Every statement from here on runs in this transaction, including creation of the
        ' temporary tables, so Rollback leaves the destination as it was before the call.
        Dim TransSQLite As SQLiteTransaction = cnxSqliteDB.BeginTransaction
        sqlcmd.Transaction = TransSQLite

        Try

            '-----------------------------
            ' On cree des tables provisoires avec les rebates
            '--------------------------------------
            sqlcmd.CommandText = "CREATE TEMPORARY TABLE Rebates_Old AS SELECT * FROM Rebates WHERE ManufacturerCode = '" & SqlManCode & "'"
            ' SQLite resolves an unqualified name in temp, then main, then attached databases;
            ' with no temporary Rebates, this reads the destination's rows for the manufacturer.
            ' Temporary tables live only as long as this connection.
            sqlcmd.ExecuteNonQuery()

            ' The source side of the comparison, read explicitly from the attached file.
            sqlcmd.CommandText = "CREATE TEMPORARY TABLE Rebates_New AS SELECT * FROM NewDB.Rebates WHERE ManufacturerCode = '" & SqlManCode & "'"
            sqlcmd.ExecuteNonQuery()

            '---------------------------------
            ' On efface les rebates qui ne sont plus dans la new
            '----------------------------------
            sqlcmd.CommandText = "DELETE FROM Rebates_Old WHERE RebateCode NOT IN (SELECT RebateCode FROM Rebates_New)"
            ' Keeps only local codes the source still delivers, with their local values. Example:
            ' local A, B, C and source B, C, D → A is removed here, D is added next, and B and C
            ' keep their local Rebate and other fields.
            sqlcmd.ExecuteNonQuery()

            '------------------------------
            ' On insert les nouveaux rebates
            '---------------------------------
            sqlcmd.CommandText = "INSERT INTO Rebates_Old (Version, Date, ManufacturerCode, SupplierCode, RebateCode, Rebate, DerogationRebate, UseDerogation, RebateLabel, RebateComment) " _
                                & "SELECT Version, Date, ManufacturerCode, SupplierCode, RebateCode, Rebate, DerogationRebate, UseDerogation, RebateLabel, RebateComment FROM Rebates_New " _
                                & "WHERE Rebates_New.RebateCode NOT IN (SELECT RebateCode FROM Rebates_Old)"
            ' Only source codes the destination lacks are added, with every listed field taken
            ' from the source.
            sqlcmd.ExecuteNonQuery()

            '---------------------------
            ' On supprime les anciens rebates
            '-------------------------
            sqlcmd.CommandText = "DELETE FROM Rebates WHERE ManufacturerCode = '" & SqlManCode & "'"
            ' The merged set is already in Rebates_Old, so the manufacturer's rows can be removed
            ' from Rebates before they are written back.
            sqlcmd.ExecuteNonQuery()

            '----------------------
            ' On copie les nouveaux rebates dans la rebates
            '----------------------------
            sqlcmd.CommandText = "INSERT INTO Rebates (Version, Date, ManufacturerCode, SupplierCode, RebateCode, Rebate, DerogationRebate, UseDerogation, RebateLabel, RebateComment) " _
                                & "SELECT Version, Date, ManufacturerCode, SupplierCode, RebateCode, Rebate, DerogationRebate, UseDerogation, RebateLabel, RebateComment FROM Rebates_Old"
            ' After this, Rebates holds for this manufacturer the rows of Rebates_Old; other
            ' manufacturers' rows are not touched.
            sqlcmd.ExecuteNonQuery()

            '------------------------------------
            ' On met a jour le header des rebates
            '---------------------------------
            sqlcmd.CommandText = "DELETE FROM Rebates_Header WHERE ManufacturerCode = '" & SqlManCode & "'"
            ' The header is replaced outright from the source; if the source has no header for
            ' this code, none is left.
            sqlcmd.ExecuteNonQuery()

            sqlcmd.CommandText = "INSERT INTO Rebates_Header (DateOfIssue, Date, Version, ManufacturerCode, PreviousManufacturerCode, IsSupplier, ManufacturerName, PreviousManufacturerName, ApplicableStartDate, ApplicableEndDate, GenericInformation, IsEncrypted, DataEncryption, Comment) " _
                                & "SELECT DateOfIssue, Date, Version, ManufacturerCode, PreviousManufacturerCode, IsSupplier, ManufacturerName, PreviousManufacturerName, ApplicableStartDate, ApplicableEndDate, GenericInformation, IsEncrypted, DataEncryption, Comment From NewDB.Rebates_Header " _
                                & "Where ManufacturerCode = '" & SqlManCode & "'"
            sqlcmd.ExecuteNonQuery()

            '---------------------------
            ' On changer la date
            '------------------
            Dim StringDateOfRebates As String = DateOfRebates.ToString.Replace(",", ".")
            ' DateOfRebates is written as a bare literal, and ToString follows the current
            ' culture, so a decimal comma is turned into a dot; for example 45123,5 becomes
            ' 45123.5. This overwrites the dates and versions copied from the source in the steps
            ' above.
            sqlcmd.CommandText = "UPDATE Rebates SET Date = " & StringDateOfRebates & ", Version = " & VersionOfRebates & " WHERE ManufacturerCode = '" & SqlManCode & "'"
            sqlcmd.ExecuteNonQuery()
            ' The header gets the same stamp so it and its rebates agree.
            sqlcmd.CommandText = "UPDATE Rebates_Header SET Date = " & StringDateOfRebates & ", Version = " & VersionOfRebates & " WHERE ManufacturerCode = '" & SqlManCode & "'"
            sqlcmd.ExecuteNonQuery()

            TransSQLite.Commit()

        Catch ex As Exception
            ' Rollback undoes every change since BeginTransaction; the return value carries the
            ' message.
            TransSQLite.Rollback()
            Return "Erreur dans la mise à jour des remises" & vbCrLf & ex.Message
        Finally
            ' Disposing the connection closes it, which detaches NewDB and discards the temporary
            ' tables.
            TransSQLite.Dispose()
            sqlcmd.Dispose()
            cnxSqliteDB.Dispose()
        End Try

        Return "OK"

    End Function

    ''' <summary>
    ''' Merges the articles of manufacturer ManCode from the database named by CompleteRemoteDBName
    ''' into the database on cnxTarifV7, then the rebates, the rebate header and the tree entry for
    ''' that code, all in one transaction. Column lists come from sys.columns, so the statements
    ''' follow the table layouts found at run time. For articles present on both sides, columns
    ''' named in KeepColumnsNames keep their local value.
    ''' </summary>
    Friend Function MixArticlesForSqlServer(ManCode As String, KeepColumnsNames As List(Of String)) As String

        ' Reference is the key that pairs remote and local rows in the delete, update and insert
        ' below. The test ignores case, so "REFERENCE" is rejected too, and it runs before the
        ' connection is touched.
        If KeepColumnsNames.Contains("Reference", StringComparer.CurrentCultureIgnoreCase) Then
            Return "La colonne Reference ne peut pas être contenue dans les colonnes à conserver"
        End If

        Dim SqlManCode As String = Replace(ManCode, "'", "''")
        cnxTarifV7.Open()
        Dim SqlTransactionTarifID As SqlClient.SqlTransaction = cnxTarifV7.BeginTransaction
        ' The shared command is tied to the transaction because SQL Server refuses commands on a
        ' connection with a pending local transaction unless they carry it.
        SqlcmdForTarifV7.Transaction = SqlTransactionTarifID
        SqlcmdForTarifV7.CommandTimeout = IniElements.SqlTimeOut

        Try

            Dim ArticlesFieldNames As New List(Of String)
            ' Column names of the local Articles table; RowID is left out because new RowIDs are
            ' assigned later. The comparison trims and uppercases, so RowId or ROWID is also
            ' skipped. The same list builds the SELECT, UPDATE and INSERT statements, which line
            ' them up by name.
            SqlcmdForTarifV7.CommandText = "SELECT name FROM sys.columns WHERE object_id = object_id('Articles')"
            SqlReaderForTarifV7 = SqlcmdForTarifV7.ExecuteReader
            While SqlReaderForTarifV7.Read
                If SqlReaderForTarifV7.Item("name").ToString.Trim.ToUpper <> "ROWID" Then
                    ArticlesFieldNames.Add(SqlReaderForTarifV7.Item("name"))
                End If
            End While
            SqlReaderForTarifV7.Close()

            Dim ColumnsMTFieldNames As New List(Of String)
            ' IDInArticles is left out as well: it is rebuilt from the new article RowIDs when the
            ' MT rows are written back.
            SqlcmdForTarifV7.CommandText = "SELECT name FROM sys.columns WHERE object_id = object_id('ColumnsDataMT')"
            SqlReaderForTarifV7 = SqlcmdForTarifV7.ExecuteReader
            While SqlReaderForTarifV7.Read
                If SqlReaderForTarifV7.Item("name").ToString.Trim.ToUpper <> "ROWID" And SqlReaderForTarifV7.Item("name").ToString.Trim.ToUpper <> "IDINARTICLES" Then
                    ColumnsMTFieldNames.Add(SqlReaderForTarifV7.Item("name"))
                End If
            End While
            SqlReaderForTarifV7.Close()

            Dim ColumnsWFFieldNames As New List(Of String)
            ' Same filtering for the WF table.
            SqlcmdForTarifV7.CommandText = "SELECT name FROM sys.columns WHERE object_id = object_id('ColumnsDataWF')"
            SqlReaderForTarifV7 = SqlcmdForTarifV7.ExecuteReader
            While SqlReaderForTarifV7.Read
                If SqlReaderForTarifV7.Item("name").ToString.Trim.ToUpper <> "ROWID" And SqlReaderForTarifV7.Item("name").ToString.Trim.ToUpper <> "IDINARTICLES" Then
                    ColumnsWFFieldNames.Add(SqlReaderForTarifV7.Item("name"))
                End If
            End While
            SqlReaderForTarifV7.Close()

            '-----------------------------------
            ' On regarde si la version du fichier de destination est la meme que la source
            '--------------------------------------
            SqlcmdForTarifV7.CommandText = "SELECT VariableValue FROM SettingsTable WHERE UPPER(VariableName) = '#FILEVERSION#'"
            ' Both lookups read the #FILEVERSION# setting, one locally and one through the
            ' four-part name on the linked source server. The column lists above come from the
            ' local schema, and equal versions are what the remote statements below depend on for
            ' the same columns to exist there.
            Dim DestinationFileVersion As Object = SqlcmdForTarifV7.ExecuteScalar
            SqlcmdForTarifV7.CommandText = "SELECT VariableValue FROM [SOURCE_TARIF].[TARIFID_SOURCE].[dbo].[SettingsTable] WHERE UPPER(VariableName) = '#FILEVERSION#'"
            Dim SourceFileVersion As Object = SqlcmdForTarifV7.ExecuteScalar
            If SourceFileVersion <> DestinationFileVersion Then
                ' Returning here skips Rollback, but the Close in Finally rolls back the pending
                ' transaction, so nothing has changed.
                Return "La version du fichier d'origine (" & SourceFileVersion & ") n'est pas la même que le fichier de destination (" & DestinationFileVersion & ")" & dblcrlf & "Veuillez mettre votre logiciel Win ID à jour"
            End If

            '-------------------------------------
            ' On cree les tables provisoires pour une comparaison
            '----------------------------------------
            Dim sqlcmdtext As String = Nothing
            ' On cree la table provisoire issue des remote
            sqlcmdtext = "SELECT "
            ' The statement is built as text: with Articles columns [Description, Reference], MT
            ' columns [SetOfFields, CostPerUnitMT] and WF columns [SetOfFields], it reads SELECT
            ' REM_AR.Description, REM_AR.Reference, REM_MT.SetOfFields AS SetOfFieldsMT,
            ' REM_MT.CostPerUnitMT, REM_WF.SetOfFields AS SetOfFieldsWF. The aliases are needed
            ' because SELECT INTO refuses two columns with the same name.
            For i As Integer = 0 To ArticlesFieldNames.Count - 1
                sqlcmdtext += "REM_AR." & ArticlesFieldNames(i) & ", "
            Next
            For i = 0 To ColumnsMTFieldNames.Count - 1
                If ColumnsMTFieldNames(i).ToUpper = "SETOFFIELDS" Then
                    sqlcmdtext += "REM_MT." & ColumnsMTFieldNames(i) & " AS SetOfFieldsMT, "
                Else
                    sqlcmdtext += "REM_MT." & ColumnsMTFieldNames(i) & ", "
                End If
            Next
            For i = 0 To ColumnsWFFieldNames.Count - 1
                If ColumnsWFFieldNames(i).ToUpper = "SETOFFIELDS" Then
                    sqlcmdtext += "REM_WF." & ColumnsWFFieldNames(i) & " AS SetOfFieldsWF, "
                Else
                    sqlcmdtext += "REM_WF." & ColumnsWFFieldNames(i) & ", "
                End If
            Next
            ' Removes the trailing ", " left by the last column appended.
            sqlcmdtext = sqlcmdtext.Substring(0, sqlcmdtext.Length - 2)
            ' The MT join is INNER, so only articles with an MT row take part; the delete further
            ' down removes all of this manufacturer's articles, so those without one are not
            ' written back. The WF join is LEFT, so WF columns are NULL where there is no WF row.
            ' SELECT INTO fails if #ProvTable already exists. A # table belongs to this session
            ' alone, and the merge drops its # tables before the commit.
            sqlcmdtext += " INTO #ProvTable FROM " & CompleteRemoteDBName & ".dbo.Articles AS REM_AR INNER JOIN " & CompleteRemoteDBName & ".dbo.ColumnsDataMT AS REM_MT ON REM_AR.RowID = REM_MT.IDInArticles LEFT JOIN " & CompleteRemoteDBName & ".dbo.ColumnsDataWF AS REM_WF ON REM_AR.RowID = REM_WF.IDInArticles WHERE REM_AR.Manufacturer = '" & SqlManCode & "'"
            SqlcmdForTarifV7.CommandText = sqlcmdtext
            SqlcmdForTarifV7.ExecuteNonQuery()

            ' On cree la table provisoire issue du local
            sqlcmdtext = "SELECT "
            ' Same column order and aliases as the remote table, so both temp tables have the same
            ' layout and the later statements can treat them alike.
            For i = 0 To ArticlesFieldNames.Count - 1
                sqlcmdtext += "LOC_AR." & ArticlesFieldNames(i) & ", "
            Next
            For i = 0 To ColumnsMTFieldNames.Count - 1
                If ColumnsMTFieldNames(i).ToUpper = "SETOFFIELDS" Then
                    sqlcmdtext += "LOC_MT." & ColumnsMTFieldNames(i) & " AS SetOfFieldsMT, "
                Else
                    sqlcmdtext += "LOC_MT." & ColumnsMTFieldNames(i) & ", "
                End If
            Next
            For i = 0 To ColumnsWFFieldNames.Count - 1
                If ColumnsWFFieldNames(i).ToUpper = "SETOFFIELDS" Then
                    sqlcmdtext += "LOC_WF." & ColumnsWFFieldNames(i) & " AS SetOfFieldsWF, "
                Else
                    sqlcmdtext += "LOC_WF." & ColumnsWFFieldNames(i) & ", "
                End If
            Next
            sqlcmdtext = sqlcmdtext.Substring(0, sqlcmdtext.Length - 2)
            ' Only this manufacturer's local articles are taken, matching the remote filter;
            ' articles of other manufacturers are never read or written.
            sqlcmdtext += " INTO #LocProvTable FROM Articles AS LOC_AR INNER JOIN ColumnsDataMT AS LOC_MT ON LOC_AR.RowID = LOC_MT.IDInArticles LEFT JOIN ColumnsDataWF AS LOC_WF ON LOC_AR.RowID = LOC_WF.IDInArticles WHERE LOC_AR.Manufacturer = '" & SqlManCode & "'"
            SqlcmdForTarifV7.CommandText = sqlcmdtext
            SqlcmdForTarifV7.ExecuteNonQuery()

            '-------------------------------------
            ' On met à jour la table qui est retenue en y mettant les formats de champs
            '----------------------------------------
            Dim ColumnsNames As New Dictionary(Of String, String)
            ' The # tables live in tempdb, so they are looked up there. Joining on system_type_id
            ' also matches user types built on the same base type, so each nvarchar column comes
            ' back a second time as sysname. Skipping sysname keeps each column once; otherwise
            ' Dictionary.Add throws on the duplicate key.
            SqlcmdForTarifV7.CommandText = "SELECT c.name as cname, t.name as tname FROM tempdb.sys.columns c INNER JOIN tempdb.sys.types t ON t.system_type_id = c.system_type_id WHERE object_id = object_id('tempdb..#ProvTable')"
            SqlReaderForTarifV7 = SqlcmdForTarifV7.ExecuteReader
            While SqlReaderForTarifV7.Read
                If SqlReaderForTarifV7.Item("cname").ToString.Trim.ToUpper <> "ROWID" And SqlReaderForTarifV7.Item("cname").ToString.Trim.ToUpper <> "IDINARTICLES" And SqlReaderForTarifV7.Item("tname") <> "sysname" Then
                    ColumnsNames.Add(SqlReaderForTarifV7.Item("cname"), SqlReaderForTarifV7.Item("tname"))
                End If
            End While
            SqlReaderForTarifV7.Close()

            ' NULLs are turned into 0 or '' on both sides. This makes a text WF column from an
            ' unmatched LEFT JOIN equal to '', which is what the later SetOfFieldsWF <> '' filter
            ' relies on. varbinary columns stay NULL.
            For Each col As String In ColumnsNames.Keys
                Dim FieldType As String = ColumnsNames.Item(col)
                Select Case FieldType
                    Case "float", "bigint", "int", "tinyint"
                        SqlcmdForTarifV7.CommandText = "UPDATE #ProvTable SET " & col & " = 0 WHERE " & col & " IS NULL"
                        SqlcmdForTarifV7.ExecuteNonQuery()
                        SqlcmdForTarifV7.CommandText = "UPDATE #LocProvTable SET " & col & " = 0 WHERE " & col & " IS NULL"
                        SqlcmdForTarifV7.ExecuteNonQuery()
                    Case "nvarchar", "varchar"
                        SqlcmdForTarifV7.CommandText = "UPDATE #ProvTable SET " & col & " = '' WHERE " & col & " IS NULL"
                        SqlcmdForTarifV7.ExecuteNonQuery()
                        SqlcmdForTarifV7.CommandText = "UPDATE #LocProvTable SET " & col & " = '' WHERE " & col & " IS NULL"
                        SqlcmdForTarifV7.ExecuteNonQuery()
                    Case "varbinary"
                    Case Else
                        ' Any other type, such as datetime or bit, stops the merge; as with the
                        ' version check, the Close in Finally rolls back the transaction.
                        Return "Erreur dand les types de champs des bases"
                End Select
            Next

            '------------------------------------------------------
            ' On efface dans la table locale les articles qui ne sont plus dans la remote
            '---------------------------------------------------------
            SqlcmdForTarifV7.CommandText = "DELETE FROM #LocProvTable WHERE Reference NOT IN (SELECT Reference FROM #ProvTable)"
            ' Local articles whose Reference the remote no longer has leave the working set; since
            ' all of this manufacturer's articles are deleted from Articles below, they are not
            ' written back. Example: remote A, B, C and local B, D → D is removed here.
            SqlcmdForTarifV7.ExecuteNonQuery()

            '------------------------------------------------
            '-- On met a jour les enregistrements de la base locale avec ceux de la remote
            '------------------------------------------------
            Dim sqlcmdupdateloc As String = Nothing
            ' Built like the SELECT lists: a column named in KeepColumnsNames gets no SET clause
            ' and so keeps its local value. Example: with KeepColumnsNames = [Unit], the statement
            ' sets Description, Reference and the rest but not Unit. The list is matched against
            ' raw table column names, so listing SetOfFields keeps both SetOfFieldsMT and
            ' SetOfFieldsWF.
            sqlcmdupdateloc = "UPDATE #LocProvTable SET "
            For i = 0 To ArticlesFieldNames.Count - 1
                If KeepColumnsNames.Contains(ArticlesFieldNames(i), StringComparer.CurrentCultureIgnoreCase) = False Then
                    sqlcmdupdateloc += "#LocProvTable." & ArticlesFieldNames(i) & " = REM_AR." & ArticlesFieldNames(i) & ", "
                End If
            Next
            For i = 0 To ColumnsMTFieldNames.Count - 1
                If KeepColumnsNames.Contains(ColumnsMTFieldNames(i), StringComparer.CurrentCultureIgnoreCase) = False Then
                    If ColumnsMTFieldNames(i).ToUpper = "SETOFFIELDS" Then
                        sqlcmdupdateloc += "#LocProvTable.SetOfFieldsMT = REM_AR.SetOfFieldsMT, "
                    Else
                        sqlcmdupdateloc += "#LocProvTable." & ColumnsMTFieldNames(i) & " = REM_AR." & ColumnsMTFieldNames(i) & ", "
                    End If
                End If
            Next
            For i = 0 To ColumnsWFFieldNames.Count - 1
                If KeepColumnsNames.Contains(ColumnsWFFieldNames(i), StringComparer.CurrentCultureIgnoreCase) = False Then
                    If ColumnsWFFieldNames(i).ToUpper = "SETOFFIELDS" Then
                        sqlcmdupdateloc += "#LocProvTable.SetOfFieldsWF = REM_AR.SetOfFieldsWF, "
                    Else
                        sqlcmdupdateloc += "#LocProvTable." & ColumnsWFFieldNames(i) & " = REM_AR." & ColumnsWFFieldNames(i) & ", "
                    End If
                End If
            Next
            ' Reference cannot be in the keep list, so at least the Reference clause remains and
            ' the trim removes only the last ", ".
            sqlcmdupdateloc = sqlcmdupdateloc.Substring(0, sqlcmdupdateloc.Length - 2)
            ' When several #ProvTable rows share a Reference, SQL Server applies one of them, and
            ' which one is not defined.
            sqlcmdupdateloc += " FROM #ProvTable AS REM_AR INNER JOIN #LocProvTable AS LOC_AR ON REM_AR.Reference = LOC_AR.Reference"
            SqlcmdForTarifV7.CommandText = sqlcmdupdateloc
            SqlcmdForTarifV7.ExecuteNonQuery()

            '----------------------------
            '-- On insere les articles manquants dans l'article
            '-------------------------------------
            Dim SqlCmdInsertIntoLoc As String = Nothing
            ' Adds remote rows whose Reference has no local row, with remote values in every
            ' column; the keep list does not apply to them. Continuing the example, A and C are
            ' added and the working set is A, B, C.
            SqlCmdInsertIntoLoc = "INSERT INTO #LocProvTable ("
            For i = 0 To ArticlesFieldNames.Count - 1
                SqlCmdInsertIntoLoc += ArticlesFieldNames(i) & ", "
            Next
            For i = 0 To ColumnsMTFieldNames.Count - 1
                If ColumnsMTFieldNames(i).ToUpper = "SETOFFIELDS" Then
                    SqlCmdInsertIntoLoc += "SetOfFieldsMT, "
                Else
                    SqlCmdInsertIntoLoc += ColumnsMTFieldNames(i) & ", "
                End If
            Next
            For i = 0 To ColumnsWFFieldNames.Count - 1
                If ColumnsWFFieldNames(i).ToUpper = "SETOFFIELDS" Then
                    SqlCmdInsertIntoLoc += "SetOfFieldsWF, "
                Else
                    SqlCmdInsertIntoLoc += ColumnsWFFieldNames(i) & ", "
                End If
            Next
            SqlCmdInsertIntoLoc = SqlCmdInsertIntoLoc.Substring(0, SqlCmdInsertIntoLoc.Length - 2)
            SqlCmdInsertIntoLoc += ") SELECT "
            ' Only article columns carry the REM_AR prefix; the MT and WF names are unambiguous
            ' because #ProvTable is the only table in the FROM.
            For i = 0 To ArticlesFieldNames.Count - 1
                SqlCmdInsertIntoLoc += "REM_AR." & ArticlesFieldNames(i) & ", "
            Next
            For i = 0 To ColumnsMTFieldNames.Count - 1
                If ColumnsMTFieldNames(i).ToUpper = "SETOFFIELDS" Then
                    SqlCmdInsertIntoLoc += "SetOfFieldsMT, "
                Else
                    SqlCmdInsertIntoLoc += ColumnsMTFieldNames(i) & ", "
                End If
            Next
            For i = 0 To ColumnsWFFieldNames.Count - 1
                If ColumnsWFFieldNames(i).ToUpper = "SETOFFIELDS" Then
                    SqlCmdInsertIntoLoc += "SetOfFieldsWF, "
                Else
                    SqlCmdInsertIntoLoc += ColumnsWFFieldNames(i) & ", "
                End If
            Next
            SqlCmdInsertIntoLoc = SqlCmdInsertIntoLoc.Substring(0, SqlCmdInsertIntoLoc.Length - 2)
            SqlCmdInsertIntoLoc += " FROM #ProvTable AS REM_AR WHERE REM_AR.Reference Not IN (SELECT Reference FROM #LocProvTable) "
            SqlcmdForTarifV7.CommandText = SqlCmdInsertIntoLoc
            SqlcmdForTarifV7.ExecuteNonQuery()

            '-----------------------------------------
            ' On efface l'ancienne table articles
            '-----------------------------------------------
            SqlcmdForTarifV7.CommandText = "SELECT RowID INTO #ToDelete FROM Articles WHERE Manufacturer = '" & SqlManCode & "'"
            ' RowIDs of the manufacturer's current articles are captured first because the
            ' Articles delete would otherwise remove the link needed to find their MT and WF rows.
            SqlcmdForTarifV7.ExecuteNonQuery()
            '' On efface par valeur
            SqlcmdForTarifV7.CommandText = "DELETE FROM Articles WHERE RowID IN (SELECT RowID FROM #ToDelete); DELETE FROM ColumnsDataMT WHERE IDInArticles IN (SELECT RowID FROM #ToDelete); DELETE FROM ColumnsDataWF WHERE IDInArticles IN (SELECT RowID FROM #ToDelete)"
            ' Three statements in one batch, all driven by the same captured RowIDs; rows of other
            ' manufacturers are untouched.
            SqlcmdForTarifV7.ExecuteNonQuery()

            SqlcmdForTarifV7.CommandText = "SELECT MAX(RowID) FROM Articles"
            Dim RowIDStart As Long
            ' For an empty Articles table MAX returns DBNull, adding 1 to it throws, and the Catch
            ' starts numbering at 1. Otherwise, with MAX 1200 the new articles start at 1201. The
            ' deletes ran first, so RowIDs the removed articles held at the top of the range can
            ' be given out again.
            Try
                RowIDStart = SqlcmdForTarifV7.ExecuteScalar + 1
            Catch ex As Exception
                RowIDStart = 1
            End Try
            ' Adding an identity column numbers the rows already in #LocProvTable from RowIDStart
            ' upward, one value per row, in an order SQL Server chooses. Each row, not each
            ' Reference, gets its own RowID, and the inserts below write one Articles row and at
            ' most one MT and one WF row per RowID.
            SqlcmdForTarifV7.CommandText = "ALTER TABLE #LocProvTable Add RowID bigint identity(" & RowIDStart & ", 1)"
            SqlcmdForTarifV7.ExecuteNonQuery()

            '-------------------------------------
            ' On insert les nouveaux articles
            '---------------------------------------------
            SqlcmdForTarifV7.CommandText = "SET IDENTITY_INSERT Articles ON"
            ' Lets the insert supply RowID explicitly; only one table per session may have this
            ' setting on, so it is switched off straight after.
            SqlcmdForTarifV7.ExecuteNonQuery()

            ' Only the article columns go to Articles; the MT and WF columns of the same rows feed
            ' the two inserts after.
            SqlCmdInsertIntoLoc = "INSERT INTO Articles (RowID, "
            For i = 0 To ArticlesFieldNames.Count - 1
                SqlCmdInsertIntoLoc += ArticlesFieldNames(i) & ", "
            Next
            SqlCmdInsertIntoLoc = SqlCmdInsertIntoLoc.Substring(0, SqlCmdInsertIntoLoc.Length - 2)
            SqlCmdInsertIntoLoc += ") SELECT RowID, "
            For i = 0 To ArticlesFieldNames.Count - 1
                SqlCmdInsertIntoLoc += ArticlesFieldNames(i) & ", "
            Next
            SqlCmdInsertIntoLoc = SqlCmdInsertIntoLoc.Substring(0, SqlCmdInsertIntoLoc.Length - 2)
            SqlCmdInsertIntoLoc += " FROM #LocProvTable"
            SqlcmdForTarifV7.CommandText = SqlCmdInsertIntoLoc
            SqlcmdForTarifV7.ExecuteNonQuery()

            SqlcmdForTarifV7.CommandText = "SET IDENTITY_INSERT Articles OFF"
            SqlcmdForTarifV7.ExecuteNonQuery()

            '----------------------------------
            ' On insert les nouveaux mt et wf
            '-----------------------------------
            SqlCmdInsertIntoLoc = "INSERT INTO ColumnsDataMT (IDInArticles, "
            ' IDInArticles takes the new RowID of the row, so each MT row points at the article
            ' written from the same row.
            For i = 0 To ColumnsMTFieldNames.Count - 1
                SqlCmdInsertIntoLoc += ColumnsMTFieldNames(i) & ", "
            Next
            SqlCmdInsertIntoLoc = SqlCmdInsertIntoLoc.Substring(0, SqlCmdInsertIntoLoc.Length - 2)
            SqlCmdInsertIntoLoc += ") SELECT RowID, "
            For i = 0 To ColumnsMTFieldNames.Count - 1
                If ColumnsMTFieldNames(i).ToUpper = "SETOFFIELDS" Then
                    SqlCmdInsertIntoLoc += "SetOFFieldsMT, "
                Else
                    SqlCmdInsertIntoLoc += ColumnsMTFieldNames(i) & ", "
                End If
            Next
            SqlCmdInsertIntoLoc = SqlCmdInsertIntoLoc.Substring(0, SqlCmdInsertIntoLoc.Length - 2)
            ' Rows whose SetOfFieldsMT is '' get no MT row, including text values that were NULL
            ' and became '' in the pass above.
            SqlCmdInsertIntoLoc += " FROM #LocProvTable WHERE SetOfFieldsMT <> ''"
            SqlcmdForTarifV7.CommandText = SqlCmdInsertIntoLoc
            SqlcmdForTarifV7.ExecuteNonQuery()

            SqlCmdInsertIntoLoc = "INSERT INTO ColumnsDataWF (IDInArticles, "
            For i = 0 To ColumnsWFFieldNames.Count - 1
                SqlCmdInsertIntoLoc += ColumnsWFFieldNames(i) & ", "
            Next
            SqlCmdInsertIntoLoc = SqlCmdInsertIntoLoc.Substring(0, SqlCmdInsertIntoLoc.Length - 2)
            SqlCmdInsertIntoLoc += ") SELECT RowID, "
            For i = 0 To ColumnsWFFieldNames.Count - 1
                If ColumnsWFFieldNames(i).ToUpper = "SETOFFIELDS" Then
                    SqlCmdInsertIntoLoc += "SetOFFieldsWF, "
                Else
                    SqlCmdInsertIntoLoc += ColumnsWFFieldNames(i) & ", "
                End If
            Next
            SqlCmdInsertIntoLoc = SqlCmdInsertIntoLoc.Substring(0, SqlCmdInsertIntoLoc.Length - 2)
            ' Rows from an unmatched WF join carry '' here after the NULL pass when SetOfFields is
            ' text, so articles without a WF row do not gain an empty one.
            SqlCmdInsertIntoLoc += " FROM #LocProvTable WHERE SetOFFieldsWF <> ''"
            SqlcmdForTarifV7.CommandText = SqlCmdInsertIntoLoc
            SqlcmdForTarifV7.ExecuteNonQuery()

            '------------------------------------
            ' On met à jour les rebates
            '----------------------------------
            SqlcmdForTarifV7.CommandText = "DELETE FROM Rebates_Header WHERE ManufacturerCode = '" & SqlManCode & "'"
            ' The header for this code is replaced outright from the remote; its Date and Version
            ' are read back just below.
            SqlcmdForTarifV7.ExecuteNonQuery()

            SqlcmdForTarifV7.CommandText = "INSERT INTO Rebates_Header (DateOfIssue, Date, Version, ManufacturerCode, PreviousManufacturerCode, IsSupplier, ManufacturerName, PreviousManufacturerName, ApplicableStartDate, ApplicableEndDate, GenericInformation, IsEncrypted, DataEncryption, Comment) " _
                                & "SELECT DateOfIssue, Date, Version, ManufacturerCode, PreviousManufacturerCode, IsSupplier, ManufacturerName, PreviousManufacturerName, ApplicableStartDate, ApplicableEndDate, GenericInformation, IsEncrypted, DataEncryption, Comment FROM " _
                                & CompleteRemoteDBName & ".dbo.Rebates_Header WHERE ManufacturerCode = '" & SqlManCode & "'"
            SqlcmdForTarifV7.ExecuteNonQuery()

            '' On met de coté ces valeurs car on reprendra un anicen tableau de remises qui ne dépendra alors pas du fichier
            Dim DoubleDateOfRebates As Double = 0.0
            Dim IntegerVersionOfRebates As Integer = 0
            SqlcmdForTarifV7.CommandText = "SELECT Date FROM Rebates_Header WHERE ManufacturerCode = '" & SqlManCode & "'"
            ' If no header row exists, ExecuteScalar returns Nothing and both values become 0;
            ' with several rows, the first one returned is used.
            DoubleDateOfRebates = SqlcmdForTarifV7.ExecuteScalar
            SqlcmdForTarifV7.CommandText = "SELECT Version FROM Rebates_Header WHERE ManufacturerCode = '" & SqlManCode & "'"
            IntegerVersionOfRebates = SqlcmdForTarifV7.ExecuteScalar

            '------------
            ' on recupere les tables de remises
            '----------------
            SqlcmdForTarifV7.CommandText = "SELECT * INTO #RemRebates FROM  " & CompleteRemoteDBName & ".[dbo].Rebates WHERE ManufacturerCode = '" & SqlManCode & "'"
            ' SELECT INTO gives each temp table the columns of its source table, so #LocRebates
            ' accepts the INSERT below with the same column names.
            SqlcmdForTarifV7.ExecuteNonQuery()
            SqlcmdForTarifV7.CommandText = "SELECT * INTO #LocRebates FROM Rebates WHERE ManufacturerCode = '" & SqlManCode & "'"
            SqlcmdForTarifV7.ExecuteNonQuery()

            '----------------------
            ' On efface les rebates locales qui ne sont pas dans les rebates distantes
            '-----------------------------------
            SqlcmdForTarifV7.CommandText = "DELETE FROM #LocRebates WHERE RebateCode NOT IN (SELECT RebateCode FROM #RemRebates)"
            ' Same reconciliation as the SQLite rebate merge: codes on both sides keep their local
            ' row, codes only local are removed, codes only remote are added next.
            SqlcmdForTarifV7.ExecuteNonQuery()

            '-----------------------------------
            ' on insert les nouveaux rebates
            '-------------------------------------------
            SqlcmdForTarifV7.CommandText = "INSERT INTO #LocRebates (Version, Date, ManufacturerCode, SupplierCode, RebateCode, Rebate, DerogationRebate, UseDerogation, RebateLabel, RebateComment) " _
                                & "SELECT Version, Date, ManufacturerCode, SupplierCode, RebateCode, Rebate, DerogationRebate, UseDerogation, RebateLabel, RebateComment FROM #RemRebates " _
                                & "WHERE #RemRebates.RebateCode NOT IN (SELECT RebateCode FROM #LocRebates)"
            SqlcmdForTarifV7.ExecuteNonQuery()

            '-------------------------
            ' on modifie dans les nouveaux rebates la date et la version du header
            '---------------------------------
            SqlcmdForTarifV7.CommandText = "UPDATE #LocRebates SET Version = " & IntegerVersionOfRebates & ", Date = " & DoubleDateOfRebates.ToString.Replace(",", ".")
            ' No WHERE clause is needed, since #LocRebates holds only this manufacturer. The
            ' decimal comma of the current culture becomes a dot, so 45123,25 is written 45123.25.
            SqlcmdForTarifV7.ExecuteNonQuery()

            '---------------------------
            ' On supprime les anciens rebates
            '-------------------------
            SqlcmdForTarifV7.CommandText = "DELETE FROM Rebates WHERE ManufacturerCode = '" & SqlManCode & "'"
            ' The merged rows replace the manufacturer's rows in Rebates; other manufacturers are
            ' not touched.
            SqlcmdForTarifV7.ExecuteNonQuery()

            '----------------------
            ' On copie les nouveaux rebates dans la rebates
            '----------------------------
            SqlcmdForTarifV7.CommandText = "INSERT INTO Rebates (Version, Date, ManufacturerCode, SupplierCode, RebateCode, Rebate, DerogationRebate, UseDerogation, RebateLabel, RebateComment) " _
                                & "SELECT Version, Date, ManufacturerCode, SupplierCode, RebateCode, Rebate, DerogationRebate, UseDerogation, RebateLabel, RebateComment FROM #LocRebates"
            SqlcmdForTarifV7.ExecuteNonQuery()

            'On met a jour le treeview et qd_databases
            Debug.Print(CompleteRemoteDBName)
            ' Pairs the remote QDVPublishedDatabases entry named ManCode with the local entry of
            ' the same name; the inner join returns a row only when both sides have it.
            SqlcmdForTarifV7.CommandText = "SELECT Old_TR.TreeID AS OldTreeID, New_TR.TreeID AS NewTreeID, New_TR.db_date FROM " & CompleteRemoteDBName & ".dbo.QDVPublishedDatabases AS New_TR INNER JOIN QDVPublishedDatabases AS Old_TR ON Old_TR.name = New_TR.name WHERE New_TR.name='" & SqlManCode & "'"
            SqlReaderForTarifV7 = SqlcmdForTarifV7.ExecuteReader
            If SqlReaderForTarifV7.HasRows Then 'cela signifie qu'il y a trouvé des valeurs avec le manufacturercode
                ' Only the first matching row is used.
                SqlReaderForTarifV7.Read()
                Dim TreeIDLoc As Integer = SqlReaderForTarifV7.Item("OldTreeID")
                Dim TreeIDRem As Integer = SqlReaderForTarifV7.Item("NewTreeID")
                Dim DateTreeView As Date = SqlReaderForTarifV7.Item("db_date")
                SqlReaderForTarifV7.Close()  'ATTENTION IL FAUT FERMER LE READER AVANT CHAQUE COMMANDE POUR NE PAS AVOIR D'ERREUR!!!!!!!!!
                ' Example: local tree 7 and remote tree 12 → the local rows of tree 7 are deleted
                ' and the rows of remote tree 12 are copied in as tree 7, so anything locally
                ' keyed on TreeID 7 stays valid.
                SqlcmdForTarifV7.CommandText = "DELETE FROM TreeTable WHERE TreeID = " & TreeIDLoc
                SqlcmdForTarifV7.ExecuteNonQuery()
                SqlcmdForTarifV7.CommandText = "INSERT INTO TreeTable (FamilyValue, FamilyText, TreeID) SELECT FamilyValue, FamilyText, " _
                    & TreeIDLoc & " FROM " & CompleteRemoteDBName & ".dbo.TreeTable WHERE TreeID = " & TreeIDRem
                SqlcmdForTarifV7.ExecuteNonQuery()
                ' SQL Server's CAST from a number to DATETIME counts days from 1900-01-01, while
                ' OLE Automation dates count from 1899-12-30, so subtracting 2 stores the same
                ' day: 1900-01-01 is OADate 2, and 2 − 2 = 0 casts back to 1900-01-01.
                Dim TreeDateOAdouble As Double = DateTreeView.ToOADate
                SqlcmdForTarifV7.CommandText = "UPDATE QDVPublishedDatabases SET db_Date = CAST(" & (TreeDateOAdouble - 2).ToString.Replace(",", ".") & " AS DATETIME) WHERE name = '" & SqlManCode & "'"
                SqlcmdForTarifV7.ExecuteNonQuery()
            Else 'Cela signifie qu'il n'y a pas de ligne local avec ce manufacturercode
                SqlReaderForTarifV7.Close()
                SqlcmdForTarifV7.CommandText = "SELECT MAX(TreeID) FROM QDVPublishedDatabases"
                ' With no local entry, the new tree gets the next TreeID after the highest one in
                ' QDVPublishedDatabases.
                Dim TreeIDLoc As Integer = SqlcmdForTarifV7.ExecuteScalar + 1
                ' With no column list, the selected values fill the local table's columns in
                ' declaration order, so TreeIDLoc goes into the fifth column.
                SqlcmdForTarifV7.CommandText = "INSERT INTO QDVPublishedDatabases SELECT name, condition, dbtype, DefaultValues, " _
                                    & TreeIDLoc & ", RebatesManufacturerCode, Description, db_date FROM " & CompleteRemoteDBName & ".dbo.QDVPublishedDatabases WHERE name = '" & SqlManCode & "'"
                SqlcmdForTarifV7.ExecuteNonQuery()
                ' The remote tree is found through the remote entry of the same name and copied
                ' under the new local TreeID.
                SqlcmdForTarifV7.CommandText = "INSERT INTO TreeTable SELECT tt.FamilyValue, tt.FamilyText, " & TreeIDLoc & "FROM " & CompleteRemoteDBName & ".dbo.TreeTable as tt INNER JOIN " & CompleteRemoteDBName & ".dbo.QDVPublishedDatabases as pub ON tt.TreeID = pub.TreeID WHERE pub.name = '" & SqlManCode & "'"
                SqlcmdForTarifV7.ExecuteNonQuery()
            End If

            ' #ToDelete, #RemRebates and #LocRebates also come from SELECT INTO, so they too must
            ' be gone before the next call on this session.
            SqlcmdForTarifV7.CommandText = "DROP TABLE #ProvTable; DROP TABLE #LocProvTable; DROP TABLE #ToDelete; DROP TABLE #RemRebates; DROP TABLE #LocRebates"
            SqlcmdForTarifV7.ExecuteNonQuery()
            ' Commit makes every change since BeginTransaction permanent at once.
            SqlTransactionTarifID.Commit()

        Catch ex As Exception
            ' Rollback also removes the # tables created inside the transaction.
            SqlTransactionTarifID.Rollback()
            Return ex.Message
        Finally
            ' Runs on every path, including the early returns, and the Close rolls back a
            ' transaction still pending then.
            cnxTarifV7.Close()
        End Try

        Return "OK"

    End Function

    ''' <summary>
    ''' Replaces the whole SettingsTable and FieldNames of the local database with the remote's, the
    ''' field names coming from the remote FieldNames_TID table. Nothing here opens a connection or
    ''' sets a transaction, so the shared command must already be on an open connection, with its
    ''' transaction if one is pending. Exceptions are not caught and reach the caller.
    ''' </summary>
    Friend Function MixGeneralDataForSqlServer() As String

        ' Local settings absent remotely are lost, and the #FILEVERSION# entry that
        ' MixArticlesForSqlServer compares becomes the remote one.
        SqlcmdForTarifV7.CommandText = "DELETE FROM SettingsTable"
        SqlcmdForTarifV7.ExecuteNonQuery()
        SqlcmdForTarifV7.CommandText = "INSERT INTO SettingsTable (VariableName, VariableValue, VariableText, VariableBlob) SELECT VariableName, VariableValue, VariableText, VariableBlob " _
                                        & "FROM " & CompleteRemoteDBName & ".dbo.SettingsTable"
        SqlcmdForTarifV7.ExecuteNonQuery()

        SqlcmdForTarifV7.CommandText = "DELETE FROM FieldNames"
        SqlcmdForTarifV7.ExecuteNonQuery()
        ' The explicit column lists pair the columns by name, so the two tables only need to share
        ' these columns, not their order.
        SqlcmdForTarifV7.CommandText = "INSERT INTO FieldNames (HardColumnName, ColumnId, FromWhichTable, SetOfFields, SetOfFieldName, FieldBehavior, UseWhat, ShownFieldName, ParentName, ColumnXLFormula, DefaultValueTextField, DefaultValueNumericField, FieldFormat, FieldSize, PositionOfField, NumberFormat, HAlign, VAlign, Width, BackColor, ForeColor, AllowEntry, DoNotWordWrap, FontShape, FontSize, FontName, Allowed, AllowFormat, Visible, ReservedForSystem) " _
                                        & "SELECT HardColumnName, ColumnId, FromWhichTable, SetOfFields, SetOfFieldName, FieldBehavior, UseWhat, ShownFieldName, ParentName, ColumnXLFormula, DefaultValueTextField, DefaultValueNumericField, FieldFormat, FieldSize, PositionOfField, NumberFormat, HAlign, VAlign, Width, BackColor, ForeColor, AllowEntry, DoNotWordWrap, FontShape, FontSize, FontName, Allowed, AllowFormat, Visible, ReservedForSystem " _
                                        & "FROM " & CompleteRemoteDBName & ".dbo.FieldNames_TID"
        SqlcmdForTarifV7.ExecuteNonQuery()
        ' Reached only if all four statements succeeded.
        Return "OK"

    End Function

End Module
