' Jobs 1-3, 5-7, 13, 14, 21, 22: start, settings, web address test, tariff catalogue list and download, old tariff copies, help, lists.
Imports System.Reflection
Imports WinID_V5

''' <summary>Shared steps of the tariff tests: the site's folders, the settings, the list, catalogues published.</summary>
Friend Module TariffKit
    ''' <summary>Julian days of 2024-03-15, 2023-06-01, 2022-01-01 at 0h.</summary>
    Public Const Jd20240315 As Double = 2460384.5, Jd20230601 As Double = 2460096.5, Jd20220101 As Double = 2459580.5

    ''' <summary>Empties a folder of the site (lists and pieces; the tariffs' by default), so a test sees only what it publishes.</summary>
    Public Sub ClearTariffSite(Optional folder As String = "tarifidV7")
        ' The site's files sit under Harness.Site, in a folder named after the tariff host. A
        ' missing folder is simply skipped.
        Dim p = Path.Combine(Harness.Site, "tarif.pricing.example", folder)
        If Directory.Exists(p) Then Directory.Delete(p, True)
    End Sub

    ''' <summary>Settings as a user leaves them for tariff files: folder, web address, old copies deleted.</summary>
    Public Sub UseTariffFolder(folder As String)
        ' Writes the four settings the tariff jobs depend on: no web user, and old copies deleted
        ' after a download.
        Ini().TarifV7Folder = folder
        Ini().WebAdressForTarif = Web
        Ini().WebUserForTarif = Nothing
        Ini().DeleteOldTarif = True
    End Sub

    Public Function Grid(f As FrmMain) As Telerik.WinControls.UI.RadGridView
        Return Member(f, "GridView")
    End Function

    Public Function Counter(f As FrmMain) As String
        Return Member(f, "lblcntBaseToLoad").Text
    End Function

    Public Function ListLine(code As String, name As String, tarifDate As String, version As String) As String
        ' Same layout as a BrowserFromLocal.txt line: code;name;date;version followed by four
        ' fixed fields. For example, ListLine("UPDC", "Ajour", "20240101", "4") gives
        ' "UPDC;Ajour;20240101;4;1000;1;1000;1000".
        Return String.Join(";", code, name, tarifDate, version, 1000, 1, 1000, 1000)
    End Function

    ''' <summary>Publishes one catalogue built from references under the site's tariff address.</summary>
    Public Sub PublishCatalogue(data As String, code As String, name As String, tarifDate As String, version As Long, rebatesDate As Double, ParamArray refs As String())
        ' The catalogue is built as code-web.qdb in the data folder, then published from there.
        Dim file = Path.Combine(data, code & "-web.qdb")
        CreateCatalogue(file, code, name, rebatesDate, version, refs)
        ' The entry passed to Publish is code|name|date|version|file.
        Publish("tarif", String.Join("|", code, name, tarifDate, version, file))
    End Sub
End Module

<TestFixture>
Public Class TariffFileJobs

    <Test>
    Public Sub Job01_StartCreatesSettingsThenReadsThemBack()
        Dim profile As String = Member("GeneralDeclarations", "AppDataFolderForWinID")
        ' Removing the profile makes the first start create the settings file from scratch.
        If Directory.Exists(profile) Then Directory.Delete(profile, True)
        Dim iniFile = profile & "WinIDini.xml"

        Using d As New Dialogs()
            ' No answers are given: the first start must show no box at all.
            Assert.That(StartProgram(), [Does].StartWith("Win ID V5 - Version 5."))
            Assert.That(d.Seen, [Is].Empty, "aucune boîte au démarrage: " & String.Join(" / ", d.Seen))
        End Using
        Assert.That(File.Exists(iniFile))
        Assert.That(File.Exists(profile & "Temp/WinID_setup.exe"), "setup téléchargé")
        Assert.That(Ini().WebAdressForTarif, [Is].EqualTo(Web))
        Assert.That(Ini().SqlTimeOut, [Is].EqualTo(300))
        Assert.That(Ini().DeleteOldTarif)

        ' The file is edited directly, so only a second start that reads it can give 451.
        File.WriteAllText(iniFile, File.ReadAllText(iniFile).Replace("<SqlTimeOut>300</SqlTimeOut>", "<SqlTimeOut>451</SqlTimeOut>"))
        Assert.That(StartProgram(), [Does].StartWith("Win ID V5 - Version 5."))
        Assert.That(Ini().SqlTimeOut, [Is].EqualTo(451), "second start reads the file")
        ' The second start must not overwrite the edited file with defaults.
        Assert.That(File.ReadAllText(iniFile), [Does].Contain("<SqlTimeOut>451</SqlTimeOut>"), "file kept")

        ' The site without its setup: the start says the version cannot be checked and goes on.
        File.Delete(Path.Combine(Harness.Site, "www.pricing.example", "medias", "winid_Setup.exe"))
        Using d As New Dialogs("OK")
            Assert.That(StartProgram(False), [Does].StartWith("Win ID V5 - Version 5."))
            ' Exactly one box, and the start still returns the title.
            Assert.That(d.Seen.Single(), [Does].StartWith("impossible de vérifier les nouvelles versions"))
        End Using
    End Sub

    <Test>
    Public Sub Job02_SettingsPageSavesOnClose()
        ' The settings are saved into this folder, so it must exist before the form opens.
        Directory.CreateDirectory(Member("GeneralDeclarations", "AppDataFolderForWinID")) ' made by the first start
        Dim f = OpenMain()
        Try
            Dim rbn As Telerik.WinControls.UI.RadRibbonBar = Member(f, "RbnMain")
            ' Opens the settings page. Pump lets the form process the click.
            rbn.RibbonBarElement.ApplicationButtonElement.PerformClick()
            Pump(200)
            Dim box As Control = Member(f, "txtTimeOutSqlCmd")
            box.Focus()
            ' Moving focus away commits the text: "12.5" is stored as the integer 12.
            box.Text = "12.5"
            CType(Member(f, "txtTarifsV7"), Control).Focus()
            Assert.That(Ini().SqlTimeOut, [Is].EqualTo(12), "a decimal number typed")
            box.Focus()
            ' This value is committed by leaving the page, not by moving focus. Back raises the
            ' save question, and "Oui" writes the file.
            box.Text = "456"
            Using d As New Dialogs("Oui")
                CType(Find(rbn.BackstageControl, "BackButton"), Button).PerformClick()
                Pump(300)
                Assert.That(d.Seen, [Has].Some.StartsWith("Voulez sauvegarder les paramètres ?"))
            End Using
            Assert.That(File.ReadAllText(Member("GeneralDeclarations", "AppDataFolderForWinID") & "WinIDini.xml"), [Does].Contain("<SqlTimeOut>456</SqlTimeOut>"))
            ' A wrong value in memory proves that DeserializeIni reloads 456 from the file.
            Ini().SqlTimeOut = 1
            Assert.That(Invoke("Functions", "DeserializeIni"), [Is].EqualTo("OK"))
            Assert.That(Ini().SqlTimeOut, [Is].EqualTo(456))
        Finally
            ' The form is closed even when an assertion fails.
            f.Close()
        End Try
    End Sub

    <Test>
    Public Sub Job03_TestWebAddress()
        ClearTariffSite()
        ' Something must be published under the tariff address for the test to find a valid list.
        PublishCatalogue(NewFolder("data03"), "WEBT", "Web test", "20240315", 1, Jd20240315, "R1")
        Dim f = OpenMain()
        Try
            Dim address As Control = Member(f, "txtWebTarifIDV7")
            Using d As New Dialogs("OK", "OK")
                ' The address is given without its final "/". A valid test stores it with the "/"
                ' added back.
                address.Text = Web.TrimEnd("/"c)
                Click(f, "btnTestWebAdress")
                Assert.That(d.Last(), [Is].EqualTo("Adresse valide"))
                Assert.That(Ini().WebAdressForTarif, [Is].EqualTo(Web), "a final / is added")
                ' An address under the same host that does not exist, so the second box reports
                ' 404.
                address.Text = "http://tarif.pricing.example/absent/"
                Click(f, "btnTestWebAdress")
                Assert.That(d.Seen.Count, [Is].EqualTo(2))
                Assert.That(d.Last(), [Does].Contain("404"))
            End Using
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Web: NEWC (not local), UPDC (newer than local), SAMEC (same); local: also OLDC (gone from the web).</summary>
    Friend Shared Function OpenFourStateList() As FrmMain
        ' The returned form is open and showing the list, and the caller must close it. States
        ' come from comparing versions: NEWC is web only, UPDC is 4 locally against 5 on the web,
        ' SAMEC is 7 on both, and OLDC is local only.
        ClearTariffSite()
        Dim data = NewFolder("data"), folder = NewFolder("tarifs")
        PublishCatalogue(data, "NEWC", "Nouveau", "20240315", 3, Jd20240315, "N1")
        PublishCatalogue(data, "UPDC", "Ajour", "20240315", 5, Jd20240315, "U1")
        PublishCatalogue(data, "SAMEC", "Pareil", "20240101", 7, Jd20240315, "S1")
        ' The local list the web list is compared with.
        File.WriteAllLines(folder & "BrowserFromLocal.txt", {ListLine("OLDC", "Ancien", "20230101", "1"), ListLine("SAMEC", "Pareil", "20240101", "7"), ListLine("UPDC", "Ajour", "20240101", "4")})
        UseTariffFolder(folder)
        Dim f = OpenMain()
        ' Product 1 is the tariff-file list; product 2 in SqlServerJobs is SQL Server.
        ChooseProduct(f, 1)
        Return f
    End Function

    <Test>
    Public Sub Job05_TariffCatalogueList()
        Using d As New Dialogs()
            Dim f = OpenFourStateList()
            Try
                Dim g = Grid(f)
                ' Each row's state is the Tag of its image. This gives "Code=Tag" per row in grid
                ' order.
                Dim states = Enumerable.Range(0, g.Rows.Count).Select(Function(i) g.Rows(i).Cells("Code").Value & "=" & CType(g.Rows(i).Cells("Image").Value, Drawing.Image).Tag).ToList()
                Assert.That(states, [Is].EqualTo({"NEWC=NEW", "UPDC=TOUPD", "SAMEC=NOTHING", "OLDC=DEL"}))
                ' Two catalogues are to load: the NEW and TOUPD rows.
                Assert.That(Counter(f), [Is].EqualTo("002"))
                Assert.That(d.Seen, [Is].Empty)
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    <Test>
    Public Sub Job06_SelectionButtonsClicksAndTyping()
        Dim f = OpenFourStateList()
        Try
            ' Reads ResList again on each call, so each assertion sees the current tags.
            Dim tags = Function() String.Join(",", ResList().Select(Function(c) c.Tag))
            Click(f, "btnUnselectAll")
            Assert.That(Counter(f), [Is].EqualTo("000"))
            ' Selecting new rows replaces the selection: only NEWC is LOAD.
            Click(f, "btnSelectNew")
            Assert.That(tags(), [Is].EqualTo("LOAD,NOTHING,NOTHING,NOTHING"))
            ' The update button also replaces the selection: NEWC goes back to NOTHING, and only
            ' UPDC is LOAD.
            Click(f, "btnSelectMAJ")
            Assert.That(tags(), [Is].EqualTo("NOTHING,LOAD,NOTHING,NOTHING"))
            Assert.That(Counter(f), [Is].EqualTo("001"))
            ' Select-all counts every row, including the unchanged and deleted ones: 004.
            Click(f, "btnSelectAll")
            Assert.That(Counter(f), [Is].EqualTo("004"))

            ' A click on the check box of the first row unticks it.
            Dim inner = CType(Grid(f).Controls(0), DataGridView)
            inner.CurrentCell = inner.Rows(0).Cells(1)
            ' The click is raised through the grid's protected handler, as a user's click would
            ' be.
            Raise(inner, "OnCellClick", New DataGridViewCellEventArgs(1, 0))
            Assert.That(ResList()(0).Tag, [Is].EqualTo("NOTHING"))
            ' NEWC is unticked, so 4 becomes 3.
            Assert.That(Counter(f), [Is].EqualTo("003"))

            ' Typing "pa" in the name column moves to the row named "Pareil".
            inner.CurrentCell = inner.Rows(0).Cells(3)
            ' Each key is sent through the protected key handler. Pump lets the program act on the
            ' typed keys before the current row is checked.
            For Each c In "pa"
                Raise(inner, "OnKeyPress", New KeyPressEventArgs(c))
            Next
            Pump(1400)
            ' Row index 2 is SAMEC, named "Pareil".
            Assert.That(Grid(f).CurrentRow.Index, [Is].EqualTo(2))

            ' Back to no product: the grid is empty, and typing in it finds nothing.
            CType(Member(f, "lstProducts"), ComboBox).SelectedIndex = 0
            Assert.That(Grid(f).Rows.Count, [Is].EqualTo(0))
            ' No assertion follows. The test only requires that typing in the empty grid raises
            ' nothing.
            Raise(inner, "OnKeyPress", New KeyPressEventArgs("p"c))
            Pump(1400)
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Raises a control's event through its protected On... method, as Windows Forms does for a user's action.</summary>
    Friend Shared Sub Raise(target As Object, method As String, e As EventArgs)
        ' Finds the non-public instance method with this name taking one parameter of e's type,
        ' and calls it on target. If no such method exists, GetMethod returns Nothing and the
        ' Invoke call throws.
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    <Test>
    Public Sub Job07_DownloadKeepsUserDataAndRebates()
        ClearTariffSite()
        Dim data = NewFolder("data07"), folder = NewFolder("tarifs07")
        ' Two older copies; the newest one holds the user's price and coefficient of A1.
        CreateCatalogue(folder & "ACME [2022.01.01 - 0000001].qdb", "ACME", "Acme", Jd20220101, 1, "A1", "A2")
        Exec(folder & "ACME [2022.01.01 - 0000001].qdb", "UPDATE Articles SET ForcedSellingPricePerUnit = 11")
        Dim older = folder & "ACME [2023.06.01 - 0000002].qdb"
        CreateCatalogue(older, "ACME", "Acme", Jd20230601, 2, "A1", "A2")
        ' The newest local copy holds the user's data the merge must carry over: A1 forced price
        ' 99 and coefficient 1.5.
        Exec(older, "UPDATE Articles SET ForcedSellingPricePerUnit = 99 WHERE Reference = 'A1'", "UPDATE ColumnsDataMT SET CoefficientMT = 1.5 WHERE IDInArticles = 1")
        ' The local rebates: R1 changed by the user to 33, R9 no longer published, and ZED from
        ' another manufacturer.
        CreateRebatesFile(folder & "Rebates.qdbr", "ACME|Acme|R1|Remise 1|33", "ACME|Acme|R9|Ancienne|9", "ZED|Zed|Z1|Zed 1|7")
        File.WriteAllLines(folder & "BrowserFromLocal.txt", {ListLine("ACME", "Acme", "20230601", "2")})
        ' The published rebates: R1 at 10 and the new R2 at 20.
        CreateRebatesFile(data & "Rebates.qdbr", "ACME|Acme|R1|Remise 1|10", "ACME|Acme|R2|Remise 2|20")
        Publish("rebates", data & "Rebates.qdbr")
        ' Version 123 drops A2, gives A1 a new description and price 42, and adds A3.
        PublishCatalogue(data, "ACME", "Acme", "20240315", 123, Jd20240315, "A1|Nouvelle description|42", "A3")
        ' Publishing splits the catalogue into several pieces, so the download must join them.
        Assert.That(Directory.GetFiles(Path.Combine(Harness.Site, "tarif.pricing.example", "tarifidV7"), "ACME_*.htm").Length, [Is].GreaterThan(1), "several pieces")
        UseTariffFolder(folder)

        Dim f = OpenMain()
        Try
            ' The workforce field set WF is renamed MO on the way (MT/WF correspondence).
            Member(f, "txtOriginalWFSetOfField").Text = "WF" : Member(f, "txtDestinationWFSetOfField").Text = "MO"
            Member(f, "txtWFOriginalHeader").Text = "Main d'oeuvre" : Member(f, "txtWFDestinationHeader").Text = "MO"
            ' With the correspondence on, the WF field set arrives renamed MO.
            Member(f, "chkApplyWFCorrespondance").Checked = True
            Using d As New Dialogs()
                ChooseProduct(f, 1)
                ' Only ACME is selected for loading.
                Assert.That(Counter(f), [Is].EqualTo("001"))
                Click(f, "btnDownload")
                ' Boxes may appear, but none may report an error.
                Assert.That(d.Seen, [Has].None.Contains("ERREUR"), String.Join(" / ", d.Seen))
            End Using
        Finally
            f.Close()
        End Try

        ' Copies are named "CODE [yyyy.MM.dd - version on seven digits].qdb": version 123 gives
        ' 0000123.
        Dim newest = folder & "ACME [2024.03.15 - 0000123].qdb"
        ' DeleteOldTarif is on, so both older copies are removed and only the new one remains.
        Assert.That(Directory.GetFiles(folder, "*.qdb").Select(Function(p) Path.GetFileName(p)), [Is].EqualTo({Path.GetFileName(newest)}), "older copies deleted")
        Assert.That(Directory.GetFiles(folder, "*.zip"), [Is].Empty)
        Assert.That(Scalar(newest, "SELECT group_concat(Reference) FROM (SELECT Reference FROM Articles ORDER BY Reference)"), [Is].EqualTo("A1,A3"))
        Assert.That(Scalar(newest, "SELECT Description FROM Articles WHERE Reference = 'A1'"), [Is].EqualTo("Nouvelle description"))
        Assert.That(Scalar(newest, "SELECT ForcedSellingPricePerUnit FROM Articles WHERE Reference = 'A1'"), [Is].EqualTo(99), "user's price kept")
        ' Price 42 comes from the web, while the coefficient 1.5 comes from the newest old copy.
        Assert.That(Scalar(newest, "SELECT CostPerUnitMT || '/' || CoefficientMT FROM ColumnsDataMT m JOIN Articles a ON a.RowID = m.IDInArticles WHERE a.Reference = 'A1'"), [Is].EqualTo("42.0/1.5"))
        Assert.That(Scalar(newest, "SELECT VariableValue FROM SettingsTable WHERE VariableName = '#REBATESVERSION#'"), [Is].EqualTo(123))
        ' The WF data and field labels are renamed MO, as set before the download.
        Assert.That(Scalar(newest, "SELECT group_concat(DISTINCT SetOfFields) FROM ColumnsDataWF"), [Is].EqualTo("MO"))
        Assert.That(Scalar(newest, "SELECT ColumnId || ' ' || SetOfFieldName FROM FieldNames WHERE HardColumnName = 'TimePerUnit'"), [Is].EqualTo("MO_Time {FR}MO"))
        Dim reb = folder & "Rebates.qdbr"
        ' R1 keeps the user's 33, R2 comes from the web, and R9 is removed because it is no longer
        ' published.
        Assert.That(Scalar(reb, "SELECT group_concat(RebateCode || '=' || Rebate) FROM (SELECT * FROM Rebates WHERE ManufacturerCode = 'ACME' ORDER BY RebateCode)"), [Is].EqualTo("R1=33.0,R2=20.0"))
        ' The other manufacturer's rebate is untouched.
        Assert.That(Scalar(reb, "SELECT count(*) FROM Rebates WHERE ManufacturerCode = 'ZED'"), [Is].EqualTo(1))
        Assert.That(Scalar(reb, "SELECT max(Version) FROM Rebates WHERE ManufacturerCode = 'ACME'"), [Is].EqualTo(123))
        Assert.That(File.Exists(folder & "RebatesFromWeb.qdbr"), [Is].False)
        ' The local list now records the new date and version of ACME.
        Assert.That(File.ReadAllText(folder & "BrowserFromLocal.txt"), [Does].StartWith("ACME;Acme;20240315;123;"))
    End Sub

    ''' <summary>Empty files named as dated copies.</summary>
    Friend Shared Sub Touch(folder As String, ParamArray names As String())
        ' Zero-byte files named like dated copies. The folder string must end with a separator,
        ' because names are appended to it.
        For Each n In names : File.WriteAllBytes(folder & n, {}) : Next
    End Sub

    Friend Shared Function Names(folder As String) As String()
        ' Sorted ordinally so comparisons do not depend on the file system's listing order.
        Return Directory.GetFiles(folder).Select(Function(p) Path.GetFileName(p)).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray()
    End Function

    <Test>
    Public Sub Job13_DeleteOldTariffsKeepsLastCopy()
        Dim folder = NewFolder("tarifs13")
        ' ACME has two copies, BETA has one, and Rebates.qdbr is not a dated copy.
        Touch(folder, "ACME [2023.01.01 - 0000001].qdb", "ACME [2024.01.01 - 0000002].qdb", "BETA [2024.01.01 - 0000001].qdb", "Rebates.qdbr")
        UseTariffFolder(folder)
        Dim f = OpenMain()
        Try
            Using d As New Dialogs("Oui", "OK")
                Click(f, "btnDeleteOldTarifs")
                ' "Oui" confirms and "OK" closes the result. Only the older ACME copy is deleted:
                ' the latest copy of each code and the rebates file stay.
                Assert.That(d.Last(), [Does].StartWith("SUPRESSION TERMINEE. 1 Fichiers supprimés"))
            End Using
        Finally
            f.Close()
        End Try
        Assert.That(Names(folder), [Is].EqualTo({"ACME [2024.01.01 - 0000002].qdb", "BETA [2024.01.01 - 0000001].qdb", "Rebates.qdbr"}))
    End Sub

    <Test>
    Public Sub Job14_OldTariffFilesDialog()
        Dim folder = NewFolder("tarifs14")
        Touch(folder, "ACME [2023.01.01 - 0000001].qdb", "ACME [2024.01.01 - 0000002].qdb", "BETA [2024.01.01 - 0000001].qdb")
        UseTariffFolder(folder)
        ' after starts at -1, so an assertion can tell a callback that never ran from an emptied
        ' grid.
        Dim listed As New List(Of String), after As Integer = -1
        Dim f = OpenMain()
        Try
            Using d As New Dialogs()
                InDialog(d, f, "BtnDeleteTarif", Sub(dlg)
                    Dim g As DataGridView = Member(dlg, "grdFiles")
                    ' The dialog lists only the copies that can be deleted.
                    For Each r As DataGridViewRow In g.Rows : listed.Add(CStr(r.Cells(0).Value)) : Next
                    Click(dlg, "btnSelectAll")
                    Click(dlg, "btnDeleteFiles")
                    ' Read after the deletion: the list must be empty by then.
                    after = g.Rows.Count
                End Sub)
            End Using
        Finally
            f.Close()
        End Try
        Assert.That(listed, [Is].EqualTo({"ACME [2023.01.01 - 0000001].qdb"}))
        Assert.That(after, [Is].EqualTo(0))
        Assert.That(Names(folder), [Is].EqualTo({"ACME [2024.01.01 - 0000002].qdb", "BETA [2024.01.01 - 0000001].qdb"}))
    End Sub

    <Test>
    Public Sub Job21_HelpOpensTheDocumentation()
        ' Mono's shell execute runs only programs (no document association): a recording program named
        ' DocWinID.chm in the program's folder stands in for the help file and shows what the button asked the shell
        ' to open, the working directory being another folder. The shell reads "\" in a path as a character: the
        ' folder is given to it with "/".
        Dim bin = NewFolder("bin21").Replace("\", "/"), record = bin & "opened.txt"
        ' A shell script named like the help file writes to the record file when the shell runs
        ' it.
        File.WriteAllText(bin & "DocWinID.chm", "#!/bin/sh" & vbLf & "echo opened > '" & record & "'" & vbLf)
        ' The script must be executable before the button runs it, so the test waits for chmod to
        ' finish.
        Diagnostics.Process.Start("chmod", "+x """ & bin & "DocWinID.chm""").WaitForExit()
        ' The program's folder is pointed at the script's folder, without its final "/".
        SetMember("GeneralDeclarations", "AppFolder", bin.TrimEnd("/"c))
        Dim f = OpenMain()
        Try
            Dim rbn As Telerik.WinControls.UI.RadRibbonBar = Member(f, "RbnMain")
            rbn.HelpButton.PerformClick()
            ' The shell runs the script as a separate process, so the test waits up to 5 seconds
            ' for the record file.
            Assert.That(WaitFor(Function() File.Exists(record), 5000), "nothing opened")
        Finally
            ' The program's folder is restored even when the wait fails.
            SetMember("GeneralDeclarations", "AppFolder", Harness.BinDir)
            f.Close()
        End Try
    End Sub

    <Test>
    Public Sub Job22_LoadAndSaveListNotImplemented()
        Dim f = OpenMain()
        Try
            ' One answer for each button's box.
            Using d As New Dialogs("OK", "OK")
                Click(f, "btnLoadList")
                Click(f, "btnSaveList")
                Assert.That(d.Seen, [Is].EqualTo({"Fontion en cours d'implémentation", "Fontion en cours d'implémentation"}))
            End Using
        Finally
            f.Close()
        End Try
    End Sub
End Class
