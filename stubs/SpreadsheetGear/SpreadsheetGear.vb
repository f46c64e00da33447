' Stands in for the SpreadsheetGear workbook library (namespace SpreadsheetGear): only the members
' that the program calls, reading and writing .xlsx files through ClosedXML. The interface names of
' the original (IWorkbook, IWorksheet, IRange...) are kept as class names.
Imports System.Globalization
Imports ClosedXML.Excel

Namespace SpreadsheetGear

    Public Enum FileFormat
        OpenXMLWorkbook
    End Enum
    Public Enum FindLookIn
        Formulas = 0
        Values = 1
    End Enum
    Public Enum LookAt
        Whole = 0
        Part = 1
    End Enum
    Public Enum SearchOrder
        ByRows = 0
        ByColumns = 1
    End Enum
    Public Enum SearchDirection
        [Next] = 0
        Previous = 1
    End Enum
    ''' <summary>Rows: the rows of the range are reordered, top to bottom (the only one done).</summary>
    Public Enum SortOrientation
        Rows
    End Enum
    Public Enum SortOrder
        Ascending
        Descending
    End Enum
    Public Enum SortDataOption
        Normal
        TextAsNumbers
    End Enum
    Public Enum BordersIndex
        EdgeBottom
        EdgeRight
        InsideVertical
    End Enum
    Public Enum LineStyle
        None
        Continuous
    End Enum
    Public Enum BorderWeight
        Thin
        Medium
        Thick
    End Enum
    Public Enum HAlign
        General
        Left
        Center
        Right
    End Enum

    Public Structure Color
        Friend Argb As Integer
        Public Shared Function FromArgb(red As Integer, green As Integer, blue As Integer) As Color
            Return New Color With {.Argb = System.Drawing.Color.FromArgb(red, green, blue).ToArgb}
        End Function
        Friend Function ToXL() As XLColor
            Return XLColor.FromArgb(Argb)
        End Function
    End Structure

    Public NotInheritable Class Colors
        Public Shared ReadOnly Property Black As Color = Color.FromArgb(0, 0, 0)
    End Class

    Public Class SortKey
        Friend Key As Integer, Order As SortOrder, DataOption As SortDataOption
        ''' <param name="key">Zero-based column index within the sorted range.</param>
        Public Sub New(key As Integer, order As SortOrder, dataOption As SortDataOption)
            Me.Key = key : Me.Order = order : Me.DataOption = dataOption
        End Sub
    End Class

    Public NotInheritable Class Factory
        ''' <summary>Opens an .xlsx file (relative paths from the current folder). The culture is not needed by ClosedXML.</summary>
        Public Shared Function GetWorkbook(path As String, Optional culture As CultureInfo = Nothing) As IWorkbook
            Return New IWorkbook(New XLWorkbook(path))
        End Function
        Friend Shared Function NewWorkbook() As IWorkbook
            Dim Book As New XLWorkbook
            Book.AddWorksheet("Feuil1")
            Return New IWorkbook(Book)
        End Function
    End Class

    Public Class IWorkbookSet
        ''' <summary>
        ''' The flag is only stored in this stub and nothing reads it, unlike SpreadsheetGear, where
        ''' turning off background calculation changes when the workbook set recalculates.
        ''' </summary>
        Public Property BackgroundCalculation As Boolean
    End Class

    Public Class IWorkbook
        Friend ReadOnly XL As XLWorkbook
        Friend Closed As Boolean
        Private ReadOnly SheetList As List(Of IWorksheet)
        Public ReadOnly Property WorkbookSet As New IWorkbookSet

        Friend Sub New(book As XLWorkbook)
            XL = book
            SheetList = book.Worksheets.Select(Function(s) New IWorksheet(s)).ToList
        End Sub
        Public ReadOnly Property Sheets(index As Integer) As IWorksheet
            Get
                Return SheetList(index)
            End Get
        End Property
        Public Sub Save()
            XL.Save()
        End Sub
        Public Sub SaveAs(path As String, format As FileFormat)
            ' The format argument is ignored here, so ClosedXML always writes the workbook as
            ' .xlsx, whereas SpreadsheetGear writes the file in whatever format it is given.
            XL.SaveAs(path)
        End Sub
        Public Sub Close()
            Closed = True
            XL.Dispose()
        End Sub
    End Class

    Public Class IWorksheet
        Friend ReadOnly XL As IXLWorksheet

        Friend Sub New(sheet As IXLWorksheet)
            XL = sheet
        End Sub
        Public Property Name As String
            Get
                Return XL.Name
            End Get
            Set(value As String)
                XL.Name = value
            End Set
        End Property
        Public Property ProtectContents As Boolean
            Get
                Return XL.IsProtected
            End Get
            Set(value As Boolean)
                If value = XL.IsProtected Then Return
                If value Then XL.Protect() Else XL.Unprotect()
            End Set
        End Property
        ''' <summary>A cell, block, rows ("5:5") or columns ("$B:$B"); the whole sheet without an address.</summary>
        Public ReadOnly Property Cells(Optional address As String = Nothing) As IRange
            Get
                If address Is Nothing Then Return New IRange(Me, 1, 1, XLHelper.MaxRowNumber, XLHelper.MaxColumnNumber)
                Return IRange.FromAddress(Me, address, 0, 0)
            End Get
        End Property
        ''' <summary>From A1 to the last row and column holding a value.</summary>
        Public ReadOnly Property UsedRange As IRange
            Get
                Dim LastRow = XL.LastRowUsed(XLCellsUsedOptions.Contents)
                Dim LastColumn = XL.LastColumnUsed(XLCellsUsedOptions.Contents)
                Return New IRange(Me, 1, 1, If(LastRow Is Nothing, 1, LastRow.RowNumber), If(LastColumn Is Nothing, 1, LastColumn.ColumnNumber))
            End Get
        End Property

        ''' <summary>Nothing for an empty cell, Double for numbers and dates, else String or Boolean.</summary>
        Friend Function GetValue(row As Integer, column As Integer) As Object
            Dim Value = XL.Cell(row, column).Value
            If TypeOf Value Is DateTime Then Return CDate(Value).ToOADate
            If TypeOf Value Is TimeSpan Then Return CType(Value, TimeSpan).TotalDays
            If TypeOf Value Is String AndAlso CStr(Value) = "" Then Return Nothing
            Return Value
        End Function
        Friend Sub SetValue(row As Integer, column As Integer, value As Object)
            If value Is Nothing OrElse TypeOf value Is DBNull OrElse (TypeOf value Is String AndAlso CStr(value) = "") Then
                XL.Cell(row, column).Clear(XLClearOptions.Contents)
            Else
                XL.Cell(row, column).SetValue(Of Object)(value)
            End If
        End Sub
        Friend Function IsEditable(row As Integer, column As Integer) As Boolean
            Return Not XL.IsProtected OrElse Not XL.Cell(row, column).Style.Protection.Locked
        End Function
    End Class

    Public Class IRange
        Friend ReadOnly Sheet As IWorksheet
        Friend ReadOnly Row1, Column1, Row2, Column2 As Integer

        Friend Sub New(sheet As IWorksheet, row1 As Integer, column1 As Integer, row2 As Integer, column2 As Integer)
            Me.Sheet = sheet : Me.Row1 = row1 : Me.Column1 = column1 : Me.Row2 = row2 : Me.Column2 = column2
        End Sub
        ''' <summary>Parses an A1 address ("$"s ignored), offset by the given rows and columns.</summary>
        Friend Shared Function FromAddress(sheet As IWorksheet, address As String, rowOffset As Integer, columnOffset As Integer) As IRange
            Dim Parts = address.Replace("$", "").ToUpperInvariant.Split(":"c)
            Dim First = ParseCell(Parts(0)), Last = ParseCell(Parts(Parts.Length - 1))
            If First.Item1 = 0 Then First = Tuple.Create(1, First.Item2) : Last = Tuple.Create(XLHelper.MaxRowNumber, Last.Item2)
            If First.Item2 = 0 Then First = Tuple.Create(First.Item1, 1) : Last = Tuple.Create(Last.Item1, XLHelper.MaxColumnNumber)
            Return New IRange(sheet, First.Item1 + rowOffset, First.Item2 + columnOffset, Last.Item1 + rowOffset, Last.Item2 + columnOffset)
        End Function
        Private Shared Function ParseCell(text As String) As Tuple(Of Integer, Integer)
            Dim Letters = New String(text.TakeWhile(AddressOf Char.IsLetter).ToArray)
            Dim Digits = text.Substring(Letters.Length)
            Return Tuple.Create(If(Digits = "", 0, CInt(Digits)), If(Letters = "", 0, XLHelper.GetColumnNumberFromLetter(Letters)))
        End Function
        Private ReadOnly Property XL As IXLRange
            Get
                Return Sheet.XL.Range(Row1, Column1, Row2, Column2)
            End Get
        End Property
        ''' <summary>The whole sheet's style for the whole sheet (a range that size would be too slow in ClosedXML).</summary>
        Private ReadOnly Property Style As IXLStyle
            Get
                If Row1 = 1 AndAlso Column1 = 1 AndAlso Row2 = XLHelper.MaxRowNumber AndAlso Column2 = XLHelper.MaxColumnNumber Then Return Sheet.XL.Style
                Return XL.Style
            End Get
        End Property

        ''' <summary>One cell's value, or a zero-based two-dimensional array for a block (set from such an array, or one value for every cell).</summary>
        Public Property Value As Object
            Get
                If Row1 = Row2 AndAlso Column1 = Column2 Then Return Sheet.GetValue(Row1, Column1)
                Dim Values(Row2 - Row1, Column2 - Column1) As Object
                For R = Row1 To Row2
                    For C = Column1 To Column2
                        Values(R - Row1, C - Column1) = Sheet.GetValue(R, C)
                    Next
                Next
                Return Values
            End Get
            Set(value As Object)
                Dim Values = TryCast(value, Object(,))
                For R = Row1 To Row2
                    For C = Column1 To Column2
                        If Values Is Nothing Then
                            Sheet.SetValue(R, C, value)
                        ElseIf R - Row1 <= Values.GetUpperBound(0) AndAlso C - Column1 <= Values.GetUpperBound(1) Then
                            Sheet.SetValue(R, C, Values(R - Row1, C - Column1))
                        End If
                    Next
                Next
            End Set
        End Property
        Public ReadOnly Property Cells(address As String) As IRange
            Get
                Return FromAddress(Sheet, address, Row1 - 1, Column1 - 1)
            End Get
        End Property
        Public ReadOnly Property Rows As IRange
            Get
                ' This gives back the range itself, with the same cells and no row-by-row
                ' indexing; in SpreadsheetGear, Rows is a view of the range as a collection of
                ' rows that can be indexed.
                Return Me
            End Get
        End Property
        Public ReadOnly Property Columns As IRange
            Get
                ' This also returns the range unchanged, whereas SpreadsheetGear's Columns
                ' presents the range as a collection of columns that can be indexed.
                Return Me
            End Get
        End Property
        ''' <summary>The zero-based index of the first row.</summary>
        Public ReadOnly Property Row As Integer
            Get
                Return Row1 - 1
            End Get
        End Property
        Public ReadOnly Property RowCount As Integer
            Get
                Return Row2 - Row1 + 1
            End Get
        End Property
        Public ReadOnly Property EntireRow As IRange
            Get
                Return New IRange(Sheet, Row1, 1, Row2, XLHelper.MaxColumnNumber)
            End Get
        End Property
        Public ReadOnly Property Borders(index As BordersIndex) As IBorder
            Get
                Select Case index
                    Case BordersIndex.EdgeBottom
                        Return New IBorder(Sheet.XL.Range(Row2, Column1, Row2, Column2), True)
                    Case BordersIndex.EdgeRight
                        Return New IBorder(Sheet.XL.Range(Row1, Column2, Row2, Column2), False)
                    Case Else
                        Return New IBorder(If(Column1 < Column2, Sheet.XL.Range(Row1, Column1, Row2, Column2 - 1), Nothing), False)
                End Select
            End Get
        End Property
        Public ReadOnly Property Interior As IInterior
            Get
                Return New IInterior(Style)
            End Get
        End Property
        Public WriteOnly Property HorizontalAlignment As HAlign
            Set(value As HAlign)
                Style.Alignment.Horizontal = If(value = HAlign.Center, XLAlignmentHorizontalValues.Center,
                    If(value = HAlign.Left, XLAlignmentHorizontalValues.Left, If(value = HAlign.Right, XLAlignmentHorizontalValues.Right, XLAlignmentHorizontalValues.General)))
            End Set
        End Property
        Public WriteOnly Property Locked As Boolean
            Set(value As Boolean)
                Style.Protection.Locked = value
            End Set
        End Property

        Public Sub Activate()
            Sheet.XL.Cell(Row1, Column1).SetActive()
        End Sub
        ''' <summary>Deletes the rows of a whole-row range (rows below move up), else the cells (cells below move up).</summary>
        Public Sub Delete()
            If Column1 = 1 AndAlso Column2 = XLHelper.MaxColumnNumber Then
                Sheet.XL.Rows(Row1, Row2).Delete()
            Else
                XL.Delete(XLShiftDeletedCells.ShiftCellsUp)
            End If
        End Sub
        Public Sub AutoFit()
            Sheet.XL.Columns(Column1, Column2).AdjustToContents(Row1, Math.Min(Row2, Sheet.UsedRange.Row2))
        End Sub

        ''' <summary>The first cell after the top-left cell of after (wrapping round) whose value's text matches, or Nothing.</summary>
        Public Function Find(what As Object, after As IRange, lookIn As FindLookIn, lookAt As LookAt, order As SearchOrder, direction As SearchDirection, matchCase As Boolean) As IRange
            ' The lookIn and order arguments only partly apply here. Cells are always matched on
            ' the text of their values, so FindLookIn.Formulas does not search formula text as it
            ' does in SpreadsheetGear, and only used cells holding contents are ever candidates.
            Dim Text = Convert.ToString(what)
            If Text = "" Then Return Nothing
            Dim Comparison = If(matchCase, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            Dim Position = Function(row As Long, column As Long) If(order = SearchOrder.ByRows, row * 100000 + column, column * 10000000 + row)
            Dim Start = Position(after.Row1, after.Column1)
            Dim Found = XL.CellsUsed(XLCellsUsedOptions.Contents).Where(
                Function(c)
                    Dim CellText = Convert.ToString(Sheet.GetValue(c.Address.RowNumber, c.Address.ColumnNumber))
                    Return If(lookAt = LookAt.Whole, String.Equals(CellText, Text, Comparison), CellText.IndexOf(Text, Comparison) >= 0)
                End Function).Select(Function(c) Tuple.Create(Position(c.Address.RowNumber, c.Address.ColumnNumber), c)).OrderBy(Function(t) t.Item1).ToList
            If Found.Count = 0 Then Return Nothing
            Dim Cell = If(direction = SearchDirection.Next,
                If(Found.FirstOrDefault(Function(t) t.Item1 > Start), Found.First),
                If(Found.LastOrDefault(Function(t) t.Item1 < Start), Found.Last)).Item2
            Return New IRange(Sheet, Cell.Address.RowNumber, Cell.Address.ColumnNumber, Cell.Address.RowNumber, Cell.Address.ColumnNumber)
        End Function

        ''' <summary>Reorders the values of the range's rows (stable sort); blanks go last.</summary>
        Public Sub Sort(orientation As SortOrientation, matchCase As Boolean, keys As SortKey())
            Dim Lines = Enumerable.Range(Row1, RowCount).Select(
                Function(r) Enumerable.Range(Column1, Column2 - Column1 + 1).Select(Function(c) Sheet.GetValue(r, c)).ToArray).ToList
            Dim Sorted = Lines.OrderBy(Function(l) l, New LineComparer With {.Keys = keys, .MatchCase = matchCase}).ToList
            For R = 0 To Sorted.Count - 1
                For C = 0 To Sorted(R).Length - 1
                    Sheet.SetValue(Row1 + R, Column1 + C, Sorted(R)(C))
                Next
            Next
        End Sub

        Private Class LineComparer
            Implements IComparer(Of Object())
            Friend Keys As SortKey(), MatchCase As Boolean

            Public Function Compare(x() As Object, y() As Object) As Integer Implements IComparer(Of Object()).Compare
                For Each Key In Keys
                    Dim a = SortValue(x(Key.Key), Key.DataOption), b = SortValue(y(Key.Key), Key.DataOption)
                    Dim Result As Integer
                    If a Is Nothing OrElse b Is Nothing Then
                        Result = If(a Is Nothing, 1, 0) - If(b Is Nothing, 1, 0)
                    Else
                        Result = Rank(a) - Rank(b)
                        If Result = 0 AndAlso TypeOf a Is String Then
                            Result = String.Compare(CStr(a), CStr(b), If(MatchCase, StringComparison.CurrentCulture, StringComparison.CurrentCultureIgnoreCase))
                        ElseIf Result = 0 Then
                            Result = CType(a, IComparable).CompareTo(b)
                        End If
                        If Key.Order = SortOrder.Descending Then Result = -Result
                    End If
                    If Result <> 0 Then Return Result
                Next
                Return 0
            End Function
            ''' <summary>Numbers before text before booleans, as in a spreadsheet.</summary>
            Private Shared Function Rank(value As Object) As Integer
                Return If(TypeOf value Is Double, 0, If(TypeOf value Is String, 1, 2))
            End Function
            Private Shared Function SortValue(value As Object, dataOption As SortDataOption) As Object
                Dim Number As Double
                If TypeOf value Is String AndAlso dataOption = SortDataOption.TextAsNumbers AndAlso Double.TryParse(CStr(value), NumberStyles.Float, CultureInfo.CurrentCulture, Number) Then Return Number
                If value IsNot Nothing AndAlso Not TypeOf value Is String AndAlso Not TypeOf value Is Boolean Then Return Convert.ToDouble(value)
                Return value
            End Function
        End Class
    End Class

    Public Class IBorder
        Private ReadOnly Target As IXLRange
        Private ReadOnly Bottom As Boolean

        Friend Sub New(target As IXLRange, bottom As Boolean)
            Me.Target = target : Me.Bottom = bottom
        End Sub
        Private Sub SetStyle(style As XLBorderStyleValues)
            If Target Is Nothing Then Return
            If Bottom Then Target.Style.Border.BottomBorder = style Else Target.Style.Border.RightBorder = style
        End Sub
        Public WriteOnly Property LineStyle As LineStyle
            Set(value As LineStyle)
                ' Continuous always sets a thin border here, which overwrites any weight set
                ' earlier, while SpreadsheetGear keeps line style and weight as separate settings.
                ' Weight likewise sets the border style directly, so it also turns on a border
                ' that was set to None.
                SetStyle(If(value = SpreadsheetGear.LineStyle.None, XLBorderStyleValues.None, XLBorderStyleValues.Thin))
            End Set
        End Property
        Public WriteOnly Property Weight As BorderWeight
            Set(value As BorderWeight)
                SetStyle(If(value = BorderWeight.Thick, XLBorderStyleValues.Thick, If(value = BorderWeight.Medium, XLBorderStyleValues.Medium, XLBorderStyleValues.Thin)))
            End Set
        End Property
        Public WriteOnly Property Color As Color
            Set(value As Color)
                If Target Is Nothing Then Return
                If Bottom Then Target.Style.Border.BottomBorderColor = value.ToXL Else Target.Style.Border.RightBorderColor = value.ToXL
            End Set
        End Property
    End Class

    Public Class IInterior
        Private ReadOnly Target As IXLStyle

        Friend Sub New(target As IXLStyle)
            Me.Target = target
        End Sub
        Public WriteOnly Property Color As Color
            Set(value As Color)
                Target.Fill.BackgroundColor = value.ToXL
            End Set
        End Property
    End Class

End Namespace
