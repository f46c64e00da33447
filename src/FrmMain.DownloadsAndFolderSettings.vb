Imports System.ComponentModel
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.Export
Imports Telerik.WinControls.Themes
Imports Telerik.WinControls.Data
Imports System.Data.SQLite
Imports System.IO
Imports Telerik.WinControls.Primitives
Imports Telerik.WinControls.Layouts
Imports System.Globalization.CultureInfo

Partial Public Class FrmMain
    Inherits Telerik.WinControls.UI.RadRibbonForm

    ''' <summary>
    ''' Runs through ResCatalogList in grid order and calls MixArticlesForSqlServer for each catalog
    ''' whose Tag contains "LOAD", selecting its grid row and advancing ProgressBar1 one step per
    ''' catalog. When the loop ends, whether it ran to the end or was stopped, RebatesFromWeb.qdbr
    ''' is deleted.
    ''' </summary>
    Private Sub DownloadTarifIDV7SQL()

        'Chargement d la base des tarifs 
        Dim Catalog As Description
        ' Counts every catalog, loaded or not, so it stays equal to the position of the matching
        ' row in GridView, whose DataSource is ResCatalogList.
        Dim index As Short

        ProgressBar1.Minimum = 0
        ProgressBar1.Value1 = 0

        UpdateCounter()
        ProgressBar1.Maximum = ProgressbarCalculation() + 1

        ' The same header list goes with every catalog's code to MixArticlesForSqlServer. It is
        ' built once, before the loop.
        Dim lstHeaders As New List(Of String)
        lstHeaders.Clear()
        lstHeaders.Add("ForcedSellingPricePerUnit")  'Tarif vente Force
        lstHeaders.Add("CurrencyOfForcedPrice")
        lstHeaders.Add("TakeForcedSellingPrice")  'Oui/Non  et commentaire
        lstHeaders.Add("EmbeddedExcel")    'Fichiers embarques 
        lstHeaders.Add("EmbeddedWord")    'fichiers Embarques 
        lstHeaders.Add("SetOfFields")
        lstHeaders.Add("MaterialKindID") 'C'est les elements du 
        lstHeaders.Add("Rebate")
        lstHeaders.Add("CoefficientMT")  'coefficient multiplicateur N°1
        lstHeaders.Add("ForcedSellingCoefficientMT")  'coefficient multiplicateur N°2
        lstHeaders.Add("ForcedSellingPricePerUnitMT")  'Tarif vente Force
        lstHeaders.Add("CurrencyOfForcedPriceMT")
        lstHeaders.Add("TakeForcedSellingPriceMT")  'Oui/Non  et commentaire

        'Ces elements sont affectes a la base temps
        lstHeaders.Add("TimePerUnit")
        lstHeaders.Add("TimeKindID")

        index = 0
        For Each Catalog In ResCatalogList
            ' Contains is case-sensitive, so only the exact text "LOAD" inside the tag picks a
            ' catalog.
            If Catalog.Tag.Contains("LOAD") Then
                ' Scrolls so that five rows stay above the selected one. For example, index 12
                ' scrolls to row 7, and the first six rows never scroll.
                If index > 5 Then
                    GridView.TableElement.ScrollToRow(index - 5)
                End If
                GridView.Rows(index).IsSelected = True
                ProgressBar1.Value1 += 1
                Dim Origin As String = Catalog.Code
                ProgressBar1.Text = "CHARGEMENT DU FABRICANT " & Catalog.Name
                ProgressBar1.Refresh()
                ' Lets the progress text and row selection paint before the mix blocks the UI
                ' thread.
                System.Windows.Forms.Application.DoEvents()

                'Le mixage
                ResultFromFunction = MixArticlesForSqlServer(Origin, lstHeaders)

                ' Yes jumps to Suivant, past the reset below, so the failed catalog keeps its LOAD
                ' tag and icon. No leaves the loop, and the rebates file is still deleted
                ' afterwards.
                If ResultFromFunction <> "OK" Then
                    If RadMessageBox.Show("UNE ERREUR C'EST PRODUITE." & dblcrlf & "Voulez-vous continuer ?", "WIN ID", MessageBoxButtons.YesNo, RadMessageIcon.Error, ResultFromFunction) = Windows.Forms.DialogResult.Yes Then
                        GoTo Suivant
                    Else
                        Exit For
                    End If
                End If

            End If
            'MAJ de l'affectation dans l'application
            Catalog.CatIcone = My.Resources.NothingBase
            ' This reset also runs for catalogs that were never tagged LOAD. Only a failure
            ' answered with Yes skips it.
            Catalog.Selected = False
            Catalog.Tag = "NOTHING"
            GridView.MasterTemplate.Refresh()
