' SQL Server jobs 4, 8, 9, 12, 15, 16 (connection check, catalogues, download, obsolete, rebates, layout).
<TestFixture>
Public Class SqlServerJobs
    ''' <summary>
    ''' Folder created once for the fixture. The source file and every local tariff file are built
    ''' in it by appending a file name directly to this string.
    ''' </summary>
    Private Work As String
    ''' <summary>
    ''' Names of the databases that LocalTarif registered during the current test. DropAdded drops
    ''' each one after every test. TARIFID_SOURCE is never added here, so it lives for the whole
    ''' fixture.
    ''' </summary>
    Private ReadOnly Added As New List(Of String)

    ''' <summary>
    ''' Runs once before all tests, so every test shares one source database. Job09 changes rows in
    ''' it and puts them back before its assertions.
    ''' </summary>
    <OneTimeSetUp>
    Public Sub Source()
        ' The publisher's database behind the linked server: ABC at version 2 (A1 dearer, A2 gone, A3 new) and NEWM.
        Work = NewFolder("sqljobs")
        Dim src = Work & "source.qdb"
        ' ABC at version 2, with a rebates date of 45000 days (2023-03-15, as Job08 asserts). Each
        ' reference is "reference|description|price", so A1 costs 12 here against 10 in the local
        ' file.
        CreateCatalogue(src, "ABC", "Abc Fabricant", 45000, 2, "A1|Article un|12", "A3|Article trois|30")
        ' NEWM exists only in the source, with TreeID 2 and a family N1 under that tree, so the
        ' comparison with any local file marks it NEW.
        Exec(src, "INSERT INTO QDVPublishedDatabases VALUES ('NEWM', '', 0, '', 2, 'NEWM', 'Nouveau', 45100)",
             "INSERT INTO Rebates_Header (Date, Version, ManufacturerCode, IsSupplier, ManufacturerName, IsEncrypted) VALUES (45100, 1, 'NEWM', 0, 'Nouveau', 0)",
             "INSERT INTO TreeTable VALUES ('N1', 'Famille N', 2)")
        ' Must come after every insert, because ServerDates copies the rows that exist at that
        ' moment into the rebuilt table.
        ServerDates(src)
        ' Registers the file under the fixed name TARIFID_SOURCE without adding it to Added, so
        ' TearDown never drops it.
        AddDb("TARIFID_SOURCE", src)
    End Sub

    <TearDown>
    Public Sub DropAdded()
        DisposeForms()
        ' Drops every database a test registered, then empties the list so the next test starts
        ' with none.
        For Each name In Added : DropDb(name) : Next
        Added.Clear()
    End Sub

    ''' <summary>The user's tariff database: ABC at version 1 (A1, A2) and OLDM, a manufacturer no longer published.</summary>
    Private Function LocalTarif(name As String, collation As String, ParamArray extra As String()) As String
        Dim file = Work & name & ".qdb"
        ' Version 1 with the older date 44000 and A1 at 10. Against the source's version 2, ABC
        ' comes out TOUPD, and A2 is the article a download must remove.
        CreateCatalogue(file, "ABC", "Abc Fabricant", 44000, 1, "A1|Article un|10", "A2|Article deux|20")
        ' OLDM is local only, so it is tagged DEL. Its article RowID 10, MT row, rebate R1 and
        ' tree family under TreeID 5 are exactly what Job12 checks are all removed.
        Exec(file, "INSERT INTO QDVPublishedDatabases VALUES ('OLDM', '', 0, '', 5, 'OLDM', 'Ancien', 44000)",
             "INSERT INTO Rebates_Header (Date, Version, ManufacturerCode, IsSupplier, ManufacturerName, IsEncrypted) VALUES (44000, 1, 'OLDM', 0, 'Ancien', 0)",
             "INSERT INTO Rebates (Version, Date, ManufacturerCode, RebateCode, Rebate, RebateLabel) VALUES (1, 44000, 'OLDM', 'R1', 7, 'Remise O')",
             "INSERT INTO Articles (RowID, Reference, Manufacturer, LReference) VALUES (10, 'Z1', 'OLDM', 'z1')",
             "INSERT INTO ColumnsDataMT (SetOfFields, IDInArticles, CostPerUnitMT) VALUES ('MT', 10, 5)",
             "INSERT INTO TreeTable VALUES ('O1', 'Famille O', 5)")
        ' The extra statements run after the base rows exist but before the date conversion and
        ' registration. This lets Job09 update ABC's rebate R1 and the MT row of IDInArticles 1.
        If extra.Length > 0 Then Exec(file, extra)
        ServerDates(file)
        ' The collation is passed through, so Job08_WrongCollationRefused can build a database the
        ' program must refuse.
        AddDb(name, file, collation)
        ' Recorded so DropAdded removes this database even when the test fails.
        Added.Add(name)
        UseTarifDb(name)
        ' Points the tariff folder at the fixture folder as well as the database.
        Ini().TarifV7Folder = Work
        ' The tests pass this value to Scalar to read what the program wrote.
        Return Db(name)
    End Function

    ''' <summary>On SQL Server QDVPublishedDatabases.db_date is a datetime: the day counts become dates.</summary>
    Private Shared Sub ServerDates(file As String)
        ' SQLite cannot change a column's type in place, so the table is rebuilt. P2 is created
        ' with db_date as DATETIME, the rows are copied, the original is dropped and P2 is
        ' renamed. A day count plus 2415018.5, the Julian day of 1899-12-30 at 0h, becomes a
        ' Julian day that datetime() formats: 45000 + 2415018.5 = 2460018.5, which is 2023-03-15
        ' 00:00:00. The column order must match the eight values inserted into
        ' QDVPublishedDatabases.
        Exec(file, "CREATE TABLE P2 (name TEXT, condition TEXT, dbtype INTEGER, DefaultValues TEXT, TreeID INTEGER, RebatesManufacturerCode TEXT, Description TEXT, db_date DATETIME)",
             "INSERT INTO P2 SELECT name, condition, dbtype, DefaultValues, TreeID, RebatesManufacturerCode, Description, datetime(db_date + 2415018.5) FROM QDVPublishedDatabases",
             "DROP TABLE QDVPublishedDatabases", "ALTER TABLE P2 RENAME TO QDVPublishedDatabases")
    End Sub

    <Test>
    Public Sub Job04_ValidateConnections()
        LocalTarif("Tarif04", "French_CI_AS")
        ' A database name that does not exist, so the second check must fail.
        UseElecDb("NoSuchElecDb")
        Dim f = OpenMain()
        ' Two answers, one for each connection box. The count check fails if either click shows no
        ' box or shows extra ones.
        Using d As New Dialogs("OK", "OK")
            Click(f, "btnValidateTarifsV7DB")
            Click(f, "btnValidateElecIDV7DB")
            Assert.That(d.Seen.Count, [Is].EqualTo(2), String.Join(vbLf, d.Seen))
            Assert.That(d.Seen(0), [Does].StartWith("Connexion OK"))
            ' The error text must name the unreachable database.
            Assert.That(d.Seen(1), [Does].StartWith("Erreur de connexion").And.Contains("NoSuchElecDb"))
        End Using
    End Sub

    ''' <summary>Collation checked, linked server recreated (a second choice drops it first), both lists compared.</summary>
    <Test>
    Public Sub Job08_TariffCataloguesOnSqlServer()
        LocalTarif("Tarif08", "French_CI_AS")
        Dim f = OpenMain()
        ' No answers are given, and the test asserts no box was seen at all. Choosing product 2
        ' twice covers the case where the linked server already exists from the first choice.
        Using d As New Dialogs()
            ChooseProduct(f, 2)
            ChooseProduct(f, 2)
            Assert.That(d.Seen, [Is].Empty)
        End Using
        ' Maps each code to its state. ABC goes from version 1 to 2, so it is TOUPD. NEWM is only
        ' in the source, so it is NEW. OLDM is only local, so it is DEL.
        Dim t = Tags()
        Assert.That(t("ABC"), [Is].EqualTo("TOUPD"))
        Assert.That(t("NEWM"), [Is].EqualTo("NEW"))
        Assert.That(t("OLDM"), [Is].EqualTo("DEL"))
        ' TarifDate is read from the source's Rebates_Header.Date and written as yyyyMMdd: 45000
        ' gives 20230315.
        Assert.That(CType(Member("GeneralDeclarations", "WebCatalogList"), List(Of WinID_V5.Description)).Single(Function(c) c.Code = "ABC").TarifDate,
                    [Is].EqualTo("20230315"), "Rebates_Header.Date 45000 (jours depuis 1899-12-30)")
        ' The load counter is written on three digits: two catalogues are to load here.
        Assert.That(Member(f, "lblcntBaseToLoad").Text, [Is].EqualTo("002"))
    End Sub

    <Test>
    Public Sub Job08_WrongCollationRefused()
        LocalTarif("Tarif08L", "Latin1_General_CI_AS")
        Dim f = OpenMain()
        ' One answer for the refusal box. Only the last box is checked.
        Using d As New Dialogs("OK")
            ChooseProduct(f, 2)
            Assert.That(d.Last(), [Does].Contain("n'accepte que le classement French_CI_AS"))
        End Using
    End Sub

    ''' <summary>ABC merged: A2 gone, A3 added, A1 at the new price with the user's coefficient and rebate kept.</summary>
    <Test>
    Public Sub Job09_DownloadToSqlServer()
        ' The user's changes that the merge must keep: coefficient 1.5 on the MT row of
        ' IDInArticles 1 (A1, as the join at the end shows) and rebate 33 instead of ABC R1's own
        ' 10.
        Dim local = LocalTarif("Tarif09", "French_CI_AS", "UPDATE ColumnsDataMT SET CoefficientMT = 1.5 WHERE IDInArticles = 1",
                               "UPDATE Rebates SET Rebate = 33 WHERE ManufacturerCode = 'ABC' AND RebateCode = 'R1'")
        ' Dates with a fraction of a day, merged under a culture that writes a decimal comma.
        Dim src = Db("TARIFID_SOURCE"), culture = Threading.Thread.CurrentThread.CurrentCulture
        ' Gives ABC half a day (45000.5 and noon) in the shared source. Under fr-FR a fraction
        ' written as text would use a decimal comma, and this checks the merge still stores the
        ' value intact.
        Exec(src, "UPDATE Rebates_Header SET Date = 45000.5 WHERE ManufacturerCode = 'ABC'", "UPDATE QDVPublishedDatabases SET db_date = '2023-03-15 12:00:00' WHERE name = 'ABC'")
        Dim f = OpenMain()
        ' "Non" answers the one question the download asks. PlainBoxes records any other box, and
        ' none must appear.
        Using d As New Dialogs("Non"), boxes As New PlainBoxes()
            ChooseProduct(f, 2)
            ' Selects only the catalogue to update (ABC), so NEWM is not downloaded.
            Click(f, "btnSelectMAJ")
            ' The French culture is active only around the download click.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
            Click(f, "btnDownload")
            Threading.Thread.CurrentThread.CurrentCulture = culture
            ' The shared source is restored before any assertion, so a failed assertion cannot
            ' leave other tests with the noon dates.
            Exec(src, "UPDATE Rebates_Header SET Date = 45000 WHERE ManufacturerCode = 'ABC'", "UPDATE QDVPublishedDatabases SET db_date = '2023-03-15 00:00:00' WHERE name = 'ABC'")
            Assert.That(d.Seen, [Is].Empty, String.Join(vbLf, d.Seen))
            Assert.That(boxes.Seen, [Is].Empty, "no box stops the merge")
        End Using
        ' The half day survives: 45000.5, not a rounded or misread number.
        Assert.That(Scalar(local, "SELECT Date FROM Rebates WHERE ManufacturerCode = 'ABC' AND RebateCode = 'R1'"), [Is].EqualTo(45000.5))
        Dim refs = Scalar(local, "SELECT group_concat(Reference) FROM (SELECT Reference FROM Articles WHERE Manufacturer = 'ABC' ORDER BY Reference)")
        Assert.That(refs, [Is].EqualTo("A1,A3"))
        Dim a1 = "FROM Articles AS a JOIN ColumnsDataMT AS m ON m.IDInArticles = a.RowID WHERE a.Reference = 'A1'"
        ' Price 12 comes from the source's version 2, while the coefficient 1.5 set by the user on
        ' the old row is kept.
        Assert.That(Scalar(local, "SELECT m.CostPerUnitMT " & a1), [Is].EqualTo(12))
        Assert.That(Scalar(local, "SELECT m.CoefficientMT " & a1), [Is].EqualTo(1.5))
        Assert.That(Scalar(local, "SELECT Rebate FROM Rebates WHERE ManufacturerCode = 'ABC' AND RebateCode = 'R1'"), [Is].EqualTo(33))
        ' The header version follows the source: 1 becomes 2.
        Assert.That(Scalar(local, "SELECT Version FROM Rebates_Header WHERE ManufacturerCode = 'ABC'"), [Is].EqualTo(2))
        Assert.That(Scalar(local, "SELECT count(*) FROM Articles WHERE Manufacturer = 'OLDM'"), [Is].EqualTo(1), "les autres fabricants restent")
        Assert.That(Scalar(local, "SELECT group_concat(FamilyValue) FROM TreeTable WHERE TreeID = 1"), [Is].EqualTo("F1,F2"))
        ' Only the date part is compared, because the source held 12:00 during the download.
        Assert.That(CDate(Scalar(local, "SELECT db_date FROM QDVPublishedDatabases WHERE name = 'ABC'")).Date, [Is].EqualTo(New Date(2023, 3, 15)))
    End Sub

    <Test>
    Public Sub Job12_ObsoleteManufacturerRemovedFromSqlServer()
        Dim local = LocalTarif("Tarif12", "French_CI_AS")
        ' A tariff folder with its own list file, used to prove that removing a manufacturer from
        ' SQL Server leaves that file unchanged.
        Dim tar = NewFolder("tarifs12"), files = "ACME;Acme;20240101;1;100;1;100;100" & vbCrLf
        File.WriteAllText(tar & "BrowserFromLocal.txt", files) : Ini().TarifV7Folder = tar
        Dim f = OpenMain()
        ' "Oui" confirms the deletion question.
        Using d As New Dialogs("Oui")
            ChooseProduct(f, 2)
            ' The obsolete row is the current row: the shorter list bound again after the dialog must not end the program.
            Dim inner = CType(Grid(f).Controls(0), DataGridView)
            ' Makes OLDM the current row. ResList's index is used as the grid row index, so both
            ' must list catalogues in the same order.
            inner.CurrentCell = inner.Rows(ResList().FindIndex(Function(c) c.Code = "OLDM")).Cells(1)
            ' Opens the obsolete-manufacturers dialog from btnObsolete and clicks Delete inside
            ' it.
            InDialog(d, f, "btnObsolete", Sub(dlg) Click(dlg, "btnDelete"))
            Assert.That(d.Seen.Single(), [Does].StartWith("Etes vous sur de vouloir supprimer"))
        End Using
        ' Each entry ends in a column name, so each query reads, for example, "SELECT count(*)
        ' FROM Articles WHERE Manufacturer = 'OLDM'".
        For Each table In {"Articles WHERE Manufacturer", "Rebates WHERE ManufacturerCode", "Rebates_Header WHERE ManufacturerCode", "QDVPublishedDatabases WHERE name"}
            Assert.That(Scalar(local, "SELECT count(*) FROM " & table & " = 'OLDM'"), [Is].EqualTo(0), table)
        Next
        ' The tree family of TreeID 5 and the MT row of article 10 belonged to OLDM and must go as
        ' well.
        Assert.That(Scalar(local, "SELECT count(*) FROM TreeTable WHERE TreeID = 5"), [Is].EqualTo(0))
        Assert.That(Scalar(local, "SELECT count(*) FROM ColumnsDataMT WHERE IDInArticles = 10"), [Is].EqualTo(0))
        ' ABC's two local articles must be untouched.
        Assert.That(Scalar(local, "SELECT count(*) FROM Articles WHERE Manufacturer = 'ABC'"), [Is].EqualTo(2))
        Assert.That(Tags().ContainsKey("OLDM"), [Is].False)
        Assert.That(File.ReadAllText(tar & "BrowserFromLocal.txt"), [Is].EqualTo(files), "la liste des fichiers du dossier Tarifs reste")
    End Sub

    ''' <summary>Rebates of the SQL Server database in the sheet, a rate typed into it and saved back.</summary>
    <Test>
    Public Sub Job15_RebatesOnSqlServer()
        Dim local = LocalTarif("Tarif15", "French_CI_AS")
        Dim f = OpenMain()
        Dim sheet As New List(Of String)
        ' "OK" answers the save confirmation (checked as the first box) and "Non" answers the
        ' second box.
        Using d As New Dialogs("OK", "Non")
            InDialog(d, f, "btnManageRebates", Sub(dlg)
                ' The radio button is reached as Object, so IsChecked is set by late binding.
                CallByName(Member(dlg, "rbnSqlServer"), "IsChecked", CallType.Let, True)
                Click(dlg, "btnLoadRebates")
                Dim ws = Member(dlg, "Ws")
                ' Sheet rows 4 to 7 and columns B, E and G give manufacturer, code and rate. Row 7
                ' must be empty, so exactly three rebates are loaded.
                For r = 4 To 7
                    sheet.Add(String.Join("|", {"B", "E", "G"}.Select(Function(c) Convert.ToString(ws.Cells(c & r).Value))))
                Next
                Dim grid As DataGridView = Member(dlg, "wbView").Grid
                ' Row index 3 and cell index 6 are sheet row 4 and column G, the rate of ABC R1.
                ' It is typed as text, as a user would enter it.
                grid.Rows(3).Cells(6).Value = "44"
                Click(dlg, "btnSave")
                Click(dlg, "btnQuit")
            End Sub)
            Assert.That(d.Seen(0), [Does].StartWith("SAUVEGARDE OK"))
        End Using
        ' The manufacturer is written only on the first row of its group, so ABC's R2 line has an
        ' empty first field.
        Assert.That(sheet, [Is].EqualTo({"ABC|R1|10", "|R2|20", "OLDM|R1|7", "||"}))
        Assert.That(Scalar(local, "SELECT Rebate FROM Rebates WHERE ManufacturerCode = 'ABC' AND RebateCode = 'R1'"), [Is].EqualTo(44))
        ' R2 is not edited, so it keeps 20 after the save.
        Assert.That(Scalar(local, "SELECT Rebate FROM Rebates WHERE ManufacturerCode = 'ABC' AND RebateCode = 'R2'"), [Is].EqualTo(20))
    End Sub

    <Test>
    Public Sub Job16_DefaultLayoutIntoSqlServer()
        Dim local = LocalTarif("Tarif16", "French_CI_AS")
        Dim f = OpenMain()
        Using d As New Dialogs("OK")
            InDialog(d, f, "btnDefaultLayout", Sub(dlg)
                ' Targets the SQL Server tariff database instead of the files.
                CallByName(Member(dlg, "rbnTarifV7SQL"), "IsChecked", CallType.Let, True)
                Click(dlg, "btnUpdate")
            End Sub)
            Assert.That(d.Last(), [Does].StartWith("LA PRESENTATION STANDARD A ETE RETABLIE"))
        End Using
        ' After the update the layout table holds the 35 standard rows.
        Assert.That(Scalar(local, "SELECT count(*) FROM FieldNames"), [Is].EqualTo(35))
        Assert.That(Scalar(local, "SELECT ShownFieldName FROM FieldNames WHERE HardColumnName = 'Description'"), [Is].EqualTo("{FR}Désignation"))

        ' No tariff folder, so the SQL choice is preselected, and its database out of reach: the error is shown.
        f.Close()
        ' A missing database and an absent tariff folder. With no folder the SQL choice is
        ' preselected, so the second dialog clicks Update without choosing.
        UseTarifDb("NoSuchTarifDb") : Ini().TarifV7Folder = Work & "absent\"
        f = OpenMain()
        Using d As New Dialogs("OK")
            InDialog(d, f, "btnDefaultLayout", Sub(dlg) Click(dlg, "btnUpdate"))
            ' The error names the unreachable database.
            Assert.That(d.Last(), [Does].StartWith("ERREUR").And.Contains("NoSuchTarifDb"))
        End Using
    End Sub
End Class
