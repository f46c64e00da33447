' Stands in for RadGridView of Telerik UI for WinForms: a UserControl around a DataGridView bound
' through the columns declared by the designer (image, check box, text), with Telerik's rows, cells,
' events and grid behaviors. Own code.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace Telerik.WinControls.UI

    Public Enum GridViewSelectionMode
        FullRowSelect
        CellSelect
    End Enum

    Public Enum RadGridViewBeginEditMode
        BeginEditOnKeystroke = 1
        BeginEditOnKeystrokeOrF2 = 2
        BeginEditOnF2 = 4
        BeginEditOnDoubleClick = 8
        BeginEditProgrammatically = 16
    End Enum

    Public Class GridViewCellEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowIndex As Integer
        Public ReadOnly Property ColumnIndex As Integer
        Public ReadOnly Property Column As GridViewDataColumn
        Public Sub New(rowIndex As Integer, columnIndex As Integer, column As GridViewDataColumn)
            Me.RowIndex = rowIndex : Me.ColumnIndex = columnIndex : Me.Column = column
        End Sub
    End Class

    Public Class GridCellElement
        Public Property Value As Object
        Public Property Text As String
    End Class

    ''' <summary>Raised for each data cell painted: setting CellElement.Text changes what the cell shows.</summary>
    Public Class CellFormattingEventArgs
        Inherits EventArgs
        Public ReadOnly Property Column As GridViewDataColumn
        Public ReadOnly Property CellElement As GridCellElement
        Public Sub New(column As GridViewDataColumn, element As GridCellElement)
            Me.Column = column : CellElement = element
        End Sub
    End Class

    ''' <summary>A column: Name, FieldName (bound property), HeaderText, Width, IsVisible, AllowSort, ReadOnly.</summary>
    Public MustInherit Class GridViewDataColumn
        Friend ReadOnly Column As DataGridViewColumn
        ''' <summary>
        ''' AllowSort is only stored here. The constructor below makes every inner column
        ''' NotSortable, so no header click ever sorts a column in this stub. In RadGridView,
        ''' AllowSort decides whether the user may sort the column.
        ''' </summary>
        Public Property AllowSort As Boolean = True
        Public Property [ReadOnly] As Boolean
        Protected Sub New(column As DataGridViewColumn)
            Me.Column = column
            column.SortMode = DataGridViewColumnSortMode.NotSortable
        End Sub
        Public Property Name As String
            Get
                Return Column.Name
            End Get
            Set(value As String)
                Column.Name = value
            End Set
        End Property
        Public Property FieldName As String
            Get
                Return Column.DataPropertyName
            End Get
            Set(value As String)
                Column.DataPropertyName = value
            End Set
        End Property
        Public Property HeaderText As String
            Get
                Return Column.HeaderText
            End Get
            Set(value As String)
                Column.HeaderText = value
            End Set
        End Property
        Public Property Width As Integer
            Get
                Return Column.Width
            End Get
            Set(value As Integer)
                Column.Width = value
            End Set
        End Property
        Public Property IsVisible As Boolean
            Get
                Return Column.Visible
            End Get
            Set(value As Boolean)
                Column.Visible = value
            End Set
        End Property
        Public ReadOnly Property Index As Integer
            Get
                Return Column.Index
            End Get
        End Property
    End Class

    Public Class GridViewImageColumn
        Inherits GridViewDataColumn
        Public Sub New()
            MyBase.New(New DataGridViewImageColumn())
            Column.DefaultCellStyle.NullValue = Nothing
        End Sub
    End Class

    ''' <summary>Check box column: a click on one of its cells toggles the bound value after CellClick is raised.</summary>
    Public Class GridViewCheckBoxColumn
        Inherits GridViewDataColumn
        Public Sub New()
            MyBase.New(New DataGridViewCheckBoxColumn())
        End Sub
    End Class

    Public Class GridViewTextBoxColumn
        Inherits GridViewDataColumn
        Public Sub New()
            MyBase.New(New DataGridViewTextBoxColumn())
        End Sub
    End Class

    Public Class GridViewColumnCollection
        Inherits Collection(Of GridViewDataColumn)
        Private ReadOnly Grid As DataGridView
        Friend Sub New(grid As DataGridView)
            Me.Grid = grid
        End Sub
        Default Public Overloads ReadOnly Property Item(name As String) As GridViewDataColumn
            Get
                Return Me.FirstOrDefault(Function(c) c.Name = name)
            End Get
        End Property
        Public Sub AddRange(ParamArray columns As GridViewDataColumn())
            For Each c As GridViewDataColumn In columns
                Add(c)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As GridViewDataColumn)
            MyBase.InsertItem(index, item)
            Grid.Columns.Insert(index, item.Column)
        End Sub
    End Class

    Public Class GridViewCellInfo
        Private ReadOnly Owner As RadGridView, Row As Integer, Col As GridViewDataColumn
        Friend Sub New(owner As RadGridView, row As Integer, col As GridViewDataColumn)
            Me.Owner = owner : Me.Row = row : Me.Col = col
        End Sub
        ''' <summary>The bound item's property (FieldName) when the grid is bound, else the cell's own value.</summary>
        Public Property Value As Object
            Get
                Dim item As Object = Owner.Grid.Rows(Row).DataBoundItem
                If item Is Nothing OrElse Col.FieldName = "" Then Return Owner.Grid.Rows(Row).Cells(Col.Index).Value
                Return TypeDescriptor.GetProperties(item)(Col.FieldName).GetValue(item)
            End Get
            Set(value As Object)
                Dim item As Object = Owner.Grid.Rows(Row).DataBoundItem
                If item Is Nothing OrElse Col.FieldName = "" Then
                    Owner.Grid.Rows(Row).Cells(Col.Index).Value = value
                Else
                    TypeDescriptor.GetProperties(item)(Col.FieldName).SetValue(item, value)
                    Owner.Grid.InvalidateCell(Col.Index, Row)
                End If
            End Set
        End Property
    End Class

    Public Class GridViewRowInfo
        Protected ReadOnly Owner As RadGridView
        Public ReadOnly Property Index As Integer
        Friend Sub New(owner As RadGridView, index As Integer)
            Me.Owner = owner : Me.Index = index
        End Sub
        ''' <summary>Cells(column name or index).</summary>
        Public ReadOnly Property Cells(key As Object) As GridViewCellInfo
            Get
                Return New GridViewCellInfo(Owner, Index, If(TypeOf key Is String, Owner.Columns(CStr(key)), Owner.Columns(CInt(key))))
            End Get
        End Property
        Public Property IsSelected As Boolean
            Get
                Return Owner.Grid.Rows(Index).Selected
            End Get
            Set(value As Boolean)
                Owner.Grid.Rows(Index).Selected = value
            End Set
        End Property
        Public ReadOnly Property DataBoundItem As Object
            Get
                Return Owner.Grid.Rows(Index).DataBoundItem
            End Get
        End Property
    End Class

    Public Class GridViewDataRowInfo
        Inherits GridViewRowInfo
        Friend Sub New(owner As RadGridView, index As Integer)
            MyBase.New(owner, index)
        End Sub
    End Class

    Public Class GridViewRowCollection
        Implements IEnumerable(Of GridViewRowInfo)
        Private ReadOnly Owner As RadGridView
        Friend Sub New(owner As RadGridView)
            Me.Owner = owner
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As GridViewRowInfo
            Get
                If index < 0 OrElse index >= Count Then Throw New ArgumentOutOfRangeException(NameOf(index))
                Return New GridViewDataRowInfo(Owner, index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return Owner.Grid.Rows.Count
            End Get
        End Property
        ''' <summary>Empties the grid; a bound grid is unbound.</summary>
        Public Sub Clear()
            If Owner.Grid.DataSource IsNot Nothing Then Owner.Grid.DataSource = Nothing Else Owner.Grid.Rows.Clear()
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of GridViewRowInfo) Implements IEnumerable(Of GridViewRowInfo).GetEnumerator
            Return Enumerable.Range(0, Count).Select(Function(i) Item(i)).GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>Behavior of one kind of row; GridControl is the grid it is registered on.</summary>
    Public Class GridRowBehavior
        Public Property GridControl As RadGridView
        ''' <summary>A typed letter, digit or other printable key; True when handled.</summary>
        Protected Overridable Function ProcessAlphaNumericKey(keys As KeyPressEventArgs) As Boolean
            Return False
        End Function
        Friend Function ProcessKey(keys As KeyPressEventArgs) As Boolean
            Return ProcessAlphaNumericKey(keys)
        End Function
    End Class

    Public Class GridDataRowBehavior
        Inherits GridRowBehavior
    End Class

    Public Class BaseGridBehavior
        Private ReadOnly Owner As RadGridView
        Private ReadOnly Behaviors As New Dictionary(Of Type, GridRowBehavior)
        Friend Sub New(owner As RadGridView)
            Me.Owner = owner
            RegisterBehavior(GetType(GridViewDataRowInfo), New GridDataRowBehavior())
        End Sub
        Public Sub RegisterBehavior(rowType As Type, behavior As GridRowBehavior)
            behavior.GridControl = Owner
            Behaviors(rowType) = behavior
        End Sub
        Public Function UnregisterBehavior(rowType As Type) As Boolean
            Return Behaviors.Remove(rowType)
        End Function
        ''' <summary>Hands a typed printable key to the behavior of data rows; True when handled.</summary>
        Public Function ProcessKeyPress(e As KeyPressEventArgs) As Boolean
            Dim behavior As GridRowBehavior = Nothing
            If Char.IsControl(e.KeyChar) OrElse Not Behaviors.TryGetValue(GetType(GridViewDataRowInfo), behavior) Then Return False
            Return behavior.ProcessKey(e)
        End Function
    End Class

    Public Class GridTableElement
        Private ReadOnly Grid As DataGridView
        Friend Sub New(grid As DataGridView)
            Me.Grid = grid
        End Sub
        Public Sub ScrollToRow(rowIndex As Integer)
            If rowIndex >= 0 AndAlso rowIndex < Grid.Rows.Count Then Grid.FirstDisplayedScrollingRowIndex = rowIndex
        End Sub
    End Class

    Public Class GridViewTemplate
        Private ReadOnly Grid As DataGridView
        Friend Sub New(grid As DataGridView)
            Me.Grid = grid
        End Sub
        ''' <summary>Shows the bound items' current values again.</summary>
        Public Sub Refresh()
            Grid.Invalidate()
        End Sub
    End Class

    ''' <summary>The grid: a read-only DataGridView (Controls(0), named "Grid") driven through Telerik's members.</summary>
    Public Class RadGridView
        Inherits UserControl
        Implements ISupportInitialize
        Friend ReadOnly Grid As New DataGridView With {.Name = "Grid", .Dock = DockStyle.Fill, .AutoGenerateColumns = False, .ReadOnly = True,
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .AllowUserToResizeRows = False, .RowHeadersVisible = False, .MultiSelect = False,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .BackgroundColor = Color.White}
        Public Event CellClick(sender As Object, e As GridViewCellEventArgs)
        Public Event CellDoubleClick(sender As Object, e As GridViewCellEventArgs)
        Public Event CellFormatting(sender As Object, e As CellFormattingEventArgs)
        Public ReadOnly Property Columns As GridViewColumnCollection
        Public ReadOnly Property Rows As GridViewRowCollection
        Public ReadOnly Property GridBehavior As BaseGridBehavior
        Public ReadOnly Property TableElement As GridTableElement
        Public ReadOnly Property MasterTemplate As GridViewTemplate
        ''' <summary>
        ''' ShowGroupPanel is only stored, and no group panel is ever drawn in this stub.
        ''' RadGridView shows its group-by panel above the rows while this is True.
        ''' </summary>
        Public Property ShowGroupPanel As Boolean
        ''' <summary>
        ''' SelectionMode is only stored. The inner grid keeps FullRowSelect, so CellSelect still
        ''' selects whole rows in this stub, whereas RadGridView then selects single cells.
        ''' </summary>
        Public Property SelectionMode As GridViewSelectionMode
        ''' <summary>
        ''' BeginEditMode is only stored. The inner grid is read-only and opens no editor in this
        ''' stub, whereas RadGridView starts editing a cell on the keystroke, F2 or double click
        ''' that this value names.
        ''' </summary>
        Public Property BeginEditMode As RadGridViewBeginEditMode

        Public Sub New()
            Columns = New GridViewColumnCollection(Grid)
            Rows = New GridViewRowCollection(Me)
            GridBehavior = New BaseGridBehavior(Me)
            TableElement = New GridTableElement(Grid)
            MasterTemplate = New GridViewTemplate(Grid)
            Controls.Add(Grid)
            AddHandler Grid.CellClick, Sub(s, e) OnGridClick(e, False)
            AddHandler Grid.CellDoubleClick, Sub(s, e) OnGridClick(e, True)
            AddHandler Grid.CellFormatting, AddressOf OnGridFormatting
            AddHandler Grid.KeyPress, Sub(s, e) e.Handled = GridBehavior.ProcessKeyPress(e)
        End Sub

        ''' <summary>Binds the list again at each assignment, even when it is the same list.</summary>
        Public Property DataSource As Object
            Get
                Return Grid.DataSource
            End Get
            Set(value As Object)
                Grid.DataSource = Nothing
                ' The form keeps the list's currency manager: its position is brought within a list that became shorter.
                If value IsNot Nothing Then CType(Grid.BindingContext(value), CurrencyManager).Refresh()
                Grid.DataSource = value
            End Set
        End Property

        Public Property CurrentRow As GridViewRowInfo
            Get
                Return If(Grid.CurrentCell Is Nothing, Nothing, New GridViewDataRowInfo(Me, Grid.CurrentCell.RowIndex))
            End Get
            Set(value As GridViewRowInfo)
                If value Is Nothing Then Grid.CurrentCell = Nothing : Return
                Dim col As Integer = If(Grid.CurrentCell IsNot Nothing, Grid.CurrentCell.ColumnIndex, Columns.First(Function(c) c.IsVisible).Index)
                Grid.CurrentCell = Grid.Rows(value.Index).Cells(col)
            End Set
        End Property

        Public ReadOnly Property CurrentColumn As GridViewDataColumn
            Get
                Return If(Grid.CurrentCell Is Nothing, Nothing, Columns(Grid.CurrentCell.ColumnIndex))
            End Get
        End Property

        Private Sub OnGridClick(e As DataGridViewCellEventArgs, isDouble As Boolean)
            Dim col As GridViewDataColumn = If(e.ColumnIndex >= 0, Columns(e.ColumnIndex), Nothing)
            If isDouble Then RaiseEvent CellDoubleClick(Me, New GridViewCellEventArgs(e.RowIndex, e.ColumnIndex, col)) Else RaiseEvent CellClick(Me, New GridViewCellEventArgs(e.RowIndex, e.ColumnIndex, col))
            If e.RowIndex >= 0 AndAlso TypeOf col Is GridViewCheckBoxColumn AndAlso Not col.ReadOnly Then
                Dim cell As GridViewCellInfo = Rows(e.RowIndex).Cells(e.ColumnIndex)
                cell.Value = Not CBool(If(cell.Value, False))
            End If
        End Sub

        Private Sub OnGridFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim text As String = If(TypeOf e.Value Is Image, Nothing, Convert.ToString(e.Value))
            Dim element As New GridCellElement With {.Value = e.Value, .Text = text}
            RaiseEvent CellFormatting(Me, New CellFormattingEventArgs(Columns(e.ColumnIndex), element))
            If element.Text <> text Then e.Value = element.Text : e.FormattingApplied = True
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Grid.Focus()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
    End Class

End Namespace
