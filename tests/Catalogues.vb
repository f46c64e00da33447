' Test data builders: tariff catalogues (.qdb), rebates files (.qdbr) and configurators (.GRP) as SQLite files with the
' tables and columns the program's SQL reads and writes, and publishing them through the web stand-in.
Imports System.Data.SQLite

''' <summary>
''' Builds SQLite test files by joining SQL text, and publishes files to the test site. Exec runs
''' the SQL and Scalar reads results back, and Q quotes text values. Each Create method deletes its
''' target file, collects CREATE statements before INSERT statements in one list, and runs them all
''' through one Exec call, so the tables exist before any row is written. Publish calls WebSite.exe
''' with the site, both base addresses and ChunkSize put ahead of the caller's arguments. The tests
''' use the same Exec and Scalar to change and check the program's databases.
''' </summary>
Public Module Catalogues
    ''' <summary>The site's addresses of the tariff catalogues and of the configurators.</summary>
    Public Const Web As String = "http://tarif.pricing.example/tarifidV7/", Elec As String = "http://tarif.pricing.example/ElecIDV7/"
    ''' <summary>Size of the pieces (bytes) the web stand-in cuts the published zips into.</summary>
    Private Const ChunkSize As Integer = 1500

    ''' <summary>
    ''' Both FieldNames and FieldNames_TID are created from this one list, so their columns match
    ''' exactly and the same INSERT text fits either table.
    ''' </summary>
    Private Const FieldNamesColumns As String = "HardColumnName TEXT, ColumnId TEXT, FromWhichTable INTEGER, SetOfFields TEXT, SetOfFieldName TEXT, " &
        "FieldBehavior TEXT, UseWhat INTEGER, ShownFieldName TEXT, ParentName TEXT, DefaultValueTextField TEXT, DefaultValueNumericField REAL, " &
        "FieldFormat INTEGER, FieldSize INTEGER, PositionOfField INTEGER, NumberFormat TEXT, HAlign INTEGER, VAlign INTEGER, Width INTEGER, " &
        "BackColor INTEGER, ForeColor INTEGER, AllowEntry INTEGER, DoNotWordWrap INTEGER, FontShape INTEGER, FontSize REAL, FontName TEXT, " &
        "Allowed INTEGER, AllowFormat INTEGER, Visible INTEGER, ReservedForSystem INTEGER, ColumnXLFormula TEXT"
    ''' <summary>
    ''' This is one string holding two statements separated by semicolons, and it is sent as a
    ''' single command. IF NOT EXISTS lets CreateCatalogue and CreateRebatesFile both use it.
    ''' </summary>
    Private Const RebatesTables As String =
        "CREATE TABLE IF NOT EXISTS Rebates (Version INTEGER, Date REAL, ManufacturerCode TEXT, SupplierCode TEXT, RebateCode TEXT, Rebate REAL, " &
        "DerogationRebate REAL, UseDerogation INTEGER, RebateLabel TEXT, RebateComment TEXT);" &
        "CREATE TABLE IF NOT EXISTS Rebates_Header (DateOfIssue REAL, Date REAL, Version INTEGER, ManufacturerCode TEXT, PreviousManufacturerCode TEXT, " &
        "IsSupplier INTEGER, ManufacturerName TEXT, PreviousManufacturerName TEXT, ApplicableStartDate REAL, ApplicableEndDate REAL, " &
        "GenericInformation TEXT, IsEncrypted INTEGER, DataEncryption TEXT, Comment TEXT);"

    ''' <summary>Runs SQL statements on a SQLite file (created if missing).</summary>
    Public Sub Exec(dbPath As String, ParamArray sql As String())
        ' A path is enough for the connection string; a new connection is opened and closed for
        ' each call, so no connection stays open between calls.
        Using cnx As New SQLiteConnection("Data Source=" & dbPath)
            cnx.Open()
            ' One command object is reused; there is no transaction, so each statement commits on
            ' its own and a failing statement leaves the earlier ones applied.
            Using cmd = cnx.CreateCommand()
                For Each s In sql
                    cmd.CommandText = s
                    ' Statements run in argument order, so callers must put CREATE before INSERT.
                    cmd.ExecuteNonQuery()
                Next
            End Using
        End Using
    End Sub

    ''' <summary>First column of the first row (Nothing when there is none).</summary>
    Public Function Scalar(dbPath As String, sql As String) As Object
        Using cnx As New SQLiteConnection("Data Source=" & dbPath)
            cnx.Open()
            Using cmd = cnx.CreateCommand()
                cmd.CommandText = sql
                Dim v = cmd.ExecuteScalar()
                ' SQL NULL arrives as DBNull and is turned into Nothing, so an aggregate such as
                ' group_concat over no rows compares equal to Nothing, the same as a query that
                ' returns no row.
                Return If(TypeOf v Is DBNull, Nothing, v)
            End Using
        End Using
    End Function

    Private Function Q(s As String) As String
        ' Doubling each single quote keeps the literal intact: l'a becomes 'l''a'.
        Return "'" & s.Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' A tariff catalogue: one article per reference ("Ref" or "Ref|Description|CostPerUnitMT"), Manufacturer = code, with
    ''' one MT row (SetOfFields 'MT', RebateCode 'R1'), one WF row and one extended field each; settings #REBATESDATE#,
    ''' #REBATESVERSION#, #FILEVERSION#; rebates R1 (10) and R2 (20); the published database entry and its tree; FieldNames
    ''' (and FieldNames_TID, its copy on the publisher's SQL Server) with three rows.
    ''' </summary>
    Public Sub CreateCatalogue(path As String, code As String, name As String, rebatesDate As Double, rebatesVersion As Long, ParamArray references As String())
        ' The CREATE TABLE statements below have no IF NOT EXISTS, so a file left by an earlier
        ' run must be removed first.
        If File.Exists(path) Then File.Delete(path)
        ' Invariant culture keeps the decimal point as '.'; a culture that uses a comma would
        ' split a value such as 45000.5 into two SQL values.
        Dim d = rebatesDate.ToString(Globalization.CultureInfo.InvariantCulture)
        ' The settings, the rebates header, rebates R1 and R2, the published entry and the tree
        ' are all stamped with the same date d and version; db_date is fixed at 45000 whatever
        ' rebatesDate is.
        Dim sql As New List(Of String) From {
            "CREATE TABLE Articles (RowID INTEGER PRIMARY KEY, Description TEXT, Reference TEXT, Family TEXT, UserDefinedField TEXT, Manufacturer TEXT, " &
            "Unit TEXT, ForcedSellingPricePerUnit REAL, CurrencyOfForcedPrice TEXT, TakeForcedSellingPrice INTEGER, ArticleDate REAL, AlterDate REAL, " &
            "LastUserInformation TEXT, DatabasePath TEXT, DatabaseSource TEXT, EmbeddedExcel BLOB, EmbeddedWord BLOB, LReference TEXT, LDescription TEXT)",
            "CREATE TABLE ColumnsDataMT (SetOfFields TEXT, IDInArticles INTEGER, CostPerUnitMT REAL, CurrencyMT TEXT, MaterialKindID INTEGER, Rebate REAL, " &
            "RebateCode TEXT, CoefficientMT REAL, ForcedSellingCoefficientMT REAL, ForcedSellingPricePerUnitMT REAL, CurrencyOfForcedPriceMT TEXT, TakeForcedSellingPriceMT INTEGER)",
            "CREATE TABLE ColumnsDataWF (SetOfFields TEXT, IDInArticles INTEGER, TimePerUnit REAL, TimeKindID INTEGER, CoefficientWF REAL, " &
            "ForcedSellingCoefficientWF REAL, ForcedSellingPricePerUnitWF REAL, CurrencyOfForcedPriceWF TEXT, TakeForcedSellingPriceWF INTEGER)",
            "CREATE TABLE XtendedFieldData (ColumnID TEXT, IDInArticles INTEGER, NumericValues REAL, TextValue TEXT, AnyDocument BLOB)",
            "CREATE TABLE SettingsTable (VariableName TEXT UNIQUE, VariableValue REAL, VariableText TEXT, VariableBlob BLOB)",
            "CREATE TABLE QDVPublishedDatabases (name TEXT, condition TEXT, dbtype INTEGER, DefaultValues TEXT, TreeID INTEGER, RebatesManufacturerCode TEXT, Description TEXT, db_date REAL)",
            "CREATE TABLE TreeTable (FamilyValue TEXT, FamilyText TEXT, TreeID INTEGER)",
            "CREATE TABLE FieldNames (" & FieldNamesColumns & ")",
            "CREATE TABLE FieldNames_TID (" & FieldNamesColumns & ")",
            RebatesTables,
            "INSERT INTO SettingsTable (VariableName, VariableValue) VALUES ('#REBATESDATE#', " & d & "), ('#REBATESVERSION#', " & rebatesVersion & "), ('#FILEVERSION#', 7)",
            "INSERT INTO Rebates_Header (DateOfIssue, Date, Version, ManufacturerCode, IsSupplier, ManufacturerName, IsEncrypted) VALUES (" & d & ", " & d & ", " & rebatesVersion & ", " & Q(code) & ", 0, " & Q(name) & ", 0)",
            "INSERT INTO Rebates (Version, Date, ManufacturerCode, RebateCode, Rebate, DerogationRebate, UseDerogation, RebateLabel) VALUES " &
            "(" & rebatesVersion & ", " & d & ", " & Q(code) & ", 'R1', 10, 0, 0, 'Remise 1'), (" & rebatesVersion & ", " & d & ", " & Q(code) & ", 'R2', 20, 0, 0, 'Remise 2')",
            "INSERT INTO QDVPublishedDatabases VALUES (" & Q(code) & ", '', 0, '', 1, " & Q(code) & ", " & Q(name) & ", 45000)",
            "INSERT INTO TreeTable VALUES ('F1', 'Famille 1', 1), ('F2', 'Famille 2', 1)"}
        ' The same three layout rows go into both tables, so a new catalogue starts with 3
        ' FieldNames rows.
        For Each t In {"FieldNames", "FieldNames_TID"}
            sql.Add("INSERT INTO " & t & " (HardColumnName, ColumnId, FromWhichTable, SetOfFields, SetOfFieldName, ShownFieldName, PositionOfField, Width, Visible) VALUES " &
                    "('Reference', 'Reference', 0, '', '', '{FR}Référence', 1, 80, 1), ('CostPerUnitMT', 'MT_Cost', 1, 'MT', '{FR}Matériel', '{FR}Prix', 2, 60, 1), " &
                    "('TimePerUnit', 'WF_Time', 2, 'WF', '{FR}Main d''oeuvre', '{FR}Temps', 3, 60, 1)")
        Next
        ' id = i + 1 is used both as the article's RowID and as IDInArticles in the MT, WF and
        ' extended rows, which links them to that article. For example, "T1|Pose|5" at index 0
        ' gives RowID 1, description Pose and cost 5.
        For i = 0 To references.Length - 1
            Dim f = references(i).Split("|"c)
            Dim ref = f(0), id = i + 1
            ' With no description field, "K1" becomes "Article K1".
            Dim desc = If(f.Length > 1, f(1), "Article " & ref)
            ' The cost is written into the SQL without quotes, so a given cost must be numeric
            ' text; the default is 10 * id, for example 20 for the second reference.
            Dim cost = If(f.Length > 2, f(2), (10 * id).ToString())
            ' LReference and LDescription get lower-case copies of the reference and description.
            sql.Add("INSERT INTO Articles (RowID, Description, Reference, Family, Manufacturer, Unit, ArticleDate, LReference, LDescription) VALUES (" &
                    id & ", " & Q(desc) & ", " & Q(ref) & ", 'F1', " & Q(code) & ", 'U', " & d & ", " & Q(ref.ToLower()) & ", " & Q(desc.ToLower()) & ")")
            sql.Add("INSERT INTO ColumnsDataMT (SetOfFields, IDInArticles, CostPerUnitMT, CurrencyMT, MaterialKindID, Rebate, RebateCode, CoefficientMT) VALUES ('MT', " &
                    id & ", " & cost & ", 'EUR', 1, 0, 'R1', 1)")
            sql.Add("INSERT INTO ColumnsDataWF (SetOfFields, IDInArticles, TimePerUnit, TimeKindID, CoefficientWF) VALUES ('WF', " & id & ", 0.5, 1, 1)")
            sql.Add("INSERT INTO XtendedFieldData (ColumnID, IDInArticles, TextValue) VALUES ('X1', " & id & ", " & Q("Texte " & ref) & ")")
        Next
        Exec(path, sql.ToArray())
    End Sub

    ''' <summary>A rebates file (Rebates.qdbr): each row "Code|Name|RebateCode|Label|Rate"; one header per code.</summary>
    Public Sub CreateRebatesFile(path As String, ParamArray rows As String())
        ' The file is deleted first so that only the rows given here end up in it.
        If File.Exists(path) Then File.Delete(path)
        Dim sql As New List(Of String) From {RebatesTables}
        Dim codes As New HashSet(Of String)
        For Each r In rows
            Dim f = r.Split("|"c)
            ' HashSet.Add returns False for a code already seen, so each code gets one header row,
            ' taking its name from the first row with that code. For example, rows ABC, ABC, DEF
            ' give two headers.
            If codes.Add(f(0)) Then sql.Add("INSERT INTO Rebates_Header (Date, Version, ManufacturerCode, IsSupplier, ManufacturerName, IsEncrypted) VALUES (0, 1, " & Q(f(0)) & ", 0, " & Q(f(1)) & ", 0)")
            ' The rate f(4) goes in unquoted, so it must be numeric text. Every row gets version 1
            ' and date 0; a row with fewer than five fields throws.
            sql.Add("INSERT INTO Rebates (Version, Date, ManufacturerCode, RebateCode, Rebate, DerogationRebate, UseDerogation, RebateLabel) VALUES (1, 0, " &
                    Q(f(0)) & ", " & Q(f(2)) & ", " & f(4) & ", 0, 0, " & Q(f(3)) & ")")
        Next
        Exec(path, sql.ToArray())
    End Sub

    ''' <summary>A configurator (.GRP): table GroupArticles, each row "Manufacturer|Reference".</summary>
    Public Sub CreateGrp(path As String, ParamArray rows As String())
        ' The table has no IF NOT EXISTS, so an existing file is deleted first.
        If File.Exists(path) Then File.Delete(path)
        Dim sql As New List(Of String) From {"CREATE TABLE GroupArticles (Manufacturer TEXT, Reference TEXT, Description TEXT, Quantity REAL)"}
        For Each r In rows
            Dim f = r.Split("|"c)
            ' Fields after the reference are ignored; the description is "Article " plus the
            ' reference, and the quantity is 1.
            sql.Add("INSERT INTO GroupArticles VALUES (" & Q(f(0)) & ", " & Q(f(1)) & ", " & Q("Article " & f(1)) & ", 1)")
        Next
        Exec(path, sql.ToArray())
    End Sub

    ''' <summary>WebSite.exe publish Site Web Elec ChunkSize args... (e.g. "tarif", "Code|Name|yyyyMMdd|Version|file.qdb").</summary>
    Public Sub Publish(ParamArray args As String())
        ' The list holds Object because ChunkSize is an Integer; the caller's arguments follow the
        ' fixed prefix unchanged.
        Dim all As New List(Of Object) From {"publish", Harness.Site, Web, Elec, ChunkSize}
        all.AddRange(args)
        Harness.RunTool("WebSite.exe", all.ToArray())
    End Sub
End Module
