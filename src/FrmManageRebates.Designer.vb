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
