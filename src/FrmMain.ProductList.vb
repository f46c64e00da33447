' Drives the product list of the main form: choosing an entry in lstProducts builds a web
' catalogue list and a local catalogue list, compares them, and binds the result to GridView so
' the user can choose which entries to fetch. The file-based products download a listing into a
' configured folder and read it and the local listing with ReadBrowser. The SQL product first
' creates a linked server, then reads both lists with FillCatListForSql. Each successful product
' path ends with CompareWebAndLocal, after which ResCatalogList feeds the grid. The click handler
' and the select buttons then mark entries with the Tag "LOAD" or "NOTHING", and UpdateCounter
' recounts them into cntBaseToLoad; CurrentProduct decides column captions and date formatting.
Option Explicit On
Option Infer On

Imports System.IO
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.Data
Partial Public Class FrmMain
    Inherits Telerik.WinControls.UI.RadRibbonForm

    ''' <summary>
    ''' Does nothing while IamInInitialisation is set, so filling the list at start-up cannot
    ''' trigger a download. Otherwise it clears the grid rows and branches on the selected index.
    ''' Each helper reports success by returning the string "OK"; any other text is shown as the
    ''' error detail, and the branch stops at the first failure.
    ''' </summary>
    Private Sub lstProducts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As PositionChangedEventArgs) _
        Handles lstProducts.SelectedIndexChanged
        If IamInInitialisation Then Exit Sub
        Me.GridView.Rows.Clear()

        Select Case lstProducts.SelectedIndex
            ' Index 0 is the entry with no product: CurrentProduct is cleared and the list stays
            ' enabled on that entry.
            Case 0
                CurrentProduct = Nothing
                lstProducts.Enabled = True
                lstProducts.SelectedIndex = 0
                Exit Sub
                'Se positionner sur une ligne ne doit pas faire de download ni de load
            Case 1
                 'TARIFS I.D V7
                 If IsNothing(IniElements.TarifV7Folder) _
                    Or Directory.Exists(IniElements.TarifV7Folder) = False Then
                     ' This check runs before CurrentProduct is changed, so a missing folder
                     ' leaves the previously chosen product in CurrentProduct and the grid layout.
                     RadMessageBox.Show("REPERTOIRE INEXISTANT OU INACCESSIBLE.", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Error,
                              "Le répertoire de téléchargement des catalogues fabricants n'existe pas ou est inaccessible." & vbCrLf &
                              "Veuillez corriger le problème dans l'onglet fichier")
                     Exit Sub
                 End If

                ' lblWait stays visible until the grid is bound at the end of this branch.
                lblWait.Visible = True
                CurrentProduct = "TARIFIDV7"
                ChangeGrid()
                lblDownloadAdresses.Text = IniElements.WebAdressForTarif
                lblLocalFolder.Text = IniElements.TarifV7Folder
                ' Lets the labels and the cleared grid repaint before the blocking download
                ' starts.
                Application.DoEvents()
                ' The address and folder are concatenated as they stand, so both must end with
                ' their separator; for example, a folder of "C:\Tarifs\" gives the target
                ' "C:\Tarifs\BrowserFromWeb.txt".
                ResultFromDownload = DownloadFile(IniElements.WebAdressForTarif & "Browser.htm", IniElements.TarifV7Folder & "BrowserFromWeb.txt", True, False)

                If Not ResultFromDownload = "OK" Then
                    RadMessageBox.Show("CHARGEMENT DE LA LISTE DES FABRICANTS IMPOSSIBLE.", "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error, ResultFromDownload)
                    Exit Sub
                End If

                ' ReadBrowser parses the downloaded listing into WebCatalogList; a failure here is
                ' reported as the site not being in the expected format.
                ResultFromFunction = ReadBrowser(IniElements.TarifV7Folder & "BrowserFromWeb.txt", WebCatalogList)
                If Not ResultFromFunction = "OK" Then
                    RadMessageBox.Show("ERREUR SUR LE SITE TARIFS." & dblcrlf &
                             "Le site Web de téléchargement des tarifs n'est pas au format Win ID version 5." &
                             "Veuillez le modifier dans l'onglet paramètres", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Error, ResultFromFunction)
                    Exit Sub
                End If

                ' Checks that the folder can be written to before any local listing is created or
                ' converted there.
                ResultFromFunction = TryToWriteATestfile(IniElements.TarifV7Folder)
                If Not ResultFromFunction = "OK" Then
                    RadMessageBox.Show("ERREUR REPERTOIRE" & dblcrlf &
                             "Le répertoire de destination n'existe pas ou vous n'avez pas d'autorisation en écriture.", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Error, ResultFromFunction)
                    Exit Sub
                End If


                ResultFromFunction = ReadBrowser(IniElements.TarifV7Folder & "BrowserFromWeb.txt", WebCatalogList)
                If Not ResultFromFunction = "OK" Then
                    RadMessageBox.Show("ERREUR DANS LE CHARGEMENT DE LA LISTE LOCALE", "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error, ResultFromFunction)
                    Exit Sub
                End If

                ' now I will retrieve the local file
                If Not File.Exists(IniElements.TarifV7Folder & "BrowserFromLocal.txt") Then _
                   File.Create(IniElements.TarifV7Folder & "BrowserFromLocal.txt").Close()
                ' The local listing is created empty when missing, so the reader always finds a
                ' file. Only its first line is read, to detect the layout. On an empty file
                ' ReadLine returns Nothing, and Split then gives a one-element array.
                Dim sr As StreamReader = New StreamReader(IniElements.TarifV7Folder & "BrowserFromLocal.txt")
                Dim line As String = sr.ReadLine
                Dim values As String() = Split(line, ";")

                ' Disposing here releases the file before the conversion or the reads below use
                ' it.
                sr.Dispose()

                ' A first line with 8 fields, or a single field as from an empty file, is accepted
                ' as is. Any other count, such as a line of 7 fields, asks the user to convert the
                ' local listing with BrowserV4toV5 against WebCatalogList; answering No stops the
                ' load.
                If values.Length <> 8 And Not values.Length = 1 Then

                    If RadMessageBox.Show("LISTE DE FABRICANTS INCOMPATIBLE AVEC WINID V5." & dblcrlf &
                                  "La liste va etre mise à jour automatiquement.Vous pouvez continuer ou changer le répertoire de destintation" & vbCrLf &
                                  "Voulez-vous continuer ?", "WIN ID", MessageBoxButtons.YesNo, RadMessageIcon.Question) = DialogResult.Yes Then

                        ResultFromFunction = BrowserV4toV5(IniElements.TarifV7Folder & "BrowserFromLocal.txt", WebCatalogList)
                        If Not ResultFromFunction = "OK" Then
                            RadMessageBox.Show("ERREUR DANS LA MISE A JOUR DE LA LISTE", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Error, ResultFromFunction)
                            Exit Sub
                        End If
                    Else
                        'exit of the function
                        Exit Sub
                    End If
                End If
                    ' Runs both after a successful conversion and when the first line was already
                    ' accepted, filling LocCatalogList from the local listing.
                    ResultFromFunction = ReadBrowser(IniElements.TarifV7Folder & "BrowserFromLocal.txt", LocCatalogList)

                    If Not ResultFromFunction = "OK" Then
                        RadMessageBox.Show(ResultFromFunction, "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error)
                        Exit Sub
                    End If


                    ' ResCatalogList is bound to the grid only after this comparison of
                    ' WebCatalogList and LocCatalogList succeeds.
                    ResultFromFunction = CompareWebAndLocal()
                    If Not ResultFromFunction = "OK" Then
                        RadMessageBox.Show(ResultFromFunction, "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error)
                        Exit Sub
                    End If

                    GridView.DataSource = ResCatalogList
                    GridView.Refresh()
                    Application.DoEvents()
                    GridView.Focus()
                    ' UpdateCounter must run after binding so cntBaseToLoad reflects the new list
                    ' before the zero check below. A count of zero means no entry is tagged
                    ' "LOAD".
                    UpdateCounter()
                    lblWait.Visible = False
                    If cntBaseToLoad = 0 Then
                        RadMessageBox.Show("TOUS LES FABRICANTS SONT A JOUR", "Win ID", MessageBoxButtons.OK, RadMessageIcon.Info)
                    End If
            Case 2
                'TARIFS I.D V7 - SQL
                CurrentProduct = "TARIFIDV7SQL"
                ChangeGrid()
                ' The connection is opened only to test that the database is reachable. Finally
                ' closes it on both outcomes, and a failure names the configured database and
                ' server.
                Try
                    cnxTarifV7.Open()

                Catch ex As Exception
                    RadMessageBox.Show("CONNEXION IMPOSSIBLE." & dblcrlf &
                             "La base de données " & IniElements.TarifV7_DB_Name &
                             " sur le serveur " & IniElements.TarifV7_DB_Server &
                             " est inaccessible." & dblcrlf &
                             "Vérifiez vos paramètres", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Error, ex.Message)
                    Exit Sub
                Finally
                    cnxTarifV7.Close()
                End Try

                ' The collation name must match "French_CI_AS" exactly; any other result stops the
                ' update.
                If VerifyCollation(IniElements.TarifV7_DB_Name) <> "French_CI_AS" Then
                    RadMessageBox.Show("La mise à jour Tarif ID pour SQL Server n'accepte que le classement French_CI_AS" & vbCrLf &
                             "Veuillez vérifier les paramètres de votre instance SQL", "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error)
                    Exit Sub
                End If

                'création du serveur lié
                RemoteInstance = "tarif.example"
                RemoteDbName = "TARIFID_SOURCE"
                ' With RemoteDbName "TARIFID_SOURCE" this gives "[SOURCE_TARIF].[TARIFID_SOURCE]":
                ' the linked-server name followed by the database name. It is later passed to
                ' FillCatListForSql as the remote source.
                CompleteRemoteDBName = "[SOURCE_TARIF].[" & RemoteDbName & "]"

                ' The connection stays open across the drop, add and login calls, and is closed in
                ' the Finally below.
                cnxTarifV7.Open()

                ' The command runs system stored procedures by name from here on; the Finally
                ' below puts it back to Text with no parameters.
                SqlcmdForTarifV7.CommandType = CommandType.StoredProcedure
                SqlcmdForTarifV7.Parameters.Add("@server", SqlDbType.Text)
                SqlcmdForTarifV7.Parameters("@server").Value = "SOURCE_TARIF"

                SqlcmdForTarifV7.Parameters.Add("@droplogins", SqlDbType.Text)
                SqlcmdForTarifV7.Parameters("@droplogins").Value = "droplogins"

                ' sp_dropserver with "droplogins" removes an earlier SOURCE_TARIF link and its
                ' logins. Errors are ignored so that a run where the link does not exist yet
                ' carries on.
                SqlcmdForTarifV7.CommandText = "sp_dropserver"
                Try
                    SqlcmdForTarifV7.ExecuteNonQuery()
                Catch ex As Exception

                End Try
                ' Clearing is needed because each procedure takes its own parameter set; leftover
                ' @droplogins would be sent to sp_addlinkedserver.
                SqlcmdForTarifV7.Parameters.Clear()

                'SP_addlinked server
                SqlcmdForTarifV7.Parameters.Add("@server", SqlDbType.Text)
                SqlcmdForTarifV7.Parameters("@server").Value = "SOURCE_TARIF"

                SqlcmdForTarifV7.Parameters.Add("@datasrc", SqlDbType.Text)
                SqlcmdForTarifV7.Parameters("@datasrc").Value = RemoteInstance

                SqlcmdForTarifV7.Parameters.Add("@provider", SqlDbType.Text)
                SqlcmdForTarifV7.Parameters("@provider").Value = "SQLNCLI"

                SqlcmdForTarifV7.Parameters.Add("@srvproduct", SqlDbType.Text)
                SqlcmdForTarifV7.Parameters("@srvproduct").Value = ""

                SqlcmdForTarifV7.Parameters.Add("@provstr", SqlDbType.Text)
                ' The provider string carries the remote user and password from IniElements, so
                ' the link itself connects with those credentials.
                SqlcmdForTarifV7.Parameters("@provstr").Value = "UID=" & IniElements.RemoteTarif_DB_User & ";PWD=" & IniElements.RemoteTarif_DB_Pass

                SqlcmdForTarifV7.CommandText = "sp_addlinkedserver"
                ' Creating the link and its login share one Try, so a failure in either reports
                ' the linked-server error and stops. Finally restores the command and closes the
                ' connection, even when Exit Sub leaves through the Catch.
                Try
                    SqlcmdForTarifV7.ExecuteNonQuery()

                    SqlcmdForTarifV7.Parameters.Clear()
                    SqlcmdForTarifV7.Parameters.Add("@rmtsrvname", SqlDbType.Text)
                    SqlcmdForTarifV7.Parameters("@rmtsrvname").Value = "SOURCE_TARIF"

                    SqlcmdForTarifV7.Parameters.Add("@useself", SqlDbType.Text)
                    ' With @useself set to False, the login maps to the remote user and password
                    ' given below rather than the caller's own credentials.
                    SqlcmdForTarifV7.Parameters("@useself").Value = "False"

                    SqlcmdForTarifV7.Parameters.Add("@rmtuser", SqlDbType.Text)
                    SqlcmdForTarifV7.Parameters("@rmtuser").Value = IniElements.RemoteTarif_DB_User

                    SqlcmdForTarifV7.Parameters.Add("@rmtpassword", SqlDbType.Text)
                    SqlcmdForTarifV7.Parameters("@rmtpassword").Value = IniElements.RemoteTarif_DB_Pass

                    SqlcmdForTarifV7.CommandText = "sp_addlinkedsrvlogin"
                    SqlcmdForTarifV7.ExecuteNonQuery()

                Catch ex As Exception
                    RadMessageBox.Show("CREATION DU SERVEUR LIE SOURCE_TARIF IMPOSSIBLE.", "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error, ex.Message)
                    Exit Sub
                Finally
                    SqlcmdForTarifV7.Parameters.Clear()
                    SqlcmdForTarifV7.CommandType = CommandType.Text
                    cnxTarifV7.Close()
                End Try

                ' The remote list is read through the linked server into WebCatalogList, and the
                ' local database into LocCatalogList. They are then compared as in the file-based
                ' branch.
                ResultFromFunction = FillCatListForSql(CompleteRemoteDBName, WebCatalogList)
                If Not ResultFromFunction = "OK" Then
                    RadMessageBox.Show(ResultFromFunction, "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error)
                    Exit Sub
                End If

                ResultFromFunction = FillCatListForSql(IniElements.TarifV7_DB_Name, LocCatalogList)

                If Not ResultFromFunction = "OK" Then
                    RadMessageBox.Show(ResultFromFunction, "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error)
                    Exit Sub
                End If

                ResultFromFunction = CompareWebAndLocal()
                If Not ResultFromFunction = "OK" Then
                    RadMessageBox.Show(ResultFromFunction, "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error)
                    Exit Sub
                End If

                GridView.DataSource = ResCatalogList
                UpdateCounter()
            Case 3
                'ELEC ID V7 - VB6
                CurrentProduct = "ELECIDV7"
                ChangeGrid()
                ' Here CurrentProduct and ChangeGrid run before the checks, so a missing folder
                ' still leaves the grid in configurator layout. Both this folder and the tariff
                ' folder must exist.
                If IsNothing(IniElements.ElecIDV7Folder) _
                   Or Directory.Exists(IniElements.ElecIDV7Folder) = False Then
                    RadMessageBox.Show("REPERTOIRE INEXISTANT OU INACCESSIBLE.", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Error,
                              "Le répertoire de téléchargement d 'Elec ID n'existe pas ou est inaccessible." & vbCrLf &
                              "Veuillez corriger le problème dans l'onglet fichier")
                    Exit Sub
                End If
                If IsNothing(IniElements.TarifV7Folder) _
                    Or Directory.Exists(IniElements.TarifV7Folder) = False Then
                    RadMessageBox.Show("REPERTOIRE INEXISTANT OU INACCESSIBLE.", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Error,
                               "Le répertoire de téléchargement des catalogues fabricants n'existe pas ou est inaccessible." & vbCrLf &
                               "Elec ID nécessite le téléchargement de la ""Base temps"" dans le répertoire des tarifs." &
                               "Veuillez corriger le problème dans l'onglet fichier")
                    Exit Sub
                End If

                lblDownloadAdresses.Text = IniElements.WebAdressForElecID
                lblLocalFolder.Text = IniElements.ElecIDV7Folder
                ' Same flow as the tariff branch, but it downloads BrowserV2.htm into the
                ' configurator folder.
                ResultFromDownload = DownloadFile(IniElements.WebAdressForElecID & "BrowserV2.htm", IniElements.ElecIDV7Folder & "BrowserFromWeb.txt", True, False)

                If Not ResultFromDownload = "OK" Then
                    RadMessageBox.Show("CHARGEMENT DE LA LISTE DES CONFIGURATEURS IMPOSSIBLE.", "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error, ResultFromDownload)
                    lblWait.Visible = False
                    Exit Sub
                End If

                ResultFromFunction = ReadBrowser(IniElements.ElecIDV7Folder & "BrowserFromWeb.txt", WebCatalogList)
                If Not ResultFromFunction = "OK" Then
                    RadMessageBox.Show(ResultFromFunction, "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error)
                    Exit Sub
                End If


                ' now I will retrieve the local file
                If Not File.Exists(IniElements.ElecIDV7Folder & "BrowserFromLocal.txt") Then _
                   File.Create(IniElements.ElecIDV7Folder & "BrowserFromLocal.txt").Close()

                ' Only the first line of the local listing is read. A line of 9 fields, or a
                ' single field as from an empty file, is accepted.
                Dim sr As StreamReader = New StreamReader(IniElements.ElecIDV7Folder & "BrowserFromLocal.txt")
                Dim line As String = sr.ReadLine
                Dim values As String() = Split(line, ";")

                sr.Dispose()

                ' For any other field count, the user must answer Yes before the local files are
                ' removed; any other answer leaves everything untouched and stops.
                If values.Length <> 9 And Not values.Length = 1 Then
                    If RadMessageBox.Show("NOUVELLE VERSION." & dblcrlf &
                                "Une nouvelle version des configurateurs a été mise en place. Elle nécessite le télchargement de la totalité" &
                                "des fichiers. si vous répondez oui, tous les configurateurs apparaitrons comme nouveaux." & dblcrlf &
                                "Voulez-vous continuer ?", "WIN ID",
                                MessageBoxButtons.YesNo, RadMessageIcon.Question) <> DialogResult.Yes Then Exit Sub

                    'I delete the local version of the file and the Browser "Group" of all the configurators
                    File.Delete(IniElements.ElecIDV7Folder & "BrowserFromLocal.txt")
                    ' Every *.GRP file in the folder is deleted along with the local listing.
                    For Each group As String In Directory.GetFiles(IniElements.ElecIDV7Folder, "*.GRP")
                        File.Delete(group)
                    Next

                End If

                    ' Reads the local listing into LocCatalogList; after the deletion above this
                    ' is the listing as it now stands on disk.
                    ResultFromFunction = ReadBrowser(IniElements.ElecIDV7Folder & "BrowserFromLocal.txt", LocCatalogList)

                    If Not ResultFromFunction = "OK" Then
                        RadMessageBox.Show(ResultFromFunction, "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error)
                        Exit Sub
                    End If


                    ResultFromFunction = CompareWebAndLocal()
                    If Not ResultFromFunction = "OK" Then
                        RadMessageBox.Show(ResultFromFunction, "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error)
                        Exit Sub
                    End If
                    GridView.DataSource = ResCatalogList
                    UpdateCounter()

        End Select

    End Sub

    ''' <summary>
    ''' Any CurrentProduct other than "ELECIDV7", including Nothing, gets the manufacturer caption
    ''' and a visible CatDate column.
    ''' </summary>
    Private Sub ChangeGrid()
        If CurrentProduct <> "ELECIDV7" Then
            Me.GridView.Columns("Name").HeaderText = "Fabricant"
            Me.GridView.Columns("CatDate").IsVisible = True
        Else
            Me.GridView.Columns("Name").HeaderText = "Configurateur"
            Me.GridView.Columns("CatDate").IsVisible = False
        End If
    End Sub

    ''' <summary>
    ''' Handles both single and double clicks, but acts only on data rows (RowIndex 0 or more) in
    ''' column 1. The entry is found in ResCatalogList by its Code. A row whose Checked cell reads
    ''' True becomes "NOTHING", and any other becomes "LOAD"; then the counter is refreshed.
    ''' </summary>
    Private Sub GridView_CellClick(ByVal sender As Object, ByVal e As Telerik.WinControls.UI.GridViewCellEventArgs) Handles _
        GridView.CellDoubleClick, GridView.CellClick
        Dim SelectedCode As String
        Dim SelectedCodeIndex As Int16
        Dim ProductCatalog As Description

        If e.RowIndex >= 0 _
            AndAlso e.ColumnIndex = 1 Then
            SelectedCode = GridView.CurrentRow.Cells("Code").Value
            SelectedCodeIndex = ResCatalogList.FindIndex(Function(x) x.Code = SelectedCode)
            ProductCatalog = ResCatalogList.Item(SelectedCodeIndex)

            If CBool(GridView.Rows(e.RowIndex).Cells("Checked").Value) = True Then
                ProductCatalog.Tag = "NOTHING"
            Else
                ProductCatalog.Tag = "LOAD"
            End If
            UpdateCounter()
        End If

    End Sub

    ''' <summary>
    ''' Counts every entry whose Tag contains "LOAD" and shows the count padded to three digits; for
    ''' example, 7 shows as "007" and 1234 as "1234".
    ''' </summary>
    Private Sub UpdateCounter()
        cntBaseToLoad = 0
        For Each item As Description In ResCatalogList
            If item.Tag.Contains("LOAD") Then
                cntBaseToLoad += 1
            End If
        Next
        lblcntBaseToLoad.Text = cntBaseToLoad.ToString("000")

    End Sub

    ''' <summary>
    ''' Gives the same count as UpdateCounter but only returns it, leaving cntBaseToLoad and the
    ''' label unchanged.
    ''' </summary>
    Private Function ProgressbarCalculation()
        'This function calculate the progress during download Or loading
        'It returns the number of elements To process in the grid
        Dim CounterWork As Int16 = 0

        For Each listitem As Description In ResCatalogList
            If listitem.Tag.Contains("LOAD") Then
                CounterWork += 1
            End If
        Next
        Return CounterWork

    End Function

    ''' <summary>
    ''' Applies only to the two tariff products and a non-empty CatDate cell. The stored value must
    ''' be eight digits in year, month, day order for ParseExact with the invariant culture. It is
    ''' displayed as day/month/year with slashes.
    ''' </summary>
    Private Sub GridView_CellFormatting(ByVal sender As Object, ByVal e As CellFormattingEventArgs) _
        Handles GridView.CellFormatting

        'This comes from grid view property changing cell formatting event
        If (CurrentProduct = "TARIFIDV7" Or CurrentProduct = "TARIFIDV7SQL") _
            AndAlso e.Column.Name = "CatDate" _
            AndAlso Not e.CellElement.Value Is Nothing Then
            Dim CurrentDate As Date = Date.ParseExact(e.CellElement.Value.ToString, "yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture)
            e.CellElement.Text = String.Format("{0:dd/MM/yyyy}", CurrentDate)
        End If
    End Sub

    ''' <summary>
    ''' Marks every entry selected and tagged "LOAD". MasterTemplate.Refresh makes the grid show
    ''' these changes to the bound objects, and UpdateCounter then recounts.
    ''' </summary>
    Private Sub btnSelectAll_Click(sender As Object, e As EventArgs) Handles btnSelectAll.Click
        For Each ProductCatalog As Description In ResCatalogList
            ProductCatalog.Selected = True
            ProductCatalog.Tag = "LOAD"
        Next
        GridView.MasterTemplate.Refresh()
        UpdateCounter()
    End Sub

    ''' <summary>
    ''' The reverse of select-all: every entry is unselected and tagged "NOTHING", so the counter
    ''' drops to 000.
    ''' </summary>
    Private Sub btnUnselectAll_Click(sender As Object, e As EventArgs) Handles btnUnselectAll.Click
        For Each ProductCatalog As Description In ResCatalogList
            ProductCatalog.Selected = False
            ProductCatalog.Tag = "NOTHING"
        Next
        GridView.MasterTemplate.Refresh()
        UpdateCounter()
    End Sub

    ''' <summary>
    ''' Entries whose icon Tag is "TOUPD" are selected and every other entry is cleared, so the
    ''' result replaces any earlier selection instead of adding to it.
    ''' </summary>
    Private Sub btnSelectMAJ_Click(sender As Object, e As EventArgs) Handles btnSelectMAJ.Click

        For Each ProductCatalog As Description In ResCatalogList
            If ProductCatalog.CatIcone.Tag = "TOUPD" Then
                ProductCatalog.Selected = True
                ProductCatalog.Tag = "LOAD"
            Else
                ProductCatalog.Selected = False
                ProductCatalog.Tag = "NOTHING"
            End If
        Next
        GridView.MasterTemplate.Refresh()
        UpdateCounter()
    End Sub

    ''' <summary>
    ''' Same as the update selection, but it keeps only entries whose icon Tag is "NEW".
    ''' </summary>
    Private Sub btnSelectNew_Click(sender As Object, e As EventArgs) Handles btnSelectNew.Click
        For Each ProductCatalog As Description In ResCatalogList
            If ProductCatalog.CatIcone.Tag = "NEW" Then
                ProductCatalog.Selected = True
                ProductCatalog.Tag = "LOAD"
            Else
                ProductCatalog.Selected = False
                ProductCatalog.Tag = "NOTHING"
            End If
        Next
        GridView.MasterTemplate.Refresh()
        UpdateCounter()
    End Sub
End Class
