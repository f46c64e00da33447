' Collects typed characters for one second, then selects the first row whose current-column cell
' text starts with them, ignoring case. The first key while the timer is idle resets the pattern
' and starts the timer, and later keys append; Tick runs the search and stops the timer.
Imports Telerik.WinControls.UI

Public Class CustomGridDataRowBehavior
    Inherits GridDataRowBehavior

    Private timer As New Timer()
    Private searchPattern As String = String.Empty

    Protected Overrides Function ProcessAlphaNumericKey(ByVal keys As System.Windows.Forms.KeyPressEventArgs) As Boolean
        If (Not timer.Enabled) Then
            timer.Interval = 1000
            searchPattern = String.Empty
            ' Removing before adding keeps a single Tick handler, though this branch runs once per
            ' burst.
            RemoveHandler timer.Tick, AddressOf timer_Tick
            AddHandler timer.Tick, AddressOf timer_Tick
            timer.Start()
        End If
        searchPattern += keys.KeyChar
        Console.WriteLine(searchPattern)
        Return MyBase.ProcessAlphaNumericKey(keys)
    End Function

    Private Sub timer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        ' No search runs when the current column is at index 0 or 1.
        If Me.GridControl.CurrentColumn IsNot Nothing AndAlso Me.GridControl.CurrentColumn.Index <> 0 AndAlso Me.GridControl.CurrentColumn.Index <> 1 Then
            For i As Integer = 0 To Me.GridControl.Rows.Count - 1
                ' Appending "" turns a Nothing value into empty text; pattern "ab" matches "Abc".
                If (Me.GridControl.Rows(i).Cells(Me.GridControl.CurrentColumn.Name).Value & "").ToString().ToLower().StartsWith(searchPattern.ToLower()) Then
                    Me.GridControl.CurrentRow = Me.GridControl.Rows(i)
                    Exit For
                End If
            Next
        End If

        ' Stopping here makes the next key start a fresh pattern.
        timer.Stop()
    End Sub

End Class
