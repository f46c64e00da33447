' Brings a local equivalence workbook in line with a copy downloaded from the web, then shows it
' in the wbEquiv view for editing. On the first timer tick after load, the web file is downloaded
' and used to create the local file if none exists. Local rows whose column C value is absent from
' the web sheet are then deleted, and web rows whose column C value is absent locally are
' appended. The sheet is then sorted, reformatted, protected and saved. Cell edits set NeedToSave;
' closing saves according to which button closed the form, closes both workbooks under the wbEquiv
' lock and deletes the downloaded copy.
Imports SpreadsheetGear
Imports System.IO
Imports Telerik.WinControls
Partial Public Class FrmEquiv
    ''' <summary>
    ''' Set by the two buttons and read in FormClosing; any other way of closing leaves it empty, so
    ''' FormClosing asks before saving.
    ''' </summary>
    Friend SenderOfCommand As String
    ''' <summary>
    ''' Only CellEndEdit sets this, so the save done during loading never counts as a change.
    ''' </summary>
    Friend NeedToSave As Boolean = False
    Dim WbWeb As IWorkbook
    Dim WsWeb As IWorksheet
    Dim WbLocal As IWorkbook
    Dim WsLocal As IWorksheet


    Private Sub FrmEquiv_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Enabling the timer defers the import until after Load returns.
        TimerLoad.Enabled = True
    End Sub

    Private Sub TimerLoad_Tick(sender As Object, e As EventArgs) Handles TimerLoad.Tick
        Dim CellNumber As String
        Dim FinalRowNumber As Integer
        Dim RowToImportNumber As Short
        ' Disabled first, so the import runs on one tick only.
        TimerLoad.Enabled = False
        ResultFromDownload = DownloadFile(IniElements.WebAdressForElecID & "Equiv_V2.htm", IniElements.ElecIDV7Folder & "EquivFromWeb_V2.xlsx", True, False)
        If ResultFromDownload <> "OK" Then
            MsgBox("Impossible de télécharger le fichier d'équivalences : " & ResultFromDownload)
            ' Closing here runs FormClosing with WbLocal still Nothing, so only the downloaded
            ' file is deleted and nothing is saved.
            Me.Close()
            Exit Sub
        End If
        ' On a first run the local file is a copy of the web file, so neither loop below finds a
        ' row to delete or add.
        If Not File.Exists(IniElements.ElecIDV7Folder & "Equiv_V2.xlsx") Then File.Copy(IniElements.ElecIDV7Folder & "EquivFromWeb_V2.xlsx", IniElements.ElecIDV7Folder & "Equiv_V2.xlsx")

        WbLocal = Factory.GetWorkbook(IniElements.ElecIDV7Folder & "Equiv_V2.xlsx")
        WsLocal = WbLocal.Sheets(0)
        WsLocal.ProtectContents = False
        WbWeb = Factory.GetWorkbook(IniElements.ElecIDV7Folder & "EquivFromWeb_V2.xlsx")
        WsWeb = WbWeb.Sheets(0)

        ' on supprime les lignes non présentes sur le fichier de la maj

        WsLocal.Cells("$B$" & WsLocal.UsedRange.RowCount & ":$D$" & WsLocal.UsedRange.RowCount).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.None

        Dim rglocSearch As IRange


        ' Walks bottom-up so that deleting a row never shifts a row not yet visited; rows above 5
        ' are never examined.
        For FinalRowNumber = WsLocal.UsedRange.RowCount To 5 Step -1
            CellNumber = (WsLocal.Cells("$C$" & FinalRowNumber).Value & "").ToString.Trim

            ' A whole-cell, case-insensitive search over cell values anywhere in the web sheet's
            ' used range; no match deletes the entire local row.
            If IsNothing(WsWeb.UsedRange.Find(CellNumber, WsWeb.UsedRange, FindLookIn.Values, LookAt.Whole, SearchOrder.ByRows, SearchDirection.Next, False)) Then WsLocal.Cells(FinalRowNumber & ":" & FinalRowNumber).EntireRow.Delete()
        Next

        ' on importe les lignes non présentes en local et on trie le fichier
        ' à partir de la dernière ligne du fichier local
        RowToImportNumber = 0
        For FinalRowNumber = WsWeb.UsedRange.RowCount To 5 Step -1
            CellNumber = (WsWeb.Cells("$C$" & FinalRowNumber).Value & "").ToString.Trim
            ' Recomputed on every pass so each appended row lands below the previous one, e.g.
            ' with 20 used rows the first missing row goes to 21 and the next to 22; web rows are
            ' visited bottom-up, so they arrive in reverse and rely on the sort that follows.
            RowToImportNumber = WsLocal.UsedRange.RowCount + 1
            If IsNothing(WsLocal.UsedRange.Find(CellNumber, WsLocal.UsedRange, FindLookIn.Values, LookAt.Whole, SearchOrder.ByRows, SearchDirection.Next, False)) Then WsLocal.Cells("$B$" & RowToImportNumber & ":$D$" & RowToImportNumber).Value = WsWeb.Cells("$B$" & FinalRowNumber & ":$D$" & FinalRowNumber).Value
        Next

        ' ## MISE EN FORME DU SI-DESSUS

        rglocSearch = WsLocal.Cells("$B$5:$E$" & WsLocal.UsedRange.RowCount)
        ' TextAsNumbers orders keys stored as text by their numeric value, so "9" sorts before
        ' "10".
        Dim ksort = New SortKey(1, SpreadsheetGear.SortOrder.Ascending, SortDataOption.TextAsNumbers)
        Try
            ' A failed sort is only reported; formatting and saving still go ahead.
            rglocSearch.Sort(SortOrientation.Rows, False, New SortKey() {ksort})
        Catch ex As Exception
            MsgBox("ERROR IN SORTING" & dblcrlf & ex.Message)
        End Try
        WsLocal.Cells("$B:$B").Columns.AutoFit()
        WsLocal.Cells("$B$5:$B$" & WsLocal.UsedRange.RowCount).Borders(BordersIndex.EdgeRight).Color = Colors.Black
        WsLocal.Cells("$B$5:$B$" & WsLocal.UsedRange.RowCount).Borders(BordersIndex.EdgeRight).Weight = BorderWeight.Thick
        WsLocal.Cells("$D$5:$D$" & WsLocal.UsedRange.RowCount).Borders(BordersIndex.InsideVertical).Color = Colors.Black
        WsLocal.Cells("$D$5:$D$" & WsLocal.UsedRange.RowCount).Borders(BordersIndex.InsideVertical).Weight = BorderWeight.Thick
        WsLocal.Cells("$D$5:$D$" & WsLocal.UsedRange.RowCount).Borders(BordersIndex.EdgeRight).Color = Colors.Black
        WsLocal.Cells("$D$5:$D$" & WsLocal.UsedRange.RowCount).Borders(BordersIndex.EdgeRight).Weight = BorderWeight.Thin
        WsLocal.Cells("$B$" & WsLocal.UsedRange.RowCount & ":$D$" & WsLocal.UsedRange.RowCount).Borders(BordersIndex.EdgeBottom).Color = Colors.Black
        WsLocal.Cells("$B$" & WsLocal.UsedRange.RowCount & ":$D$" & WsLocal.UsedRange.RowCount).Borders(BordersIndex.EdgeBottom).Weight = BorderWeight.Thick
        ' Every row is reset to white first, then even rows from 6 are tinted, giving bands 5
        ' white, 6 tinted, 7 white and so on, however the rows moved during the sort.
        For i = 5 To WsLocal.UsedRange.RowCount
            WsLocal.Cells("$B$" & i & ":$D$" & i).Interior.Color = SpreadsheetGear.Color.FromArgb(255, 255, 255)
        Next
        For i = 6 To WsLocal.UsedRange.RowCount Step 2
            WsLocal.Cells("$B$" & i & ":$D$" & i).Interior.Color = SpreadsheetGear.Color.FromArgb(221, 217, 196)
        Next
        WsLocal.Cells("$C$5:$C$" & WsLocal.UsedRange.RowCount).HorizontalAlignment = HAlign.Center
        WsLocal.Cells("$D$5:$D$" & WsLocal.UsedRange.RowCount).HorizontalAlignment = HAlign.Center
        ' Columns A to C are locked before protection is switched back on.
        WsLocal.Cells("$A5:$C$" & WsLocal.UsedRange.RowCount).Locked = True
        WsLocal.ProtectContents = True
        WsLocal.Cells("$D$5").Activate()

        ' ## FIN DE LA MISE EN FORME




        WbLocal.Save()
        ' The view edits this same workbook object, which FormClosing later saves and closes.
        wbEquiv.ActiveWorkbook = WbLocal
    End Sub




    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        SenderOfCommand = "btnSave"
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        SenderOfCommand = "btnCancel"
        Me.Close()
    End Sub

    Private Sub FrmEquiv_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The lock is held while saving and closing, and the Finally releases it even if a save
        ' throws.
        wbEquiv.GetLock()
        Try
            ' Without an edit nothing is saved. btnSave saves without asking; any other close asks
            ' first.
            If NeedToSave Then
                If SenderOfCommand = "btnSave" Then
                    WbLocal.Save()

                Else
                    If (RadMessageBox.Show("Voulez vous enregistrer les modifications du fichier d'equivalences ?", "Win ID", MessageBoxButtons.YesNo) = DialogResult.Yes) Then
                        WbLocal.Save()
                    End If
                End If
            End If
            ' Nothing when the download failed, in which case neither workbook was opened.
            If WbLocal IsNot Nothing Then
                WsLocal.Cells("$D$5").Activate()
                WbLocal.Close()
                WbWeb.Close()
            End If
        Finally
            wbEquiv.ReleaseLock()
        End Try

        ' The downloaded copy is removed on every close, while the local file is kept, so the next
        ' load downloads it again and compares once more.
        If File.Exists(IniElements.ElecIDV7Folder & "EquivFromWeb_V2.xlsx") Then File.Delete(IniElements.ElecIDV7Folder & "EquivFromWeb_V2.xlsx")
        Me.Dispose()
    End Sub

    Private Sub wbEquiv_CellEndEdit(sender As Object, e As SpreadsheetGear.Windows.Forms.CellEndEditEventArgs) Handles wbEquiv.CellEndEdit
        NeedToSave = True
    End Sub

End Class
