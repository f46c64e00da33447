<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDefaultLayout
    Inherits Telerik.WinControls.UI.RadForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.rbnTarifV7Folder = New Telerik.WinControls.UI.RadRadioButton()
        Me.rbnTarifV7SQL = New Telerik.WinControls.UI.RadRadioButton()
        Me.TimerLoad = New System.Windows.Forms.Timer(Me.components)
        Me.lblWait = New Telerik.WinControls.UI.RadLabel()
        Me.btnUpdate = New Telerik.WinControls.UI.RadButton()
        Me.ProgressBar = New Telerik.WinControls.UI.RadProgressBar()
        Me.btnQuit = New Telerik.WinControls.UI.RadButton()
        CType(Me.rbnTarifV7Folder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbnTarifV7SQL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblWait, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnUpdate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnQuit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'rbnTarifV7Folder
        '
        Me.rbnTarifV7Folder.DisplayStyle = Telerik.WinControls.DisplayStyle.Image
        Me.rbnTarifV7Folder.Location = New System.Drawing.Point(9, 36)
        Me.rbnTarifV7Folder.Name = "rbnTarifV7Folder"
        Me.rbnTarifV7Folder.Size = New System.Drawing.Size(40, 18)
        Me.rbnTarifV7Folder.TabIndex = 0
        Me.rbnTarifV7Folder.Text = "N/A"
        '
        'rbnTarifV7SQL
        '
        Me.rbnTarifV7SQL.Location = New System.Drawing.Point(9, 60)
        Me.rbnTarifV7SQL.Name = "rbnTarifV7SQL"
        Me.rbnTarifV7SQL.Size = New System.Drawing.Size(40, 18)
        Me.rbnTarifV7SQL.TabIndex = 1
        Me.rbnTarifV7SQL.Text = "N/A"
        '
        'lblWait
        '
        Me.lblWait.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWait.Location = New System.Drawing.Point(88, 42)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.Size = New System.Drawing.Size(190, 25)
        Me.lblWait.TabIndex = 2
        Me.lblWait.Text = "VEUILLEZ PATIENTER ..."
        Me.lblWait.Visible = False
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(9, 93)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(145, 24)
        Me.btnUpdate.TabIndex = 3
        Me.btnUpdate.Text = "Restaurer la présentation"
        '
        'ProgressBar
        '
        Me.ProgressBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.ProgressBar.Location = New System.Drawing.Point(0, 0)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(322, 21)
        Me.ProgressBar.TabIndex = 4
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(176, 93)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(110, 24)
        Me.btnQuit.TabIndex = 5
        Me.btnQuit.Text = "Quitter"
        '
        'FrmDefaultLayout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(322, 135)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.lblWait)
        Me.Controls.Add(Me.rbnTarifV7SQL)
        Me.Controls.Add(Me.rbnTarifV7Folder)
        Me.Name = "FrmDefaultLayout"
        Me.RootElement.ApplyShapeToControl = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Mise à jour de la présentation"
        CType(Me.rbnTarifV7Folder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbnTarifV7SQL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblWait, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnUpdate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnQuit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rbnTarifV7Folder As Telerik.WinControls.UI.RadRadioButton
    Friend WithEvents rbnTarifV7SQL As Telerik.WinControls.UI.RadRadioButton
    Friend WithEvents TimerLoad As Timer
    Friend WithEvents lblWait As Telerik.WinControls.UI.RadLabel
    Friend WithEvents btnUpdate As Telerik.WinControls.UI.RadButton
    Friend WithEvents ProgressBar As Telerik.WinControls.UI.RadProgressBar
    Friend WithEvents btnQuit As Telerik.WinControls.UI.RadButton
End Class
