' SQL Server jobs 4, 8, 9, 12, 15, 16 (connection check, catalogues, download, obsolete, rebates, layout) and JobKit, helpers of these and of ConfiguratorJobs/DialogJobs.
Imports System.Diagnostics
Imports System.Reflection
Imports Telerik.WinControls
Imports Telerik.WinControls.Localization

Friend Module JobKit
    ''' <summary>A new empty folder under Harness.Root, returned ending with "/".</summary>
    Function MakeFolder(tag As String) As String
        Dim f = Path.Combine(Harness.Root, tag & "-" & Guid.NewGuid().ToString("N").Substring(0, 6))
        Directory.CreateDirectory(f)
        Return f & "/"
    End Function

    Function Server() As String
        Return "127.0.0.1," & Harness.SqlPort
    End Function

    Function Db(name As String) As String
        Return Path.Combine(Harness.SqlData, name & ".db")
    End Function

    ''' <summary>Copies a SQLite file into the SQL stand-in as database name.</summary>
    Sub AddDb(name As String, file As String, Optional collation As String = "French_CI_AS")
        Harness.RunTool("SqlServer.exe", "add", Harness.SqlData, name, file, collation)
    End Sub

    Sub DropDb(name As String)
        File.Delete(Db(name)) : File.Delete(Path.ChangeExtension(Db(name), ".collation"))
    End Sub

    ''' <summary>Settings of the tariff database (SQL authentication) as the File page stores them.</summary>
    Sub UseTarifDb(name As String)
        Dim i = Ini()
        i.TarifV7_DB_Server = Server() : i.TarifV7_DB_Name = name : i.TarifV7_DB_AuthMode = "SQL"
        i.TarifV7_DB_User = Harness.SqlUser : i.TarifV7_DB_Pass = Harness.SqlPass
    End Sub

    Sub UseElecDb(name As String)
        Dim i = Ini()
        i.ElecIDV7_DB_Server = Server() : i.ElecIDV7_DB_Name = name : i.ElecIDV7_DB_AuthMode = "SQL"
        i.ElecIDV7_DB_User = Harness.SqlUser : i.ElecIDV7_DB_Pass = Harness.SqlPass
    End Sub

    ''' <summary>A configurator database: the three tables the program writes.</summary>
    Sub CreateElecDb(path As String)
        Exec(path, "CREATE TABLE SettingsTable (VariableName TEXT UNIQUE, VariableValue REAL, VariableText TEXT, VariableBlob BLOB)",
             "CREATE TABLE GroupArticles (ConfiguratorCode TEXT, ConfiguratorName TEXT, Manufacturer TEXT, Reference TEXT, Description TEXT, Quantity REAL)",
             "CREATE TABLE BaseTemps (Reference TEXT, Description TEXT, Family TEXT, Unit TEXT, SetOfFields TEXT, TimePerUnit REAL, TimeKindID INTEGER, " &
             "CoefficientWF REAL, ForcedSellingCoefficientWF REAL, ForcedSellingPricePerUnitWF REAL, CurrencyOfForcedPriceWF TEXT, TakeForcedSellingPriceWF INTEGER)")
    End Sub

    ''' <summary>Opens FrmMain as the program does and waits for its TimerLoad (title set).</summary>
    Function ShowMain() As WinID_V5.FrmMain
        LocalizationProvider(Of RadMessageLocalizationProvider).CurrentProvider = New WinID_V5.InterfaceLocalisation
        Dim f As New WinID_V5.FrmMain
        f.Show()
        Dim sw = Stopwatch.StartNew()
        Do Until CType(Member(f, "lstProducts"), ComboBox).Items.Count = 4 OrElse sw.ElapsedMilliseconds > 15000
            Pump(50)
        Loop
        Assert.That(CType(Member(f, "lstProducts"), ComboBox).Items.Count, [Is].EqualTo(4), "FrmMain chargée : " & f.Text)
        Return f
    End Function

    ''' <summary>Chooses a product in the list (through the placeholder, so the choice is always a change).</summary>
    Sub Choose(frm As Form, index As Integer)
        Dim lst = Member(frm, "lstProducts")
        lst.SelectedIndex = 0
        lst.SelectedIndex = index
    End Sub

    ''' <summary>Clicks a button as a user: its ribbon tab is selected first; a button of a page not shown gets its click raised.</summary>
    Sub Press(target As Object, name As String)
        Dim btn As Button = Member(target, name)
        Dim p As Control = btn.Parent
        While p IsNot Nothing
            If p.GetType().Name = "RibbonTab" Then CallByName(p, "IsSelected", CallType.Let, True)
            p = p.Parent
        End While
        If btn.CanSelect Then btn.PerformClick() Else Invoke(btn, "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Acts inside the next modal dialog of the program: act runs from the dialog's message loop (not inside a timer tick,
    ''' so the boxes it opens are answered); the dialog is closed afterwards. Failure holds what act threw.
    ''' </summary>
    Class InDialog
        Public Failure As Exception
        Public Sub New(d As Dialogs, act As Action(Of Form))
            d.OnForm = Sub(f) f.BeginInvoke(New Action(
                Sub()
                    Try
                        Pump(400)
                        act(f)
                    Catch ex As Exception
                        Failure = ex
                    Finally
                        If Not f.IsDisposed AndAlso f.Visible Then f.Close()
                    End Try
                End Sub))
        End Sub
        Public Sub Check()
            If Failure IsNot Nothing Then Throw New Exception("Dans la boîte de dialogue : " & Failure.ToString())
        End Sub
    End Class

    ''' <summary>Answers the plain Windows Forms message boxes (MsgBox) with their first button and records their text.</summary>
    Class PlainBoxes
        Implements IDisposable
        Public ReadOnly Seen As New List(Of String)
        Private ReadOnly Tick As New Timer With {.Interval = 50}
        Public Sub New()
            AddHandler Tick.Tick, AddressOf Look
            Tick.Start()
        End Sub
        Private Sub Look(sender As Object, e As EventArgs)
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If f.GetType().Name <> "MessageBoxForm" OrElse Not f.Visible Then Continue For
                Seen.Add(String.Join(" ", f.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).
                    Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(f)))))
                Dim btn = f.Controls.OfType(Of Button)().FirstOrDefault()
                If btn IsNot Nothing Then btn.PerformClick() Else f.Close()
                Return
            Next
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Tick.Stop() : Tick.Dispose()
        End Sub
    End Class

    ''' <summary>Answers the next file dialogs (open or save) with file names, as a user typing one and clicking Open/Save.</summary>
    Class FileAnswer
        Implements IDisposable
        Private ReadOnly Names As New Queue(Of String)
        Private ReadOnly Tick As New Timer With {.Interval = 100}
        Private Acted As Form
        Public Sub New(ParamArray files As String())
            For Each f In files : Names.Enqueue(f) : Next
            ' The dialog opens on the desktop folder: one under the test root, named in the profile's user-dirs.dirs.
            Dim desktop = Path.Combine(Harness.Root, "Desktop")
            Directory.CreateDirectory(desktop)
            Dim config = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
            Directory.CreateDirectory(config)
            File.WriteAllText(Path.Combine(config, "user-dirs.dirs"), "XDG_DESKTOP_DIR=""" & desktop & """" & vbLf)
            AddHandler Tick.Tick, AddressOf Look
            Tick.Start()
        End Sub
        Private Shared Function All(c As Control) As IEnumerable(Of Control)
            Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(All(x)))
        End Function
        ' Clicks from the message loop, not inside this tick, so that what the click opens can be answered too.
        Private Shared Sub Later(b As Button)
            b.BeginInvoke(New Action(AddressOf b.PerformClick))
        End Sub
        Private Sub Look(sender As Object, e As EventArgs)
            Dim open = Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible).ToList()
            ' The dialog's own notices (a missing default folder) are acknowledged.
            Dim notice = open.FirstOrDefault(Function(x) x.GetType().Name = "MessageBoxForm")
            If notice IsNot Nothing AndAlso Acted IsNot Nothing Then Later(notice.Controls.OfType(Of Button)().First()) : Return
            Dim dlg = open.FirstOrDefault(Function(x) x.GetType().Name = "DialogForm")
            If dlg Is Nothing Then
                If Acted IsNot Nothing Then Names.Dequeue() : Acted = Nothing
                Return
            End If
            If Names.Count = 0 Then Return
            Acted = dlg
            All(dlg).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Names.Peek()
            Later(All(dlg).OfType(Of Button)().First(Function(b) {"Open", "Save", "Ouvrir", "Enregistrer"}.Contains(b.Text.Replace("&", ""))))
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Tick.Stop() : Tick.Dispose()
        End Sub
    End Class
End Module

<TestFixture>
Public Class SqlServerJobs
    Private Work As String
    Private ReadOnly Added As New List(Of String)

    <OneTimeSetUp>
    Public Sub Source()
        ' The publisher's database behind the linked server: ABC at version 2 (A1 dearer, A2 gone, A3 new) and NEWM.
        Work = MakeFolder("sqljobs")
        Dim src = Work & "source.qdb"
        CreateCatalogue(src, "ABC", "Abc Fabricant", 45000, 2, "A1|Article un|12", "A3|Article trois|30")
        Exec(src, "INSERT INTO QDVPublishedDatabases VALUES ('NEWM', '', 0, '', 2, 'NEWM', 'Nouveau', 45100)",
             "INSERT INTO Rebates_Header (Date, Version, ManufacturerCode, IsSupplier, ManufacturerName, IsEncrypted) VALUES (45100, 1, 'NEWM', 0, 'Nouveau', 0)",
             "INSERT INTO TreeTable VALUES ('N1', 'Famille N', 2)")
        ServerDates(src)
        AddDb("TARIFID_SOURCE", src)
    End Sub

    <TearDown>
    Public Sub DropAdded()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList() : f.Dispose() : Next
        For Each name In Added : DropDb(name) : Next
        Added.Clear()
    End Sub

    ''' <summary>The user's tariff database: ABC at version 1 (A1, A2) and OLDM, a manufacturer no longer published.</summary>
    Private Function LocalTarif(name As String, collation As String, ParamArray extra As String()) As String
        Dim file = Work & name & ".qdb"
        CreateCatalogue(file, "ABC", "Abc Fabricant", 44000, 1, "A1|Article un|10", "A2|Article deux|20")
        Exec(file, "INSERT INTO QDVPublishedDatabases VALUES ('OLDM', '', 0, '', 5, 'OLDM', 'Ancien', 44000)",
             "INSERT INTO Rebates_Header (Date, Version, ManufacturerCode, IsSupplier, ManufacturerName, IsEncrypted) VALUES (44000, 1, 'OLDM', 0, 'Ancien', 0)",
             "INSERT INTO Rebates (Version, Date, ManufacturerCode, RebateCode, Rebate, RebateLabel) VALUES (1, 44000, 'OLDM', 'R1', 7, 'Remise O')",
             "INSERT INTO Articles (RowID, Reference, Manufacturer, LReference) VALUES (10, 'Z1', 'OLDM', 'z1')",
             "INSERT INTO ColumnsDataMT (SetOfFields, IDInArticles, CostPerUnitMT) VALUES ('MT', 10, 5)",
             "INSERT INTO TreeTable VALUES ('O1', 'Famille O', 5)")
        If extra.Length > 0 Then Exec(file, extra)
        ServerDates(file)
        AddDb(name, file, collation)
        Added.Add(name)
        UseTarifDb(name)
        Ini().TarifV7Folder = Work
        Return Db(name)
    End Function

    ''' <summary>On SQL Server QDVPublishedDatabases.db_date is a datetime: the day counts become dates.</summary>
    Private Shared Sub ServerDates(file As String)
        Exec(file, "CREATE TABLE P2 (name TEXT, condition TEXT, dbtype INTEGER, DefaultValues TEXT, TreeID INTEGER, RebatesManufacturerCode TEXT, Description TEXT, db_date DATETIME)",
             "INSERT INTO P2 SELECT name, condition, dbtype, DefaultValues, TreeID, RebatesManufacturerCode, Description, datetime(db_date + 2415018.5) FROM QDVPublishedDatabases",
             "DROP TABLE QDVPublishedDatabases", "ALTER TABLE P2 RENAME TO QDVPublishedDatabases")
    End Sub

    Private Shared Function Tags() As Dictionary(Of String, String)
        Dim res As New Dictionary(Of String, String)
        For Each c As WinID_V5.Description In Member("GeneralDeclarations", "ResCatalogList")
            res(c.Code) = CStr(c.CatIcone.Tag)
        Next
        Return res
    End Function

    <Test>
    Public Sub Job04_ValidateConnections()
        LocalTarif("Tarif04", "French_CI_AS")
        UseElecDb("NoSuchElecDb")
        Dim f = ShowMain()
        Using d As New Dialogs("OK", "OK")
            Press(f, "btnValidateTarifsV7DB")
            Press(f, "btnValidateElecIDV7DB")
            Assert.That(d.Seen.Count, [Is].EqualTo(2), String.Join(vbLf, d.Seen))
            Assert.That(d.Seen(0), [Does].StartWith("Connexion OK"))
            Assert.That(d.Seen(1), [Does].StartWith("Erreur de connexion").And.Contains("NoSuchElecDb"))
        End Using
    End Sub

    ''' <summary>Collation checked, linked server recreated (a second choice drops it first), both lists compared.</summary>
    <Test>
    Public Sub Job08_TariffCataloguesOnSqlServer()
        LocalTarif("Tarif08", "French_CI_AS")
        Dim f = ShowMain()
        Using d As New Dialogs()
            Choose(f, 2)
            Choose(f, 2)
            Assert.That(d.Seen, [Is].Empty)
        End Using
        Dim t = Tags()
        Assert.That(t("ABC"), [Is].EqualTo("TOUPD"))
        Assert.That(t("NEWM"), [Is].EqualTo("NEW"))
        Assert.That(t("OLDM"), [Is].EqualTo("DEL"))
        Assert.That(CType(Member("GeneralDeclarations", "WebCatalogList"), List(Of WinID_V5.Description)).Single(Function(c) c.Code = "ABC").TarifDate,
                    [Is].EqualTo("20230315"), "Rebates_Header.Date 45000 (jours depuis 1899-12-30)")
        Assert.That(Member(f, "lblcntBaseToLoad").Text, [Is].EqualTo("002"))
    End Sub

    <Test>
    Public Sub Job08_WrongCollationRefused()
        LocalTarif("Tarif08L", "Latin1_General_CI_AS")
        Dim f = ShowMain()
        Using d As New Dialogs("OK")
            Choose(f, 2)
            Assert.That(d.Last(), [Does].Contain("n'accepte que le classement French_CI_AS"))
        End Using
    End Sub

    ''' <summary>ABC merged: A2 gone, A3 added, A1 at the new price with the user's coefficient and rebate kept.</summary>
    <Test>
    Public Sub Job09_DownloadToSqlServer()
        Dim local = LocalTarif("Tarif09", "French_CI_AS", "UPDATE ColumnsDataMT SET CoefficientMT = 1.5 WHERE IDInArticles = 1",
                               "UPDATE Rebates SET Rebate = 33 WHERE ManufacturerCode = 'ABC' AND RebateCode = 'R1'")
        Dim f = ShowMain()
        Using d As New Dialogs("Non"), boxes As New PlainBoxes()
            Choose(f, 2)
            Press(f, "btnSelectMAJ")
            Press(f, "btnDownload")
            Assert.That(d.Seen, [Is].Empty)
            Assert.That(boxes.Seen.Count, [Is].EqualTo(1), "le MsgBox de MixArticlesForSqlServer")
        End Using
        Dim refs = Scalar(local, "SELECT group_concat(Reference) FROM (SELECT Reference FROM Articles WHERE Manufacturer = 'ABC' ORDER BY Reference)")
        Assert.That(refs, [Is].EqualTo("A1,A3"))
        Dim a1 = "FROM Articles AS a JOIN ColumnsDataMT AS m ON m.IDInArticles = a.RowID WHERE a.Reference = 'A1'"
        Assert.That(Scalar(local, "SELECT m.CostPerUnitMT " & a1), [Is].EqualTo(12))
        Assert.That(Scalar(local, "SELECT m.CoefficientMT " & a1), [Is].EqualTo(1.5))
        Assert.That(Scalar(local, "SELECT Rebate FROM Rebates WHERE ManufacturerCode = 'ABC' AND RebateCode = 'R1'"), [Is].EqualTo(33))
        Assert.That(Scalar(local, "SELECT Version FROM Rebates_Header WHERE ManufacturerCode = 'ABC'"), [Is].EqualTo(2))
        Assert.That(Scalar(local, "SELECT count(*) FROM Articles WHERE Manufacturer = 'OLDM'"), [Is].EqualTo(1), "les autres fabricants restent")
        Assert.That(Scalar(local, "SELECT group_concat(FamilyValue) FROM TreeTable WHERE TreeID = 1"), [Is].EqualTo("F1,F2"))
        Assert.That(CDate(Scalar(local, "SELECT db_date FROM QDVPublishedDatabases WHERE name = 'ABC'")).Date, [Is].EqualTo(New Date(2023, 3, 15)))
    End Sub

    <Test>
    Public Sub Job12_ObsoleteManufacturerRemovedFromSqlServer()
        Dim local = LocalTarif("Tarif12", "French_CI_AS")
        Dim f = ShowMain()
        Using d As New Dialogs("Oui")
            Choose(f, 2)
            Dim inside As New InDialog(d, Sub(dlg) Press(dlg, "btnDelete"))
            Press(f, "btnObsolete")
            inside.Check()
            Assert.That(d.Seen.Single(), [Does].StartWith("Etes vous sur de vouloir supprimer"))
        End Using
        For Each table In {"Articles WHERE Manufacturer", "Rebates WHERE ManufacturerCode", "Rebates_Header WHERE ManufacturerCode", "QDVPublishedDatabases WHERE name"}
            Assert.That(Scalar(local, "SELECT count(*) FROM " & table & " = 'OLDM'"), [Is].EqualTo(0), table)
        Next
        Assert.That(Scalar(local, "SELECT count(*) FROM TreeTable WHERE TreeID = 5"), [Is].EqualTo(0))
        Assert.That(Scalar(local, "SELECT count(*) FROM ColumnsDataMT WHERE IDInArticles = 10"), [Is].EqualTo(0))
        Assert.That(Scalar(local, "SELECT count(*) FROM Articles WHERE Manufacturer = 'ABC'"), [Is].EqualTo(2))
        Assert.That(Tags().ContainsKey("OLDM"), [Is].False)
    End Sub

    ''' <summary>Rebates of the SQL Server database in the sheet, a rate typed into it and saved back.</summary>
    <Test>
    Public Sub Job15_RebatesOnSqlServer()
        Dim local = LocalTarif("Tarif15", "French_CI_AS")
        Dim f = ShowMain()
        Dim sheet As New List(Of String)
        Using d As New Dialogs("OK", "Non")
            Dim inside As New InDialog(d, Sub(dlg)
                                               CallByName(Member(dlg, "rbnSqlServer"), "IsChecked", CallType.Let, True)
                                               Press(dlg, "btnLoadRebates")
                                               Dim ws = Member(dlg, "Ws")
                                               For r = 4 To 7
                                                   sheet.Add(String.Join("|", {"B", "E", "G"}.Select(Function(c) Convert.ToString(ws.Cells(c & r).Value))))
                                               Next
                                               Dim grid As DataGridView = Member(dlg, "wbView").Grid
                                               grid.Rows(3).Cells(6).Value = "44"
                                               Press(dlg, "btnSave")
                                               Press(dlg, "btnQuit")
                                           End Sub)
            Press(f, "btnManageRebates")
            inside.Check()
            Assert.That(d.Seen(0), [Does].StartWith("SAUVEGARDE OK"))
        End Using
        Assert.That(sheet, [Is].EqualTo({"ABC|R1|10", "|R2|20", "OLDM|R1|7", "||"}))
        Assert.That(Scalar(local, "SELECT Rebate FROM Rebates WHERE ManufacturerCode = 'ABC' AND RebateCode = 'R1'"), [Is].EqualTo(44))
        Assert.That(Scalar(local, "SELECT Rebate FROM Rebates WHERE ManufacturerCode = 'ABC' AND RebateCode = 'R2'"), [Is].EqualTo(20))
    End Sub

    <Test>
    Public Sub Job16_DefaultLayoutIntoSqlServer()
        Dim local = LocalTarif("Tarif16", "French_CI_AS")
        Dim f = ShowMain()
        Using d As New Dialogs("OK")
            Dim inside As New InDialog(d, Sub(dlg)
                                               CallByName(Member(dlg, "rbnTarifV7SQL"), "IsChecked", CallType.Let, True)
                                               Press(dlg, "btnUpdate")
                                           End Sub)
            Press(f, "btnDefaultLayout")
            inside.Check()
            Assert.That(d.Last(), [Does].StartWith("LA PRESENTATION STANDARD A ETE RETABLIE"))
        End Using
        Assert.That(Scalar(local, "SELECT count(*) FROM FieldNames"), [Is].EqualTo(35))
        Assert.That(Scalar(local, "SELECT ShownFieldName FROM FieldNames WHERE HardColumnName = 'Description'"), [Is].EqualTo("{FR}Désignation"))
    End Sub
End Class
