' Configurator jobs 10, 11, 12 (list, download with equivalences, SQL transfer and "Base temps", obsolete) and the starts of jobs 19, 20.
Imports ClosedXML.Excel

''' <summary>
''' Tests configurator jobs end to end. Each test builds .GRP, catalogue and equivalence files,
''' publishes them to the test site, opens the main form, and drives it inside a Dialogs scope whose
''' Seen messages it asserts. It then checks the configurator folder, the tariff folder, the local
''' list BrowserFromLocal.txt and, for the transfer tests, the SQL database added with AddDb and
''' dropped with DropDb. SetUp gives each test a cleared ElecIDV7 site and fresh folders set into
''' Ini(); TearDown turns TransferElecIDV7 off again after Job11 and Job20 switch it on. CreateEquiv
''' and Cells are Friend Shared so that DialogJobs can reuse them.
''' </summary>
<TestFixture>
Public Class ConfiguratorJobs
    ''' <summary>
    ''' These are folder paths used as prefixes: file names are appended straight to them, as in
    ''' Data &amp; "a.GRP". Data holds files to publish, Cfg is the configurator folder and Tar is
    ''' the tariff folder.
    ''' </summary>
    Private Data, Cfg, Tar As String

    <SetUp>
    Public Sub Folders()
        ' Each test sees only the configurators it publishes.
        ClearTariffSite("ElecIDV7")
        Data = NewFolder("cfgdata") : Cfg = NewFolder("elecid") : Tar = NewFolder("tarifs")
        ' The program reads these folders from Ini(), so each test's fresh folders must be set in
        ' it before the main form opens.
        Ini().ElecIDV7Folder = Cfg : Ini().TarifV7Folder = Tar
        Ini().WebAdressForElecID = Elec : Ini().WebUserForTarif = Nothing
        Ini().TransferElecIDV7 = False
        ' StartWithSettings writes WinIDini.xml into this folder, so the folder must exist.
        Directory.CreateDirectory(Member("GeneralDeclarations", "AppDataFolderForWinID"))
    End Sub

    <TearDown>
    Public Sub CloseForms()
        DisposeForms()
        ' This is reset even after a failing test, so a later test does not start with the
        ' transfer on.
        Ini().TransferElecIDV7 = False
    End Sub

    ''' <summary>An equivalence workbook: from row 5, column C a manufacturer code, column D (left editable) the code to use.</summary>
    Friend Shared Sub CreateEquiv(path As String, ParamArray rows As String())
        Using wb As New XLWorkbook()
            Dim ws = wb.AddWorksheet("Equivalences")
            ws.Cell("B4").Value = "Fabricant" : ws.Cell("C4").Value = "Code" : ws.Cell("D4").Value = "Equivalence"
            ' Column D is the only one unlocked, matching the site's layout.
            ws.Column(4).Style.Protection.Locked = False
            For i = 0 To rows.Length - 1
                Dim f = rows(i).Split("|"c)
                ' Field c goes to column B plus c on row 5 plus i. An empty field leaves its cell
                ' blank, so "Legrand|LEG|" fills only B and C.
                For c = 0 To f.Length - 1
                    If f(c) <> "" Then ws.Cell(5 + i, 2 + c).Value = f(c)
                Next
            Next
            wb.SaveAs(path)
        End Using
    End Sub

    Friend Shared Function Cells(path As String, column As String) As String()
        Using wb As New XLWorkbook(path)
            Dim ws = wb.Worksheet(1)
            ' The row count is the last used row minus 4, with a floor of 0, so a sheet with only
            ' the header row 4 gives no values and a last row of 8 gives rows 5 to 8. Blank cells
            ' come back as "".
            Return Enumerable.Range(5, Math.Max(0, ws.LastRowUsed().RowNumber() - 4)).Select(Function(r) ws.Cell(column & r).GetString()).ToArray()
        End Using
    End Function

    ''' <summary>Configurators compared on their version only; the list needs the tariff folder too (its error path).</summary>
    <Test>
    Public Sub Job10_ConfiguratorList()
        CreateGrp(Data & "w1.GRP", "ABB|R1") : CreateGrp(Data & "w2.GRP", "LEG|R2")
        Publish("grp", "CFG1|Tableau|20240101|3|" & Data & "w1.GRP", "grp", "CFG2|Eclairage|20240101|1|" & Data & "w2.GRP")
        ' CFG2 is local with the same version as the site but an older date, so it is expected to
        ' be up to date. CFGOLD is absent from the site, so it is expected to be marked DEL. This
        ' leaves only CFG1 to load, shown as "001".
        File.WriteAllText(Cfg & "BrowserFromLocal.txt", "CFG2;Eclairage;20230101;1;100;1;100;100;GRP" & vbCrLf & "CFGOLD;Vieux;20200101;1;100;1;100;100;GRP" & vbCrLf)
        Dim f = OpenMain()
        Using d As New Dialogs("OK")
            ChooseProduct(f, 3)
            Assert.That(d.Seen, [Is].Empty)
            Dim t = Tags()
            Assert.That(t("CFG1"), [Is].EqualTo("NEW"))
            Assert.That(t("CFG2"), [Is].EqualTo("NOTHING"), "même version, autre date : à jour")
            Assert.That(t("CFGOLD"), [Is].EqualTo("DEL"))
            Assert.That(Member(f, "lblcntBaseToLoad").Text, [Is].EqualTo("001"))
            Assert.That(Member(f, "GridView").Columns("Name").HeaderText, [Is].EqualTo("Configurateur"))

            ' The second listing points at a missing tariff folder, and its error message is
            ' expected to name Base temps.
            Ini().TarifV7Folder = Tar & "absent/"
            ChooseProduct(f, 3)
            Assert.That(d.Last(), [Does].StartWith("REPERTOIRE INEXISTANT").And.Contains("Base temps"))
        End Using
    End Sub

    ''' <summary>
    ''' One configurator in several pieces: reassembled, unzipped, renamed, its equivalences applied, sent to the SQL database
    ''' (replacing its earlier rows); then "Base temps" downloaded, mixed with the old one (user's WF coefficient kept), sent too.
    ''' </summary>
    <Test>
    Public Sub Job11_DownloadConfigurators()
        CreateGrp(Data & "a.GRP", "ABB|R1", "LEG|R2")
        ' The site's Base temps (version 2, T1 and T2) is newer than the local one (version 1, T1
        ' only, WF coefficient set to 2.5 below). The merge is expected to keep 2.5 for T1 and
        ' bring T2 with its default of 1.
        CreateCatalogue(Data & "Base temps.qdb", "TEMPS", "Base temps", 45000, 2, "T1|Pose|5", "T2|Raccord|6")
        CreateCatalogue(Tar & "Base temps.qdb", "TEMPS", "Base temps", 44000, 1, "T1|Pose|5")
        Exec(Tar & "Base temps.qdb", "UPDATE ColumnsDataWF SET CoefficientWF = 2.5 WHERE IDInArticles = 1")
        ' ABB is mapped to ABX; LEG has an empty equivalence, so it is expected to stay LEG.
        CreateEquiv(Cfg & "Equiv_V2.xlsx", "Abb|ABB|ABX", "Legrand|LEG|")
        CreateElecDb(Data & "elec.db")
        ' An existing SQL row for CFGA is expected to be replaced by the download.
        Exec(Data & "elec.db", "INSERT INTO GroupArticles VALUES ('CFGA', 'Ancien', 'X', 'OLD', '', 1)")
        AddDb("Elec11", Data & "elec.db")
        UseElecDb("Elec11")
        Ini().TransferElecIDV7 = True
        ' Pieces of 200 bytes, so that the configurator comes in several.
        Harness.RunTool("WebSite.exe", "publish", Harness.Site, Web, Elec, 200,
                        "grp", "CFGA|Tableau A|20240101|2|" & Data & "a.GRP", "basetemps", Data & "Base temps.qdb")

        Dim f = OpenMain()
        Using d As New Dialogs("Non")
            ChooseProduct(f, 3)
            ' This checks that the 200-byte pieces really split the configurator before the
            ' download reassembles it.
            Assert.That(CType(Member("GeneralDeclarations", "WebCatalogList"), List(Of WinID_V5.Description)).Single().NumberOfChunks, [Is].GreaterThan(1))
            Click(f, "btnDownload")
            Assert.That(d.Seen, [Is].Empty)
        End Using
        ' The downloaded .GRP is expected under the configurator's name, not its code.
        Dim grp = Cfg & "Tableau A.GRP"
        Assert.That(File.Exists(grp), String.Join(", ", Directory.GetFiles(Cfg).Select(AddressOf Path.GetFileName)))
        Assert.That(Directory.GetFiles(Cfg, "CFGA*"), [Is].Empty, "pièces, zip et .GRP d'origine retirés")
        Assert.That(Scalar(grp, "SELECT Manufacturer FROM GroupArticles WHERE Reference = 'R1'"), [Is].EqualTo("ABX"))
        Assert.That(Scalar(grp, "SELECT Manufacturer FROM GroupArticles WHERE Reference = 'R2'"), [Is].EqualTo("LEG"))
        Assert.That(File.ReadAllText(Cfg & "BrowserFromLocal.txt"), [Does].StartWith("CFGA;Tableau A;20240101;2;").And.Contains(";GRP"))

        Dim sql = Db("Elec11")
        Assert.That(Scalar(sql, "SELECT group_concat(ConfiguratorName || ':' || Manufacturer || ':' || Reference, ' ') FROM GroupArticles WHERE ConfiguratorCode = 'CFGA'"),
                    [Is].EqualTo("Tableau A:ABX:R1 Tableau A:LEG:R2"))

        ' Single() also checks that the merge leaves exactly one .qdb in the tariff folder.
        Dim temps = Directory.GetFiles(Tar, "*.qdb").Single()
        Assert.That(Scalar(temps, "SELECT group_concat(Reference) FROM Articles"), [Is].EqualTo("T1,T2"))
        Assert.That(Scalar(temps, "SELECT w.CoefficientWF FROM Articles AS a JOIN ColumnsDataWF AS w ON w.IDInArticles = a.RowID WHERE a.Reference = 'T1'"), [Is].EqualTo(2.5))
        ' CoefficientWF is REAL, so the default 1 prints as 1.0 when concatenated.
        Assert.That(Scalar(sql, "SELECT group_concat(Reference || ':' || CoefficientWF, ' ') FROM BaseTemps"), [Is].EqualTo("T1:2.5 T2:1.0"))

        ' A download whose time base is no longer on the site: the user's base stays.
        File.Delete(Path.Combine(Harness.Site, "tarif.pricing.example", "ElecIDV7", "Base temps.htm"))
        Using d As New Dialogs("OK")
            Click(f, "btnDownload")
            Assert.That(d.Seen.Single(), [Does].StartWith("Erreur de chargement de la base temps"))
        End Using
        Assert.That(Directory.GetFiles(Tar, "*.qdb").Select(AddressOf Path.GetFileName), [Is].EqualTo({"Base temps.qdb"}))
        Assert.That(Scalar(temps, "SELECT group_concat(Reference) FROM Articles"), [Is].EqualTo("T1,T2"))
        DropDb("Elec11")
    End Sub

    ''' <summary>An obsolete configurator deleted from the dialog: its .GRP removed, the local list rewritten without it.</summary>
    <Test>
    Public Sub Job12_ObsoleteConfiguratorDeleted()
        CreateGrp(Data & "x.GRP", "ABB|R1")
        Publish("grp", "CFGX|Tableau X|20240101|1|" & Data & "x.GRP")
        ' Both .GRP files exist locally, but only CFGX is on the site, so Vieux (CFGOLD in the
        ' list) is obsolete.
        CreateGrp(Cfg & "Tableau X.GRP", "ABB|R1") : CreateGrp(Cfg & "Vieux.GRP", "ABB|R9")
        File.WriteAllText(Cfg & "BrowserFromLocal.txt", "CFGOLD;Vieux;20200101;1;100;1;100;100;GRP" & vbCrLf & "CFGX;Tableau X;20240101;1;100;1;100;100;GRP" & vbCrLf)
        Dim f = OpenMain()
        Using d As New Dialogs("Oui")
            ChooseProduct(f, 3)
            ' The "Oui" answer is expected to confirm the deletion asked for after btnDelete.
            InDialog(d, f, "btnObsolete", Sub(dlg) Click(dlg, "btnDelete"))
        End Using
        Assert.That(File.Exists(Cfg & "Tableau X.GRP"))
        Assert.That(File.Exists(Cfg & "Vieux.GRP"), [Is].False, "le .GRP du configurateur obsolète")
        Dim list = File.ReadAllText(Cfg & "BrowserFromLocal.txt")
        Assert.That(list, [Does].Contain("CFGX;Tableau X").And.Not.Contain("CFGOLD"))
    End Sub

    ''' <summary>Sub main started with these settings written into WinIDini.xml; the usual settings file is put back afterwards.</summary>
    Private Shared Function StartWithSettings() As String
        Dim iniFile = Member("GeneralDeclarations", "AppDataFolderForWinID") & "WinIDini.xml"
        ' The file's bytes are kept so that Finally can restore them, or delete the file if there
        ' was none, even when the assertion or the start throws.
        Dim saved = If(File.Exists(iniFile), File.ReadAllBytes(iniFile), Nothing)
        Try
            Assert.That(Invoke("Functions", "SerializeIni"), [Is].EqualTo("OK"))
            Return Prog.StartProgram()
        Finally
            If saved Is Nothing Then File.Delete(iniFile) Else File.WriteAllBytes(iniFile, saved)
        End Try
    End Function

    ''' <summary>The old equivalence file becomes Equiv_V2.xlsx: the site's layout, column D where the old choice differed.</summary>
    <Test>
    Public Sub Job19_ConvertOldEquivalences()
        CreateEquiv(Data & "Equiv_V2.xlsx", "Abb|ABB|", "Legrand|LEG|", "Schneider|SCH|", "Hager|HAG|")
        Publish("equiv", Data & "Equiv_V2.xlsx")
        ' The old file holds "CODE [Name]" in columns B and D. The expected result strips the
        ' bracket (ABX, SCX), keeps a code that has no bracket (HGX), and leaves D empty where the
        ' old choice equals the code (LEG).
        CreateEquiv(Cfg & "Equiv_ElecIDV7.xlsx", "ABB [Abb]|ABB|ABX [Abx France]", "LEG [Legrand]|LEG|LEG [Legrand]", "SCH [Schneider]|SCH|SCX [Scx]", "HAG|HAG|HGX")
        Using d As New Dialogs("OK")
            Assert.That(StartWithSettings(), [Does].StartWith("Win ID V5"))
            Assert.That(d.Seen.Single(), [Does].StartWith("Il existe un fichier d'équivalences"))
        End Using
        Assert.That(File.Exists(Cfg & "Equiv_ElecIDV7.xlsx"), [Is].False)
        Assert.That(Cells(Cfg & "Equiv_V2.xlsx", "C"), [Is].EqualTo({"ABB", "LEG", "SCH", "HAG"}))
        Assert.That(Cells(Cfg & "Equiv_V2.xlsx", "D"), [Is].EqualTo({"ABX", "", "SCX", "HGX"}), "codes with or without a bracket")
    End Sub

    ''' <summary>A start with the transfer on writes the product settings into the configurator database; existing ones stay.</summary>
    <Test>
    Public Sub Job20_ConfiguratorDatabaseSettings()
        CreateElecDb(Data & "elec.db")
        ' Two settings exist beforehand. #PROVIDER# is expected to stay AUTRE, while
        ' TREESTRUCTUREBOUND is expected to read 2.0 afterwards.
        Exec(Data & "elec.db", "INSERT INTO SettingsTable (VariableName, VariableText) VALUES ('#PROVIDER#', 'AUTRE')",
             "INSERT INTO SettingsTable (VariableName, VariableValue) VALUES ('TREESTRUCTUREBOUND', 5)")
        AddDb("Elec20", Data & "elec.db")
        UseElecDb("Elec20")
        Ini().TransferElecIDV7 = True
        Using d As New Dialogs("OK")
            StartWithSettings()
            Assert.That(d.Seen, [Is].Empty)
        End Using
        Dim sql = Db("Elec20")
        ' Sorting by name makes the group_concat order fixed; coalesce takes the text first and
        ' otherwise the number, which prints with .0.
        Assert.That(Scalar(sql, "SELECT group_concat(VariableName || '=' || coalesce(VariableText, VariableValue), ' ') FROM (SELECT * FROM SettingsTable ORDER BY VariableName)"),
                    [Is].EqualTo("#BASEKIND#=PUBLIC #PRODUCTID#=EID #PROTECTED#=0.0 #PROVIDER#=AUTRE #REQUESTEDDLL#=EidClass.DLL TREESTRUCTUREBOUND=2.0"))
        DropDb("Elec20")
    End Sub
End Class
