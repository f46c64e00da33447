<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmDeleteFiles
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
        Me.grdFiles = New System.Windows.Forms.DataGridView()
        Me.FileName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Selection = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.btnSelectAll = New Telerik.WinControls.UI.RadButton()
        Me.btnSelectNone = New Telerik.WinControls.UI.RadButton()
        Me.btnDeleteFiles = New Telerik.WinControls.UI.RadButton()
        Me.RadPanel1 = New Telerik.WinControls.UI.RadPanel()
        Me.RadPanel2 = New Telerik.WinControls.UI.RadPanel()
        Me.lblFolder = New Telerik.WinControls.UI.RadLabel()
        CType(Me.grdFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSelectAll, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSelectNone, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnDeleteFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RadPanel1.SuspendLayout()
        CType(Me.RadPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RadPanel2.SuspendLayout()
        CType(Me.lblFolder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdFiles
        '
        Me.grdFiles.AllowUserToAddRows = False
        Me.grdFiles.AllowUserToDeleteRows = False
        Me.grdFiles.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdFiles.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FileName, Me.Selection})
        Me.grdFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdFiles.Location = New System.Drawing.Point(0, 0)
        Me.grdFiles.Name = "grdFiles"
        Me.grdFiles.ReadOnly = True
        Me.grdFiles.RowHeadersVisible = False
        Me.grdFiles.RowTemplate.Height = 24
        Me.grdFiles.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grdFiles.Size = New System.Drawing.Size(649, 340)
        Me.grdFiles.TabIndex = 0
        '
        'FileName
        '
        Me.FileName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.FileName.HeaderText = "Nom du fichier"
        Me.FileName.Name = "FileName"
        Me.FileName.ReadOnly = True
        '
        'Selection
        '
        Me.Selection.HeaderText = "S"
        Me.Selection.Name = "Selection"
        Me.Selection.ReadOnly = True
        Me.Selection.Width = 30
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Location = New System.Drawing.Point(3, 379)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(137, 30)
        Me.btnSelectAll.TabIndex = 1
        Me.btnSelectAll.Text = "Sélectionner tous"
        '
        'btnSelectNone
        '
        Me.btnSelectNone.Location = New System.Drawing.Point(155, 379)
        Me.btnSelectNone.Name = "btnSelectNone"
        Me.btnSelectNone.Size = New System.Drawing.Size(137, 30)
        Me.btnSelectNone.TabIndex = 2
        Me.btnSelectNone.Text = "Sélectionner aucun"
        '
        'btnDeleteFiles
        '
        Me.btnDeleteFiles.Location = New System.Drawing.Point(311, 379)
        Me.btnDeleteFiles.Name = "btnDeleteFiles"
        Me.btnDeleteFiles.Size = New System.Drawing.Size(137, 30)
        Me.btnDeleteFiles.TabIndex = 3
        Me.btnDeleteFiles.Text = "Supprimer sélection"
        '
        'RadPanel1
        '
        Me.RadPanel1.Controls.Add(Me.lblFolder)
        Me.RadPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.RadPanel1.Location = New System.Drawing.Point(0, 0)
        Me.RadPanel1.Name = "RadPanel1"
        Me.RadPanel1.Size = New System.Drawing.Size(649, 33)
        Me.RadPanel1.TabIndex = 4
        Me.RadPanel1.Text = "RadPanel1"
        '
        'RadPanel2
        '
        Me.RadPanel2.Controls.Add(Me.grdFiles)
        Me.RadPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.RadPanel2.Location = New System.Drawing.Point(0, 33)
        Me.RadPanel2.Name = "RadPanel2"
        Me.RadPanel2.Size = New System.Drawing.Size(649, 340)
        Me.RadPanel2.TabIndex = 5
        Me.RadPanel2.Text = "RadPanel2"
        '
        'lblFolder
        '
        Me.lblFolder.Location = New System.Drawing.Point(2, 5)
        Me.lblFolder.Name = "lblFolder"
        Me.lblFolder.Size = New System.Drawing.Size(79, 22)
        Me.lblFolder.TabIndex = 0
        Me.lblFolder.Text = "Répertoire :"
        '
        'FrmDeleteFiles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(649, 416)
        Me.Controls.Add(Me.RadPanel2)
        Me.Controls.Add(Me.RadPanel1)
        Me.Controls.Add(Me.btnDeleteFiles)
        Me.Controls.Add(Me.btnSelectNone)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FrmDeleteFiles"
        Me.RootElement.ApplyShapeToControl = True
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Suppression des anciens tarifs"
        CType(Me.grdFiles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSelectAll, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSelectNone, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnDeleteFiles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RadPanel1.ResumeLayout(False)
        Me.RadPanel1.PerformLayout()
        CType(Me.RadPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RadPanel2.ResumeLayout(False)
        CType(Me.lblFolder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnSelectAll As Telerik.WinControls.UI.RadButton
    Friend WithEvents btnSelectNone As Telerik.WinControls.UI.RadButton
    Friend WithEvents btnDeleteFiles As Telerik.WinControls.UI.RadButton
    Friend WithEvents grdFiles As DataGridView
    Friend WithEvents FileName As DataGridViewTextBoxColumn
    Friend WithEvents Selection As DataGridViewCheckBoxColumn
    Friend WithEvents RadPanel1 As Telerik.WinControls.UI.RadPanel
    Friend WithEvents RadPanel2 As Telerik.WinControls.UI.RadPanel
    Friend WithEvents lblFolder As Telerik.WinControls.UI.RadLabel
End Class
