' Test helpers: start the two stand-ins of stubs/ on free loopback ports, give the program a fresh profile folder,
' reach the program's Friend members by reflection, drive it and answer its modal boxes as a user would.
Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports Telerik.WinControls.UI
Imports Timer = System.Windows.Forms.Timer

<Assembly: Apartment(ApartmentState.STA)>
<Assembly: NonParallelizable>

<SetUpFixture>
Public Class Harness
    Public Shared Root, Site, SqlData, BinDir As String
    Public Shared WebPort, SqlPort As Integer
    Public Const SqlUser As String = "sa", SqlPass As String = "Secret1"
    Private Shared ReadOnly Servers As New List(Of Process)

    <OneTimeSetUp>
    Public Sub StartAll()
        BinDir = Path.GetDirectoryName(GetType(Harness).Assembly.Location)
        Root = Path.Combine(Path.GetTempPath(), "winid-tests-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Site = Path.Combine(Root, "site") : SqlData = Path.Combine(Root, "sql")
        Directory.CreateDirectory(Site) : Directory.CreateDirectory(SqlData)
        ' The program's profile folder (ApplicationData) lives under XDG_CONFIG_HOME on Mono.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Root, "profile"))
        Directory.SetCurrentDirectory(BinDir)
        ' The program's folder (Rebates.xlsx, GenericQDV7.qdb, DocWinID.chm) is where it is built beside the tests.
        Prog.SetMember("GeneralDeclarations", "AppFolder", BinDir)
        WebPort = FreePort() : SqlPort = FreePort()
        Servers.Add(Mono("WebSite.exe", "serve", WebPort, Site))
        Servers.Add(Mono("SqlServer.exe", SqlPort, SqlData, SqlUser, SqlPass))
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & WebPort)
        ' The buttons of the program's boxes read "Oui"/"Non"/"Annuler" as after Sub main.
        Telerik.WinControls.Localization.LocalizationProvider(Of Telerik.WinControls.RadMessageLocalizationProvider).CurrentProvider = New WinID_V5.InterfaceLocalisation
        WaitPort(WebPort) : WaitPort(SqlPort)
    End Sub

    <OneTimeTearDown>
    Public Sub StopAll()
        For Each p In Servers
            Try : p.Kill() : p.WaitForExit(5000) : Catch : End Try
        Next
        Try : Directory.Delete(Root, True) : Catch : End Try
    End Sub

    ''' <summary>Runs one of the stand-ins (built beside the tests) under Mono and returns its process.</summary>
    Public Shared Function Mono(exe As String, ParamArray args As Object()) As Process
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(BinDir, exe) & """ " & String.Join(" ", args.Select(Function(a) """" & a.ToString() & """")))
        psi.UseShellExecute = False : psi.RedirectStandardOutput = True : psi.RedirectStandardError = True
        Dim p = Process.Start(psi)
        AddHandler p.OutputDataReceived, Sub(s, e) Return
        AddHandler p.ErrorDataReceived, Sub(s, e) If e.Data IsNot Nothing Then Console.Error.WriteLine(exe & ": " & e.Data)
        p.BeginOutputReadLine() : p.BeginErrorReadLine()
        Return p
    End Function

    ''' <summary>Runs a stand-in verb (publish, add ...) to its end.</summary>
    Public Shared Sub RunTool(exe As String, ParamArray args As Object())
        Dim p = Mono(exe, args)
        Assert.That(p.WaitForExit(60000), exe & " ne s'est pas terminé")
        Assert.That(p.ExitCode, [Is].EqualTo(0), exe & " " & String.Join(" ", args))
    End Sub

    Private Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    Private Shared Sub WaitPort(port As Integer)
        For i = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", port)
                    Return
                End Using
            Catch ex As SocketException
                Thread.Sleep(100)
            End Try
        Next
        Assert.Fail("stand-in not listening on " & port)
    End Sub
End Class

