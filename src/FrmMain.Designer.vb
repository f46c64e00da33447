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
