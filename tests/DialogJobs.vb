' Dialog jobs on files: obsolete manufacturers (12), rebates (15), default layout (16), edit (17) and delete (18) equivalences.
Imports ClosedXML.Excel

''' <summary>
''' Tests dialog jobs that work on local files: deleting obsolete manufacturer catalogues, editing
''' and saving rebates with Excel export and import, restoring the standard layout, and merging or
''' deleting the equivalence table. Each test builds files with Catalogues or
''' ConfiguratorJobs.CreateEquiv, opens the main form, and acts inside a dialog through InDialog.
''' FileAnswer scopes pick the file for each file dialog, and Dialogs scopes hold the message-box
''' answers in order. Afterwards the test reads the resulting .qdb, .qdbr and .xlsx files back with
''' Scalar and ClosedXML.
''' </summary>
<TestFixture>
Public Class DialogJobs
    Private Data, Tar, Cfg As String

    <SetUp>
    Public Sub Folders()
        Data = NewFolder("dlgdata") : Tar = NewFolder("tarifs") : Cfg = NewFolder("elecid")
        Ini().TarifV7Folder = Tar : Ini().ElecIDV7Folder = Cfg
        ' WebUserForTarif is set to Nothing, as in the configurator tests.
        Ini().WebAdressForTarif = Web : Ini().WebAdressForElecID = Elec : Ini().WebUserForTarif = Nothing
    End Sub

    <TearDown>
    Public Sub CloseForms()
        DisposeForms()
    End Sub

    ''' <summary>
    ''' The site lists only the manufacturer keep; the local list and folder also hold OLD (two dated copies), obsolete.
    ''' Chooses the file product, deletes the obsolete ones from their dialog.
    ''' </summary>
    Private Sub DeleteObsolete(keep As String)
        ' The site is cleared so that it lists only keep.
        ClearTariffSite()
        CreateCatalogue(Data & "keep.qdb", keep, "Garde", 45000, 1, "K1")
        Publish("tarif", keep & "|Garde|20240101|1|" & Data & "keep.qdb")
        ' OLD has two dated copies and keep has one, all copied from the same catalogue. With keep
        ' = "OLDER", every name begins with "OLD".
        For Each name In {"OLD [2022.01.01 - 0000001].qdb", "OLD [2023.01.01 - 0000001].qdb", keep & " [2024.01.01 - 0000001].qdb"}
            File.Copy(Data & "keep.qdb", Tar & name)
        Next
        File.WriteAllText(Tar & "BrowserFromLocal.txt", "OLD;Ancien;20230101;1;100;1;100;100" & vbCrLf & keep & ";Garde;20240101;1;100;1;100;100" & vbCrLf)
        Dim f = OpenMain()
        ' The "Oui" answer is for the deletion confirmation, which is expected to be the last
        ' message seen.
        Using d As New Dialogs("OK", "Oui")
            ChooseProduct(f, 1)
            InDialog(d, f, "btnObsolete", Sub(dlg) Click(dlg, "btnDelete"))
            Assert.That(d.Seen.Last(), [Does].StartWith("Etes vous sur de vouloir supprimer"))
        End Using
    End Sub

    <Test>
    Public Sub Job12_ObsoleteManufacturerFilesDeleted()
        ' The kept code begins with the obsolete one: its copy stays.
        DeleteObsolete("OLDER")
        ' Only the OLDER copy remains: both OLD copies are gone.
        Assert.That(Directory.GetFiles(Tar, "*.qdb").Select(AddressOf Path.GetFileName), [Is].EqualTo({"OLDER [2024.01.01 - 0000001].qdb"}))
        Dim list = File.ReadAllText(Tar & "BrowserFromLocal.txt")
        Assert.That(list, [Does].StartWith("OLDER;Garde;20240101;1;").And.Not.Contain("OLD;"))
    End Sub

    ''' <summary>
    ''' Rebates.qdbr loaded into the sheet, a rate typed and saved, the sheet exported, a workbook whose rows differ refused by
    ''' the integrity check, then an exported workbook with another rate imported, saved and exported again.
    ''' </summary>
    <Test>
    Public Sub Job15_ManageRebates()
        ' There are two codes, so the file gets two header rows: ABC with R1 and R2, and DEF with
        ' R1.
        CreateRebatesFile(Tar & "Rebates.qdbr", "ABC|Abc|R1|Remise 1|10", "ABC|Abc|R2|Remise 2|20", "DEF|Def|R1|Remise D|5")
        Dim export = Data & "export.xlsx", bad = Data & "bad.xlsx", good = Data & "good.xlsx", again = Data & "again.xlsx"
        Dim sheet As New List(Of String)
        Dim f = OpenMain()
        ' These three "OK" answers are consumed in order by the messages the dialog shows; "Non"
        ' for quitting is added later with Expect.
        Using d As New Dialogs("OK", "OK", "OK")
            InDialog(d, f, "btnManageRebates", Sub(dlg)
                Click(dlg, "btnLoadRebates")
                Dim ws = Member(dlg, "Ws")
                ' Sheet rows 4 to 7 are read from columns B, C, E, F and G. The manufacturer shows
                ' only on its first row, and row 7 is empty, which gives the expected "||R2|..."
                ' and "||||".
                For r = 4 To 7
                    sheet.Add(String.Join("|", {"B", "C", "E", "F", "G"}.Select(Function(c) Convert.ToString(ws.Cells(c & r).Value))))
                Next
                Dim grid As DataGridView = Member(dlg, "wbView").Grid
                ' Grid row 3, cell 6 is sheet cell G4, the ABC R1 rate; the test expects it to be
                ' 15 in both the export and the file.
                grid.Rows(3).Cells(6).Value = "15"
                Click(dlg, "btnSave")
                Using New FileAnswer(export)
                    Click(dlg, "btnExportExcel")
                End Using
                ' E6 is the DEF row's rebate code; changing it to R9 makes the rows differ, so the
                ' integrity check is expected to report errors.
                Edit(export, bad, "E6", "R9")
                Using New FileAnswer(bad)
                    Click(dlg, "btnIntegrity")
                End Using
                ' G5 is the ABC R2 rate, so the import is expected to store 25.
                Edit(export, good, "G5", 25)
                Using New FileAnswer(good)
                    Click(dlg, "btnImportExcel")
                End Using
                Using New FileAnswer(again)
                    Click(dlg, "btnExportExcel")
                End Using
                ' The rebates file renamed away: the import's save fails and is reported.
                File.Move(Tar & "Rebates.qdbr", Data & "Rebates.qdbr")
                Using New FileAnswer(good)
                    Click(dlg, "btnImportExcel")
                End Using
                ' File.Move throws if the target exists, so any file left at the original path is
                ' deleted first; File.Delete does not throw when the file is missing.
                File.Delete(Tar & "Rebates.qdbr") : File.Move(Data & "Rebates.qdbr", Tar & "Rebates.qdbr")
                ' "Non" answers the save question on quitting, after the failed save left the
                ' import unsaved.
                d.Expect("Non")
                Click(dlg, "btnQuit")
            End Sub)
            Assert.That(d.Seen.Count, [Is].EqualTo(5), String.Join(vbLf, d.Seen))
            Assert.That(d.Seen(0), [Does].StartWith("SAUVEGARDE OK"))
            Assert.That(d.Seen(1), [Does].Contain("le test d'intégrité a détecté des erreurs"))
            Assert.That(d.Seen(2), [Does].StartWith("Import OK"))
            Assert.That(d.Seen(3), [Does].StartWith("ERREUR DE SAUVEGARDE"))
            Assert.That(d.Seen(4), [Does].StartWith("Voulez- vous sauvegarder ?"), "the import is still to save")
        End Using
        Assert.That(sheet, [Is].EqualTo({"ABC|Abc|R1|Remise 1|10", "||R2|Remise 2|20", "DEF|Def|R1|Remise D|5", "||||"}))
        Using wb As New XLWorkbook(export)
            Assert.That(wb.Worksheet(1).Cell("G4").GetDouble(), [Is].EqualTo(15), "export après la sauvegarde")
        End Using
        Using wb As New XLWorkbook(again)
            Assert.That(wb.Worksheet(1).Cell("G5").GetDouble(), [Is].EqualTo(25), "export après l'import")
        End Using
        ' The rates are read back from the moved-back file, which holds the first import's save.
        Dim rate = Function(code As String, rebate As String) Scalar(Tar & "Rebates.qdbr", "SELECT Rebate FROM Rebates WHERE ManufacturerCode = '" & code & "' AND RebateCode = '" & rebate & "'")
        Assert.That({rate("ABC", "R1"), rate("ABC", "R2"), rate("DEF", "R1")}, [Is].EqualTo({15, 25, 5}))
    End Sub

    ''' <summary>
    ''' The change is saved to target, so source stays the untouched export for the next edit.
    ''' </summary>
    Private Shared Sub Edit(source As String, target As String, cell As String, value As Object)
        Using wb As New XLWorkbook(source)
            wb.Worksheet(1).Cell(cell).Value = value
            wb.SaveAs(target)
        End Using
    End Sub

    ''' <summary>The reference layout restored into one chosen catalogue, then into every catalogue of the folder.</summary>
    <Test>
    Public Sub Job16_DefaultLayoutIntoFiles()
        ' Each catalogue starts with the 3 FieldNames rows from CreateCatalogue.
        Dim a = Tar & "AAA [2024.01.01 - 0000001].qdb", b = Tar & "BBB [2024.01.01 - 0000001].qdb"
        CreateCatalogue(a, "AAA", "Aaa", 45000, 1, "A1")
        CreateCatalogue(b, "BBB", "Bbb", 45000, 1, "B1")
        Dim counts As New List(Of Object)
        Dim f = OpenMain()
        Using d As New Dialogs("Non", "OK", "Oui", "OK")
            InDialog(d, f, "btnDefaultLayout", Sub(dlg)
                ' The radio button is set through CallByName on IsChecked, selecting the tariff
                ' folder as the source of the files.
                CallByName(Member(dlg, "rbnTarifV7Folder"), "IsChecked", CallType.Let, True)
                ' As after a file dialog that changes the working directory.
                Directory.SetCurrentDirectory(Tar)
                Using New FileAnswer(a)
                    Click(dlg, "btnUpdate")
                End Using
                ' The working directory is put back so the rest of the run resolves paths as
                ' before.
                Directory.SetCurrentDirectory(Harness.BinDir)
                ' After the single-file update, a is expected to have 35 rows while b still has 3.
                counts.Add(Scalar(a, "SELECT count(*) FROM FieldNames")) : counts.Add(Scalar(b, "SELECT count(*) FROM FieldNames"))
                ' This click has no FileAnswer, and b is expected to reach 35 rows too.
                Click(dlg, "btnUpdate")
                counts.Add(Scalar(b, "SELECT count(*) FROM FieldNames"))
            End Sub)
            Assert.That(d.Seen.Where(Function(s) s.StartsWith("LA PRESENTATION STANDARD A ETE RETABLIE")).Count, [Is].EqualTo(2), String.Join(vbLf, d.Seen))
        End Using
        Assert.That(counts, [Is].EqualTo({35, 3, 35}), "un fichier choisi, puis tout le répertoire")
        ' The restored layout includes a Description row, which the catalogue builder never
        ' writes.
        Assert.That(Scalar(b, "SELECT ShownFieldName FROM FieldNames WHERE HardColumnName = 'Description'"), [Is].EqualTo("{FR}Désignation"))
    End Sub

    ''' <summary>
    ''' The site's table merged into the local one (the user's code kept, a code gone from the site removed, new ones added,
    ''' sorted), a code typed and saved; a failed download closes the dialog leaving the local table.
    ''' </summary>
    <Test>
    Public Sub Job17_EditEquivalences()
        ' The site lists SCH, ABB and LEG in that order. The local table keeps ABB→ABX and adds a
        ' row with no code and an OLD code that the site lacks.
        ConfiguratorJobs.CreateEquiv(Data & "Equiv_V2.xlsx", "Schneider|SCH|", "Abb|ABB|", "Legrand|LEG|")
        Publish("equiv", Data & "Equiv_V2.xlsx")
        ConfiguratorJobs.CreateEquiv(Cfg & "Equiv_V2.xlsx", "Abb|ABB|ABX", "Sans code||", "Vieux|OLD|")
        Dim f = OpenMain()
        Using d As New Dialogs()
            InDialog(d, f, "btnEditEquiv", Sub(dlg)
                Dim grid As DataGridView = Member(dlg, "wbEquiv").Grid
                ' After merging and sorting, LEG is the second data row (sheet row 6): grid row 5,
                ' cell 3 is its column D.
                grid.Rows(5).Cells(3).Value = "LGX"
                Click(dlg, "btnSave")
            End Sub)
            Assert.That(d.Seen, [Is].Empty)
        End Using
        ' The expected result keeps the user's ABX, removes the codeless row and OLD, adds LEG and
        ' SCH, and sorts by code.
        Assert.That(ConfiguratorJobs.Cells(Cfg & "Equiv_V2.xlsx", "C"), [Is].EqualTo({"ABB", "LEG", "SCH"}))
        Assert.That(ConfiguratorJobs.Cells(Cfg & "Equiv_V2.xlsx", "D"), [Is].EqualTo({"ABX", "LGX", ""}))
        ' The file downloaded from the site is expected to be removed after the merge.
        Assert.That(File.Exists(Cfg & "EquivFromWeb_V2.xlsx"), [Is].False)

        ' A missing location on the site makes the equivalence download fail.
        Ini().WebAdressForElecID = Elec & "absent/"
        Using boxes As New PlainBoxes()
            Click(f, "btnEditEquiv")
            Assert.That(boxes.Seen.Single(), [Does].Contain("Impossible de télécharger le fichier d'équivalences"))
        End Using
        ' The failed download leaves the saved local table as it was.
        Assert.That(ConfiguratorJobs.Cells(Cfg & "Equiv_V2.xlsx", "D"), [Is].EqualTo({"ABX", "LGX", ""}))
    End Sub

    <Test>
    Public Sub Job18_DeleteEquivalences()
        ConfiguratorJobs.CreateEquiv(Cfg & "Equiv_V2.xlsx", "Abb|ABB|ABX")
        Dim f = OpenMain()
        ' The first click is answered "Non" and keeps the file; the second is answered "Oui" and
        ' deletes it.
        Using d As New Dialogs("Non", "Oui")
            Click(f, "btnDeleteEquiv")
            Assert.That(File.Exists(Cfg & "Equiv_V2.xlsx"), "Non : gardée")
            Click(f, "btnDeleteEquiv")
            Assert.That(File.Exists(Cfg & "Equiv_V2.xlsx"), [Is].False, "Oui : supprimée")
            Click(f, "btnDeleteEquiv")
            ' The third click, with no table left, is expected to ask nothing, so only two
            ' messages are seen.
            Assert.That(d.Seen.Count, [Is].EqualTo(2), "rien n'est demandé sans table")
            Assert.That(d.Seen(0), [Does].StartWith("Etes vous sur de vouloir supprimer la table d'équivalence"))
        End Using
    End Sub
End Class
