Partial Class FrmMain
    Inherits Telerik.WinControls.UI.RadRibbonForm

End Class
