' Rules the tariff jobs rest on (issue 11): list comparison and formats, reassembly, Julian days, merges, newest copies, error paths.
Imports System.Globalization
Imports System.Text
Imports System.Threading
Imports WinID_V5

''' <summary>
''' Most checks call the program's Friend methods through Prog.Invoke and compare their returned
''' text ("OK" or a French message) or the files they leave; the last three tests also go through
''' FrmMain. CurrentProduct and the catalogue lists are globals shared by all tests, so tests that
''' change them reset them in a Finally block.
''' </summary>
<TestFixture>
Public Class Rules

    ''' <summary>
    ''' Sizes 100, 1 chunk, 100 and 100 make a consistent one-piece entry, so the comparisons depend
    ''' only on code, date and version.
    ''' </summary>
    Private Shared Function Cat(code As String, tarifDate As String, version As String, Optional name As String = Nothing) As Description
        Return New Description With {.Code = code, .Name = If(name, code), .TarifDate = tarifDate, .Version = version, .TotalSize = 100, .NumberOfChunks = 1, .ChunkSize = 100, .LastChunkSize = 100}
    End Function

    ''' <summary>
    ''' Gives the program's own list object, so clearing or filling it here changes what
    ''' CompareWebAndLocal reads.
    ''' </summary>
    Private Shared Function GlobalList(name As String) As List(Of Description)
        Return Member("GeneralDeclarations", name)
    End Function

    <Test>
    Public Sub Rule_CompareWebAndLocalOutcomes()
        Dim web = GlobalList("WebCatalogList"), loc = GlobalList("LocCatalogList")
        web.Clear() : loc.Clear()
        ' Against the local list below: A is only on the web, B has a higher version, C has a
        ' later date with the same version, and E is identical.
        web.AddRange({Cat("A", "20240101", "1"), Cat("B", "20240101", "2"), Cat("C", "20240315", "1"), Cat("E", "20240101", "1")})
        ' D exists only locally, so it is the one entry expected as DEL and in
        ' TodeleteCatalogList.
        loc.AddRange({Cat("B", "20240101", "1"), Cat("C", "20240101", "1"), Cat("D", "20230101", "1"), Cat("E", "20240101", "1")})
        ' Each entry is written as code=icon tag/entry Tag/Selected; the web entries come first in
        ' web order, then the local-only ones, as the expected string shows.
        Dim state = Function() String.Join(",", GlobalList("ResCatalogList").Select(Function(c) c.Code & "=" & CStr(c.CatIcone.Tag) & "/" & c.Tag & "/" & c.Selected))
        Try
            SetMember("GeneralDeclarations", "CurrentProduct", "TARIFIDV7")
            For run = 1 To 2 ' a second comparison gives the same lists, not twice as many rows
                Assert.That(Invoke("Functions", "CompareWebAndLocal"), [Is].EqualTo("OK"))
                Assert.That(state(), [Is].EqualTo("A=NEW/LOAD/True,B=TOUPD/LOAD/True,C=TOUPD/LOAD/True,E=NOTHING/NOTHING/False,D=DEL/DEL/False"))
                Assert.That(GlobalList("TodeleteCatalogList").Select(Function(c) c.Code), [Is].EqualTo({"D"}))
            Next
            ' Configurators are compared on their version only.
            SetMember("GeneralDeclarations", "CurrentProduct", "ELECIDV7")
            ' Under ELECIDV7, C differs only by date (20240315 against 20240101, both version 1),
            ' so it must come out NOTHING while B stays TOUPD.
            Assert.That(Invoke("Functions", "CompareWebAndLocal"), [Is].EqualTo("OK"))
            Assert.That(state(), [Does].Contain("B=TOUPD/LOAD/True,C=NOTHING/NOTHING/False"))
        Finally
            ' Resets the globals so that later tests start with no product and empty lists.
            SetMember("GeneralDeclarations", "CurrentProduct", Nothing)
            web.Clear() : loc.Clear()
        End Try
    End Sub

    <Test>
    Public Sub Rule_CatalogueListFormatsAndV4Conversion()
        Dim folder = NewFolder("lists"), list As New List(Of Description)
        ' Written without a byte-order mark so that the first code reads "A". The blank line
        ' between the two entries must be skipped, and the ninth field (GRP) is accepted but is
        ' not among the eight fields compared.
        File.WriteAllText(folder & "ok.txt", "A;Alpha;20240101;1;100;1;100;100" & vbCrLf & vbCrLf & "B;Beta;20240102;2;250;3;100;50;GRP" & vbCrLf, New UTF8Encoding(False))
        Assert.That(Invoke("Functions", "ReadBrowser", folder & "ok.txt", list), [Is].EqualTo("OK"))
        Assert.That(list.Select(Function(c) String.Join(";", c.Code, c.Name, c.TarifDate, c.Version, c.TotalSize, c.NumberOfChunks, c.ChunkSize, c.LastChunkSize)),
                    [Is].EqualTo({"A;Alpha;20240101;1;100;1;100;100", "B;Beta;20240102;2;250;3;100;50"}))
        File.WriteAllText(folder & "bad.txt", "A;Alpha;20240101;1;100;1;100;100" & vbCrLf & "B;Beta;20240102;2;250;3;100" & vbCrLf)
        Assert.That(Invoke("Functions", "ReadBrowser", folder & "bad.txt", New List(Of Description)), [Is].EqualTo("Ligne 2 de " & folder & "bad.txt : 7 champs au lieu de 8"))

        Try
            SetMember("GeneralDeclarations", "CurrentProduct", "TARIFIDV7")
            ' For the tariff product each line keeps eight fields. Index 1 is B's line, the one
            ' that carries a group.
            Assert.That(Invoke("Functions", "WriteBrowser", folder & "w8.txt", list), [Is].EqualTo("OK"))
            Assert.That(File.ReadAllLines(folder & "w8.txt")(1), [Is].EqualTo("B;Beta;20240102;2;250;3;100;50"))
            ' The configurator product writes the ninth field, so the group read from ok.txt must
            ' have been kept in the Description.
            SetMember("GeneralDeclarations", "CurrentProduct", "ELECIDV7")
            Assert.That(Invoke("Functions", "WriteBrowser", folder & "w9.txt", list), [Is].EqualTo("OK"))
            Assert.That(File.ReadAllLines(folder & "w9.txt")(1), [Is].EqualTo("B;Beta;20240102;2;250;3;100;50;GRP"))
        Finally
            SetMember("GeneralDeclarations", "CurrentProduct", Nothing)
        End Try

        ' V4: same date as the web keeps the web version, another date gets "0", gone from the web stays (obsolete),
        ' a bad date takes the web date or, off the web, drops the line.
        Dim web As New List(Of Description) From {Cat("AAA", "20240315", "9", "Alpha web"), Cat("BBB", "20240315", "4"), Cat("EEE", "20240315", "6")}
        ' AAA has the web date, BBB another date, CCC is absent from the web, DDD and EEE have a
        ' bad date (only EEE is on the web), and "ZZ;short" has two fields.
        File.WriteAllLines(folder & "v4.txt", {"AAA;Alpha;20240315;x", "BBB;Beta;20230101;x", "CCC;Gamma;20220101;x", "DDD;Delta;bad;x", "EEE;Eps;bad;x", "ZZ;short"})
        Try
            SetMember("GeneralDeclarations", "CurrentProduct", "TARIFIDV7")
            ' The conversion rewrites v4.txt in place, which is why ReadBrowser reads the same
            ' path afterwards.
            Assert.That(Invoke("Functions", "BrowserV4toV5", folder & "v4.txt", web), [Is].EqualTo("OK"))
        Finally
            SetMember("GeneralDeclarations", "CurrentProduct", Nothing)
        End Try
        Assert.That(Invoke("Functions", "ReadBrowser", folder & "v4.txt", list), [Is].EqualTo("OK"))
        ' AAA takes the web name and version 9. BBB takes version "0" and the web name, which Cat
        ' set to the code. CCC stays with size 0. EEE takes the web date. DDD and ZZ are gone.
        Assert.That(list.Select(Function(c) String.Join(";", c.Code, c.Name, c.TarifDate, c.Version, c.TotalSize)),
                    [Is].EqualTo({"AAA;Alpha web;20240315;9;100", "BBB;BBB;20230101;0;100", "CCC;Gamma;20220101;0;0", "EEE;EEE;20240315;0;100"}))
    End Sub

    <Test>
    Public Sub Rule_ReassembleChecksPieceSizes()
        Dim folder = NewFolder("pieces")
        ' Writes the numbered pieces code_1.zip, code_2.zip and so on, with the given sizes.
        Dim pieces = Sub(code As String, sizes As Integer())
                         For j = 0 To sizes.Length - 1
                             ' Byte b of piece j is 10*j+b, so piece 1 holds 0..9 and piece 2
                             ' holds 10..13. A swapped or shifted join would not give 0..13.
                             File.WriteAllBytes(folder & code & "_" & (j + 1) & ".zip", Enumerable.Range(0, sizes(j)).Select(Function(b) CByte(10 * j + b)).ToArray())
                         Next
                     End Sub
        pieces("P", {10, 4})
        ' The arguments are the target, 2 pieces, a piece size of 10 and a last piece of 4. The
        ' expected bytes are the two pieces joined in order.
        Assert.That(Invoke("Functions", "Reassemble", folder & "P.zip", 2, 10, 4), [Is].EqualTo("OK"))
        Assert.That(File.ReadAllBytes(folder & "P.zip"), [Is].EqualTo(Enumerable.Range(0, 10).Concat(Enumerable.Range(10, 4)).Select(Function(b) CByte(b)).ToArray()))
        pieces("Q", {10, 5})
        ' The last piece is one byte too long (5 instead of 4), and the message names part 2.
        Assert.That(Invoke("Functions", "Reassemble", folder & "Q.zip", 2, 10, 4), [Is].EqualTo("La partie 2 fait 5 octets au lieu de 4"))
        pieces("R", {9, 4})
        ' A short first piece (9 instead of 10) is reported as part 1.
        Assert.That(Invoke("Functions", "Reassemble", folder & "R.zip", 2, 10, 4), [Is].EqualTo("La partie 1 fait 9 octets au lieu de 10"))
        pieces("S", {10})
        ' Only S_1 exists, so the second piece is missing.
        Assert.That(Invoke("Functions", "Reassemble", folder & "S.zip", 2, 10, 4), [Is].Not.EqualTo("OK"), "missing piece")
        ' Only the good zip is left; every piece is removed.
        Assert.That(TariffFileJobs.Names(folder), [Is].EqualTo({"P.zip"}))
    End Sub

    <Test>
    Public Sub Rule_JulianDayConversions()
        ' The zone argument is the local offset from UT in hours, as the cases with 1 and -2 show.
        Dim jd = Function(d As Date, zone As Integer) CDbl(Invoke("DateTreatment", "JulianDayFromDateTime", d, zone))
        Dim day = Function(j As Double, zone As Integer) CDate(Invoke("DateTreatment", "DateTimeFromJulianDay", j, zone))
        ' Noon UT on 2000-01-01 is the J2000 epoch, JD 2451545.0. Julian days start at noon, so
        ' midnight dates end in .5.
        Assert.That(jd(New Date(2000, 1, 1, 12, 0, 0), 0), [Is].EqualTo(2451545.0))
        Assert.That(jd(New Date(2024, 3, 15), 0), [Is].EqualTo(Jd20240315))
        ' 2024-02-29 plus 15 days is 2024-03-15, so 2460369.5 + 15 = 2460384.5, the value the
        ' rebates test later expects for Jd20240315.
        Assert.That(jd(New Date(2024, 2, 29), 0), [Is].EqualTo(2460369.5))
        ' Local 01:00 at zone +1 is 00:00 UT, so the day number must equal that of UT midnight.
        Assert.That(jd(New Date(2024, 3, 15, 1, 0, 0), 1), [Is].EqualTo(Jd20240315), "local time one hour ahead of UT")
        Assert.That(day(Jd20240315, 0), [Is].EqualTo(New Date(2024, 3, 15)))
        ' The fraction .25 of a day after noon is 6 hours, which gives 18:00.
        Assert.That(day(2451545.25, 0), [Is].EqualTo(New Date(2000, 1, 1, 18, 0, 0)))
        Assert.That(day(Jd20240315, 1), [Is].EqualTo(New Date(2024, 3, 15, 1, 0, 0)))
        ' At zone -2, UT midnight is 22:00 local time on the previous day.
        Assert.That(day(Jd20240315, -2), [Is].EqualTo(New Date(2024, 3, 14, 22, 0, 0)))
        ' These two consecutive day numbers map across the calendar change: 4 October 1582 is
        ' followed directly by 15 October.
        Assert.That(day(2299160.5, 0), [Is].EqualTo(New Date(1582, 10, 15)), "first Gregorian day")
        Assert.That(day(2299159.5, 0), [Is].EqualTo(New Date(1582, 10, 4)), "last Julian-calendar day")
        ' Before the change the expected value uses the Julian calendar, not the proleptic
        ' Gregorian one that Date follows.
        Assert.That(jd(New Date(1000, 1, 1), 0), [Is].EqualTo(2086307.5), "a Julian-calendar date")
        For Each d In {New Date(2023, 12, 31), New Date(2024, 2, 29), New Date(2024, 3, 1), New Date(1999, 1, 1)}
            Assert.That(day(jd(d, 0), 0), [Is].EqualTo(d), "round trip " & d.ToString("yyyy-MM-dd"))
        Next
    End Sub

    <Test>
    Public Sub Rule_MixArticlesKeepsUserColumns()
        Dim folder = NewFolder("mix")
        Dim local = folder & "local.qdb", web = folder & "web.qdb"
        ' The user's copy is older (Jd20230601, version 2). The updates below give A1 user-set
        ' values in each table, so the test can see which ones survive the merge.
        CreateCatalogue(local, "ACME", "Acme", Jd20230601, 2, "A1", "A2")
        Exec(local, "UPDATE Articles SET CurrencyOfForcedPrice = 'USD', TakeForcedSellingPrice = 1 WHERE RowID = 1",
             "UPDATE ColumnsDataMT SET MaterialKindID = 5, Rebate = 0.25, ForcedSellingCoefficientMT = 2 WHERE IDInArticles = 1",
             "UPDATE ColumnsDataWF SET TimePerUnit = 9 WHERE IDInArticles = 1", "UPDATE XtendedFieldData SET TextValue = 'Local'",
             "INSERT INTO XtendedFieldData (ColumnID, IDInArticles, TextValue) VALUES ('X2', 1, 'Local 2')")
        ' The web copy lists A3 first, so A1 is row 2 there, and the X2 row inserted for
        ' IDInArticles 2 belongs to A1.
        CreateCatalogue(web, "ACME", "Acme", Jd20240315, 123, "A3|Nouveau|7", "A1|Desc web|42")
        Exec(web, "UPDATE ColumnsDataMT SET RebateCode = 'R2'", "INSERT INTO XtendedFieldData (ColumnID, IDInArticles, TextValue) VALUES ('X2', 2, 'Deux')")
        Assert.That(Invoke("Mixing", "MixArticlesForSqlite", web, local, New List(Of String)), [Is].EqualTo("OK"))
        Dim a1 = "(SELECT RowID FROM Articles WHERE Reference = 'A1')"
        ' The description comes from the web, while the forced-price currency and flag stay the
        ' user's.
        Assert.That(Scalar(local, "SELECT Description || '|' || CurrencyOfForcedPrice || '|' || TakeForcedSellingPrice FROM Articles WHERE Reference = 'A1'"), [Is].EqualTo("Desc web|USD|1"))
        ' The cost (42) and RebateCode (R2) come from the web. MaterialKindID, Rebate and the
        ' forced coefficient stay as the user set them.
        Assert.That(Scalar(local, "SELECT CostPerUnitMT || '|' || RebateCode || '|' || MaterialKindID || '|' || Rebate || '|' || ForcedSellingCoefficientMT FROM ColumnsDataMT WHERE IDInArticles = " & a1), [Is].EqualTo("42.0|R2|5|0.25|2.0"))
        Assert.That(Scalar(local, "SELECT TimePerUnit FROM ColumnsDataWF WHERE IDInArticles = " & a1), [Is].EqualTo(9), "workforce time is the user's")
        ' The user's 'Local' and 'Local 2' texts are replaced by the web's X1 and X2 values.
        Assert.That(Scalar(local, "SELECT group_concat(ColumnID || '=' || TextValue) FROM (SELECT * FROM XtendedFieldData WHERE IDInArticles = " & a1 & " ORDER BY ColumnID)"), [Is].EqualTo("X1=Texte A1,X2=Deux"), "extended fields come from the web")
        ' A2 is absent from the web, so it is removed, and A3 is added.
        Assert.That(Scalar(local, "SELECT group_concat(Reference) FROM (SELECT Reference FROM Articles ORDER BY Reference)"), [Is].EqualTo("A1,A3"))
        ' The new article gets its web cost of 7 and a workforce time of 0.5.
        Assert.That(Scalar(local, "SELECT CostPerUnitMT || '|' || TimePerUnit FROM Articles a JOIN ColumnsDataMT m ON m.IDInArticles = a.RowID JOIN ColumnsDataWF w ON w.IDInArticles = a.RowID WHERE Reference = 'A3'"), [Is].EqualTo("7.0|0.5"))
        Assert.That(Scalar(local, "SELECT count(*) FROM ColumnsDataMT WHERE IDInArticles NOT IN (SELECT RowID FROM Articles)"), [Is].EqualTo(0))
        Assert.That(Scalar(local, "SELECT count(*) || '|' || (SELECT count(*) FROM ColumnsDataWF) FROM ColumnsDataMT"), [Is].EqualTo("2|2"), "one MT and one WF row an article")

        ' A source without extended fields: error text, the user's copy unchanged.
        Exec(web, "DROP TABLE XtendedFieldData")
        ' The merge must fail as a whole: the article count and A1's workforce time of 9 stay as
        ' before.
        Assert.That(Invoke("Mixing", "MixArticlesForSqlite", web, local, New List(Of String)), [Is].Not.EqualTo("OK"))
        Assert.That(Scalar(local, "SELECT count(*) FROM Articles"), [Is].EqualTo(2))
        Assert.That(Scalar(local, "SELECT TimePerUnit FROM ColumnsDataWF WHERE IDInArticles = " & a1), [Is].EqualTo(9))
    End Sub

    <Test>
    Public Sub Rule_MixRebatesForSqlite()
        Dim folder = NewFolder("rebates")
        Dim local = folder & "Rebates.qdbr", web = folder & "web.qdbr"
        ' ACME's R9 is absent from the web copy, and ZED is absent altogether. The apostrophe in
        ' O'NEIL checks the quoting of codes inside SQL.
        CreateRebatesFile(local, "ACME|Acme ancien|R1|Remise 1|33", "ACME|Acme ancien|R9|Ancienne|9", "O'NEIL|O'Neil|R1|Un|5", "ZED|Zed|Z1|Zed|7")
        CreateRebatesFile(web, "ACME|Acme|R1|Remise 1|10", "ACME|Acme|R2|Remise 2|20", "O'NEIL|O'Neil|R1|Un|6", "O'NEIL|O'Neil|R3|Trois|8")
        ' These globals supply the date and version stamped on merged rows, which is where
        ' 2460384.5 and 123 come from in the results.
        SetMember("GeneralDeclarations", "DateOfRebates", Jd20240315)
        SetMember("GeneralDeclarations", "VersionOfRebates", 123L)
        Dim culture = Thread.CurrentThread.CurrentCulture
        Try
            ' A comma decimal separator must not leak into the numbers the merge writes.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR") ' a decimal comma
            Assert.That(Invoke("Mixing", "MixRebatesForSqlite", web, local, "ACME"), [Is].EqualTo("OK"))
            Assert.That(Invoke("Mixing", "MixRebatesForSqlite", web, local, "O'NEIL"), [Is].EqualTo("OK"))
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
        ' Doubling the apostrophe keeps O'NEIL inside the SQL string literal.
        Dim rates = Function(code As String) Scalar(local, "SELECT group_concat(RebateCode || '=' || Rebate || '@' || Version || '@' || Date) FROM (SELECT * FROM Rebates WHERE ManufacturerCode = '" & code.Replace("'", "''") & "' ORDER BY RebateCode)")
        ' R1 keeps the user's 33 over the web's 10, R2 is added at 20, and R9 is dropped. Every
        ' row gets version 123 and the date.
        Assert.That(rates("ACME"), [Is].EqualTo("R1=33.0@123@2460384.5,R2=20.0@123@2460384.5"))
        Assert.That(rates("O'NEIL"), [Is].EqualTo("R1=5.0@123@2460384.5,R3=8.0@123@2460384.5"))
        ' ZED keeps version 1 and date 0.0, because each call merges only the manufacturer it is
        ' given.
        Assert.That(rates("ZED"), [Is].EqualTo("Z1=7.0@1@0.0"), "other manufacturers untouched")
        Assert.That(Scalar(local, "SELECT ManufacturerName || '@' || Version || '@' || Date FROM Rebates_Header WHERE ManufacturerCode = 'ACME'"), [Is].EqualTo("Acme@123@2460384.5"))

        ' A source without header table: error text, nothing changed (one transaction).
        Exec(web, "DROP TABLE Rebates_Header")
        ' Setting a visible change first lets a rollback be told apart from a partial write.
        Exec(local, "UPDATE Rebates SET Rebate = 44 WHERE RebateCode = 'R2'")
        ' After the failure, R2 must still read 44 and ACME's header row must be neither removed
        ' nor duplicated.
        Assert.That(CStr(Invoke("Mixing", "MixRebatesForSqlite", web, local, "ACME")), [Does].StartWith("Erreur dans la mise à jour des remises"))
        Assert.That(rates("ACME"), [Is].EqualTo("R1=33.0@123@2460384.5,R2=44.0@123@2460384.5"))
        Assert.That(Scalar(local, "SELECT count(*) FROM Rebates_Header WHERE ManufacturerCode = 'ACME'"), [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub Rule_KeepNewestCopy()
        Dim folder = NewFolder("copies")
        ' Older copies are ACME from 2023 and the 2024 copy with version 123, which has the same
        ' date as a newer version. ACME2 is a different code that shares ACME's prefix. BIG has
        ' eleven-digit versions. The last two files are not dated copies.
        TariffFileJobs.Touch(folder, "ACME [2023.06.01 - 0000002].qdb", "ACME [2024.03.15 - 0000123].qdb", "ACME [2024.03.15 - 0000124].qdb",
                             "ACME2 [2020.01.01 - 0000001].qdb", "BIG [2023.01.01 - 20230101001].qdb", "BIG [2024.01.01 - 20240101001].qdb", "Base temps.qdb", "Rebates.qdbr")
        Dim kept = {"ACME [2024.03.15 - 0000124].qdb", "ACME2 [2020.01.01 - 0000001].qdb", "BIG [2024.01.01 - 20240101001].qdb", "Base temps.qdb", "Rebates.qdbr"}
        Assert.That(Invoke("Functions", "BuildListOfObsoleteTarif", folder), [Is].EqualTo("OK"))
        Dim listed = CType(Member("GeneralDeclarations", "ListOfFiles"), List(Of FileInfo)).Select(Function(f) f.Name)
        ' Only the older copies of each code are listed. The list's order is not checked.
        Assert.That(listed, [Is].EquivalentTo({"ACME [2023.06.01 - 0000002].qdb", "ACME [2024.03.15 - 0000123].qdb", "BIG [2023.01.01 - 20230101001].qdb"}))

        UseTariffFolder(folder)
        Dim frm = OpenMain()
        Try
            ' The answers "Oui" and "OK" confirm the deletion and close the closing notice.
            Using d As New Dialogs("Oui", "OK")
                Click(frm, "btnDeleteOldTarifs")
                Assert.That(d.Last(), [Does].StartWith("SUPRESSION TERMINEE. 3 Fichiers supprimés"))
            End Using
        Finally
            frm.Close()
        End Try
        ' The folder must keep exactly the newest copy of each code and the two undated files.
        Assert.That(TariffFileJobs.Names(folder), [Is].EqualTo(kept))
    End Sub

    <Test>
    Public Sub Rule_TariffListErrorPaths()
        ' Each later step changes only the web address or the folder, and ChooseProduct reloads
        ' the list every time.
        ClearTariffSite()
        Dim folder = NewFolder("errors")
        PublishCatalogue(NewFolder("data"), "AAA", "Alpha", "20240315", 9, Jd20240315, "A1")
        Dim bad = Path.Combine(Harness.Site, "tarif.pricing.example", "bad")
        Directory.CreateDirectory(bad)
        ' The site serves Browser.htm as Base64. This line has three fields, which the error
        ' message must report.
        File.WriteAllText(Path.Combine(bad, "Browser.htm"), Convert.ToBase64String(Encoding.UTF8.GetBytes("X;Y;20240101" & vbCrLf)))
        File.WriteAllLines(folder & "BrowserFromLocal.txt", {"AAA;Alpha;20240315;x"})
        ' Points at a folder that does not exist, to get the first message.
        UseTariffFolder(folder & "absent/")
        Dim f = OpenMain()
        Try
            Using d As New Dialogs()
                ' A Dialogs object with no answers clicks each box's last button.
                ChooseProduct(f, 1)
                Assert.That(d.Last(), [Does].StartWith("REPERTOIRE INEXISTANT OU INACCESSIBLE."))
                UseTariffFolder(folder)
                Ini().WebAdressForTarif = "http://tarif.pricing.example/absent/"
                ChooseProduct(f, 1)
                Assert.That(d.Last(), [Does].StartWith("CHARGEMENT DE LA LISTE DES FABRICANTS IMPOSSIBLE."))
                ' An address that exists but serves a malformed list gives a different message
                ' from an address that is missing.
                Ini().WebAdressForTarif = "http://tarif.pricing.example/bad/"
                ChooseProduct(f, 1)
                Assert.That(d.Last(), [Does].StartWith("ERREUR SUR LE SITE TARIFS."))
                Assert.That(d.Last(), [Does].Contain("3 champs"))
                ' A V4 local list: refused, nothing shown and the file kept; accepted, converted.
                Ini().WebAdressForTarif = Web
                ' Refusing the V4 conversion must leave the grid empty and the file as written.
                d.Expect("Non")
                ChooseProduct(f, 1)
                Assert.That(d.Last(), [Does].StartWith("LISTE DE FABRICANTS INCOMPATIBLE AVEC WINID V5."))
                Assert.That(Grid(f).Rows.Count, [Is].EqualTo(0))
                Assert.That(File.ReadAllText(folder & "BrowserFromLocal.txt"), [Does].StartWith("AAA;Alpha;20240315;x"))
                ' Accepting converts the file. AAA's date matches the published catalogue, so it
                ' takes version 9 and nothing is left to update.
                d.Expect("Oui", "OK")
                ChooseProduct(f, 1)
                Assert.That(d.Seen.Last(), [Does].StartWith("TOUS LES FABRICANTS SONT A JOUR"))
                Assert.That(File.ReadAllText(folder & "BrowserFromLocal.txt"), [Does].StartWith("AAA;Alpha;20240315;9;"))
                Assert.That(Counter(f), [Is].EqualTo("000"))
            End Using
        Finally
            f.Close()
        End Try
    End Sub

    <Test>
    Public Sub Rule_BadChunkSkipsOnlyThatCatalogue()
        ClearTariffSite()
        Dim data = NewFolder("data"), folder = NewFolder("badchunk")
        CreateRebatesFile(data & "Rebates.qdbr", "ACME|Acme|R1|Un|1", "BETA|Beta|R1|Un|1")
        Publish("rebates", data & "Rebates.qdbr")
        ' ACME is published with three articles, so it has at least two pieces, and ACME_2.htm
        ' below exists.
        PublishCatalogue(data, "ACME", "Acme", "20240315", 5, Jd20240315, "A1", "A2", "A3")
        PublishCatalogue(data, "BETA", "Beta", "20240315", 7, Jd20240315, "B1")
        Dim piece = Path.Combine(Harness.Site, "tarif.pricing.example", "tarifidV7", "ACME_2.htm")
        ' Dropping the first byte of piece 2 makes its size wrong, so only ACME fails reassembly.
        File.WriteAllBytes(piece, File.ReadAllBytes(piece).Skip(1).ToArray())
        ' An older BETA copy is kept because DeleteOldTarif is False.
        CreateCatalogue(folder & "BETA [2023.06.01 - 0000002].qdb", "BETA", "Beta", Jd20230601, 2, "B1")
        UseTariffFolder(folder)
        Ini().DeleteOldTarif = False
        Dim f = OpenMain()
        Try
            ' "Oui" confirms the download, and the reassembly error must be the only box seen.
            Using d As New Dialogs("Oui")
                ChooseProduct(f, 1)
                Click(f, "btnDownload")
                Assert.That(d.Seen.Count, [Is].EqualTo(1), String.Join(" / ", d.Seen))
                Assert.That(d.Seen(0), [Does].StartWith("ERREUR DE REASSEMBLAGE DES FICHERS"))
                Assert.That(d.Seen(0), [Does].Contain("La partie 2 fait"))
            End Using
            ' ACME is still pending, so the counter shows one catalogue to load.
            Assert.That(Counter(f), [Is].EqualTo("001"), "the bad catalogue stays to load")
        Finally
            f.Close()
        End Try
        ' BETA's new copy is downloaded next to the old one. No ACME file or leftover piece
        ' remains, and the local list records only BETA.
        Assert.That(TariffFileJobs.Names(folder), [Is].EqualTo({"BETA [2023.06.01 - 0000002].qdb", "BETA [2024.03.15 - 0000007].qdb", "BrowserFromLocal.txt", "BrowserFromWeb.txt", "Rebates.qdbr"}), "old copy kept, no ACME file nor piece")
        Assert.That(File.ReadAllLines(folder & "BrowserFromLocal.txt").Select(Function(l) l.Split(";"c)(0)), [Is].EqualTo({"BETA"}))
    End Sub
End Class
