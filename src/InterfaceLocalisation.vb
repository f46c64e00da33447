Imports Telerik.WinControls

''' <summary>
''' Supplies French captions for message box buttons; main installs it as the current provider
''' before any message box is shown.
''' </summary>
Public Class InterfaceLocalisation
    Inherits Telerik.WinControls.RadMessageLocalizationProvider

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Maps the standard button ids to French text; any other id falls back to the base provider's
    ''' string.
    ''' </summary>
    Public Overrides Function GetLocalizedString(ByVal id As String) As String
        Select Case id

            Case "Abort" : Return "Annuler"

            Case "Cancel" : Return "Annuler"

            Case "Ignore" : Return "Ignorer"

            Case "No" : Return "Non"

            Case "OK" : Return "OK"

            Case "Retry" : Return "Rééssayer"

            Case "Yes" : Return "Oui"

            Case Else
                Return MyBase.GetLocalizedString(id)
        End Select
    End Function

End Class