''' <summary>Reaches the program's Friend members (modules, forms' controls) by reflection; the steps the tests share.</summary>
Public Module Prog
    Public ReadOnly App As Assembly = GetType(WinID_V5.Description).Assembly
    Private Const Any As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.IgnoreCase

    Public Function TypeOf_(name As String) As Type
        Return App.GetType("WinID_V5." & name, True, True)
    End Function

    ''' <summary>Calls a module's or an object's method: target is a module name (String) or an instance.</summary>
    Public Function Invoke(target As Object, method As String, ParamArray args As Object()) As Object
        Dim t As Type = If(TypeOf target Is String, TypeOf_(CStr(target)), target.GetType())
        Dim m = t.GetMethods(Any).First(Function(x) String.Equals(x.Name, method, StringComparison.OrdinalIgnoreCase) AndAlso x.GetParameters().Length = args.Length)
        Try
            Return m.Invoke(If(TypeOf target Is String, Nothing, target), args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>Reads a field or property of a module (target a String) or of an instance.</summary>
    Public Function Member(target As Object, name As String) As Object
        Dim t As Type = If(TypeOf target Is String, TypeOf_(CStr(target)), target.GetType())
        Dim inst = If(TypeOf target Is String, Nothing, target)
        Dim p = t.GetProperty(name, Any)
        If p IsNot Nothing Then Return p.GetValue(inst)
        Return t.GetField(name, Any).GetValue(inst)
    End Function

    Public Sub SetMember(target As Object, name As String, value As Object)
        Dim t As Type = If(TypeOf target Is String, TypeOf_(CStr(target)), target.GetType())
        Dim inst = If(TypeOf target Is String, Nothing, target)
        Dim p = t.GetProperty(name, Any)
        If p IsNot Nothing Then p.SetValue(inst, value) Else t.GetField(name, Any).SetValue(inst, value)
    End Sub

    ''' <summary>The settings object IniElements.</summary>
    Public Function Ini() As WinID_V5.WinIDCommonSettings
        Return Member("GeneralDeclarations", "IniElements")
    End Function

    ''' <summary>Pumps the message loop until the condition holds (True) or the time is out (False).</summary>
    Public Function WaitFor(condition As Func(Of Boolean), Optional ms As Integer = 10000) As Boolean
        Dim sw = Stopwatch.StartNew()
        Do Until condition()
            If sw.ElapsedMilliseconds > ms Then Return False
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return True
    End Function

    ''' <summary>The control of that name anywhere under root (Nothing when none).</summary>
    Public Function Find(root As Control, name As String) As Control
        For Each c As Control In root.Controls
            If c.Name = name Then Return c
            Dim inner = Find(c, name)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>Lets queued UI work (timers, invalidations) run for a while.</summary>
    Public Sub Pump(Optional ms As Integer = 200)
        Dim sw = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            Thread.Sleep(10)
        Loop While sw.ElapsedMilliseconds < ms
    End Sub

    ''' <summary>A new empty folder under Harness.Root, its path ending with "\" as the settings page stores it.</summary>
    Public Function NewFolder(name As String) As String
        Dim p = Path.Combine(Harness.Root, name & "-" & Guid.NewGuid().ToString("N").Substring(0, 6))
        Directory.CreateDirectory(p)
        Return p & "\"
    End Function

    Public Function Server() As String
        Return "127.0.0.1," & Harness.SqlPort
    End Function

    Public Function Db(name As String) As String
        Return Path.Combine(Harness.SqlData, name & ".db")
    End Function

    ''' <summary>Copies a SQLite file into the SQL stand-in as database name.</summary>
    Public Sub AddDb(name As String, file As String, Optional collation As String = "French_CI_AS")
        Harness.RunTool("SqlServer.exe", "add", Harness.SqlData, name, file, collation)
    End Sub

    Public Sub DropDb(name As String)
        File.Delete(Db(name)) : File.Delete(Path.ChangeExtension(Db(name), ".collation"))
    End Sub

    ''' <summary>Settings of the tariff database (SQL authentication) as the File page stores them.</summary>
    Public Sub UseTarifDb(name As String)
        Dim i = Ini()
        i.TarifV7_DB_Server = Server() : i.TarifV7_DB_Name = name : i.TarifV7_DB_AuthMode = "SQL"
        i.TarifV7_DB_User = Harness.SqlUser : i.TarifV7_DB_Pass = Harness.SqlPass
    End Sub

    Public Sub UseElecDb(name As String)
        Dim i = Ini()
        i.ElecIDV7_DB_Server = Server() : i.ElecIDV7_DB_Name = name : i.ElecIDV7_DB_AuthMode = "SQL"
        i.ElecIDV7_DB_User = Harness.SqlUser : i.ElecIDV7_DB_Pass = Harness.SqlPass
    End Sub

    ''' <summary>A configurator database: the three tables the program writes.</summary>
    Public Sub CreateElecDb(path As String)
        Exec(path, "CREATE TABLE SettingsTable (VariableName TEXT UNIQUE, VariableValue REAL, VariableText TEXT, VariableBlob BLOB)",
             "CREATE TABLE GroupArticles (ConfiguratorCode TEXT, ConfiguratorName TEXT, Manufacturer TEXT, Reference TEXT, Description TEXT, Quantity REAL)",
             "CREATE TABLE BaseTemps (Reference TEXT, Description TEXT, Family TEXT, Unit TEXT, SetOfFields TEXT, TimePerUnit REAL, TimeKindID INTEGER, " &
             "CoefficientWF REAL, ForcedSellingCoefficientWF REAL, ForcedSellingPricePerUnitWF REAL, CurrencyOfForcedPriceWF TEXT, TakeForcedSellingPriceWF INTEGER)")
    End Sub

    ''' <summary>The compared list of catalogues (or configurators) the grid shows.</summary>
    Public Function ResList() As List(Of WinID_V5.Description)
        Return Member("GeneralDeclarations", "ResCatalogList")
    End Function

    ''' <summary>The state (NEW, TOUPD, NOTHING, DEL) of each entry of that list, by code.</summary>
    Public Function Tags() As Dictionary(Of String, String)
        Dim res As New Dictionary(Of String, String)
        For Each c In ResList()
            res(c.Code) = CStr(c.CatIcone.Tag)
        Next
        Return res
    End Function

    ''' <summary>Disposes every open form (what a test left open).</summary>
    Public Sub DisposeForms()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList() : f.Dispose() : Next
    End Sub

    ''' <summary>Publishes the setup (unless told not to) and runs Sub main; closes FrmMain once its title is set and returns that title.</summary>
    Public Function StartProgram(Optional publishSetup As Boolean = True) As String
        If publishSetup Then Publish("setup", Path.Combine(Harness.BinDir, "WebSite.exe"))
        Dim title As String = Nothing
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   Dim f = Application.OpenForms.OfType(Of WinID_V5.FrmMain)().FirstOrDefault(Function(x) x.Text.StartsWith("Win ID V"))
                                   If f IsNot Nothing Then title = f.Text : f.Close()
                               End Sub
            t.Start()
            Invoke("Main", "main")
        End Using
        Return title
    End Function

    ''' <summary>FrmMain shown, its load timer run (title set, product list filled).</summary>
    Public Function OpenMain() As WinID_V5.FrmMain
        Dim f As New WinID_V5.FrmMain
        f.Show()
        Assert.That(WaitFor(Function() f.Text.StartsWith("Win ID V"), 15000), "FrmMain sans titre")
        Return f
    End Function

    ''' <summary>Chooses an entry of the product list as the user does, through the placeholder so that it is always a change.</summary>
    Public Sub ChooseProduct(f As WinID_V5.FrmMain, index As Integer)
        Dim lst As ComboBox = Member(f, "lstProducts")
        lst.SelectedIndex = 0
        lst.SelectedIndex = index
        Pump(100)
    End Sub

    ''' <summary>Clicks a button as a user: its ribbon tab is selected, or its backstage page shown, first.</summary>
    Public Sub Click(owner As Object, name As String)
        Dim b As Button = Member(owner, name)
        Dim p = b.Parent
        Do While p IsNot Nothing
            If TypeOf p Is RibbonTab Then CType(p, RibbonTab).IsSelected = True
            Dim view = TryCast(p.Parent, RadRibbonBarBackstageView)
            If view IsNot Nothing AndAlso TypeOf p Is BackstageViewPage Then
                If Not view.Visible Then view.ShowView()
                view.SelectedItem = view.Items.OfType(Of BackstageTabItem)().First(Function(t) t.Page Is p)
            End If
            p = p.Parent
        Loop
        Pump(50)
        Assert.That(b.Visible AndAlso b.Enabled, name & " n'est pas cliquable")
        b.PerformClick()
        Pump(100)
    End Sub

    ''' <summary>
    ''' Clicks opener on owner and acts inside the modal dialog it opens: act runs from the dialog's message loop (not inside
    ''' a timer tick of d, so the boxes it opens are answered); the dialog is closed afterwards, and what act threw thrown here.
    ''' </summary>
    Public Sub InDialog(d As Dialogs, owner As Object, opener As String, act As Action(Of Form))
        Dim failure As Exception = Nothing
        d.OnForm = Sub(f) f.BeginInvoke(New Action(
            Sub()
                Try
                    Pump(400)
                    act(f)
                Catch ex As Exception
                    failure = ex
                Finally
                    If Not f.IsDisposed AndAlso f.Visible Then f.Close()
                End Try
            End Sub))
        Click(owner, opener)
        If failure IsNot Nothing Then Throw New Exception("Dans la boîte de dialogue : " & failure.ToString())
    End Sub
End Module

''' <summary>
''' Answers the program's modal boxes: each expected box is queued with the caption of the button to click; a timer on the
''' UI thread (it ticks inside modal loops too) finds the open box, records its text and clicks that button.
''' </summary>
Public Class Dialogs
    Implements IDisposable
    Private ReadOnly Answers As New Queue(Of String)
    Private ReadOnly Tick As New Timer With {.Interval = 50}
    ''' <summary>Text (message, then details) of every box answered, in order.</summary>
    Public ReadOnly Seen As New List(Of String)
    ''' <summary>Runs on the UI thread when a non-box form (a dialog of the program) is open and no box is waiting.</summary>
    Public OnForm As Action(Of Form)

    Public Sub New(ParamArray answers As String())
        For Each a In answers : Me.Answers.Enqueue(a) : Next
        AddHandler Tick.Tick, AddressOf Look
        Tick.Start()
    End Sub

    Public Sub Expect(ParamArray answers As String())
        For Each a In answers : Me.Answers.Enqueue(a) : Next
    End Sub

    Public ReadOnly Property Pending As Integer
        Get
            Return Answers.Count
        End Get
    End Property

    Private Sub Look(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.Name = "RadMessageBox" AndAlso f.Visible Then
                Dim text = f.Controls("lblMessage").Text
                Dim details = f.Controls("txtDetails")
                Seen.Add(text & If(details Is Nothing, "", " | " & details.Text))
                Dim answer = If(Answers.Count > 0, Answers.Dequeue(), Nothing)
                Dim btn = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = answer)
                If btn Is Nothing Then btn = f.Controls.OfType(Of Button)().Last()
                btn.PerformClick()
                Return
            End If
        Next
        If OnForm IsNot Nothing Then
            Dim top = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f.Modal)
            If top IsNot Nothing Then
                Dim act = OnForm
                OnForm = Nothing
                act(top)
            End If
        End If
    End Sub

    Public Function Last() As String
        Return If(Seen.Count = 0, "", Seen(Seen.Count - 1))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Tick.Stop()
        Tick.Dispose()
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