Suivant:    index += 1
        Next
        ' Deleted after every run, including one stopped with No, so the next run never finds this
        ' file left over.
        If System.IO.File.Exists(IniElements.TarifV7Folder & "RebatesFromWeb.qdbr") Then
            File.Delete(IniElements.TarifV7Folder & "RebatesFromWeb.qdbr")
        End If

        ProgressBar1.Text = "FIN DE TELECHARGEMENT"
        ProgressBar1.Value1 = 0
        ProgressBar2.Value1 = 0
        ProgressBar2.Text = Nothing
    End Sub

    ''' <summary>
    ''' Handles each catalog tagged LOAD in turn. It deletes the old GRP, downloads the numbered
    ''' chunks, reassembles and unzips them, renames Code.GRP to Name.GRP, applies equivalences when
    ''' Equiv_V2.xlsx exists, optionally transfers to SQL Server, and records the catalog in
    ''' LocCatalogList and BrowserFromLocal.txt. It then refreshes the time base in the tariff
    ''' folder, backing up the current one first. Every abort jumps to EndOfDownload, which puts the
    ''' backup back if one still exists.
    ''' </summary>
    Private Sub DownloadELECIDV7()

        'Chargement d la base des tarifs 
        Dim cnt As Integer
        Dim Catalog As Description
        Dim index As Short
        Dim BaseTemps As Boolean

        ProgressBar1.Minimum = 0
        ProgressBar1.Value1 = 0

        UpdateCounter()
        ProgressBar1.Maximum = cntBaseToLoad + 2
        ProgressBar1.Value1 = 0

        ' Clears every file whose name contains ".zip." from the ElecID folder once per run,
        ' before any catalog is processed.
        For Each fl In System.IO.Directory.GetFiles(IniElements.ElecIDV7Folder, "*.zip.*")
            File.Delete(fl)
        Next

        'Efface l'equiv LogV7
        If System.IO.File.Exists(AppDataFolderForWinID & "\Equiv_LogV7.txt") Then
            File.Delete(AppDataFolderForWinID & "\Equiv_LogV7.txt")
        End If

        index = 0
        For Each Catalog In ResCatalogList
            ' Any exception not handled inside this block shows the message below and ends the
            ' whole run, not just this catalog.
            Try
                If Catalog.Tag.Contains("LOAD") Then
                    If index > 5 Then
                        GridView.TableElement.ScrollToRow(index - 5)
                    End If
                    GridView.Rows(index).IsSelected = True
                    'DOWNLOAD
                    'D'abord on efface l'ancien fichier
                    Try
                        If System.IO.File.Exists(IniElements.ElecIDV7Folder & Catalog.Name & ".GRP") Then
                            File.Delete(IniElements.ElecIDV7Folder & Catalog.Name & ".GRP")
                        End If
                    Catch ex As Exception
                        RadMessageBox.Show("ERREUR SUR LE FICHIER")
                    End Try
                    ProgressBar1.Text = "CHARGEMENT DE " & Catalog.Name
                    ProgressBar1.Refresh()
                    ProgressBar1.Value1 += 1
                    ProgressBar1.Value2 = 0
                    ' Chunks are numbered from 1. For a code "ABC" with 3 chunks, ABC_1.htm to
                    ' ABC_3.htm are fetched into ABC_1.zip to ABC_3.zip, and Reassemble then
                    ' builds ABC.zip from the chunk count and the two chunk sizes.
                    For cnt = 1 To Catalog.NumberOfChunks
                        ProgressBar2.Maximum = Catalog.NumberOfChunks
                        ProgressBar2.Value1 = cnt
                        ProgressBar2.Text = "Chargement partie " & CStr(cnt) & "/" & CStr(Catalog.NumberOfChunks)
                        ProgressBar2.Refresh()
                        System.Windows.Forms.Application.DoEvents()
                        ResultFromFunction = DownloadFile(IniElements.WebAdressForElecID & Catalog.Code & "_" & CStr(cnt) & ".htm", IniElements.ElecIDV7Folder & Catalog.Code & "_" & CStr(cnt) & ".zip", False, False)
                        ' Yes skips the rest of this catalog, which keeps its LOAD tag. No jumps
                        ' to EndOfDownload, so the time base is not refreshed in this run.
                        If ResultFromFunction <> "OK" Then
                            If RadMessageBox.Show("ERREUR DE CHARGEMENT" & vbCrLf & "Voulez-vous continuer ?", "ERROR", MessageBoxButtons.YesNo, RadMessageIcon.Error, ResultFromFunction) = Windows.Forms.DialogResult.Yes Then
                                GoTo Suivant
                            Else
                                GoTo EndOfDownload
                            End If
                        End If
                    Next
                    ' Depends on every chunk from 1 to NumberOfChunks having been downloaded into
                    ' the folder under the Code_n.zip names above.
                    ResultFromFunction = Reassemble(IniElements.ElecIDV7Folder & Catalog.Code & ".zip", Catalog.NumberOfChunks, Catalog.ChunkSize, Catalog.LastChunkSize)
                    If ResultFromFunction <> "OK" Then
                        If RadMessageBox.Show("ERREUR DE REASSEMBLAGE DES FICHERS" & vbCrLf & "Voulez-vous continuer ?", "ERROR", MessageBoxButtons.YesNo, RadMessageIcon.Error, ResultFromFunction) = Windows.Forms.DialogResult.Yes Then
                            GoTo Suivant
                        Else
                            GoTo EndOfDownload
                        End If
                    End If

                    'Unzip on archive
                    ResultFromFunction = Functions.UnzipFile(IniElements.ElecIDV7Folder & Catalog.Code & ".zip", IniElements.ElecIDV7Folder)
                    ' Unzipping must produce Code.GRP in the ElecID folder, because the rename
                    ' below looks for exactly that name.
                    If ResultFromFunction <> "OK" Then
                        If RadMessageBox.Show("ERREUR DE DECOMPRESSION" & vbCrLf & "Voulez-vous continuer ?", "ERREUR", MessageBoxButtons.YesNo, RadMessageIcon.Error, ResultFromFunction) = Windows.Forms.DialogResult.Yes Then
                            GoTo Suivant
                        Else
                            GoTo EndOfDownload
                        End If
                    End If

                    'Renommage du fichier
                    My.Computer.FileSystem.RenameFile(IniElements.ElecIDV7Folder & Catalog.Code & ".GRP", Catalog.Name & ".GRP")
                    ' RenameFile keeps the file in its folder and takes only the new name. The
                    ' catalog is then stored as Name.GRP, the name deleted at the start of each
                    ' catalog and passed to ApplyEquiv_V7.
                    If System.IO.File.Exists(IniElements.ElecIDV7Folder & Catalog.Code & ".zip") Then
                        File.Delete(IniElements.ElecIDV7Folder & Catalog.Code & ".zip")
                    End If

                    ' Equivalences are applied only when the table exists. A failure shows an
                    ' OK-only message and skips this catalog, which is then neither transferred
                    ' nor added to LocCatalogList.
                    If System.IO.File.Exists(IniElements.ElecIDV7Folder & "Equiv_V2.xlsx") Then
                        ProgressBar1.Text = "TRAITEMENT DES EQUIVALENCES POUR " & Catalog.Name
                        ProgressBar1.Refresh()
                        System.Windows.Forms.Application.DoEvents()
                        ResultFromFunction = Functions.ApplyEquiv_V7(IniElements.ElecIDV7Folder & Catalog.Name & ".GRP")
                        If ResultFromFunction <> "OK" Then
                            RadMessageBox.Show("ERREUR EQUIVALENCES ", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Error, ResultFromFunction)
                            GoTo Suivant
                        End If

                    End If

                    'Le comptage
                    Functions.CountBaseToLoadInGrid(GridView)


                    'Le transfert SQL SERVER
                    'V7
                    If IniElements.TransferElecIDV7 = True Then
                        ProgressBar1.Text = "TRANSFERT SQL SERVER DE " & Catalog.Name
                        ProgressBar1.Refresh()
                        ResultFromFunction = TransfertElecIDV7(Catalog.Name, Catalog.Code)
                        ' The message asks no question, but Yes still skips to the next catalog
                        ' and No ends the run.
                        If ResultFromFunction <> "OK" Then
                            If RadMessageBox.Show("ERREUR DE TRANSFERT", "WIN ID", MessageBoxButtons.YesNo, RadMessageIcon.Error, ResultFromFunction) = Windows.Forms.DialogResult.Yes Then
                                GoTo Suivant
                            Else
                                GoTo EndOfDownload
                            End If
                        End If
                    End If

                    'Updating List
                    Dim indexOfItem As Short = LocCatalogList.FindIndex(Function(x) x.Code = Catalog.Code)
                    ' FindIndex returns -1 for a code not yet listed. A new catalog is appended
                    ' whole, while for a known code only Version is updated.
                    If indexOfItem = -1 Then
                        LocCatalogList.Add(Catalog)
                    Else
                        LocCatalogList(indexOfItem).Version = Catalog.Version
                    End If
                    ' OrderBy returns a new list, so LocCatalogList is replaced by a copy sorted
                    ' by Code after every catalog.
                    LocCatalogList = LocCatalogList.OrderBy(Function(x) x.Code).ToList

                    ' Rewritten after every catalog, so a run stopped later still leaves the
                    ' catalogs finished so far listed in BrowserFromLocal.txt.
                    Functions.WriteBrowser(IniElements.ElecIDV7Folder & "BrowserFromLocal.txt", LocCatalogList)
                    'MAJ de l'affectation dans l'application
                    Catalog.CatIcone = My.Resources.NothingBase
                    Catalog.Selected = False
                    Catalog.Tag = "NOTHING"
                    GridView.MasterTemplate.Refresh()
                End If
            Catch ex As Exception
                ' Jumps to EndOfDownload, skipping the remaining catalogs and the time base.
                RadMessageBox.Show("UNE ERREUR INNATENDUE C'EST PRODUITE." & vbCrLf & "Voir les détails", "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error, ex.Message & vbCrLf & "Recommencez l'opération. si l'erreur se reproduit :" & SupportMessage)
                GoTo EndOfDownload
            End Try

' Reached by normal flow, by every "continue" answer, and for catalogs not tagged LOAD.
Suivant:    index += 1
        Next

        'Chargement de la base TEMPS
        BaseTemps = False
        ProgressBar1.Text = "Chargement de la base temps"
        System.Windows.Forms.Application.DoEvents()
        ' A backup left by an earlier run is removed first, so the rename below cannot meet an
        ' existing Base Temps_Old.qdb.
        If System.IO.File.Exists(IniElements.TarifV7Folder & "Base Temps_Old.qdb") Then
            File.Delete(IniElements.TarifV7Folder & "Base Temps_Old.qdb")
        End If
        If System.IO.File.Exists(IniElements.TarifV7Folder & "\Base temps.htm") Then
            File.Delete(IniElements.TarifV7Folder & "\Base temps.htm")
        End If
        If System.IO.File.Exists(IniElements.TarifV7Folder & "\Base temps.zip") Then
            File.Delete(IniElements.TarifV7Folder & "\Base temps.zip")
        End If
        ' The current base is moved aside rather than deleted. BaseTemps records that a base
        ' existed, which decides both the mix below and whether EndOfDownload has anything to
        ' restore.
        If System.IO.File.Exists(IniElements.TarifV7Folder & "Base temps.qdb") Then
            My.Computer.FileSystem.RenameFile(IniElements.TarifV7Folder & "Base temps.qdb", "Base Temps_Old.qdb")
            BaseTemps = True
        End If

        ' The time base is fetched straight into Base temps.qdb as one file. Unlike the catalog
        ' chunks, its last argument is True.
        ResultFromDownload = DownloadFile(IniElements.WebAdressForElecID & "Base temps.htm", IniElements.TarifV7Folder & "Base temps.qdb", False, True)
        ' On failure the backup made above is copied back at EndOfDownload.
        If ResultFromDownload <> "OK" Then
            RadMessageBox.Show("Erreur de chargement de la base temps : " & ResultFromDownload, "Erreur")
            GoTo EndOfDownload
        Else
            If System.IO.File.Exists(IniElements.TarifV7Folder & "Base temps.zip") Then
                File.Delete(IniElements.TarifV7Folder & "Base temps.zip")
            End If
            If System.IO.File.Exists(IniElements.TarifV7Folder & "Base temps.htm") Then
                File.Delete(IniElements.TarifV7Folder & "Base temps.htm")
            End If

            'Code pour le mix basetemps
            If BaseTemps Then
                Dim Header As New List(Of String)
                Header.Add("TimeKindID")
                Header.Add("CoefficientWF")
                Header.Add("ForcedSellingCoefficientWF")
                Header.Add("ForcedSellingPricePerUnitWF")
                Header.Add("CurrencyOfForcedPriceWF")
                'Le mixages 
                If BaseTemps Then
                    ' The downloaded base is passed first and the backup second. The lines after a
                    ' successful mix keep the backup file, not the download.
                    ResultFromFunction = MixArticlesForSqlite(IniElements.TarifV7Folder & "Base temps.qdb", IniElements.TarifV7Folder & "Base Temps_Old.qdb", Header)
                    If ResultFromFunction <> "OK" Then
                        RadMessageBox.Show("ERREUR DE MIXAGE DE LA BASE TEMPS", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Error, ResultFromFunction)
                        GoTo EndOfDownload
                    End If
                End If

                ' After the mix, the downloaded file is discarded and the backup is renamed back
                ' to Base temps.qdb. The backup name then no longer exists, so EndOfDownload
                ' restores nothing.
                If System.IO.File.Exists(IniElements.TarifV7Folder & "Base temps.qdb") Then
                    File.Delete(IniElements.TarifV7Folder & "Base temps.qdb")
                End If
                If System.IO.File.Exists(IniElements.TarifV7Folder & "Base Temps_Old.qdb") Then
                    My.Computer.FileSystem.RenameFile(IniElements.TarifV7Folder & "Base Temps_Old.qdb", "Base temps.qdb")
                End If
            End If

            ' Runs after every successful time-base download, whether or not a mix took place. A
            ' transfer failure leaves the new base in place.
            If IniElements.TransferElecIDV7 = True Then
                ProgressBar1.Text = "TRANSFERT DE LA BASE TEMPS VERS SQL SERVER"
                ProgressBar1.Refresh()
                ResultFromFunction = Functions.TransfertBaseTemps()
                If ResultFromFunction <> "OK" Then
                    RadMessageBox.Show("ERREUR DE TRANSFERT", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Error, ResultFromFunction)
                    GoTo EndOfDownload
                End If

            End If
        End If
EndOfDownload:
        ' A failed download or mix of the time base puts the user's base back.
        If System.IO.File.Exists(IniElements.TarifV7Folder & "Base Temps_Old.qdb") Then
            File.Copy(IniElements.TarifV7Folder & "Base Temps_Old.qdb", IniElements.TarifV7Folder & "Base temps.qdb", True)
            File.Delete(IniElements.TarifV7Folder & "Base Temps_Old.qdb")
        End If
        ProgressBar1.Text = "FIN DE TELECHARGEMENT"
        ProgressBar1.Value1 = 0
        ProgressBar2.Value1 = 0
        ProgressBar2.Text = Nothing
    End Sub

    Private Sub btnEquiv_Click(sender As Object, e As EventArgs)
        Dim frmEquiv As New FrmEquiv
        frmEquiv.ShowDialog()

    End Sub

    Private Sub btnDeleteEquiv_Click(sender As Object, e As EventArgs)
        'Destruction de la table d'equivaelnce
        If System.IO.File.Exists(IniElements.ElecIDV7Folder & "Equiv_V2.xlsx") Then
            If RadMessageBox.Show("DESTRUCTION DE LA TABLE D'EQUIVALENCE." & dblcrlf & "Voulez-vous continuer ?", "WIN ID", MessageBoxButtons.YesNo, RadMessageIcon.Question) = Windows.Forms.DialogResult.Yes Then
                System.IO.File.Delete(IniElements.ElecIDV7Folder & "Equiv_V2.xlsx")
            End If
        Else
            RadMessageBox.Show("LA TABLE D'EQUIVALENCE N'EXISTE PAS", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Exclamation)
        End If
    End Sub

    Private Sub btnManageRebates_Click(sender As Object, e As EventArgs) Handles btnManageRebates.Click
        Dim frmManageRebates As New FrmManageRebates
        frmManageRebates.ShowDialog()

    End Sub

    ''' <summary>
    ''' Entering the backstage view clears the flag, so it reflects only edits made after that
    ''' point.
    ''' </summary>
    Private Sub RadRibbonBarBackstageView1_Enter(sender As Object, e As EventArgs) Handles RadRibbonBarBackstageView1.Enter
        SomethingAsChanged = False
    End Sub

    ''' <summary>
    ''' A trailing backslash is added because file names are appended straight to this folder.
    ''' Replace collapses the doubled separator of a root: "C:\" becomes "C:\\" and then "C:\".
    ''' </summary>
    Private Sub btnTarifsV7_Click(sender As Object, e As EventArgs) Handles btnTarifsV7.Click
        Dim FolderV7 As New System.Windows.Forms.FolderBrowserDialog()
        FolderV7.Description = "Répertoire des tarifs V7"
        FolderV7.SelectedPath = IniElements.TarifV7Folder

        If FolderV7.ShowDialog() = DialogResult.OK Then
            IniElements.TarifV7Folder = FolderV7.SelectedPath & "\"
            IniElements.TarifV7Folder = IniElements.TarifV7Folder.Replace("\\", "\")
            txtTarifsV7.Text = IniElements.TarifV7Folder
            SomethingAsChanged = True
        End If

    End Sub

    Private Sub txtTarifsV7_Leave(sender As Object, e As EventArgs) Handles txtTarifsV7.Leave
        ' Keeps the stored folder ending with a separator, as the file paths built elsewhere need.
        ' An empty box becomes "\".
        If Not txtTarifsV7.Text.EndsWith("\") Then
            txtTarifsV7.Text = txtTarifsV7.Text & "\"
        End If
        IniElements.TarifV7Folder = txtTarifsV7.Text
        SomethingAsChanged = True
    End Sub

    ''' <summary>
    ''' Same handling as the tariff folder button. Here it is the ElecID folder, used for GRP files,
    ''' chunks, Equiv_V2.xlsx and BrowserFromLocal.txt.
    ''' </summary>
    Private Sub btnElecIDV7_Click(sender As Object, e As EventArgs) Handles btnElecIDV7.Click
        Dim FolderV7 As New System.Windows.Forms.FolderBrowserDialog()
        FolderV7.Description = "Répertoire Elec ID V7"
        FolderV7.SelectedPath = IniElements.ElecIDV7Folder

        If FolderV7.ShowDialog() = DialogResult.OK Then
            IniElements.ElecIDV7Folder = FolderV7.SelectedPath & "\"
            IniElements.ElecIDV7Folder = IniElements.ElecIDV7Folder.Replace("\\", "\")
            txtElecIDV7.Text = IniElements.ElecIDV7Folder
            SomethingAsChanged = True
        End If

    End Sub

    Private Sub txtElecIDV7_Leave(sender As Object, e As EventArgs) Handles txtElecIDV7.Leave
        If Not txtElecIDV7.Text.EndsWith("\") Then
            txtElecIDV7.Text = txtElecIDV7.Text & "\"
        End If
        IniElements.ElecIDV7Folder = txtElecIDV7.Text
        SomethingAsChanged = True

    End Sub

    ''' <summary>
    ''' These set-of-field and header boxes are stored only on Leave, and nothing here rebuilds or
    ''' tests anything.
    ''' </summary>
    Private Sub txtOriginalMTSetOfField_Leave(sender As Object, e As EventArgs) Handles txtOriginalMTSetOfField.Leave
        IniElements.OriginalMTSetOfField = txtOriginalMTSetOfField.Text
        SomethingAsChanged = True

    End Sub

    Private Sub txtDestinationMTSetOfField_Leave(sender As Object, e As EventArgs) Handles txtDestinationMTSetOfField.Leave
        IniElements.DestinationMTSetOfField = txtDestinationMTSetOfField.Text
        SomethingAsChanged = True

    End Sub

    Private Sub txtMTOriginalHeader_Leave(sender As Object, e As EventArgs) Handles txtMTOriginalHeader.Leave
        IniElements.OriginalMTHeader = txtMTOriginalHeader.Text
        SomethingAsChanged = True

    End Sub

    Private Sub txtMTDestinationHeader_Leave(sender As Object, e As EventArgs) Handles txtMTDestinationHeader.Leave
        IniElements.DestinationMTHeader = txtMTDestinationHeader.Text
        SomethingAsChanged = True

    End Sub

    ''' <summary>
    ''' CheckedChanged also fires when FillBackStageView assigns a different value. Loading the page
    ''' can therefore set SomethingAsChanged, unlike chkDeleteOldTarif, which checks
    ''' IamInInitialisation.
    ''' </summary>
    Private Sub chkApplyMTCorrespondance_CheckedChanged(sender As Object, e As EventArgs) Handles chkApplyMTCorrespondance.CheckedChanged
        IniElements.ApplyMTCorrespondance = chkApplyMTCorrespondance.Checked
        SomethingAsChanged = True

    End Sub

    Private Sub txtOriginalWFSetOfField_Leave(sender As Object, e As EventArgs) Handles txtOriginalWFSetOfField.Leave
        IniElements.OriginalWFSetOfField = txtOriginalWFSetOfField.Text
        SomethingAsChanged = True

    End Sub

    Private Sub txtDestinationWFSetOfField_Leave(sender As Object, e As EventArgs) Handles txtDestinationWFSetOfField.Leave
        IniElements.DestinationWFSetOfField = txtDestinationWFSetOfField.Text
        SomethingAsChanged = True

    End Sub

    Private Sub txtWFDestinationHeader_Leave(sender As Object, e As EventArgs) Handles txtWFDestinationHeader.Leave
        IniElements.DestinationWFHeader = txtWFDestinationHeader.Text
        SomethingAsChanged = True

    End Sub

    Private Sub txtWFOriginalHeader_Leave(sender As Object, e As EventArgs) Handles txtWFOriginalHeader.Leave
        IniElements.OriginalWFHeader = txtWFOriginalHeader.Text
        SomethingAsChanged = True

    End Sub

    Private Sub chkApplyWFCorrespondance_CheckedChanged(sender As Object, e As EventArgs) Handles chkApplyWFCorrespondance.CheckedChanged
        IniElements.ApplyWFCorrespondance = chkApplyWFCorrespondance.Checked
        SomethingAsChanged = True

    End Sub

    ''' <summary>
    ''' Resets the tariff address to the public one and clears the web credentials in both the boxes
    ''' and the settings.
    ''' </summary>
    Private Sub btnWebAdressV7Public_Click(sender As Object, e As EventArgs) Handles btnWebAdressV7Public.Click
        txtWebTarifIDV7.Text = "http://tarif.example/tarifidV7/"
        IniElements.WebAdressForTarif = txtWebTarifIDV7.Text
        txtWebUserForTarif.Text = Nothing
        txtWebPassForTarif.Text = Nothing
        IniElements.WebUserForTarif = Nothing
        IniElements.WebPassForTarif = Nothing
        SomethingAsChanged = True

    End Sub

    ''' <summary>
    ''' The address gets a trailing "/" so that "Browser.htm" appended to it forms the test URL.
    ''' </summary>
    Private Sub btnTestWebAdress_Click(sender As Object, e As EventArgs) Handles btnTestWebAdress.Click
        Dim res As String
        If Not txtWebTarifIDV7.Text.EndsWith("/") Then
            txtWebTarifIDV7.Text = txtWebTarifIDV7.Text & "/"
        End If
        ' Address and credentials are stored before the test and stay stored even if it fails, but
        ' SomethingAsChanged is not set here.
        IniElements.WebAdressForTarif = txtWebTarifIDV7.Text
        IniElements.WebUserForTarif = txtWebUserForTarif.Text
        IniElements.WebPassForTarif = txtWebPassForTarif.Text
        res = TestWebAddress(txtWebTarifIDV7.Text & "Browser.htm")
        ' The result is compared in upper case, so any casing of "ok" counts as success.
        If res.ToUpper = "OK" Then
            RadMessageBox.Show("Adresse valide", "Info", MessageBoxButtons.OK, RadMessageIcon.Info)
        Else
            RadMessageBox.Show(res, "error", MessageBoxButtons.OK, RadMessageIcon.Error)
        End If
    End Sub

    Private Sub txtWebTarifIDV7_Leave(sender As Object, e As EventArgs) Handles txtWebTarifIDV7.Leave
        ' Stored as typed. The trailing "/" is added only by the test button.
        IniElements.WebAdressForTarif = txtWebTarifIDV7.Text
        SomethingAsChanged = True
    End Sub

    Private Sub txtWebUserForTarif_Leave(sender As Object, e As EventArgs) Handles txtWebUserForTarif.Leave
        IniElements.WebUserForTarif = txtWebUserForTarif.Text
        SomethingAsChanged = True
    End Sub

    Private Sub txtWebPassForTarif_Leave(sender As Object, e As EventArgs) Handles txtWebPassForTarif.Leave
        IniElements.WebPassForTarif = txtWebPassForTarif.Text
        SomethingAsChanged = True
    End Sub

    ''' <summary>
    ''' Leaving the server or database box only rebuilds the tariff connection string. The server is
    ''' contacted only through the Validate button.
    ''' </summary>
    Private Sub txtTarifV7Server_Leave(sender As Object, e As EventArgs) Handles txtTarifV7Server.Leave
        IniElements.TarifV7_DB_Server = txtTarifV7Server.Text
        InitConnexionsTarifs(False)
        SomethingAsChanged = True
    End Sub

    Private Sub txtTarifV7DBName_Leave(sender As Object, e As EventArgs) Handles txtTarifV7DBName.Leave
        IniElements.TarifV7_DB_Name = txtTarifV7DBName.Text
        InitConnexionsTarifs(False)
        SomethingAsChanged = True
    End Sub


End Class
