<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmMain
    Inherits Telerik.WinControls.UI.RadRibbonForm

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.RbnMain = New Telerik.WinControls.UI.RadRibbonBar()
        Me.RibbonTab1 = New Telerik.WinControls.UI.RibbonTab()
        Me.RibbonTab2 = New Telerik.WinControls.UI.RibbonTab()
        Me.RadRibbonBarGroup4 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.lstProducts = New Telerik.WinControls.UI.RadDropDownListElement()
        Me.RadRibbonBarGroup1 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.grpRefreshGrid = New Telerik.WinControls.UI.RadRibbonBarButtonGroup()
        Me.RadButtonElement1 = New Telerik.WinControls.UI.RadButtonElement()
        Me.GrpSelect = New Telerik.WinControls.UI.RadRibbonBarButtonGroup()
        Me.grpSelect1 = New Telerik.WinControls.UI.RadRibbonBarButtonGroup()
        Me.btnSelectAll = New Telerik.WinControls.UI.RadButtonElement()
        Me.btnUnselectAll = New Telerik.WinControls.UI.RadButtonElement()
        Me.grpSelect2 = New Telerik.WinControls.UI.RadRibbonBarButtonGroup()
        Me.btnSelectMAJ = New Telerik.WinControls.UI.RadButtonElement()
        Me.btnSelectNew = New Telerik.WinControls.UI.RadButtonElement()
        Me.grpDownload = New Telerik.WinControls.UI.RadRibbonBarButtonGroup()
        Me.btnDownload = New Telerik.WinControls.UI.RadButtonElement()
        Me.RadRibbonBarButtonGroup1 = New Telerik.WinControls.UI.RadRibbonBarButtonGroup()
        Me.btnLoadList = New Telerik.WinControls.UI.RadButtonElement()
        Me.btnSaveList = New Telerik.WinControls.UI.RadButtonElement()
        Me.RadRibbonBarGroup2 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadRibbonBarButtonGroup2 = New Telerik.WinControls.UI.RadRibbonBarButtonGroup()
        Me.btnDeleteOldTarifs = New Telerik.WinControls.UI.RadButtonElement()
        Me.BtnDeleteTarif = New Telerik.WinControls.UI.RadButtonElement()
        Me.RadRibbonBarButtonGroup8 = New Telerik.WinControls.UI.RadRibbonBarButtonGroup()
        Me.btnObsolete = New Telerik.WinControls.UI.RadButtonElement()
        Me.RadRibbonBarButtonGroup3 = New Telerik.WinControls.UI.RadRibbonBarButtonGroup()
        Me.btnManageRebates = New Telerik.WinControls.UI.RadButtonElement()
        Me.RadRibbonBarButtonGroup4 = New Telerik.WinControls.UI.RadRibbonBarButtonGroup()
        Me.btnDefaultLayout = New Telerik.WinControls.UI.RadButtonElement()
        Me.RadRibbonBarGroup3 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadRibbonBarButtonGroup5 = New Telerik.WinControls.UI.RadRibbonBarButtonGroup()
        Me.RadRibbonBarButtonGroup6 = New Telerik.WinControls.UI.RadRibbonBarButtonGroup()
        Me.btnEditEquiv = New Telerik.WinControls.UI.RadButtonElement()
        Me.RadRibbonBarButtonGroup7 = New Telerik.WinControls.UI.RadRibbonBarButtonGroup()
        Me.btnDeleteEquiv = New Telerik.WinControls.UI.RadButtonElement()
        Me.RadRibbonBarBackstageView1 = New Telerik.WinControls.UI.RadRibbonBarBackstageView()
        Me.BackstageTabItem1 = New Telerik.WinControls.UI.BackstageTabItem()
        Me.BackstageTabItem2 = New Telerik.WinControls.UI.BackstageTabItem()
        Me.BackstageViewPage1 = New Telerik.WinControls.UI.BackstageViewPage()
        Me.BackstageViewPage2 = New Telerik.WinControls.UI.BackstageViewPage()
        Me.RadLabel17 = New Telerik.WinControls.UI.RadLabel()
        Me.RadGroupBox1 = New Telerik.WinControls.UI.RadGroupBox()
        Me.RadLabel1 = New Telerik.WinControls.UI.RadLabel()
        Me.txtTarifsV7 = New Telerik.WinControls.UI.RadTextBox()
        Me.btnTarifsV7 = New Telerik.WinControls.UI.RadButton()
        Me.RadLabel2 = New Telerik.WinControls.UI.RadLabel()
        Me.txtElecIDV7 = New Telerik.WinControls.UI.RadTextBox()
        Me.btnElecIDV7 = New Telerik.WinControls.UI.RadButton()
        Me.RadLabel3 = New Telerik.WinControls.UI.RadLabel()
        Me.RadGroupBox3 = New Telerik.WinControls.UI.RadGroupBox()
        Me.RadLabel4 = New Telerik.WinControls.UI.RadLabel()
        Me.txtWebTarifIDV7 = New Telerik.WinControls.UI.RadTextBox()
        Me.btnWebAdressV7Public = New Telerik.WinControls.UI.RadButton()
        Me.btnTestWebAdress = New Telerik.WinControls.UI.RadButton()
        Me.RadLabel5 = New Telerik.WinControls.UI.RadLabel()
        Me.txtWebUserForTarif = New Telerik.WinControls.UI.RadTextBox()
        Me.RadLabel6 = New Telerik.WinControls.UI.RadLabel()
        Me.txtWebPassForTarif = New Telerik.WinControls.UI.RadTextBox()
        Me.RadGroupBox5 = New Telerik.WinControls.UI.RadGroupBox()
        Me.RadLabel15 = New Telerik.WinControls.UI.RadLabel()
        Me.txtTimeOutSqlCmd = New Telerik.WinControls.UI.RadTextBox()
        Me.chkDeleteOldTarif = New Telerik.WinControls.UI.RadCheckBox()
        Me.RadGroupBox2 = New Telerik.WinControls.UI.RadGroupBox()
        Me.RadLabel9 = New Telerik.WinControls.UI.RadLabel()
        Me.txtTarifV7Server = New Telerik.WinControls.UI.RadTextBox()
        Me.RadLabel10 = New Telerik.WinControls.UI.RadLabel()
        Me.txtTarifV7DBName = New Telerik.WinControls.UI.RadTextBox()
        Me.pnlAuthTypeTarifs = New Telerik.WinControls.UI.RadPanel()
        Me.rbtTarifsAuthWin = New Telerik.WinControls.UI.RadRadioButton()
        Me.rbtTarifsAuthSql = New Telerik.WinControls.UI.RadRadioButton()
        Me.RadLabel7 = New Telerik.WinControls.UI.RadLabel()
        Me.txtTarifV7DbUser = New Telerik.WinControls.UI.RadTextBox()
        Me.RadLabel8 = New Telerik.WinControls.UI.RadLabel()
        Me.txtTarifV7DbPass = New Telerik.WinControls.UI.RadTextBox()
        Me.btnValidateTarifsV7DB = New Telerik.WinControls.UI.RadButton()
        Me.RadGroupBox4 = New Telerik.WinControls.UI.RadGroupBox()
        Me.RadLabel11 = New Telerik.WinControls.UI.RadLabel()
        Me.txtElecIDV7Server = New Telerik.WinControls.UI.RadTextBox()
        Me.RadLabel12 = New Telerik.WinControls.UI.RadLabel()
        Me.txtElecIDV7DBName = New Telerik.WinControls.UI.RadTextBox()
        Me.pnlAuthTypeElecID = New Telerik.WinControls.UI.RadPanel()
        Me.rbtElecIDV7AuthWin = New Telerik.WinControls.UI.RadRadioButton()
        Me.rbtElecIDV7AuthSql = New Telerik.WinControls.UI.RadRadioButton()
        Me.RadLabel13 = New Telerik.WinControls.UI.RadLabel()
        Me.txtELecIDV7DbUser = New Telerik.WinControls.UI.RadTextBox()
        Me.RadLabel14 = New Telerik.WinControls.UI.RadLabel()
        Me.txtElecIDV7DbPass = New Telerik.WinControls.UI.RadTextBox()
        Me.btnValidateElecIDV7DB = New Telerik.WinControls.UI.RadButton()
        Me.chkTransferElecIDV7 = New Telerik.WinControls.UI.RadCheckBox()
        Me.RadGroupBox6 = New Telerik.WinControls.UI.RadGroupBox()
        Me.RadLabel16 = New Telerik.WinControls.UI.RadLabel()
        Me.chkApplyMTCorrespondance = New System.Windows.Forms.CheckBox()
        Me.RadLabel18 = New Telerik.WinControls.UI.RadLabel()
        Me.txtOriginalMTSetOfField = New Telerik.WinControls.UI.RadTextBox()
        Me.RadLabel19 = New Telerik.WinControls.UI.RadLabel()
        Me.txtDestinationMTSetOfField = New Telerik.WinControls.UI.RadTextBox()
        Me.RadLabel20 = New Telerik.WinControls.UI.RadLabel()
        Me.txtMTOriginalHeader = New Telerik.WinControls.UI.RadTextBox()
        Me.RadLabel22 = New Telerik.WinControls.UI.RadLabel()
        Me.txtMTDestinationHeader = New Telerik.WinControls.UI.RadTextBox()
        Me.RadLabel21 = New Telerik.WinControls.UI.RadLabel()
        Me.chkApplyWFCorrespondance = New System.Windows.Forms.CheckBox()
        Me.RadLabel23 = New Telerik.WinControls.UI.RadLabel()
        Me.txtOriginalWFSetOfField = New Telerik.WinControls.UI.RadTextBox()
        Me.RadLabel24 = New Telerik.WinControls.UI.RadLabel()
        Me.txtDestinationWFSetOfField = New Telerik.WinControls.UI.RadTextBox()
        Me.RadLabel25 = New Telerik.WinControls.UI.RadLabel()
        Me.txtWFOriginalHeader = New Telerik.WinControls.UI.RadTextBox()
        Me.RadLabel26 = New Telerik.WinControls.UI.RadLabel()
        Me.txtWFDestinationHeader = New Telerik.WinControls.UI.RadTextBox()
        Me.btnSave = New Telerik.WinControls.UI.RadButton()
        Me.lblVerif = New Telerik.WinControls.UI.RadLabel()
        Me.RadStatusStrip1 = New Telerik.WinControls.UI.RadStatusStrip()
        Me.RadLabelElement1 = New Telerik.WinControls.UI.RadLabelElement()
        Me.lblcntBaseToLoad = New Telerik.WinControls.UI.RadLabelElement()
        Me.lblDownloadAdresses = New Telerik.WinControls.UI.RadLabelElement()
        Me.lblLocalFolder = New Telerik.WinControls.UI.RadLabelElement()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlProgress = New Telerik.WinControls.UI.RadPanel()
        Me.ProgressBar1 = New Telerik.WinControls.UI.RadProgressBar()
        Me.ProgressBar2 = New Telerik.WinControls.UI.RadProgressBar()
        Me.pnlGrid = New Telerik.WinControls.UI.RadPanel()
        Me.lblWait = New Telerik.WinControls.UI.RadLabel()
        Me.GridView = New Telerik.WinControls.UI.RadGridView()
        Dim GridViewImageColumn1 As Telerik.WinControls.UI.GridViewImageColumn = New Telerik.WinControls.UI.GridViewImageColumn()
        Dim GridViewCheckBoxColumn1 As Telerik.WinControls.UI.GridViewCheckBoxColumn = New Telerik.WinControls.UI.GridViewCheckBoxColumn()
        Dim GridViewTextBoxColumn1 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn2 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn3 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn4 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Me.TimerLoad = New System.Windows.Forms.Timer(Me.components)
        Me.TimerEvents = New System.Windows.Forms.Timer(Me.components)
        Me.Office2013LightTheme1 = New Telerik.WinControls.Themes.Office2013LightTheme()
        Me.SuspendLayout()
        '
        'RbnMain
        '
        Me.RbnMain.BackstageControl = Me.RadRibbonBarBackstageView1
        Me.RbnMain.CommandTabs.AddRange(New Telerik.WinControls.UI.RibbonTab() {Me.RibbonTab1, Me.RibbonTab2})
        Me.RbnMain.Name = "RbnMain"
        Me.RbnMain.TabIndex = 0
        '
        'RibbonTab1
        '
        Me.RibbonTab1.Items.AddRange(New System.Windows.Forms.Control() {Me.RadRibbonBarGroup4, Me.RadRibbonBarGroup1})
        Me.RibbonTab1.Name = "RibbonTab1"
        Me.RibbonTab1.Text = "ACCUEIL"
        '
        'RadRibbonBarGroup4
        '
        Me.RadRibbonBarGroup4.Items.AddRange(New System.Windows.Forms.Control() {Me.lstProducts})
        Me.RadRibbonBarGroup4.Name = "RadRibbonBarGroup4"
        Me.RadRibbonBarGroup4.Text = "Produit"
        '
        'lstProducts
        '
        Me.lstProducts.Margin = New System.Windows.Forms.Padding(4, 30, 4, 4)
        Me.lstProducts.Name = "lstProducts"
        Me.lstProducts.Size = New System.Drawing.Size(250, 21)
        '
        'RadRibbonBarGroup1
        '
        Me.RadRibbonBarGroup1.Items.AddRange(New System.Windows.Forms.Control() {Me.GrpSelect, Me.grpDownload, Me.RadRibbonBarButtonGroup1, Me.grpRefreshGrid})
        Me.RadRibbonBarGroup1.Name = "RadRibbonBarGroup1"
        Me.RadRibbonBarGroup1.Text = "Catalogues"
        '
        'GrpSelect
        '
        Me.GrpSelect.Items.AddRange(New System.Windows.Forms.Control() {Me.grpSelect1, Me.grpSelect2})
        Me.GrpSelect.Name = "GrpSelect"
        '
        'grpSelect1
        '
        Me.grpSelect1.Items.AddRange(New System.Windows.Forms.Control() {Me.btnSelectAll, Me.btnUnselectAll})
        Me.grpSelect1.Name = "grpSelect1"
        Me.grpSelect1.Orientation = System.Windows.Forms.Orientation.Vertical
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Text = "Tout sélectionner"
        '
        'btnUnselectAll
        '
        Me.btnUnselectAll.Name = "btnUnselectAll"
        Me.btnUnselectAll.Text = "Tout désélectionner"
        '
        'grpSelect2
        '
        Me.grpSelect2.Items.AddRange(New System.Windows.Forms.Control() {Me.btnSelectMAJ, Me.btnSelectNew})
        Me.grpSelect2.Name = "grpSelect2"
        Me.grpSelect2.Orientation = System.Windows.Forms.Orientation.Vertical
        '
        'btnSelectMAJ
        '
        Me.btnSelectMAJ.Name = "btnSelectMAJ"
        Me.btnSelectMAJ.Text = "Sélectionner les mises à jour"
        '
        'btnSelectNew
        '
        Me.btnSelectNew.Name = "btnSelectNew"
        Me.btnSelectNew.Text = "Sélectionner les nouveaux"
        '
        'grpDownload
        '
        Me.grpDownload.Items.AddRange(New System.Windows.Forms.Control() {Me.btnDownload})
        Me.grpDownload.Name = "grpDownload"
        '
        'btnDownload
        '
        Me.btnDownload.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnDownload.MinimumSize = New System.Drawing.Size(110, 60)
        Me.btnDownload.Name = "btnDownload"
        Me.btnDownload.Text = "Télécharger"
        '
        'RadRibbonBarButtonGroup1
        '
        Me.RadRibbonBarButtonGroup1.Items.AddRange(New System.Windows.Forms.Control() {Me.btnLoadList, Me.btnSaveList})
        Me.RadRibbonBarButtonGroup1.Name = "RadRibbonBarButtonGroup1"
        Me.RadRibbonBarButtonGroup1.Orientation = System.Windows.Forms.Orientation.Vertical
        '
        'btnLoadList
        '
        Me.btnLoadList.Name = "btnLoadList"
        Me.btnLoadList.Text = "Charger une liste"
        '
        'btnSaveList
        '
        Me.btnSaveList.Name = "btnSaveList"
        Me.btnSaveList.Text = "Enregistrer la liste"
        '
        'grpRefreshGrid
        '
        Me.grpRefreshGrid.Items.AddRange(New System.Windows.Forms.Control() {Me.RadButtonElement1})
        Me.grpRefreshGrid.Name = "grpRefreshGrid"
        '
        'RadButtonElement1
        '
        Me.RadButtonElement1.MinimumSize = New System.Drawing.Size(80, 60)
        Me.RadButtonElement1.Name = "RadButtonElement1"
        Me.RadButtonElement1.Text = "Actualiser"
        '
        'RibbonTab2
        '
        Me.RibbonTab2.Items.AddRange(New System.Windows.Forms.Control() {Me.RadRibbonBarGroup2, Me.RadRibbonBarGroup3})
        Me.RibbonTab2.Name = "RibbonTab2"
        Me.RibbonTab2.Text = "OUTILS"
        '
        'RadRibbonBarGroup2
        '
        Me.RadRibbonBarGroup2.Items.AddRange(New System.Windows.Forms.Control() {Me.RadRibbonBarButtonGroup2, Me.RadRibbonBarButtonGroup8, Me.RadRibbonBarButtonGroup3, Me.RadRibbonBarButtonGroup4})
        Me.RadRibbonBarGroup2.Name = "RadRibbonBarGroup2"
        Me.RadRibbonBarGroup2.Text = "Tarifs"
        '
        'RadRibbonBarButtonGroup2
        '
        Me.RadRibbonBarButtonGroup2.Items.AddRange(New System.Windows.Forms.Control() {Me.btnDeleteOldTarifs, Me.BtnDeleteTarif})
        Me.RadRibbonBarButtonGroup2.Name = "RadRibbonBarButtonGroup2"
        Me.RadRibbonBarButtonGroup2.Orientation = System.Windows.Forms.Orientation.Vertical
        '
        'btnDeleteOldTarifs
        '
        Me.btnDeleteOldTarifs.Name = "btnDeleteOldTarifs"
        Me.btnDeleteOldTarifs.Text = "Supprimer les anciens tarifs"
        '
        'BtnDeleteTarif
        '
        Me.BtnDeleteTarif.Name = "BtnDeleteTarif"
        Me.BtnDeleteTarif.Text = "Choisir les anciens tarifs à supprimer"
        '
        'RadRibbonBarButtonGroup8
        '
        Me.RadRibbonBarButtonGroup8.Items.AddRange(New System.Windows.Forms.Control() {Me.btnObsolete})
        Me.RadRibbonBarButtonGroup8.Name = "RadRibbonBarButtonGroup8"
        '
        'btnObsolete
        '
        Me.btnObsolete.MinimumSize = New System.Drawing.Size(80, 60)
        Me.btnObsolete.Name = "btnObsolete"
        Me.btnObsolete.Text = "Fabricants" & vbCrLf & "obsolètes"
        '
        'RadRibbonBarButtonGroup3
        '
        Me.RadRibbonBarButtonGroup3.Items.AddRange(New System.Windows.Forms.Control() {Me.btnManageRebates})
        Me.RadRibbonBarButtonGroup3.Name = "RadRibbonBarButtonGroup3"
        '
        'btnManageRebates
        '
        Me.btnManageRebates.MinimumSize = New System.Drawing.Size(80, 60)
        Me.btnManageRebates.Name = "btnManageRebates"
        Me.btnManageRebates.Text = "Gestion" & vbCrLf & "des remises"
        '
        'RadRibbonBarButtonGroup4
        '
        Me.RadRibbonBarButtonGroup4.Items.AddRange(New System.Windows.Forms.Control() {Me.btnDefaultLayout})
        Me.RadRibbonBarButtonGroup4.Name = "RadRibbonBarButtonGroup4"
        '
        'btnDefaultLayout
        '
        Me.btnDefaultLayout.MinimumSize = New System.Drawing.Size(80, 60)
        Me.btnDefaultLayout.Name = "btnDefaultLayout"
        Me.btnDefaultLayout.Text = "Présentation" & vbCrLf & "par défaut"
        '
        'RadRibbonBarGroup3
        '
        Me.RadRibbonBarGroup3.Items.AddRange(New System.Windows.Forms.Control() {Me.RadRibbonBarButtonGroup5})
        Me.RadRibbonBarGroup3.Name = "RadRibbonBarGroup3"
        Me.RadRibbonBarGroup3.Text = "Équivalences Elec ID"
        '
        'RadRibbonBarButtonGroup5
        '
        Me.RadRibbonBarButtonGroup5.Items.AddRange(New System.Windows.Forms.Control() {Me.RadRibbonBarButtonGroup6, Me.RadRibbonBarButtonGroup7})
        Me.RadRibbonBarButtonGroup5.Name = "RadRibbonBarButtonGroup5"
        Me.RadRibbonBarButtonGroup5.Orientation = System.Windows.Forms.Orientation.Vertical
        '
        'RadRibbonBarButtonGroup6
        '
        Me.RadRibbonBarButtonGroup6.Items.AddRange(New System.Windows.Forms.Control() {Me.btnEditEquiv})
        Me.RadRibbonBarButtonGroup6.Name = "RadRibbonBarButtonGroup6"
        '
        'btnEditEquiv
        '
        Me.btnEditEquiv.Name = "btnEditEquiv"
        Me.btnEditEquiv.Text = "Éditer les équivalences"
        '
        'RadRibbonBarButtonGroup7
        '
        Me.RadRibbonBarButtonGroup7.Items.AddRange(New System.Windows.Forms.Control() {Me.btnDeleteEquiv})
        Me.RadRibbonBarButtonGroup7.Name = "RadRibbonBarButtonGroup7"
        '
        'btnDeleteEquiv
        '
        Me.btnDeleteEquiv.Name = "btnDeleteEquiv"
        Me.btnDeleteEquiv.Text = "Supprimer les équivalences"
        '
        'RadRibbonBarBackstageView1
        '
        Me.RadRibbonBarBackstageView1.Controls.Add(Me.BackstageViewPage1)
        Me.RadRibbonBarBackstageView1.Controls.Add(Me.BackstageViewPage2)
        Me.RadRibbonBarBackstageView1.Items.AddRange(New System.Windows.Forms.Control() {Me.BackstageTabItem1, Me.BackstageTabItem2})
        Me.RadRibbonBarBackstageView1.Location = New System.Drawing.Point(0, 0)
        Me.RadRibbonBarBackstageView1.Name = "RadRibbonBarBackstageView1"
        Me.RadRibbonBarBackstageView1.SelectedItem = Me.BackstageTabItem1
        Me.RadRibbonBarBackstageView1.Size = New System.Drawing.Size(1000, 720)
        Me.RadRibbonBarBackstageView1.TabIndex = 3
        '
        'BackstageTabItem1
        '
        Me.BackstageTabItem1.Name = "BackstageTabItem1"
        Me.BackstageTabItem1.Page = Me.BackstageViewPage1
        Me.BackstageTabItem1.Text = "Paramètres"
        '
        'BackstageTabItem2
        '
        Me.BackstageTabItem2.Name = "BackstageTabItem2"
        Me.BackstageTabItem2.Page = Me.BackstageViewPage2
        Me.BackstageTabItem2.Text = "À propos"
        '
        'BackstageViewPage1
        '
        Me.BackstageViewPage1.Controls.Add(Me.RadLabel17)
        Me.BackstageViewPage1.Controls.Add(Me.RadGroupBox1)
        Me.BackstageViewPage1.Controls.Add(Me.RadGroupBox3)
        Me.BackstageViewPage1.Controls.Add(Me.RadGroupBox5)
        Me.BackstageViewPage1.Controls.Add(Me.RadGroupBox2)
        Me.BackstageViewPage1.Controls.Add(Me.RadGroupBox4)
        Me.BackstageViewPage1.Controls.Add(Me.RadGroupBox6)
        Me.BackstageViewPage1.Controls.Add(Me.btnSave)
        Me.BackstageViewPage1.Controls.Add(Me.lblVerif)
        Me.BackstageViewPage1.Name = "BackstageViewPage1"
        '
        'BackstageViewPage2
        '
        Me.BackstageViewPage2.Name = "BackstageViewPage2"
        '
        'RadLabel17
        '
        Me.RadLabel17.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold)
        Me.RadLabel17.Location = New System.Drawing.Point(15, 8)
        Me.RadLabel17.Name = "RadLabel17"
        Me.RadLabel17.Text = "PARAMÈTRES"
        '
        'RadGroupBox1
        '
        Me.RadGroupBox1.Controls.Add(Me.RadLabel1)
        Me.RadGroupBox1.Controls.Add(Me.txtTarifsV7)
        Me.RadGroupBox1.Controls.Add(Me.btnTarifsV7)
        Me.RadGroupBox1.Controls.Add(Me.RadLabel2)
        Me.RadGroupBox1.Controls.Add(Me.txtElecIDV7)
        Me.RadGroupBox1.Controls.Add(Me.btnElecIDV7)
        Me.RadGroupBox1.Controls.Add(Me.RadLabel3)
        Me.RadGroupBox1.HeaderText = "Répertoires de téléchargement"
        Me.RadGroupBox1.Location = New System.Drawing.Point(15, 45)
        Me.RadGroupBox1.Name = "RadGroupBox1"
        Me.RadGroupBox1.Size = New System.Drawing.Size(390, 115)
        '
        'RadLabel1
        '
        Me.RadLabel1.Location = New System.Drawing.Point(10, 25)
        Me.RadLabel1.Name = "RadLabel1"
        Me.RadLabel1.Text = "Tarifs :"
        '
        'txtTarifsV7
        '
        Me.txtTarifsV7.Location = New System.Drawing.Point(100, 22)
        Me.txtTarifsV7.Name = "txtTarifsV7"
        Me.txtTarifsV7.Size = New System.Drawing.Size(240, 20)
        '
        'btnTarifsV7
        '
        Me.btnTarifsV7.Location = New System.Drawing.Point(345, 20)
        Me.btnTarifsV7.Name = "btnTarifsV7"
        Me.btnTarifsV7.Size = New System.Drawing.Size(32, 24)
        Me.btnTarifsV7.Text = "..."
        '
        'RadLabel2
        '
        Me.RadLabel2.Location = New System.Drawing.Point(10, 55)
        Me.RadLabel2.Name = "RadLabel2"
        Me.RadLabel2.Text = "Elec ID :"
        '
        'txtElecIDV7
        '
        Me.txtElecIDV7.Location = New System.Drawing.Point(100, 52)
        Me.txtElecIDV7.Name = "txtElecIDV7"
        Me.txtElecIDV7.Size = New System.Drawing.Size(240, 20)
        '
        'btnElecIDV7
        '
        Me.btnElecIDV7.Location = New System.Drawing.Point(345, 50)
        Me.btnElecIDV7.Name = "btnElecIDV7"
        Me.btnElecIDV7.Size = New System.Drawing.Size(32, 24)
        Me.btnElecIDV7.Text = "..."
        '
        'RadLabel3
        '
        Me.RadLabel3.ForeColor = System.Drawing.Color.DimGray
        Me.RadLabel3.Location = New System.Drawing.Point(10, 85)
        Me.RadLabel3.Name = "RadLabel3"
        Me.RadLabel3.Text = "Les répertoires doivent exister et être accessibles en écriture."
        '
        'RadGroupBox3
        '
        Me.RadGroupBox3.Controls.Add(Me.RadLabel4)
        Me.RadGroupBox3.Controls.Add(Me.txtWebTarifIDV7)
        Me.RadGroupBox3.Controls.Add(Me.btnWebAdressV7Public)
        Me.RadGroupBox3.Controls.Add(Me.btnTestWebAdress)
        Me.RadGroupBox3.Controls.Add(Me.RadLabel5)
        Me.RadGroupBox3.Controls.Add(Me.txtWebUserForTarif)
        Me.RadGroupBox3.Controls.Add(Me.RadLabel6)
        Me.RadGroupBox3.Controls.Add(Me.txtWebPassForTarif)
        Me.RadGroupBox3.HeaderText = "Site Web des tarifs"
        Me.RadGroupBox3.Location = New System.Drawing.Point(15, 170)
        Me.RadGroupBox3.Name = "RadGroupBox3"
        Me.RadGroupBox3.Size = New System.Drawing.Size(390, 145)
        '
        'RadLabel4
        '
        Me.RadLabel4.Location = New System.Drawing.Point(10, 25)
        Me.RadLabel4.Name = "RadLabel4"
        Me.RadLabel4.Text = "Adresse :"
        '
        'txtWebTarifIDV7
        '
        Me.txtWebTarifIDV7.Location = New System.Drawing.Point(100, 22)
        Me.txtWebTarifIDV7.Name = "txtWebTarifIDV7"
        Me.txtWebTarifIDV7.Size = New System.Drawing.Size(277, 20)
        '
        'btnWebAdressV7Public
        '
        Me.btnWebAdressV7Public.Location = New System.Drawing.Point(100, 48)
        Me.btnWebAdressV7Public.Name = "btnWebAdressV7Public"
        Me.btnWebAdressV7Public.Size = New System.Drawing.Size(135, 24)
        Me.btnWebAdressV7Public.Text = "Adresse publique"
        '
        'btnTestWebAdress
        '
        Me.btnTestWebAdress.Location = New System.Drawing.Point(242, 48)
        Me.btnTestWebAdress.Name = "btnTestWebAdress"
        Me.btnTestWebAdress.Size = New System.Drawing.Size(135, 24)
        Me.btnTestWebAdress.Text = "Tester l'adresse"
        '
        'RadLabel5
        '
        Me.RadLabel5.Location = New System.Drawing.Point(10, 85)
        Me.RadLabel5.Name = "RadLabel5"
        Me.RadLabel5.Text = "Utilisateur :"
        '
        'txtWebUserForTarif
        '
        Me.txtWebUserForTarif.Location = New System.Drawing.Point(100, 82)
        Me.txtWebUserForTarif.Name = "txtWebUserForTarif"
        Me.txtWebUserForTarif.Size = New System.Drawing.Size(277, 20)
        '
        'RadLabel6
        '
        Me.RadLabel6.Location = New System.Drawing.Point(10, 115)
        Me.RadLabel6.Name = "RadLabel6"
        Me.RadLabel6.Text = "Mot de passe :"
        '
        'txtWebPassForTarif
        '
        Me.txtWebPassForTarif.Location = New System.Drawing.Point(100, 112)
        Me.txtWebPassForTarif.Name = "txtWebPassForTarif"
        Me.txtWebPassForTarif.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtWebPassForTarif.Size = New System.Drawing.Size(277, 20)
        '
        'RadGroupBox5
        '
        Me.RadGroupBox5.Controls.Add(Me.RadLabel15)
        Me.RadGroupBox5.Controls.Add(Me.txtTimeOutSqlCmd)
        Me.RadGroupBox5.Controls.Add(Me.chkDeleteOldTarif)
        Me.RadGroupBox5.HeaderText = "Options"
        Me.RadGroupBox5.Location = New System.Drawing.Point(15, 325)
        Me.RadGroupBox5.Name = "RadGroupBox5"
        Me.RadGroupBox5.Size = New System.Drawing.Size(390, 90)
        '
        'RadLabel15
        '
        Me.RadLabel15.Location = New System.Drawing.Point(10, 25)
        Me.RadLabel15.Name = "RadLabel15"
        Me.RadLabel15.Text = "Délai des commandes SQL (secondes) :"
        '
        'txtTimeOutSqlCmd
        '
        Me.txtTimeOutSqlCmd.Location = New System.Drawing.Point(260, 22)
        Me.txtTimeOutSqlCmd.Name = "txtTimeOutSqlCmd"
        Me.txtTimeOutSqlCmd.Size = New System.Drawing.Size(80, 20)
        '
        'chkDeleteOldTarif
        '
        Me.chkDeleteOldTarif.Location = New System.Drawing.Point(10, 55)
        Me.chkDeleteOldTarif.Name = "chkDeleteOldTarif"
        Me.chkDeleteOldTarif.Text = "Supprimer les anciens tarifs après téléchargement"
        '
        'RadGroupBox2
        '
        Me.RadGroupBox2.Controls.Add(Me.RadLabel9)
        Me.RadGroupBox2.Controls.Add(Me.txtTarifV7Server)
        Me.RadGroupBox2.Controls.Add(Me.RadLabel10)
        Me.RadGroupBox2.Controls.Add(Me.txtTarifV7DBName)
        Me.RadGroupBox2.Controls.Add(Me.pnlAuthTypeTarifs)
        Me.RadGroupBox2.Controls.Add(Me.RadLabel7)
        Me.RadGroupBox2.Controls.Add(Me.txtTarifV7DbUser)
        Me.RadGroupBox2.Controls.Add(Me.RadLabel8)
        Me.RadGroupBox2.Controls.Add(Me.txtTarifV7DbPass)
        Me.RadGroupBox2.Controls.Add(Me.btnValidateTarifsV7DB)
        Me.RadGroupBox2.HeaderText = "Base de données des tarifs (SQL Server)"
        Me.RadGroupBox2.Location = New System.Drawing.Point(420, 45)
        Me.RadGroupBox2.Name = "RadGroupBox2"
        Me.RadGroupBox2.Size = New System.Drawing.Size(390, 180)
        '
        'RadLabel9
        '
        Me.RadLabel9.Location = New System.Drawing.Point(10, 25)
        Me.RadLabel9.Name = "RadLabel9"
        Me.RadLabel9.Text = "Serveur :"
        '
        'txtTarifV7Server
        '
        Me.txtTarifV7Server.Location = New System.Drawing.Point(115, 22)
        Me.txtTarifV7Server.Name = "txtTarifV7Server"
        Me.txtTarifV7Server.Size = New System.Drawing.Size(262, 20)
        '
        'RadLabel10
        '
        Me.RadLabel10.Location = New System.Drawing.Point(10, 55)
        Me.RadLabel10.Name = "RadLabel10"
        Me.RadLabel10.Text = "Base de données :"
        '
        'txtTarifV7DBName
        '
        Me.txtTarifV7DBName.Location = New System.Drawing.Point(115, 52)
        Me.txtTarifV7DBName.Name = "txtTarifV7DBName"
        Me.txtTarifV7DBName.Size = New System.Drawing.Size(262, 20)
        '
        'pnlAuthTypeTarifs
        '
        Me.pnlAuthTypeTarifs.Controls.Add(Me.rbtTarifsAuthWin)
        Me.pnlAuthTypeTarifs.Controls.Add(Me.rbtTarifsAuthSql)
        Me.pnlAuthTypeTarifs.Location = New System.Drawing.Point(10, 78)
        Me.pnlAuthTypeTarifs.Name = "pnlAuthTypeTarifs"
        Me.pnlAuthTypeTarifs.Size = New System.Drawing.Size(367, 28)
        '
        'rbtTarifsAuthWin
        '
        Me.rbtTarifsAuthWin.Location = New System.Drawing.Point(0, 4)
        Me.rbtTarifsAuthWin.Name = "rbtTarifsAuthWin"
        Me.rbtTarifsAuthWin.Text = "Authentification Windows"
        '
        'rbtTarifsAuthSql
        '
        Me.rbtTarifsAuthSql.Location = New System.Drawing.Point(185, 4)
        Me.rbtTarifsAuthSql.Name = "rbtTarifsAuthSql"
        Me.rbtTarifsAuthSql.Text = "Authentification SQL Server"
        '
        'RadLabel7
        '
        Me.RadLabel7.Location = New System.Drawing.Point(10, 118)
        Me.RadLabel7.Name = "RadLabel7"
        Me.RadLabel7.Text = "Utilisateur :"
        '
        'txtTarifV7DbUser
        '
        Me.txtTarifV7DbUser.Location = New System.Drawing.Point(115, 115)
        Me.txtTarifV7DbUser.Name = "txtTarifV7DbUser"
        Me.txtTarifV7DbUser.Size = New System.Drawing.Size(140, 20)
        '
        'RadLabel8
        '
        Me.RadLabel8.Location = New System.Drawing.Point(10, 148)
        Me.RadLabel8.Name = "RadLabel8"
        Me.RadLabel8.Text = "Mot de passe :"
        '
        'txtTarifV7DbPass
        '
        Me.txtTarifV7DbPass.Location = New System.Drawing.Point(115, 145)
        Me.txtTarifV7DbPass.Name = "txtTarifV7DbPass"
        Me.txtTarifV7DbPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtTarifV7DbPass.Size = New System.Drawing.Size(140, 20)
        '
        'btnValidateTarifsV7DB
        '
        Me.btnValidateTarifsV7DB.Location = New System.Drawing.Point(262, 128)
        Me.btnValidateTarifsV7DB.Name = "btnValidateTarifsV7DB"
        Me.btnValidateTarifsV7DB.Size = New System.Drawing.Size(115, 30)
        Me.btnValidateTarifsV7DB.Text = "Tester la connexion"
        '
        'RadGroupBox4
        '
        Me.RadGroupBox4.Controls.Add(Me.RadLabel11)
        Me.RadGroupBox4.Controls.Add(Me.txtElecIDV7Server)
        Me.RadGroupBox4.Controls.Add(Me.RadLabel12)
        Me.RadGroupBox4.Controls.Add(Me.txtElecIDV7DBName)
        Me.RadGroupBox4.Controls.Add(Me.pnlAuthTypeElecID)
        Me.RadGroupBox4.Controls.Add(Me.RadLabel13)
        Me.RadGroupBox4.Controls.Add(Me.txtELecIDV7DbUser)
        Me.RadGroupBox4.Controls.Add(Me.RadLabel14)
        Me.RadGroupBox4.Controls.Add(Me.txtElecIDV7DbPass)
        Me.RadGroupBox4.Controls.Add(Me.btnValidateElecIDV7DB)
        Me.RadGroupBox4.Controls.Add(Me.chkTransferElecIDV7)
        Me.RadGroupBox4.HeaderText = "Base de données Elec ID (SQL Server)"
        Me.RadGroupBox4.Location = New System.Drawing.Point(420, 235)
        Me.RadGroupBox4.Name = "RadGroupBox4"
        Me.RadGroupBox4.Size = New System.Drawing.Size(390, 215)
        '
        'RadLabel11
        '
        Me.RadLabel11.Location = New System.Drawing.Point(10, 25)
        Me.RadLabel11.Name = "RadLabel11"
        Me.RadLabel11.Text = "Serveur :"
        '
        'txtElecIDV7Server
        '
        Me.txtElecIDV7Server.Location = New System.Drawing.Point(115, 22)
        Me.txtElecIDV7Server.Name = "txtElecIDV7Server"
        Me.txtElecIDV7Server.Size = New System.Drawing.Size(262, 20)
        '
        'RadLabel12
        '
        Me.RadLabel12.Location = New System.Drawing.Point(10, 55)
        Me.RadLabel12.Name = "RadLabel12"
        Me.RadLabel12.Text = "Base de données :"
        '
        'txtElecIDV7DBName
        '
        Me.txtElecIDV7DBName.Location = New System.Drawing.Point(115, 52)
        Me.txtElecIDV7DBName.Name = "txtElecIDV7DBName"
        Me.txtElecIDV7DBName.Size = New System.Drawing.Size(262, 20)
        '
        'pnlAuthTypeElecID
        '
        Me.pnlAuthTypeElecID.Controls.Add(Me.rbtElecIDV7AuthWin)
        Me.pnlAuthTypeElecID.Controls.Add(Me.rbtElecIDV7AuthSql)
        Me.pnlAuthTypeElecID.Location = New System.Drawing.Point(10, 78)
        Me.pnlAuthTypeElecID.Name = "pnlAuthTypeElecID"
        Me.pnlAuthTypeElecID.Size = New System.Drawing.Size(367, 28)
        '
        'rbtElecIDV7AuthWin
        '
        Me.rbtElecIDV7AuthWin.Location = New System.Drawing.Point(0, 4)
        Me.rbtElecIDV7AuthWin.Name = "rbtElecIDV7AuthWin"
        Me.rbtElecIDV7AuthWin.Text = "Authentification Windows"
        '
        'rbtElecIDV7AuthSql
        '
        Me.rbtElecIDV7AuthSql.Location = New System.Drawing.Point(185, 4)
        Me.rbtElecIDV7AuthSql.Name = "rbtElecIDV7AuthSql"
        Me.rbtElecIDV7AuthSql.Text = "Authentification SQL Server"
        '
        'RadLabel13
        '
        Me.RadLabel13.Location = New System.Drawing.Point(10, 118)
        Me.RadLabel13.Name = "RadLabel13"
        Me.RadLabel13.Text = "Utilisateur :"
        '
        'txtELecIDV7DbUser
        '
        Me.txtELecIDV7DbUser.Location = New System.Drawing.Point(115, 115)
        Me.txtELecIDV7DbUser.Name = "txtELecIDV7DbUser"
        Me.txtELecIDV7DbUser.Size = New System.Drawing.Size(140, 20)
        '
        'RadLabel14
        '
        Me.RadLabel14.Location = New System.Drawing.Point(10, 148)
        Me.RadLabel14.Name = "RadLabel14"
        Me.RadLabel14.Text = "Mot de passe :"
        '
        'txtElecIDV7DbPass
        '
        Me.txtElecIDV7DbPass.Location = New System.Drawing.Point(115, 145)
        Me.txtElecIDV7DbPass.Name = "txtElecIDV7DbPass"
        Me.txtElecIDV7DbPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtElecIDV7DbPass.Size = New System.Drawing.Size(140, 20)
        '
        'btnValidateElecIDV7DB
        '
        Me.btnValidateElecIDV7DB.Location = New System.Drawing.Point(262, 128)
        Me.btnValidateElecIDV7DB.Name = "btnValidateElecIDV7DB"
        Me.btnValidateElecIDV7DB.Size = New System.Drawing.Size(115, 30)
        Me.btnValidateElecIDV7DB.Text = "Tester la connexion"
        '
        'chkTransferElecIDV7
        '
        Me.chkTransferElecIDV7.Location = New System.Drawing.Point(10, 180)
        Me.chkTransferElecIDV7.Name = "chkTransferElecIDV7"
        Me.chkTransferElecIDV7.Text = "Transférer les configurateurs Elec ID vers SQL Server"
        '
        'RadGroupBox6
        '
        Me.RadGroupBox6.Controls.Add(Me.RadLabel16)
        Me.RadGroupBox6.Controls.Add(Me.chkApplyMTCorrespondance)
        Me.RadGroupBox6.Controls.Add(Me.RadLabel18)
        Me.RadGroupBox6.Controls.Add(Me.txtOriginalMTSetOfField)
        Me.RadGroupBox6.Controls.Add(Me.RadLabel19)
        Me.RadGroupBox6.Controls.Add(Me.txtDestinationMTSetOfField)
        Me.RadGroupBox6.Controls.Add(Me.RadLabel20)
        Me.RadGroupBox6.Controls.Add(Me.txtMTOriginalHeader)
        Me.RadGroupBox6.Controls.Add(Me.RadLabel22)
        Me.RadGroupBox6.Controls.Add(Me.txtMTDestinationHeader)
        Me.RadGroupBox6.Controls.Add(Me.RadLabel21)
        Me.RadGroupBox6.Controls.Add(Me.chkApplyWFCorrespondance)
        Me.RadGroupBox6.Controls.Add(Me.RadLabel23)
        Me.RadGroupBox6.Controls.Add(Me.txtOriginalWFSetOfField)
        Me.RadGroupBox6.Controls.Add(Me.RadLabel24)
        Me.RadGroupBox6.Controls.Add(Me.txtDestinationWFSetOfField)
        Me.RadGroupBox6.Controls.Add(Me.RadLabel25)
        Me.RadGroupBox6.Controls.Add(Me.txtWFOriginalHeader)
        Me.RadGroupBox6.Controls.Add(Me.RadLabel26)
        Me.RadGroupBox6.Controls.Add(Me.txtWFDestinationHeader)
        Me.RadGroupBox6.HeaderText = "Correspondance des jeux de champs (MT / WF)"
        Me.RadGroupBox6.Location = New System.Drawing.Point(15, 460)
        Me.RadGroupBox6.Name = "RadGroupBox6"
        Me.RadGroupBox6.Size = New System.Drawing.Size(795, 165)
        '
        'RadLabel16
        '
        Me.RadLabel16.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold)
        Me.RadLabel16.Location = New System.Drawing.Point(10, 24)
        Me.RadLabel16.Name = "RadLabel16"
        Me.RadLabel16.Text = "Matériel (MT)"
        '
        'chkApplyMTCorrespondance
        '
        Me.chkApplyMTCorrespondance.AutoSize = True
        Me.chkApplyMTCorrespondance.Location = New System.Drawing.Point(200, 22)
        Me.chkApplyMTCorrespondance.Name = "chkApplyMTCorrespondance"
        Me.chkApplyMTCorrespondance.Text = "Appliquer la correspondance"
        '
        'RadLabel18
        '
        Me.RadLabel18.Location = New System.Drawing.Point(10, 52)
        Me.RadLabel18.Name = "RadLabel18"
        Me.RadLabel18.Text = "Jeu de champs d'origine :"
        '
        'txtOriginalMTSetOfField
        '
        Me.txtOriginalMTSetOfField.Location = New System.Drawing.Point(200, 49)
        Me.txtOriginalMTSetOfField.Name = "txtOriginalMTSetOfField"
        Me.txtOriginalMTSetOfField.Size = New System.Drawing.Size(175, 20)
        '
        'RadLabel19
        '
        Me.RadLabel19.Location = New System.Drawing.Point(10, 80)
        Me.RadLabel19.Name = "RadLabel19"
        Me.RadLabel19.Text = "Jeu de champs de destination :"
        '
        'txtDestinationMTSetOfField
        '
        Me.txtDestinationMTSetOfField.Location = New System.Drawing.Point(200, 77)
        Me.txtDestinationMTSetOfField.Name = "txtDestinationMTSetOfField"
        Me.txtDestinationMTSetOfField.Size = New System.Drawing.Size(175, 20)
        '
        'RadLabel20
        '
        Me.RadLabel20.Location = New System.Drawing.Point(10, 108)
        Me.RadLabel20.Name = "RadLabel20"
        Me.RadLabel20.Text = "En-tête d'origine :"
        '
        'txtMTOriginalHeader
        '
        Me.txtMTOriginalHeader.Location = New System.Drawing.Point(200, 105)
        Me.txtMTOriginalHeader.Name = "txtMTOriginalHeader"
        Me.txtMTOriginalHeader.Size = New System.Drawing.Size(175, 20)
        '
        'RadLabel22
        '
        Me.RadLabel22.Location = New System.Drawing.Point(10, 136)
        Me.RadLabel22.Name = "RadLabel22"
        Me.RadLabel22.Text = "En-tête de destination :"
        '
        'txtMTDestinationHeader
        '
        Me.txtMTDestinationHeader.Location = New System.Drawing.Point(200, 133)
        Me.txtMTDestinationHeader.Name = "txtMTDestinationHeader"
        Me.txtMTDestinationHeader.Size = New System.Drawing.Size(175, 20)
        '
        'RadLabel21
        '
        Me.RadLabel21.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold)
        Me.RadLabel21.Location = New System.Drawing.Point(405, 24)
        Me.RadLabel21.Name = "RadLabel21"
        Me.RadLabel21.Text = "Main d'œuvre (WF)"
        '
        'chkApplyWFCorrespondance
        '
        Me.chkApplyWFCorrespondance.AutoSize = True
        Me.chkApplyWFCorrespondance.Location = New System.Drawing.Point(595, 22)
        Me.chkApplyWFCorrespondance.Name = "chkApplyWFCorrespondance"
        Me.chkApplyWFCorrespondance.Text = "Appliquer la correspondance"
        '
        'RadLabel23
        '
        Me.RadLabel23.Location = New System.Drawing.Point(405, 52)
        Me.RadLabel23.Name = "RadLabel23"
        Me.RadLabel23.Text = "Jeu de champs d'origine :"
        '
        'txtOriginalWFSetOfField
        '
        Me.txtOriginalWFSetOfField.Location = New System.Drawing.Point(595, 49)
        Me.txtOriginalWFSetOfField.Name = "txtOriginalWFSetOfField"
        Me.txtOriginalWFSetOfField.Size = New System.Drawing.Size(185, 20)
        '
        'RadLabel24
        '
        Me.RadLabel24.Location = New System.Drawing.Point(405, 80)
        Me.RadLabel24.Name = "RadLabel24"
        Me.RadLabel24.Text = "Jeu de champs de destination :"
        '
        'txtDestinationWFSetOfField
        '
        Me.txtDestinationWFSetOfField.Location = New System.Drawing.Point(595, 77)
        Me.txtDestinationWFSetOfField.Name = "txtDestinationWFSetOfField"
        Me.txtDestinationWFSetOfField.Size = New System.Drawing.Size(185, 20)
        '
        'RadLabel25
        '
        Me.RadLabel25.Location = New System.Drawing.Point(405, 108)
        Me.RadLabel25.Name = "RadLabel25"
        Me.RadLabel25.Text = "En-tête d'origine :"
        '
        'txtWFOriginalHeader
        '
        Me.txtWFOriginalHeader.Location = New System.Drawing.Point(595, 105)
        Me.txtWFOriginalHeader.Name = "txtWFOriginalHeader"
        Me.txtWFOriginalHeader.Size = New System.Drawing.Size(185, 20)
        '
        'RadLabel26
        '
        Me.RadLabel26.Location = New System.Drawing.Point(405, 136)
        Me.RadLabel26.Name = "RadLabel26"
        Me.RadLabel26.Text = "En-tête de destination :"
        '
        'txtWFDestinationHeader
        '
        Me.txtWFDestinationHeader.Location = New System.Drawing.Point(595, 133)
        Me.txtWFDestinationHeader.Name = "txtWFDestinationHeader"
        Me.txtWFDestinationHeader.Size = New System.Drawing.Size(185, 20)
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(15, 635)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(190, 30)
        Me.btnSave.Text = "Enregistrer les paramètres"
        '
        'lblVerif
        '
        Me.lblVerif.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblVerif.ForeColor = System.Drawing.Color.Firebrick
        Me.lblVerif.Location = New System.Drawing.Point(220, 641)
        Me.lblVerif.Name = "lblVerif"
        Me.lblVerif.Text = "VÉRIFICATION DE LA CONNEXION EN COURS ..."
        Me.lblVerif.Visible = False
        '
        'RadStatusStrip1
        '
        Me.RadStatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RadLabelElement1, Me.lblcntBaseToLoad, Me.lblDownloadAdresses, Me.lblLocalFolder})
        Me.RadStatusStrip1.Name = "RadStatusStrip1"
        Me.RadStatusStrip1.TabIndex = 2
        '
        'RadLabelElement1
        '
        Me.RadLabelElement1.Name = "RadLabelElement1"
        Me.RadLabelElement1.Text = "Bases à charger :"
        '
        'lblcntBaseToLoad
        '
        Me.lblcntBaseToLoad.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.lblcntBaseToLoad.Name = "lblcntBaseToLoad"
        Me.lblcntBaseToLoad.Text = "000"
        '
        'lblDownloadAdresses
        '
        Me.lblDownloadAdresses.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.lblDownloadAdresses.Name = "lblDownloadAdresses"
        '
        'lblLocalFolder
        '
        Me.lblLocalFolder.Name = "lblLocalFolder"
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.pnlGrid)
        Me.pnlMain.Controls.Add(Me.pnlProgress)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.TabIndex = 1
        '
        'pnlProgress
        '
        Me.pnlProgress.Controls.Add(Me.ProgressBar2)
        Me.pnlProgress.Controls.Add(Me.ProgressBar1)
        Me.pnlProgress.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlProgress.Name = "pnlProgress"
        Me.pnlProgress.Size = New System.Drawing.Size(1000, 48)
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(1000, 24)
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Dock = System.Windows.Forms.DockStyle.Top
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(1000, 24)
        '
        'pnlGrid
        '
        Me.pnlGrid.Controls.Add(Me.lblWait)
        Me.pnlGrid.Controls.Add(Me.GridView)
        Me.pnlGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGrid.Name = "pnlGrid"
        '
        'lblWait
        '
        Me.lblWait.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblWait.BackColor = System.Drawing.Color.White
        Me.lblWait.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblWait.Location = New System.Drawing.Point(400, 200)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.Text = "VEUILLEZ PATIENTER ..."
        Me.lblWait.Visible = False
        '
        'GridView
        '
        GridViewImageColumn1.FieldName = "CatIcone"
        GridViewImageColumn1.HeaderText = ""
        GridViewImageColumn1.Name = "Image"
        GridViewImageColumn1.Width = 30
        GridViewCheckBoxColumn1.FieldName = "Selected"
        GridViewCheckBoxColumn1.HeaderText = "Sél."
        GridViewCheckBoxColumn1.Name = "Checked"
        GridViewCheckBoxColumn1.Width = 40
        GridViewTextBoxColumn1.FieldName = "Code"
        GridViewTextBoxColumn1.HeaderText = "Code"
        GridViewTextBoxColumn1.Name = "Code"
        GridViewTextBoxColumn1.Width = 150
        GridViewTextBoxColumn2.FieldName = "Name"
        GridViewTextBoxColumn2.HeaderText = "Fabricant"
        GridViewTextBoxColumn2.Name = "Name"
        GridViewTextBoxColumn2.Width = 450
        GridViewTextBoxColumn3.FieldName = "TarifDate"
        GridViewTextBoxColumn3.HeaderText = "Date du tarif"
        GridViewTextBoxColumn3.Name = "CatDate"
        GridViewTextBoxColumn3.Width = 120
        GridViewTextBoxColumn4.FieldName = "Version"
        GridViewTextBoxColumn4.HeaderText = "Version"
        GridViewTextBoxColumn4.Name = "Version"
        GridViewTextBoxColumn4.Width = 120
        Me.GridView.Columns.AddRange(New Telerik.WinControls.UI.GridViewDataColumn() {GridViewImageColumn1, GridViewCheckBoxColumn1, GridViewTextBoxColumn1, GridViewTextBoxColumn2, GridViewTextBoxColumn3, GridViewTextBoxColumn4})
        Me.GridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridView.Name = "GridView"
        Me.GridView.TabIndex = 0
        '
        'TimerLoad
        '
        Me.TimerLoad.Interval = 100
        '
        'TimerEvents
        '
        Me.TimerEvents.Interval = 1000
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1000, 720)
        Me.Controls.Add(Me.RadRibbonBarBackstageView1)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.RadStatusStrip1)
        Me.Controls.Add(Me.RbnMain)
        Me.Name = "FrmMain"
        Me.RootElement.ApplyShapeToControl = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Win ID"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents RbnMain As Telerik.WinControls.UI.RadRibbonBar
    Friend WithEvents RadStatusStrip1 As Telerik.WinControls.UI.RadStatusStrip
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents RibbonTab1 As Telerik.WinControls.UI.RibbonTab
    Friend WithEvents RadRibbonBarGroup1 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents grpRefreshGrid As Telerik.WinControls.UI.RadRibbonBarButtonGroup
    Friend WithEvents RadButtonElement1 As Telerik.WinControls.UI.RadButtonElement
    Friend WithEvents RadRibbonBarButtonGroup1 As Telerik.WinControls.UI.RadRibbonBarButtonGroup
    Friend WithEvents GrpSelect As Telerik.WinControls.UI.RadRibbonBarButtonGroup
    Friend WithEvents grpSelect1 As Telerik.WinControls.UI.RadRibbonBarButtonGroup
    Friend WithEvents btnSelectAll As Telerik.WinControls.UI.RadButtonElement
    Friend WithEvents btnUnselectAll As Telerik.WinControls.UI.RadButtonElement
    Friend WithEvents grpSelect2 As Telerik.WinControls.UI.RadRibbonBarButtonGroup
    Friend WithEvents btnSelectMAJ As Telerik.WinControls.UI.RadButtonElement
    Friend WithEvents btnSelectNew As Telerik.WinControls.UI.RadButtonElement
    Friend WithEvents grpDownload As Telerik.WinControls.UI.RadRibbonBarButtonGroup
    Friend WithEvents btnDownload As Telerik.WinControls.UI.RadButtonElement
    Friend WithEvents RadRibbonBarBackstageView1 As Telerik.WinControls.UI.RadRibbonBarBackstageView
    Friend WithEvents BackstageViewPage2 As Telerik.WinControls.UI.BackstageViewPage
    Friend WithEvents BackstageViewPage1 As Telerik.WinControls.UI.BackstageViewPage
    Friend WithEvents BackstageTabItem1 As Telerik.WinControls.UI.BackstageTabItem
    Friend WithEvents BackstageTabItem2 As Telerik.WinControls.UI.BackstageTabItem
    Friend WithEvents RadGroupBox1 As Telerik.WinControls.UI.RadGroupBox
    Friend WithEvents RadLabel1 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel2 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents txtElecIDV7 As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents txtTarifsV7 As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents RadLabel3 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents btnElecIDV7 As Telerik.WinControls.UI.RadButton
    Friend WithEvents btnTarifsV7 As Telerik.WinControls.UI.RadButton
    Friend WithEvents RadGroupBox3 As Telerik.WinControls.UI.RadGroupBox
    Friend WithEvents RadLabel6 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel4 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents txtWebPassForTarif As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents txtWebUserForTarif As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents txtWebTarifIDV7 As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents RadLabel5 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents btnWebAdressV7Public As Telerik.WinControls.UI.RadButton
    Friend WithEvents btnTestWebAdress As Telerik.WinControls.UI.RadButton
    Friend WithEvents RadGroupBox2 As Telerik.WinControls.UI.RadGroupBox
    Friend WithEvents txtTarifV7DBName As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents txtTarifV7Server As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents RadLabel9 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents btnValidateTarifsV7DB As Telerik.WinControls.UI.RadButton
    Friend WithEvents txtTarifV7DbPass As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents RadLabel7 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents txtTarifV7DbUser As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents RadLabel8 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel10 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadGroupBox4 As Telerik.WinControls.UI.RadGroupBox
    Friend WithEvents pnlAuthTypeTarifs As Telerik.WinControls.UI.RadPanel
    Friend WithEvents rbtTarifsAuthSql As Telerik.WinControls.UI.RadRadioButton
    Friend WithEvents rbtTarifsAuthWin As Telerik.WinControls.UI.RadRadioButton
    Friend WithEvents pnlAuthTypeElecID As Telerik.WinControls.UI.RadPanel
    Friend WithEvents rbtElecIDV7AuthSql As Telerik.WinControls.UI.RadRadioButton
    Friend WithEvents rbtElecIDV7AuthWin As Telerik.WinControls.UI.RadRadioButton
    Friend WithEvents RadLabel14 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel11 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents txtElecIDV7Server As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents RadLabel13 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents btnValidateElecIDV7DB As Telerik.WinControls.UI.RadButton
    Friend WithEvents txtELecIDV7DbUser As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents txtElecIDV7DBName As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents RadLabel12 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents txtElecIDV7DbPass As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents chkTransferElecIDV7 As Telerik.WinControls.UI.RadCheckBox
    Friend WithEvents RadGroupBox5 As Telerik.WinControls.UI.RadGroupBox
    Friend WithEvents RadLabel15 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents txtTimeOutSqlCmd As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents TimerLoad As System.Windows.Forms.Timer
    Friend WithEvents chkDeleteOldTarif As Telerik.WinControls.UI.RadCheckBox
    Friend WithEvents RadLabel17 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents lblVerif As Telerik.WinControls.UI.RadLabel
    Friend WithEvents btnSave As Telerik.WinControls.UI.RadButton
    Friend WithEvents pnlProgress As Telerik.WinControls.UI.RadPanel
    Friend WithEvents ProgressBar1 As Telerik.WinControls.UI.RadProgressBar
    Friend WithEvents ProgressBar2 As Telerik.WinControls.UI.RadProgressBar
    Friend WithEvents pnlGrid As Telerik.WinControls.UI.RadPanel
    Friend WithEvents GridView As Telerik.WinControls.UI.RadGridView
    Friend WithEvents RadLabelElement1 As Telerik.WinControls.UI.RadLabelElement
    Friend WithEvents lblcntBaseToLoad As Telerik.WinControls.UI.RadLabelElement
    Friend WithEvents lblDownloadAdresses As Telerik.WinControls.UI.RadLabelElement
    Friend WithEvents lblLocalFolder As Telerik.WinControls.UI.RadLabelElement
    Friend WithEvents Office2013LightTheme1 As Telerik.WinControls.Themes.Office2013LightTheme
    Friend WithEvents TimerEvents As System.Windows.Forms.Timer
    Friend WithEvents lblWait As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RibbonTab2 As Telerik.WinControls.UI.RibbonTab
    Friend WithEvents RadRibbonBarGroup4 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents lstProducts As Telerik.WinControls.UI.RadDropDownListElement
    Friend WithEvents RadRibbonBarGroup2 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents RadRibbonBarButtonGroup2 As Telerik.WinControls.UI.RadRibbonBarButtonGroup
    Friend WithEvents btnDeleteOldTarifs As Telerik.WinControls.UI.RadButtonElement
    Friend WithEvents RadRibbonBarButtonGroup3 As Telerik.WinControls.UI.RadRibbonBarButtonGroup
    Friend WithEvents btnManageRebates As Telerik.WinControls.UI.RadButtonElement
    Friend WithEvents RadRibbonBarButtonGroup4 As Telerik.WinControls.UI.RadRibbonBarButtonGroup
    Friend WithEvents btnDefaultLayout As Telerik.WinControls.UI.RadButtonElement
    Friend WithEvents RadRibbonBarButtonGroup5 As Telerik.WinControls.UI.RadRibbonBarButtonGroup
    Friend WithEvents btnEditEquiv As Telerik.WinControls.UI.RadButtonElement
    Friend WithEvents RadRibbonBarButtonGroup6 As Telerik.WinControls.UI.RadRibbonBarButtonGroup
    Friend WithEvents btnDeleteEquiv As Telerik.WinControls.UI.RadButtonElement
    Friend WithEvents RadRibbonBarButtonGroup7 As Telerik.WinControls.UI.RadRibbonBarButtonGroup
    Friend WithEvents RadRibbonBarGroup3 As Telerik.WinControls.UI.RadRibbonBarGroup
    Friend WithEvents RadRibbonBarButtonGroup8 As Telerik.WinControls.UI.RadRibbonBarButtonGroup
    Friend WithEvents btnObsolete As Telerik.WinControls.UI.RadButtonElement
    Friend WithEvents BtnDeleteTarif As Telerik.WinControls.UI.RadButtonElement
    Friend WithEvents btnLoadList As Telerik.WinControls.UI.RadButtonElement
    Friend WithEvents btnSaveList As Telerik.WinControls.UI.RadButtonElement
    Friend WithEvents RadGroupBox6 As Telerik.WinControls.UI.RadGroupBox
    Friend WithEvents RadLabel16 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents txtMTOriginalHeader As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents txtOriginalMTSetOfField As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents RadLabel18 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents txtDestinationMTSetOfField As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents RadLabel19 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel20 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents txtMTDestinationHeader As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents RadLabel21 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel22 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel23 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents txtDestinationWFSetOfField As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents txtWFDestinationHeader As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents RadLabel24 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel25 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents txtWFOriginalHeader As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents txtOriginalWFSetOfField As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents RadLabel26 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents chkApplyWFCorrespondance As System.Windows.Forms.CheckBox
    Friend WithEvents chkApplyMTCorrespondance As System.Windows.Forms.CheckBox

    Friend IamInInitialisation As Boolean
    Friend SomethingAsChanged As Boolean = False
    Friend ThereAreOldFiles As Boolean = False
End Class
