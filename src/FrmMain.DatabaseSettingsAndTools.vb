' Keeps the settings page and the shared IniElements settings in step for two SQL Server
' databases, the tarif database and the ElecID database, and runs a few file and dialog tools from
' the same page. Each edit handler writes its control's value into IniElements first and then
' calls InitConnexionsTarifs or InitConnexionsElecID, which read only from IniElements to rebuild
' the ConnectionString of cnxTarifV7 or cnxElecIDV7, so that order must be kept. Passing True also
' tests the new string through TestConnexion on a separate throwaway connection, and the result is
' "OK" or the error text. FillBackStageView runs the other way, from IniElements into the
' controls, and builds both connection strings directly. Most edits set SomethingAsChanged; the
' toggle handlers skip it while IamInInitialisation is True.
Imports WinID_V5.GeneralDeclarations
Imports WinID_V5.Functions

Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.Docking
Imports System.Data.SqlClient
Imports Telerik.WinControls
Imports Telerik.WinControls.Enumerations
Imports Telerik.WinControls.Primitives
Imports System.IO
Imports System.Security.Permissions

Partial Public Class FrmMain
    Inherits Telerik.WinControls.UI.RadRibbonForm

    ''' <summary>
    ''' ToggleState Off on the Windows button means SQL authentication. Switching to SQL copies
    ''' whatever the user and password boxes hold into IniElements. Switching to Windows clears both
    ''' settings to Nothing but leaves the box text in place, so switching back to SQL restores the
    ''' typed credentials.
    ''' </summary>
    Private Sub rbtTarifsAuthWin_ToggleStateChanged(sender As Object, args As StateChangedEventArgs) Handles rbtTarifsAuthWin.ToggleStateChanged

        If args.ToggleState = ToggleState.Off Then 'SQL Authentication

            IniElements.TarifV7_DB_AuthMode = "SQL"
            txtTarifV7DbUser.Enabled = True
            txtTarifV7DbPass.Enabled = True
            IniElements.TarifV7_DB_User = txtTarifV7DbUser.Text
            IniElements.TarifV7_DB_Pass = txtTarifV7DbPass.Text
        Else
            IniElements.TarifV7_DB_AuthMode = "WIN"
            txtTarifV7DbUser.Enabled = False
            txtTarifV7DbPass.Enabled = False
            IniElements.TarifV7_DB_User = Nothing
            IniElements.TarifV7_DB_Pass = Nothing
        End If

        ' False only rebuilds the connection string, so toggling never contacts the server.
        InitConnexionsTarifs(False)
        SomethingAsChanged = True

    End Sub

    ''' <summary>
    ''' Leave fires on every focus exit, even with unchanged text, so the string is rebuilt and the
    ''' change flag set each time.
    ''' </summary>
    Private Sub txtTarifV7DbUser_Leave(sender As Object, e As EventArgs) Handles txtTarifV7DbUser.Leave

        IniElements.TarifV7_DB_User = txtTarifV7DbUser.Text
        InitConnexionsTarifs(False)
        SomethingAsChanged = True

    End Sub

    Private Sub txtTarifV7DbPass_Leave(sender As Object, e As EventArgs) Handles txtTarifV7DbPass.Leave

        IniElements.TarifV7_DB_Pass = txtTarifV7DbPass.Text
        InitConnexionsTarifs(False)
        SomethingAsChanged = True

    End Sub

    ''' <summary>
    ''' DoEvents lets lblVerif paint before the connection attempt, which blocks the UI thread until
    ''' Open succeeds or times out.
    ''' </summary>
    Private Sub btnValidateTarifsV7DB_Click(sender As Object, e As EventArgs) Handles btnValidateTarifsV7DB.Click

        lblVerif.Visible = True
        Application.DoEvents()

        Cursor = Cursors.WaitCursor

        ' On failure the returned exception message is passed to the message box as its details
        ' text.
        ResultFromFunction = InitConnexionsTarifs(True) ' Test connexion et initialisation de la connexion globale cnxTarifV7
        If ResultFromFunction <> "OK" Then
            RadMessageBox.Show("Erreur de connexion", "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error, ResultFromFunction)
        Else
            RadMessageBox.Show("Connexion OK", "Win ID", MessageBoxButtons.OK, RadMessageIcon.Info)
        End If

        lblVerif.Visible = False
        Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Same update-then-rebuild sequence as the tarif fields, applied to the ElecID server.
    ''' </summary>
    Private Sub txtElecIDV7Server_Leave(sender As Object, e As EventArgs) Handles txtElecIDV7Server.Leave

        IniElements.ElecIDV7_DB_Server = txtElecIDV7Server.Text
        InitConnexionsElecID(False)
        SomethingAsChanged = True

    End Sub

    Private Sub txtElecIDV7DBName_Leave(sender As Object, e As EventArgs) Handles txtElecIDV7DBName.Leave

        IniElements.ElecIDV7_DB_Name = txtElecIDV7DBName.Text
        InitConnexionsElecID(False)
        SomethingAsChanged = True

    End Sub

    ''' <summary>
    ''' Same rule as the tarif toggle: Off means SQL, and Windows mode clears the stored credentials
    ''' but not the text boxes.
    ''' </summary>
    Private Sub rbtElecIDV7AuthWin_ToggleStateChanged(sender As Object, args As StateChangedEventArgs) Handles rbtElecIDV7AuthWin.ToggleStateChanged

        If args.ToggleState = ToggleState.Off Then 'SQL Authentication

            IniElements.ElecIDV7_DB_AuthMode = "SQL"
            txtELecIDV7DbUser.Enabled = True
            txtElecIDV7DbPass.Enabled = True
            IniElements.ElecIDV7_DB_User = txtELecIDV7DbUser.Text
            IniElements.ElecIDV7_DB_Pass = txtElecIDV7DbPass.Text

        Else 'Windows Authentication

            IniElements.ElecIDV7_DB_AuthMode = "WIN"
            txtELecIDV7DbUser.Enabled = False
            txtElecIDV7DbPass.Enabled = False
            IniElements.ElecIDV7_DB_User = Nothing
            IniElements.ElecIDV7_DB_Pass = Nothing

        End If

        InitConnexionsElecID(False)
        SomethingAsChanged = True
    End Sub

    Private Sub txtELecIDV7DbUser_Leave(sender As Object, e As EventArgs) Handles txtELecIDV7DbUser.Leave

        IniElements.ElecIDV7_DB_User = txtELecIDV7DbUser.Text
        InitConnexionsElecID(False)
        SomethingAsChanged = True

    End Sub

    Private Sub txtElecIDV7DbPass_Leave(sender As Object, e As EventArgs) Handles txtElecIDV7DbPass.Leave

        IniElements.ElecIDV7_DB_Pass = txtElecIDV7DbPass.Text
        InitConnexionsElecID(False)
        SomethingAsChanged = True

    End Sub

    ''' <summary>
    ''' Mirrors the tarif test button, using cnxElecIDV7's settings.
    ''' </summary>
    Private Sub btnValidateElecIDV7DB_Click(sender As Object, e As EventArgs) Handles btnValidateElecIDV7DB.Click

        lblVerif.Visible = True
        Application.DoEvents()
        Cursor = Cursors.WaitCursor

        ResultFromFunction = InitConnexionsElecID(True) ' Test connexion et initialisation de la connexion globale cnxElecIDV7
        If ResultFromFunction <> "OK" Then
            RadMessageBox.Show("Erreur de connexion", "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error, ResultFromFunction)
        Else
            RadMessageBox.Show("Connexion OK", "Win ID", MessageBoxButtons.OK, RadMessageIcon.Info)
        End If

        lblVerif.Visible = False
        Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' The transfer can only be switched on when IniElements.ElecIDV7Folder exists. Otherwise the
    ''' box is unchecked again and the method returns before any connection test. Unchecking in code
    ''' can raise this handler again, and its Else branch also stores False.
    ''' </summary>
    Private Sub chkTransferElecIDV7_ToggleStateChanged(sender As Object, args As StateChangedEventArgs) Handles chkTransferElecIDV7.ToggleStateChanged

        If chkTransferElecIDV7.Checked Then

            If Not Directory.Exists(IniElements.ElecIDV7Folder) Then
                RadMessageBox.Show("Le dossier de téléchargement d'ElecID V7 n'existe pas ", "ERROR", MessageBoxButtons.OK)
                chkTransferElecIDV7.Checked = False
                IniElements.TransferElecIDV7 = False
                Return
            Else
                IniElements.TransferElecIDV7 = True
            End If

        Else
            IniElements.TransferElecIDV7 = False
        End If

        ' While settings are being loaded, nothing is tested and nothing is flagged. Outside
        ' loading, the connection is tested on every toggle, but a failure only matters when the
        ' box ended up checked.
        If IamInInitialisation = False Then
            ResultFromFunction = InitConnexionsElecID(True)
            SomethingAsChanged = True
            ' An unreachable database is reported and the transfer switched off again.
            If chkTransferElecIDV7.Checked AndAlso ResultFromFunction <> "OK" Then
                RadMessageBox.Show("Erreur de connexion", "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error, ResultFromFunction)
                chkTransferElecIDV7.Checked = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' A non-numeric entry resets the box to 300 but does not write it to IniElements.SqlTimeOut,
    ''' which keeps its previous value. A numeric entry is rounded by CLng, so "120.7" is stored as
    ''' 121.
    ''' </summary>
    Private Sub txtTimeOutSqlCmd_Leave(sender As Object, e As EventArgs) Handles txtTimeOutSqlCmd.Leave

        If Not IsNumeric(txtTimeOutSqlCmd.Text) Then
            RadMessageBox.Show("Veuillez entrer une valeur numérique", "ERROR", MessageBoxButtons.OK, RadMessageIcon.Error)
            txtTimeOutSqlCmd.Text = 300
        Else
            IniElements.SqlTimeOut = CLng(txtTimeOutSqlCmd.Text.Trim)
            SomethingAsChanged = True
        End If
    End Sub

    ''' <summary>
    ''' The setting is stored even during initialisation; only the change flag is held back then.
    ''' </summary>
    Private Sub chkDeleteOldTarif_ToggleStateChanged(sender As Object, args As StateChangedEventArgs) Handles chkDeleteOldTarif.ToggleStateChanged

        IniElements.DeleteOldTarif = chkDeleteOldTarif.Checked
        If IamInInitialisation = False Then
            SomethingAsChanged = True
        End If

    End Sub

    ''' <summary>
    ''' Pushes every IniElements value into the page controls. Without QDV7Installed the two folder
    ''' boxes are disabled but still filled.
    ''' </summary>
    Private Sub FillBackStageView()

        If Not QDV7Installed Then
            txtTarifsV7.Enabled = False
            txtElecIDV7.Enabled = False
        End If

        txtTarifsV7.Text = IniElements.TarifV7Folder
        txtElecIDV7.Text = IniElements.ElecIDV7Folder
        txtWebTarifIDV7.Text = IniElements.WebAdressForTarif
        txtWebUserForTarif.Text = IniElements.WebUserForTarif
        txtWebPassForTarif.Text = IniElements.WebPassForTarif

        'TARIF DATABASE INITS

        txtTarifV7Server.Text = IniElements.TarifV7_DB_Server
        txtTarifV7DBName.Text = IniElements.TarifV7_DB_Name

        If IniElements.TarifV7_DB_AuthMode = "SQL" Then
            rbtTarifsAuthSql.ToggleState = CType(-1, ToggleState)
            txtTarifV7DbUser.Enabled = True
            txtTarifV7DbPass.Enabled = True
            txtTarifV7DbUser.Text = IniElements.TarifV7_DB_User
            txtTarifV7DbPass.Text = IniElements.TarifV7_DB_Pass
        Else
            rbtTarifsAuthWin.ToggleState = CType(-1, ToggleState)
            txtTarifV7DbUser.Enabled = False
            txtTarifV7DbPass.Enabled = False
        End If

        ' This second test checks for "WIN", so any mode other than "WIN" checks the SQL button.
        ' The block above tests for "SQL" instead.
        If IniElements.TarifV7_DB_AuthMode = "WIN" Then
            rbtTarifsAuthWin.IsChecked = True
        Else
            rbtTarifsAuthSql.IsChecked = True
        End If

        ' ELECIDV7 DATABASE INITS and CO from the INI file

        txtElecIDV7Server.Text = IniElements.ElecIDV7_DB_Server
        txtElecIDV7DBName.Text = IniElements.ElecIDV7_DB_Name

        If IniElements.ElecIDV7_DB_AuthMode = "SQL" Then
            rbtElecIDV7AuthSql.ToggleState = CType(-1, ToggleState)
            txtELecIDV7DbUser.Enabled = True
            txtElecIDV7DbPass.Enabled = True
            txtELecIDV7DbUser.Text = IniElements.ElecIDV7_DB_User
            txtElecIDV7DbPass.Text = IniElements.ElecIDV7_DB_Pass
        Else
            rbtElecIDV7AuthWin.ToggleState = CType(-1, ToggleState)
            txtELecIDV7DbUser.Enabled = False
            txtElecIDV7DbPass.Enabled = False
        End If

        If IniElements.ElecIDV7_DB_AuthMode = "WIN" Then
            rbtElecIDV7AuthWin.IsChecked = True
        Else
            rbtElecIDV7AuthSql.IsChecked = True
        End If

        ' This happens before the connection strings below are built. It relies on
        ' IamInInitialisation to keep the toggle handler from testing the ElecID connection at
        ' this point.
        chkTransferElecIDV7.Checked = IniElements.TransferElecIDV7

        ' In SQL mode the credentials are read back from the boxes just filled, so the stored
        ' values round-trip through the text boxes. The tarif strings built here match those
        ' InitConnexionsTarifs builds.
        If IniElements.TarifV7_DB_AuthMode = "SQL" Then
            IniElements.TarifV7_DB_User = txtTarifV7DbUser.Text
            IniElements.TarifV7_DB_Pass = txtTarifV7DbPass.Text
            IniElements.TarifV7_DB_AuthMode = "SQL"

            cnxTarifV7.ConnectionString = "Data Source=" & IniElements.TarifV7_DB_Server & ";database=" & IniElements.TarifV7_DB_Name & ";" &
                                   "UID=" & IniElements.TarifV7_DB_User & ";PWD=" & IniElements.TarifV7_DB_Pass & ";Persist Security Info=true;MultipleActiveResultSets = True;"
        Else
            cnxTarifV7.ConnectionString = "Data Source=" & IniElements.TarifV7_DB_Server & ";database=" & IniElements.TarifV7_DB_Name & ";" &
                                   "Integrated Security=SSPI;Persist Security Info=true;"
        End If

        ' The SQL string here has neither Persist Security Info nor MultipleActiveResultSets,
        ' unlike the one InitConnexionsElecID builds. It stays that way until an ElecID edit
        ' rebuilds it.
        If IniElements.ElecIDV7_DB_AuthMode = "SQL" Then
            cnxElecIDV7.ConnectionString = "Data Source=" & IniElements.ElecIDV7_DB_Server & ";database=" & IniElements.ElecIDV7_DB_Name & ";" &
                                   "UID=" & IniElements.ElecIDV7_DB_User & ";PWD=" & IniElements.ElecIDV7_DB_Pass
        Else
            cnxElecIDV7.ConnectionString = "Data Source=" & IniElements.ElecIDV7_DB_Server & ";database=" & IniElements.ElecIDV7_DB_Name & ";" &
                                   "Integrated Security=SSPI;"
        End If

        ' SqlTimeOut is a Long and is shown through implicit conversion to text.
        txtTimeOutSqlCmd.Text = IniElements.SqlTimeOut

        chkDeleteOldTarif.IsChecked = IniElements.DeleteOldTarif

        txtOriginalMTSetOfField.Text = IniElements.OriginalMTSetOfField
        txtDestinationMTSetOfField.Text = IniElements.DestinationMTSetOfField
        txtMTOriginalHeader.Text = IniElements.OriginalMTHeader
        txtMTDestinationHeader.Text = IniElements.DestinationMTHeader
        chkApplyMTCorrespondance.Checked = IniElements.ApplyMTCorrespondance

        txtOriginalWFSetOfField.Text = IniElements.OriginalWFSetOfField
        txtDestinationWFSetOfField.Text = IniElements.DestinationWFSetOfField
        txtWFOriginalHeader.Text = IniElements.OriginalWFHeader
        txtWFDestinationHeader.Text = IniElements.DestinationWFHeader
        chkApplyWFCorrespondance.Checked = IniElements.ApplyWFCorrespondance

    End Sub

    ''' <summary>
    ''' Values are joined raw into the string. For Windows mode with server "SRV1" and database
    ''' "TARIF" the result is "Data Source=SRV1;database=TARIF;Integrated Security=SSPI;Persist
    ''' Security Info=true;". SqlConnection rejects a new ConnectionString while it is open, so
    ''' cnxTarifV7 must be closed when this runs. With VerifyConnexion False the function returns
    ''' "OK" without contacting the server.
    ''' </summary>
    Private Function InitConnexionsTarifs(VerifyConnexion As Boolean) As String

        If IniElements.TarifV7_DB_AuthMode = "SQL" Then

            cnxTarifV7.ConnectionString = "Data Source=" & IniElements.TarifV7_DB_Server & ";database=" & IniElements.TarifV7_DB_Name & ";" &
                                   "UID=" & IniElements.TarifV7_DB_User & ";PWD=" & IniElements.TarifV7_DB_Pass & ";Persist Security Info=true;MultipleActiveResultSets = True;"
        Else
            cnxTarifV7.ConnectionString = "Data Source=" & IniElements.TarifV7_DB_Server & ";database=" & IniElements.TarifV7_DB_Name & ";" &
                                   "Integrated Security=SSPI;Persist Security Info=true;"
        End If

        ' The shared connection only receives the string. The test opens a separate connection, so
        ' cnxTarifV7 is never opened here.
        If VerifyConnexion Then
            Dim TestResult As String = TestConnexion(cnxTarifV7.ConnectionString)
            If TestResult <> "OK" Then Return TestResult
        End If

        Return "OK"
    End Function

    ''' <summary>
    ''' Same construction as InitConnexionsTarifs, with the ElecID settings and cnxElecIDV7. SQL
    ''' mode adds UID, PWD and MultipleActiveResultSets.
    ''' </summary>
    Private Function InitConnexionsElecID(VerifyConnexion As Boolean) As String

        If IniElements.ElecIDV7_DB_AuthMode = "SQL" Then
            cnxElecIDV7.ConnectionString = "Data Source=" & IniElements.ElecIDV7_DB_Server & ";database=" & IniElements.ElecIDV7_DB_Name & ";" &
                                   "UID=" & IniElements.ElecIDV7_DB_User & ";PWD=" & IniElements.ElecIDV7_DB_Pass & ";Persist Security Info=true;MultipleActiveResultSets = True;"

        Else
            cnxElecIDV7.ConnectionString = "Data Source=" & IniElements.ElecIDV7_DB_Server & ";database=" & IniElements.ElecIDV7_DB_Name & ";" &
                                   "Integrated Security=SSPI;Persist Security Info=true;"

        End If

        If VerifyConnexion Then
            Dim TestResult As String = TestConnexion(cnxElecIDV7.ConnectionString)
            If TestResult <> "OK" Then Return TestResult
        End If

        Return "OK"
    End Function

    ''' <summary>
    ''' Opens a fresh connection with the given string and reports "OK" or the exception's Message.
    ''' Finally closes it on both paths, and Close is harmless on a connection that never opened.
    ''' Friend makes it callable from elsewhere in the assembly.
    ''' </summary>
    Friend Function TestConnexion(connectionStr As String) As String

        Dim cnxEssai As New SqlClient.SqlConnection

        cnxEssai.ConnectionString = connectionStr

        Try
            cnxEssai.Open()
            Return "OK"
        Catch ex As Exception
            Return ex.Message
        Finally
            cnxEssai.Close()
        End Try

    End Function

    ''' <summary>
    ''' Keeps only the last file of each name group in IniElements.TarifV7Folder. The pattern keeps
    ''' the brackets literally, so it picks .qdb names containing "[". The list is sorted, and each
    ''' file whose next neighbour shares the text before "[" is deleted, unless that neighbour's
    ''' name contains REBATES. With "ACME[01].qdb" and "ACME[02].qdb" only the first is removed. The
    ''' last file in sort order is never deleted, and a single file gives an empty loop.
    ''' </summary>
    Private Sub btnDeleteOldTarifs_Click(sender As Object, e As EventArgs) Handles btnDeleteOldTarifs.Click
        Dim fileList As New List(Of FileInfo)
        Dim aFileInfo, aFileInfo2 As FileInfo


        If RadMessageBox.Show("<html><b><u>ATTENTION</u></b></html>" & vbCrLf & "Tous les anciens Tarifs vont être supprimés pour ne garder que les plus récents" _
                              & dblcrlf & "Voulez-vous continuer ?", "WIN ID", MessageBoxButtons.YesNo, RadMessageIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then

            fileList.Clear()
            Dim strFiles = Directory.GetFiles(IniElements.TarifV7Folder, "*[*]*.qdb")
            If strFiles.Length > 0 Then
                Array.Sort(strFiles)
                For i = 0 To strFiles.Length - 2
                    aFileInfo = New FileInfo(strFiles(i))
                    aFileInfo2 = New FileInfo(strFiles(i + 1))
                    ' And evaluates both sides. The REBATES test looks only at the following file,
                    ' never at the one being considered.
                    If aFileInfo.Name.Contains("[") And Not aFileInfo2.Name.ToUpper.Contains("REBATES") Then
                        If aFileInfo.Name.Substring(0, aFileInfo.Name.IndexOf("[")) = aFileInfo2.Name.Substring(0, aFileInfo2.Name.IndexOf("[")) Then
                            fileList.Add(aFileInfo)
                        End If
                    End If
                Next
            End If


            ' An exception from File.Delete is not caught here. The remaining files then stay and
            ' no summary is shown.
            For i = 0 To fileList.Count - 1
                File.Delete(fileList.Item(i).FullName)
            Next

            RadMessageBox.Show("SUPRESSION TERMINEE. " & fileList.Count & " Fichiers supprimés", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Info)
        End If

    End Sub

    ''' <summary>
    ''' An empty TodeleteCatalogList stops here with a hint to choose a tariff type. Otherwise the
    ''' obsolete dialog runs modally, and the lists are then recompared.
    ''' </summary>
    Private Sub BtnObsolete_Click(sender As Object, e As EventArgs) Handles btnObsolete.Click


        If TodeleteCatalogList.Count = 0 Then

            RadMessageBox.Show("AUCUN FABRICANT OBSOLETE." & dblcrlf & "Veuillez sélectionner votre type de tarif dans la liste déroulante (Onglet ACCUEIL)",
                               "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Exclamation)
            Return
        End If

        Dim ObsoleteForm As New FrmDeleteObsoletes
        ObsoleteForm.ShowDialog()

        ResultFromFunction = CompareWebAndLocal()
        ' Even when the comparison fails, the grid is rebound and the browser file rewritten from
        ' the current lists.
        If ResultFromFunction <> "OK" Then
            RadMessageBox.Show("IMPOSSIBLE DE METTRE A JOUR LA LISTE", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Error)
        End If

        ' Clearing DataSource first forces the grid to rebind even when ResCatalogList is the same
        ' list object as before.
        GridView.DataSource = Nothing
        GridView.DataSource = ResCatalogList

        ' The file name is appended without a separator, so the folder settings must end with one.
        ' Products other than these two write no browser file.
        If CurrentProduct = "ELECIDV7" Then
            WriteBrowser(IniElements.ElecIDV7Folder & "BrowserFromLocal.txt", LocCatalogList)
        ElseIf CurrentProduct = "TARIFIDV7" Then
            WriteBrowser(IniElements.TarifV7Folder & "BrowserFromLocal.txt", LocCatalogList)
        End If

    End Sub

    Private Sub btnDefaultLayout_Click(sender As Object, e As EventArgs) Handles btnDefaultLayout.Click

        Dim FrmDefaultLyo As New FrmDefaultLayout
        FrmDefaultLyo.ShowDialog()

    End Sub

    ''' <summary>
    ''' Any exception raised while the equivalence dialog runs is shown with its message instead of
    ''' propagating.
    ''' </summary>
    Private Sub btnEditEquiv_Click(sender As Object, e As EventArgs) Handles btnEditEquiv.Click

        Dim EditEquiv As New FrmEquiv()
        Try
            EditEquiv.ShowDialog()
        Catch ex As Exception
            RadMessageBox.Show("Une erreur inconnue c'est produite", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Error, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes Equiv_V2.xlsx only if it exists and the user answers Yes. The folder is concatenated
    ''' directly, so it must end with a separator.
    ''' </summary>
    Private Sub btnDeleteEquiv_Click_1(sender As Object, e As EventArgs) Handles btnDeleteEquiv.Click

        If File.Exists(IniElements.ElecIDV7Folder & "Equiv_V2.xlsx") Then
            If RadMessageBox.Show("Etes vous sur de vouloir supprimer la table d'équivalence ?",
                                  "WIN ID", MessageBoxButtons.YesNo, RadMessageIcon.Question) = DialogResult.Yes Then
                File.Delete(IniElements.ElecIDV7Folder & "Equiv_V2.xlsx")
            End If

        End If
    End Sub

    Private Sub btnLoadList_Click(sender As Object, e As EventArgs) Handles btnLoadList.Click
        RadMessageBox.Show("Fontion en cours d'implémentation", "INFORMATION", MessageBoxButtons.OK, RadMessageIcon.Info)
    End Sub

    Private Sub btnSaveList_Click(sender As Object, e As EventArgs) Handles btnSaveList.Click
        RadMessageBox.Show("Fontion en cours d'implémentation", "INFORMATION", MessageBoxButtons.OK, RadMessageIcon.Info)
    End Sub

    ''' <summary>
    ''' Opens the delete dialog modally; the form instance is not kept after it closes.
    ''' </summary>
    Private Sub BtnDeleteTarif_Click(sender As Object, e As EventArgs) Handles BtnDeleteTarif.Click
        Call New FrmDeleteFiles().ShowDialog()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Call Functions.SerializeIni()
    End Sub

End Class
