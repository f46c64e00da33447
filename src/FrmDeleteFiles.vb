' Shows files from the configured tariff folder in a grid with a tick column and deletes the
' ticked ones. Clicks and the select buttons set the ticks, and deletion removes the ticked files
' before the list and grid are rebuilt.
Imports System.IO

Public Class FrmDeleteFiles

    Private Sub FrmDeleteFiles_Load(sender As Object, e As EventArgs) Handles Me.Load
        BuildListOfObsoleteTarif(IniElements.TarifV7Folder)
        lblFolder.Text = "Répertoire : " & IniElements.TarifV7Folder
        ' With no files, a placeholder row is shown, the tick column is hidden and deletion is
        ' disabled.
        If ListOfFiles.Count = 0 Then
            grdFiles.Rows.Add("Aucun Tarif Obsolète dans ce répertoire")
            btnDeleteFiles.Enabled = False
            grdFiles.Columns(1).Visible = False
        Else
            btnDeleteFiles.Enabled = True
            RefreshGrid()
        End If
    End Sub

    Private Sub grdFiles_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdFiles.CellClick
        ' Header clicks give a RowIndex of -1 and are ignored.
        If e.RowIndex < 0 Then Exit Sub
        grdFiles.CurrentRow.Cells(1).Value = Not grdFiles.CurrentRow.Cells(1).Value
    End Sub

    Private Sub btnSelectAll_Click(sender As Object, e As EventArgs) Handles btnSelectAll.Click
        For Each row As DataGridViewRow In grdFiles.Rows
            row.Cells(1).Value = True
        Next
    End Sub

    Private Sub btnSelectNone_Click(sender As Object, e As EventArgs) Handles btnSelectNone.Click
        For Each row As DataGridViewRow In grdFiles.Rows
            row.Cells(1).Value = False
        Next
    End Sub

    Private Sub btnDeleteFiles_Click(sender As Object, e As EventArgs) Handles btnDeleteFiles.Click
        For Each row As DataGridViewRow In grdFiles.Rows
            ' The row index matches the ListOfFiles index because RefreshGrid adds one row per
            ' file in list order.
            If row.Cells(1).Value = True Then
                File.Delete(ListOfFiles(row.Index).FullName)
            End If
        Next
        BuildListOfObsoleteTarif(IniElements.TarifV7Folder)
        RefreshGrid()

    End Sub

    Private Sub RefreshGrid()
        ' Clearing first keeps the rows aligned with the freshly rebuilt list.
        grdFiles.Rows.Clear()
        For Each file As FileInfo In ListOfFiles
            grdFiles.Rows.Add(file.Name, False)
        Next
    End Sub
End Class
