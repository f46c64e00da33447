' Stands in for Telerik UI for WinForms (Telerik.WinControls): message box, localization, themes,
' toggle states and the styling elements. Own code, built on System.Windows.Forms.
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Namespace Telerik.WinControls

    Public Enum DisplayStyle
        None
        Image
        Text
        ImageAndText
    End Enum

    Public Enum RadMessageIcon
        None
        Info
        Question
        Exclamation
        [Error]
    End Enum

    ''' <summary>Styling element: what it holds changes nothing visible.</summary>
    Public Class RadElement
        Public Property ApplyShapeToControl As Boolean
        Public Property ToolTipText As String
        Public Property BorderThickness As Padding
    End Class

    Public NotInheritable Class ThemeResolutionService
        ''' <summary>
        ''' Setting this only stores the name. In Telerik it applies the named theme to every
        ''' control of the application.
        ''' </summary>
        Public Shared Property ApplicationThemeName As String
    End Class

    ''' <summary>Button captions of RadMessageBox, looked up by "OK", "Cancel", "Yes", "No", "Abort", "Retry", "Ignore".</summary>
    Public Class RadMessageLocalizationProvider
        Public Overridable Function GetLocalizedString(id As String) As String
            Return id
        End Function
    End Class

    Public NotInheritable Class RadMessageBox
        ''' <summary>Shows a modal RadMessageBoxForm and returns the DialogResult of the button clicked.</summary>
        Public Shared Function Show(text As String, Optional caption As String = "", Optional buttons As MessageBoxButtons = MessageBoxButtons.OK,
                                    Optional icon As RadMessageIcon = RadMessageIcon.None, Optional details As String = Nothing) As DialogResult
            Using box As New RadMessageBoxForm(text, caption, buttons, icon, details)
                Return box.ShowDialog()
            End Using
        End Function
    End Class

    ''' <summary>The box: lblMessage, txtDetails (when details are given) and ordinary Buttons whose Text is the caption.</summary>
    Public Class RadMessageBoxForm
        Inherits Form

        Public Sub New(text As String, caption As String, buttons As MessageBoxButtons, icon As RadMessageIcon, details As String)
            Me.Name = "RadMessageBox"
            Me.Text = caption
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False : MinimizeBox = False : ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterScreen
            Dim left As Integer = 12
            Dim ico As Icon = Nothing
            Select Case icon
                Case RadMessageIcon.Info : ico = SystemIcons.Information
                Case RadMessageIcon.Question : ico = SystemIcons.Question
                Case RadMessageIcon.Exclamation : ico = SystemIcons.Warning
                Case RadMessageIcon.Error : ico = SystemIcons.Error
            End Select
            If ico IsNot Nothing Then
                Controls.Add(New PictureBox With {.Image = ico.ToBitmap(), .Bounds = New Rectangle(12, 12, 32, 32)})
                left = 56
            End If
            ' "<html>" text shows as plain text: the tags are dropped.
            Dim lbl As New Label With {.Name = "lblMessage", .Text = Regex.Replace(If(text, ""), "<[^>]+>", ""), .Location = New Point(left, 14)}
            lbl.Size = lbl.GetPreferredSize(New Size(440, 0))
            Controls.Add(lbl)
            Dim y As Integer = Math.Max(lbl.Bottom, 44) + 12
            Dim ids As String() = (From m As Match In Regex.Matches(buttons.ToString, "OK|[A-Z][a-z]+") Select m.Value).ToArray
            Dim width As Integer = Math.Max(Math.Max(lbl.Right + 12, ids.Length * 91 + 21), 300)
            If Not String.IsNullOrEmpty(details) Then
                Controls.Add(New TextBox With {.Name = "txtDetails", .Text = details.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf), .Multiline = True, .ReadOnly = True,
                             .ScrollBars = ScrollBars.Vertical, .TabStop = False, .Bounds = New Rectangle(12, y, width - 24, 90)})
                y += 102
            End If
            Dim x As Integer = width - ids.Length * 91 - 6
            For Each id As String In ids
                Dim btn As New Button With {.Name = "btn" & id, .Bounds = New Rectangle(x, y, 85, 26),
                    .Text = Localization.LocalizationProvider(Of RadMessageLocalizationProvider).CurrentProvider.GetLocalizedString(id),
                    .DialogResult = CType([Enum].Parse(GetType(DialogResult), id), DialogResult)}
                Controls.Add(btn)
                If AcceptButton Is Nothing Then AcceptButton = btn
                x += 91
            Next
            ClientSize = New Size(width, y + 38)
        End Sub
    End Class

End Namespace

Namespace Telerik.WinControls.Localization
    Public Class LocalizationProvider(Of T As {Class, New})
        Public Shared Property CurrentProvider As T = New T()
    End Class
End Namespace

Namespace Telerik.WinControls.Enumerations
    Public Enum ToggleState
        Off = 0
        [On] = 1
        Indeterminate = 2
    End Enum
End Namespace

Namespace Telerik.WinControls.Themes
    ''' <summary>
    ''' This is an empty component here. In Telerik, creating it loads the Office2013Light theme so
    ''' that its name can be applied.
    ''' </summary>
    Public Class Office2013LightTheme
        Inherits Component
    End Class
End Namespace
