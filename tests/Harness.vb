' Test helpers: start the two stand-ins of stubs/ on free loopback ports, give the program a fresh profile folder,
' reach the program's Friend members by reflection, and answer its modal boxes as a user would.
Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading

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

''' <summary>Reaches the program's Friend members (modules, forms' controls) by reflection.</summary>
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
End Module

''' <summary>
''' Answers the program's modal boxes: each expected box is queued with the caption of the button to click; a timer on the
''' UI thread (it ticks inside modal loops too) finds the open box, records its text and clicks that button.
''' </summary>
Public Class Dialogs
    Implements IDisposable
    Private ReadOnly Answers As New Queue(Of String)
    Private ReadOnly Tick As New Windows.Forms.Timer With {.Interval = 50}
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
