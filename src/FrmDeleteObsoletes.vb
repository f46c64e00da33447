' Lets the user pick which obsolete catalogues in TodeleteCatalogList to delete, then deletes them
' for the current product. Each catalogue's Tag holds the choice: "DEL" means delete, and any
' other value means keep. The select buttons and grid clicks set the Tag, and UpdateCounter
' recounts both totals from the Tags after each change. btnDelete then removes the product's files
' or SQL data for each "DEL" entry and drops those entries from the three catalogue lists.
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports System.Globalization

Public Class FrmDeleteObsoletes

    Friend cntToDelete As Int16
    Friend cntToKeep As Int16

    Private Sub FrmDeleteObsoletes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TimerLoad.Enabled = True
    End Sub

    ''' <summary>
    ''' The grid is filled on the first tick of TimerLoad, which turns itself off, so this runs once
    ''' after Load. Every catalogue starts marked for deletion.
    ''' </summary>
    Private Sub TimerLoad_Tick(sender As Object, e As EventArgs) Handles TimerLoad.Tick
        TimerLoad.Enabled = False
        lblfolder.Text = IniElements.TarifV7Folder
        For Each cat As Description In TodeleteCatalogList
            cat.Tag = "DEL"
            cat.CatIcone = My.Resources.Cancel
        Next
        GridView.DataSource = TodeleteCatalogList
        UpdateCounter()
    End Sub

    Private Sub btnSelectAll_Click(sender As Object, e As EventArgs) Handles btnSelectAll.Click
        For Each cat As Description In TodeleteCatalogList
            cat.Selected = True
            cat.Tag = "DEL"
        Next
        GridView.MasterTemplate.Refresh()
        UpdateCounter()
    End Sub

    Private Sub btnUnselectAll_Click(sender As Object, e As EventArgs) Handles btnUnSelectAll.Click
        For Each cat As Description In TodeleteCatalogList
            cat.Selected = False
            cat.Tag = "NOTHING"
        Next
        GridView.MasterTemplate.Refresh()
        UpdateCounter()
    End Sub

    ''' <summary>
    ''' Counts from the Tags alone. Any Tag other than exactly "DEL" counts as kept. The "000"
    ''' format pads to three digits: 7 shows as "007", while 1234 stays "1234".
    ''' </summary>
    Private Sub UpdateCounter()
        cntToDelete = 0
        cntToKeep = 0
        For Each cat As Description In TodeleteCatalogList
            If cat.Tag = "DEL" Then
                cntToDelete += 1
            Else
                cntToKeep += 1
            End If
        Next
        lblCntTodelete.Text = cntToDelete.ToString("000")
        lblCntToKeep.Text = cntToKeep.ToString("000")
    End Sub

    ''' <summary>
    ''' Handles single and double clicks, and only on column 1. The new Tag is the opposite of the
    ''' Checked value read here, so a row read as checked becomes "NOTHING".
    ''' </summary>
    Private Sub GridView_CellClick(sender As Object, e As GridViewCellEventArgs) Handles GridView.CellClick, GridView.CellDoubleClick
        If e.RowIndex < 0 Then Exit Sub
        If e.ColumnIndex = 1 Then
            Dim CurrentCode As String = GridView.CurrentRow.Cells("Code").Value
            ' The row is matched by Code, so when codes repeat, only the first matching catalogue
            ' is retagged.
            Dim index As Int16 = TodeleteCatalogList.FindIndex(Function(s) s.Code = CurrentCode)
            Dim Catalog As Description = TodeleteCatalogList(index)
            If CType(GridView.Rows(e.RowIndex).Cells("Checked").Value, Boolean) Then
                Catalog.Tag = "NOTHING"
            Else
                Catalog.Tag = "DEL"
            End If
            UpdateCounter()
        End If
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim code As String = Nothing
        If RadMessageBox.Show("Etes vous sur de vouloir supprimer ?", "SUPRESSION DES FABRICANTS", MessageBoxButtons.YesNo, RadMessageIcon.Question) = DialogResult.No Then Exit Sub
        ' The selection is copied first because the loops below remove entries from
        ' TodeleteCatalogList. Looping over that list while removing from it would fail.
        Dim CatalogsToDelete As New List(Of Description)
        For Each cat As Description In TodeleteCatalogList
            If cat.Tag = "DEL" Then
                CatalogsToDelete.Add(cat)
            End If
        Next
        ' With 3 catalogues, Maximum is 5 and Value1 runs from 1 up to 4.
        Progress.Maximum = CatalogsToDelete.Count + 2
        Progress.Value1 = 1
        If CurrentProduct = "TARIFIDV7" Then
            For Each mancat As Description In CatalogsToDelete
                code = mancat.Code
                Progress.Text = "SUPPRESSION FABRICANT " & mancat.Name & " (" & code & ")"
                Application.DoEvents()
                ' Takes every .qdb file of this catalogue code: "ABC.qdb", "ABC [...].qdb", but not the
                ' files of a longer code such as "ABCD".
                Dim fichiersAsuppr() As String = System.IO.Directory.GetFiles(IniElements.TarifV7Folder, code & "*.qdb")
                For Each fichier As String In fichiersAsuppr
                    ' For code "ABC", the character at index 3 is checked: "ABC [2].qdb" gives '
                    ' ', "ABC.qdb" gives '.', and "ABCD.qdb" gives 'D', so only the first two are
                    ' deleted.
                    If " [.".Contains(System.IO.Path.GetFileName(fichier).Substring(code.Length, 1)) Then System.IO.File.Delete(fichier)
                Next
                ' Every entry with this code leaves all three lists, so the browser file written
                ' after the loop no longer lists it.
                TodeleteCatalogList.RemoveAll(Function(s) s.Code = code)
                ResCatalogList.RemoveAll(Function(s) s.Code = code)
                LocCatalogList.RemoveAll(Function(s) s.Code = code)
                Progress.Value1 += 1
            Next
            ' Written once, after all deletions, from what remains in LocCatalogList. The SQL
            ' branch writes no browser file.
            WriteBrowser(IniElements.TarifV7Folder & "BrowserFromLocal.txt", LocCatalogList)
        ElseIf CurrentProduct = "TARIFIDV7SQL" Then
            For Each mancat As Description In CatalogsToDelete
                code = mancat.Code
                Progress.Text = "SUPPRESSION FABRICANT " & mancat.Name & " (" & code & ")"
                Application.DoEvents()
                DeleteManFromSQLDatabase(code)
                TodeleteCatalogList.RemoveAll(Function(s) s.Code = code)
                ResCatalogList.RemoveAll(Function(s) s.Code = code)
                LocCatalogList.RemoveAll(Function(s) s.Code = code)
                Progress.Value1 += 1
            Next
        ElseIf CurrentProduct = "ELECIDV7" Then
            For Each mancat As Description In CatalogsToDelete
                code = mancat.Code
                Progress.Text = "SUPPRESSION CONFIGURATEUR " & mancat.Name
                Application.DoEvents()
                ' Configurator files are found by Name plus ".GRP", but the lists are still pruned
                ' by Code.
                Dim fichiersAsuppr() As String = System.IO.Directory.GetFiles(IniElements.ElecIDV7Folder, mancat.Name & ".GRP")
                For Each fichier As String In fichiersAsuppr
                    System.IO.File.Delete(fichier)
                Next
                TodeleteCatalogList.RemoveAll(Function(s) s.Code = code)
                ResCatalogList.RemoveAll(Function(s) s.Code = code)
                LocCatalogList.RemoveAll(Function(s) s.Code = code)
                Progress.Value1 += 1
            Next
            WriteBrowser(IniElements.ElecIDV7Folder & "BrowserFromLocal.txt", LocCatalogList)
        End If

        ' Enfin : on rafraichit la grille
        GridView.DataSource = Nothing
        ' The same list instance is bound again after Nothing, so the grid rebinds and shows the
        ' shortened list.
        GridView.DataSource = TodeleteCatalogList
        Progress.Value1 = 0
        Progress.Text = "FIN DE TRAITEMENT"
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Dispose()
    End Sub

    Private Sub GridView_CellFormatting(sender As Object, e As CellFormattingEventArgs) Handles GridView.CellFormatting
        ' Skipped for ELECIDV7 and for empty cells. An eight-digit year-month-day value is shown
        ' as day/month/year.
        If CurrentProduct <> "ELECIDV7" AndAlso e.Column.Name = "CatDate" Then
            If e.CellElement.Value Is Nothing Then Exit Sub
            Dim myDate As DateTime = DateTime.ParseExact(e.CellElement.Value.ToString(), "yyyyMMdd", CultureInfo.InvariantCulture)
            e.CellElement.Text = String.Format("{0:dd/MM/yyyy}", myDate)
        End If

    End Sub

End Class
