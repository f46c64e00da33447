<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmManageRebates
    Inherits Telerik.WinControls.UI.RadForm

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
        Me.pnlTop = New Telerik.WinControls.UI.RadPanel()
        Me.RadLabel1 = New Telerik.WinControls.UI.RadLabel()
        Me.rbnSqlite = New Telerik.WinControls.UI.RadRadioButton()
        Me.rbnSqlServer = New Telerik.WinControls.UI.RadRadioButton()
        Me.btnLoadRebates = New Telerik.WinControls.UI.RadButton()
        Me.btnSave = New Telerik.WinControls.UI.RadButton()
        Me.btnExportExcel = New Telerik.WinControls.UI.RadButton()
        Me.btnImportExcel = New Telerik.WinControls.UI.RadButton()
        Me.btnIntegrity = New Telerik.WinControls.UI.RadButton()
        Me.btnQuit = New Telerik.WinControls.UI.RadButton()
        Me.RadButton1 = New Telerik.WinControls.UI.RadButton()
        Me.ProgressBar = New Telerik.WinControls.UI.RadProgressBar()
        Me.pnlMain = New Telerik.WinControls.UI.RadPanel()
        Me.lblWait = New Telerik.WinControls.UI.RadLabel()
        Me.wbView = New SpreadsheetGear.Windows.Forms.WorkbookView()
        Me.GrdView = New Telerik.WinControls.UI.RadGridView()
        Me.TimerLoad = New System.Windows.Forms.Timer(Me.components)
        Me.EndEditTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.pnlTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTop.SuspendLayout()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.RadLabel1)
        Me.pnlTop.Controls.Add(Me.rbnSqlite)
        Me.pnlTop.Controls.Add(Me.rbnSqlServer)
        Me.pnlTop.Controls.Add(Me.btnLoadRebates)
        Me.pnlTop.Controls.Add(Me.btnSave)
        Me.pnlTop.Controls.Add(Me.btnExportExcel)
        Me.pnlTop.Controls.Add(Me.btnImportExcel)
        Me.pnlTop.Controls.Add(Me.btnIntegrity)
        Me.pnlTop.Controls.Add(Me.btnQuit)
        Me.pnlTop.Controls.Add(Me.RadButton1)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(980, 92)
        Me.pnlTop.TabIndex = 0
        '
        'RadLabel1
        '
        Me.RadLabel1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold)
        Me.RadLabel1.Location = New System.Drawing.Point(8, 8)
        Me.RadLabel1.Name = "RadLabel1"
        Me.RadLabel1.Text = "Source des remises :"
        '
        'rbnSqlite
        '
        Me.rbnSqlite.Checked = True
        Me.rbnSqlite.Location = New System.Drawing.Point(150, 6)
        Me.rbnSqlite.Name = "rbnSqlite"
        Me.rbnSqlite.TabIndex = 0
        Me.rbnSqlite.Text = "Fichier remises"
        '
        'rbnSqlServer
        '
        Me.rbnSqlServer.Location = New System.Drawing.Point(150, 30)
        Me.rbnSqlServer.Name = "rbnSqlServer"
        Me.rbnSqlServer.TabIndex = 1
        Me.rbnSqlServer.Text = "SQL Server"
        '
        'btnLoadRebates
        '
        Me.btnLoadRebates.Location = New System.Drawing.Point(8, 56)
        Me.btnLoadRebates.Name = "btnLoadRebates"
        Me.btnLoadRebates.Size = New System.Drawing.Size(130, 28)
        Me.btnLoadRebates.TabIndex = 2
        Me.btnLoadRebates.Text = "Charger les remises"
        '
        'btnSave
        '
        Me.btnSave.Enabled = False
        Me.btnSave.Location = New System.Drawing.Point(146, 56)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(130, 28)
        Me.btnSave.TabIndex = 3
        Me.btnSave.Text = "Enregistrer"
        '
        'btnExportExcel
        '
        Me.btnExportExcel.Enabled = False
        Me.btnExportExcel.Location = New System.Drawing.Point(284, 56)
        Me.btnExportExcel.Name = "btnExportExcel"
        Me.btnExportExcel.Size = New System.Drawing.Size(130, 28)
        Me.btnExportExcel.TabIndex = 4
        Me.btnExportExcel.Text = "Exporter vers Excel"
        '
        'btnImportExcel
        '
        Me.btnImportExcel.Enabled = False
        Me.btnImportExcel.Location = New System.Drawing.Point(422, 56)
        Me.btnImportExcel.Name = "btnImportExcel"
        Me.btnImportExcel.Size = New System.Drawing.Size(130, 28)
        Me.btnImportExcel.TabIndex = 5
        Me.btnImportExcel.Text = "Importer d'Excel"
        '
        'btnIntegrity
        '
        Me.btnIntegrity.Enabled = False
        Me.btnIntegrity.Location = New System.Drawing.Point(560, 56)
        Me.btnIntegrity.Name = "btnIntegrity"
        Me.btnIntegrity.Size = New System.Drawing.Size(130, 28)
        Me.btnIntegrity.TabIndex = 6
        Me.btnIntegrity.Text = "Test d'intégrité"
        '
        'btnQuit
        '
        Me.btnQuit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQuit.Location = New System.Drawing.Point(862, 56)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(110, 28)
        Me.btnQuit.TabIndex = 7
        Me.btnQuit.Text = "Quitter"
        '
        'RadButton1
        '
        Me.RadButton1.Name = "RadButton1"
        Me.RadButton1.Visible = False
        '
        'ProgressBar
        '
        Me.ProgressBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.ProgressBar.Location = New System.Drawing.Point(0, 92)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(980, 24)
        Me.ProgressBar.TabIndex = 1
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.lblWait)
        Me.pnlMain.Controls.Add(Me.wbView)
        Me.pnlMain.Controls.Add(Me.GrdView)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 116)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(980, 504)
        Me.pnlMain.TabIndex = 2
        '
        'lblWait
        '
        Me.lblWait.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblWait.BackColor = System.Drawing.Color.White
        Me.lblWait.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblWait.Location = New System.Drawing.Point(390, 230)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.Text = "VEUILLEZ PATIENTER ..."
        Me.lblWait.Visible = False
        '
        'wbView
        '
        Me.wbView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbView.Location = New System.Drawing.Point(0, 0)
        Me.wbView.Name = "wbView"
        Me.wbView.Size = New System.Drawing.Size(980, 504)
        Me.wbView.TabIndex = 0
        '
        'GrdView
        '
        Me.GrdView.Name = "GrdView"
        Me.GrdView.Visible = False
        '
        'TimerLoad
        '
        Me.TimerLoad.Interval = 100
        '
        'EndEditTimer
        '
        Me.EndEditTimer.Interval = 100
        '
        'FrmManageRebates
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(980, 620)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.pnlTop)
        Me.Name = "FrmManageRebates"
        Me.RootElement.ApplyShapeToControl = True
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Gestion des remises"
        CType(Me.pnlTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlTop As Telerik.WinControls.UI.RadPanel
    Friend WithEvents RadLabel1 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents TimerLoad As Timer
    Friend WithEvents pnlMain As Telerik.WinControls.UI.RadPanel
    Friend WithEvents rbnSqlServer As Telerik.WinControls.UI.RadRadioButton
    Friend WithEvents rbnSqlite As Telerik.WinControls.UI.RadRadioButton
    Friend WithEvents btnQuit As Telerik.WinControls.UI.RadButton
    Friend WithEvents btnLoadRebates As Telerik.WinControls.UI.RadButton
    Friend WithEvents GrdView As Telerik.WinControls.UI.RadGridView
    Friend WithEvents lblWait As Telerik.WinControls.UI.RadLabel
    Friend WithEvents btnExportExcel As Telerik.WinControls.UI.RadButton
    Friend WithEvents wbView As SpreadsheetGear.Windows.Forms.WorkbookView
    Friend WithEvents btnIntegrity As Telerik.WinControls.UI.RadButton
    Friend WithEvents btnImportExcel As Telerik.WinControls.UI.RadButton
    Friend WithEvents EndEditTimer As Timer
    Friend WithEvents btnSave As Telerik.WinControls.UI.RadButton
    Friend WithEvents ProgressBar As Telerik.WinControls.UI.RadProgressBar
    Friend WithEvents RadButton1 As Telerik.WinControls.UI.RadButton
End Class
