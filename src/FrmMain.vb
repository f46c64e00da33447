' Sets up the main ribbon window. Load wires the help button and swaps the grid's data-row
' behavior, then starts a timer whose first tick finishes setup: theme, backstage handlers, window
' title and the product list. Opening the backstage view marks the ribbon's Tag, and closing it
' offers to save settings through Functions.SerializeIni when SomethingAsChanged is set. The
' product drop-down returns to its placeholder entry whenever its popup opens.
Imports Telerik.WinControls.UI
Imports Telerik.WinControls
Imports System.Threading


Partial Public Class FrmMain
    Inherits Telerik.WinControls.UI.RadRibbonForm

    Private Sub BackstageViewOpened(sender As Object, e As EventArgs)
        ' Tag holds "opened" while the backstage view is shown and is reset to Nothing by the
        ' closing handler.
        RbnMain.Tag = "opened"
    End Sub

    Private Sub BackstageViewClosed(sender As Object, e As EventArgs)
        ' This handler is attached to BackstageViewClosing, so the prompt appears before the view
        ' closes.
        If SomethingAsChanged = True Then
            If RadMessageBox.Show("Voulez sauvegarder les paramètres ?", "TP", MessageBoxButtons.YesNo, RadMessageIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                Call Functions.SerializeIni()
            End If

        End If

        RbnMain.Tag = Nothing
    End Sub

    Private Sub RibbonBtn_Help_Click(sender As Object, e As EventArgs)
        Dim proc As New Process
        ' The help file is taken from the program's folder, whatever the working directory, and
        ' opened through its shell file association.
        Dim startInfo As New ProcessStartInfo(IO.Path.Combine(AppFolder, "DocWinID.chm"))
        startInfo.Verb = "open"
        proc.StartInfo = startInfo
        proc.Start()
        ' Dispose releases only this Process object; the opened help viewer keeps running.
        proc.Dispose()
    End Sub

    Private Sub FrmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AddHandler Me.RbnMain.HelpButton.Click, AddressOf RibbonBtn_Help_Click
        ' The rest of setup waits for the timer's first tick, after Load has returned.
        Me.TimerLoad.Enabled = True
        Dim behavior = TryCast(Me.GridView.GridBehavior, BaseGridBehavior)
        ' The default behavior is unregistered first so the custom one alone handles data rows.
        behavior.UnregisterBehavior(GetType(GridViewDataRowInfo))
        behavior.RegisterBehavior(GetType(GridViewDataRowInfo), New CustomGridDataRowBehavior())

        Me.GridView.SelectionMode = GridViewSelectionMode.CellSelect
        Me.GridView.BeginEditMode = RadGridViewBeginEditMode.BeginEditOnDoubleClick

    End Sub


    Private Sub TimerEvents_Tick(sender As Object, e As EventArgs) Handles TimerEvents.Tick
        Me.TimerEvents.Enabled = False

    End Sub

    Private Sub TimerLoad_Tick(sender As Object, e As EventArgs) Handles TimerLoad.Tick

        ' The timer is stopped at once so this setup runs a single time.
        Me.TimerLoad.Enabled = False

        Me.RbnMain.RibbonBarElement.ApplicationButtonElement.MaxSize = New Size(100, 20)

        Me.RibbonTab1.IsSelected = True

        AddHandler RbnMain.BackstageControl.BackstageViewOpened, AddressOf Me.BackstageViewOpened
        AddHandler RbnMain.BackstageControl.BackstageViewClosing, AddressOf Me.BackstageViewClosed
        Me.FormBehavior.FormElement.BorderThickness = New System.Windows.Forms.Padding(0)
        Me.AllowAero = False

        Me.GridView.Columns("Image").AllowSort = False


        ThemeResolutionService.ApplicationThemeName = "Office2013Light"


        Me.GridView.ShowGroupPanel = False


        ' The flag is raised only while FillBackStageView runs.
        Me.IamInInitialisation = True

        Me.Text = "Win ID V" & Me.ProductVersion.Substring(0, 1) & " - Version " & Me.ProductVersion
        Call FillBackStageView()

        Me.IamInInitialisation = False

        Me.lstProducts.Items.Add("<Selectionner le produit>")
        Me.lstProducts.Items.Add("Catalogues fabricants (Fichiers)")
        Me.lstProducts.Items.Add("Catalogues fabricants (Sql Server)")
        Me.lstProducts.Items.Add("Elec ID")
        ' Index 0 is the "<Selectionner le produit>" placeholder.
        Me.lstProducts.SelectedIndex = 0


    End Sub


    Private Sub lstProducts_PopupOpening(sender As Object, e As ComponentModel.CancelEventArgs) Handles lstProducts.PopupOpening
        Me.lstProducts.SelectedIndex = 0
    End Sub

End Class
