' Stands in for SpreadsheetGear's Windows Forms workbook view (namespace SpreadsheetGear.Windows.Forms):
' a DataGridView (property Grid, in virtual mode) showing the first sheet of ActiveWorkbook (values and
' column widths), where unlocked cells (all cells of an unprotected sheet) can be edited; each edit is
' written into the workbook.
Imports System.Globalization
Imports ClosedXML.Excel

Namespace SpreadsheetGear.Windows.Forms

    Public Class CellEndEditEventArgs
        Inherits EventArgs
    End Class

    Public Class WorkbookView
        Inherits Control

        Private WithEvents View As New DataGridView With {.Dock = DockStyle.Fill, .VirtualMode = True, .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False, .AllowUserToResizeRows = False, .RowHeadersWidth = 60}
        Private Book As IWorkbook = Factory.NewWorkbook()
        Private LockCount As Integer
        ''' <summary>Rows and columns shown beyond the used range, so that an unprotected sheet can grow.</summary>
        Private Const SpareRows As Integer = 20, SpareColumns As Integer = 5

        ''' <summary>Raised after an edited value has been written into the workbook.</summary>
        Public Event CellEndEdit(sender As Object, e As CellEndEditEventArgs)

        Public Sub New()
            Controls.Add(View)
            ShowSheet()
        End Sub

        Public ReadOnly Property Grid As DataGridView
            Get
                Return View
            End Get
        End Property
        Public Property ActiveWorkbook As IWorkbook
            Get
                Return Book
            End Get
            Set(value As IWorkbook)
                Book = value
                ShowSheet()
            End Set
        End Property
        Public ReadOnly Property ActiveSheet As IWorksheet
            Get
                Return Book.Sheets(0)
            End Get
        End Property
        Public ReadOnly Property ActiveWorkbookSet As IWorkbookSet
            Get
                Return Book.WorkbookSet
            End Get
        End Property
        Public Sub GetLock()
            LockCount += 1
        End Sub
        ''' <summary>The last release shows the workbook again, with the changes made meanwhile.</summary>
        Public Sub ReleaseLock()
            LockCount -= 1
            If LockCount = 0 Then ShowSheet()
        End Sub

        Private Sub ShowSheet()
            View.RowCount = 0
            If Book.Closed Then Return
            Dim Used = ActiveSheet.UsedRange
            View.ColumnCount = Used.Column2 + SpareColumns
            For Each Column As DataGridViewColumn In View.Columns
                Column.HeaderText = XLHelper.GetColumnLetterFromNumber(Column.Index + 1, False)
                Column.SortMode = DataGridViewColumnSortMode.NotSortable
                Column.Width = Math.Max(20, CInt(ActiveSheet.XL.Column(Column.Index + 1).Width * 7))
            Next
            View.RowCount = Used.Row2 + SpareRows
            For Each Row As DataGridViewRow In View.Rows
                Row.HeaderCell.Value = CStr(Row.Index + 1)
            Next
            View.Invalidate()
        End Sub

        Private Sub View_CellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs) Handles View.CellValueNeeded
            If Not Book.Closed Then e.Value = ActiveSheet.GetValue(e.RowIndex + 1, e.ColumnIndex + 1)
        End Sub
        Private Sub View_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles View.CellBeginEdit
            e.Cancel = Not ActiveSheet.IsEditable(e.RowIndex + 1, e.ColumnIndex + 1)
        End Sub
        ''' <summary>Typed text that reads as a number (current culture) is stored as a number; a locked cell keeps its value.</summary>
        Private Sub View_CellValuePushed(sender As Object, e As DataGridViewCellValueEventArgs) Handles View.CellValuePushed
            If Not ActiveSheet.IsEditable(e.RowIndex + 1, e.ColumnIndex + 1) Then Return
            Dim Value = e.Value, Number As Double
            If TypeOf Value Is String AndAlso Double.TryParse(CStr(Value), NumberStyles.Float, CultureInfo.CurrentCulture, Number) Then Value = Number
            ActiveSheet.SetValue(e.RowIndex + 1, e.ColumnIndex + 1, Value)
            RaiseEvent CellEndEdit(Me, New CellEndEditEventArgs)
        End Sub
    End Class

End Namespace
