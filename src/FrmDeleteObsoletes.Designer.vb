<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmDeleteObsoletes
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
        Dim GridViewImageColumn1 As Telerik.WinControls.UI.GridViewImageColumn = New Telerik.WinControls.UI.GridViewImageColumn()
        Dim GridViewCheckBoxColumn1 As Telerik.WinControls.UI.GridViewCheckBoxColumn = New Telerik.WinControls.UI.GridViewCheckBoxColumn()
        Dim GridViewTextBoxColumn1 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn2 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn3 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Dim GridViewTextBoxColumn4 As Telerik.WinControls.UI.GridViewTextBoxColumn = New Telerik.WinControls.UI.GridViewTextBoxColumn()
        Me.pnlTop = New Telerik.WinControls.UI.RadPanel()
        Me.btnSelectAll = New Telerik.WinControls.UI.RadButton()
        Me.btnUnSelectAll = New Telerik.WinControls.UI.RadButton()
        Me.btnDelete = New Telerik.WinControls.UI.RadButton()
        Me.btnClose = New Telerik.WinControls.UI.RadButton()
        Me.Progress = New Telerik.WinControls.UI.RadProgressBar()
        Me.pnlBody = New Telerik.WinControls.UI.RadPanel()
        Me.GridView = New Telerik.WinControls.UI.RadGridView()
        Me.RadStatusStrip1 = New Telerik.WinControls.UI.RadStatusStrip()
        Me.RadLabelElement1 = New Telerik.WinControls.UI.RadLabelElement()
        Me.lblCntTodelete = New Telerik.WinControls.UI.RadLabelElement()
        Me.CommandBarSeparator1 = New Telerik.WinControls.UI.CommandBarSeparator()
        Me.RadLabelElement2 = New Telerik.WinControls.UI.RadLabelElement()
        Me.lblCntToKeep = New Telerik.WinControls.UI.RadLabelElement()
        Me.CommandBarSeparator2 = New Telerik.WinControls.UI.CommandBarSeparator()
        Me.RadLabelElement3 = New Telerik.WinControls.UI.RadLabelElement()
        Me.lblfolder = New Telerik.WinControls.UI.RadLabelElement()
        Me.TimerLoad = New System.Windows.Forms.Timer(Me.components)
        CType(Me.pnlTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTop.SuspendLayout()
        CType(Me.pnlBody, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBody.SuspendLayout()
        CType(Me.GridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadStatusStrip1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.btnSelectAll)
        Me.pnlTop.Controls.Add(Me.btnUnSelectAll)
        Me.pnlTop.Controls.Add(Me.btnDelete)
        Me.pnlTop.Controls.Add(Me.btnClose)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(760, 44)
        Me.pnlTop.TabIndex = 0
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Location = New System.Drawing.Point(8, 8)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(140, 28)
        Me.btnSelectAll.TabIndex = 0
        Me.btnSelectAll.Text = "Sélectionner tous"
        '
        'btnUnSelectAll
        '
        Me.btnUnSelectAll.Location = New System.Drawing.Point(156, 8)
        Me.btnUnSelectAll.Name = "btnUnSelectAll"
        Me.btnUnSelectAll.Size = New System.Drawing.Size(140, 28)
        Me.btnUnSelectAll.TabIndex = 1
        Me.btnUnSelectAll.Text = "Sélectionner aucun"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(304, 8)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(140, 28)
        Me.btnDelete.TabIndex = 2
        Me.btnDelete.Text = "Supprimer sélection"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(642, 8)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(110, 28)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "Fermer"
        '
        'Progress
        '
        Me.Progress.Dock = System.Windows.Forms.DockStyle.Top
        Me.Progress.Location = New System.Drawing.Point(0, 44)
        Me.Progress.Name = "Progress"
        Me.Progress.Size = New System.Drawing.Size(760, 24)
        Me.Progress.TabIndex = 1
        '
        'pnlBody
        '
        Me.pnlBody.Controls.Add(Me.GridView)
        Me.pnlBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBody.Location = New System.Drawing.Point(0, 68)
        Me.pnlBody.Name = "pnlBody"
        Me.pnlBody.Size = New System.Drawing.Size(760, 370)
        Me.pnlBody.TabIndex = 2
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
        GridViewTextBoxColumn1.Width = 130
        GridViewTextBoxColumn2.FieldName = "Name"
        GridViewTextBoxColumn2.HeaderText = "Fabricant"
        GridViewTextBoxColumn2.Name = "Name"
        GridViewTextBoxColumn2.Width = 330
        GridViewTextBoxColumn3.FieldName = "TarifDate"
        GridViewTextBoxColumn3.HeaderText = "Date du tarif"
        GridViewTextBoxColumn3.Name = "CatDate"
        GridViewTextBoxColumn3.Width = 110
        GridViewTextBoxColumn4.FieldName = "Version"
        GridViewTextBoxColumn4.HeaderText = "Version"
        GridViewTextBoxColumn4.Name = "Version"
        GridViewTextBoxColumn4.Width = 90
        Me.GridView.Columns.AddRange(New Telerik.WinControls.UI.GridViewDataColumn() {GridViewImageColumn1, GridViewCheckBoxColumn1, GridViewTextBoxColumn1, GridViewTextBoxColumn2, GridViewTextBoxColumn3, GridViewTextBoxColumn4})
        Me.GridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridView.Location = New System.Drawing.Point(0, 0)
        Me.GridView.Name = "GridView"
        Me.GridView.Size = New System.Drawing.Size(760, 370)
        Me.GridView.TabIndex = 0
        '
        'RadStatusStrip1
        '
        Me.RadStatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RadLabelElement1, Me.lblCntTodelete, Me.CommandBarSeparator1, Me.RadLabelElement2, Me.lblCntToKeep, Me.CommandBarSeparator2, Me.RadLabelElement3, Me.lblfolder})
        Me.RadStatusStrip1.Location = New System.Drawing.Point(0, 438)
        Me.RadStatusStrip1.Name = "RadStatusStrip1"
        Me.RadStatusStrip1.Size = New System.Drawing.Size(760, 22)
        Me.RadStatusStrip1.TabIndex = 3
        '
        'RadLabelElement1
        '
        Me.RadLabelElement1.Name = "RadLabelElement1"
        Me.RadLabelElement1.Text = "À supprimer :"
        '
        'lblCntTodelete
        '
        Me.lblCntTodelete.Name = "lblCntTodelete"
        Me.lblCntTodelete.Text = "000"
        '
        'CommandBarSeparator1
        '
        Me.CommandBarSeparator1.Name = "CommandBarSeparator1"
        '
        'RadLabelElement2
        '
        Me.RadLabelElement2.Name = "RadLabelElement2"
        Me.RadLabelElement2.Text = "À conserver :"
        '
        'lblCntToKeep
        '
        Me.lblCntToKeep.Name = "lblCntToKeep"
        Me.lblCntToKeep.Text = "000"
        '
        'CommandBarSeparator2
        '
        Me.CommandBarSeparator2.Name = "CommandBarSeparator2"
        '
        'RadLabelElement3
        '
        Me.RadLabelElement3.Name = "RadLabelElement3"
        Me.RadLabelElement3.Text = "Répertoire :"
        '
        'lblfolder
        '
        Me.lblfolder.Name = "lblfolder"
        '
        'TimerLoad
        '
        Me.TimerLoad.Interval = 100
        '
        'FrmDeleteObsoletes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(760, 460)
        Me.Controls.Add(Me.pnlBody)
        Me.Controls.Add(Me.Progress)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.RadStatusStrip1)
        Me.Name = "FrmDeleteObsoletes"
        Me.RootElement.ApplyShapeToControl = True
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Suppression des fabricants obsolètes"
        CType(Me.pnlTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTop.ResumeLayout(False)
        CType(Me.pnlBody, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBody.ResumeLayout(False)
        CType(Me.GridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadStatusStrip1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents pnlTop As Telerik.WinControls.UI.RadPanel
    Friend WithEvents pnlBody As Telerik.WinControls.UI.RadPanel
    Friend WithEvents TimerLoad As System.Windows.Forms.Timer
    Friend WithEvents GridView As Telerik.WinControls.UI.RadGridView
    Friend WithEvents btnUnSelectAll As Telerik.WinControls.UI.RadButton
    Friend WithEvents btnSelectAll As Telerik.WinControls.UI.RadButton
    Friend WithEvents btnDelete As Telerik.WinControls.UI.RadButton
    Friend WithEvents RadStatusStrip1 As Telerik.WinControls.UI.RadStatusStrip
    Friend WithEvents RadLabelElement1 As Telerik.WinControls.UI.RadLabelElement
    Friend WithEvents lblCntTodelete As Telerik.WinControls.UI.RadLabelElement
    Friend WithEvents RadLabelElement2 As Telerik.WinControls.UI.RadLabelElement
    Friend WithEvents lblCntToKeep As Telerik.WinControls.UI.RadLabelElement
    Friend WithEvents CommandBarSeparator1 As Telerik.WinControls.UI.CommandBarSeparator
    Friend WithEvents RadLabelElement3 As Telerik.WinControls.UI.RadLabelElement
    Friend WithEvents lblfolder As Telerik.WinControls.UI.RadLabelElement
    Friend WithEvents CommandBarSeparator2 As Telerik.WinControls.UI.CommandBarSeparator
    Friend WithEvents btnClose As Telerik.WinControls.UI.RadButton
    Friend WithEvents Progress As Telerik.WinControls.UI.RadProgressBar

End Class
