' Stands in for the ribbon of Telerik UI for WinForms (RadRibbonBar, its tabs, groups, button and
' drop-down elements, and the backstage view opened by the application button), built on
' System.Windows.Forms. Own code.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports Telerik.WinControls.UI.Data

Namespace Telerik.WinControls.UI.Data
    Public Class PositionChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Position As Integer
        Public Sub New(position As Integer)
            Me.Position = position
        End Sub
    End Class
End Namespace

Namespace Telerik.WinControls.UI

    ''' <summary>A bar: application button, tab headers and help button on top, the selected tab's groups below.</summary>
    Public Class RadRibbonBar
        Inherits Panel
        Implements ISupportInitialize
        Private ReadOnly Header As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False, .Margin = Padding.Empty}
        Friend ReadOnly Content As New Panel With {.Dock = DockStyle.Fill, .BackColor = Color.FromArgb(248, 248, 248)}
        Public ReadOnly Property RibbonBarElement As New RadRibbonBarElement
        Public ReadOnly Property HelpButton As New RadButtonElement With {.Name = "HelpButton", .Text = "?", .AutoSize = False, .Dock = DockStyle.Right, .Width = 30}
        Public ReadOnly Property CommandTabs As RibbonTabCollection
        Public Property BackstageControl As RadRibbonBarBackstageView

        Public Sub New()
            CommandTabs = New RibbonTabCollection(Me)
            Dock = DockStyle.Top
            Height = 140
            Dim top As New Panel With {.Dock = DockStyle.Top, .Height = 30}
            top.Controls.Add(Header)
            top.Controls.Add(HelpButton)
            Controls.Add(Content)
            Controls.Add(top)
            Header.Controls.Add(RibbonBarElement.ApplicationButtonElement)
            AddHandler RibbonBarElement.ApplicationButtonElement.Click, Sub() If BackstageControl IsNot Nothing Then BackstageControl.ShowView()
        End Sub

        Friend Sub AddTab(tab As RibbonTab)
            tab.Owner = Me
            Header.Controls.Add(tab.Header)
            Content.Controls.Add(tab)
            If CommandTabs.Count = 1 Then tab.IsSelected = True Else tab.Visible = False
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
    End Class

    Public Class RadRibbonBarElement
        Public ReadOnly Property ApplicationButtonElement As New RadApplicationMenuButtonElement
    End Class

    ''' <summary>The application ("FICHIER") button: its click opens the backstage view.</summary>
    Public Class RadApplicationMenuButtonElement
        Inherits RadButtonElement
        ''' <summary>
        ''' MaxSize is only stored and limits nothing in this stub, whereas on a Telerik element it
        ''' caps the size the layout gives it.
        ''' </summary>
        Public Property MaxSize As Size
        Public Sub New()
            Name = "ApplicationButton"
            Text = "FICHIER"
            BackColor = Color.FromArgb(43, 87, 154)
            ForeColor = Color.White
            FlatStyle = FlatStyle.Flat
        End Sub
    End Class

    Public Class RibbonTabCollection
        Inherits Collection(Of RibbonTab)
        Private ReadOnly Owner As RadRibbonBar
        Friend Sub New(owner As RadRibbonBar)
            Me.Owner = owner
        End Sub
        Public Sub AddRange(ParamArray tabs As RibbonTab())
            For Each t As RibbonTab In tabs
                Add(t)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As RibbonTab)
            MyBase.InsertItem(index, item)
            Owner.AddTab(item)
        End Sub
    End Class

    ''' <summary>A command tab: its header button selects it; Items are its groups.</summary>
    Public Class RibbonTab
        Inherits FlowLayoutPanel
        Friend Owner As RadRibbonBar
        Friend ReadOnly Header As New Button With {.AutoSize = True, .FlatStyle = FlatStyle.Flat}
        Public Sub New()
            Dock = DockStyle.Fill
            WrapContents = False
            Header.FlatAppearance.BorderSize = 0
            AddHandler Header.Click, Sub() IsSelected = True
        End Sub
        Public ReadOnly Property Items As ControlCollection
            Get
                Return Controls
            End Get
        End Property
        Public Property IsSelected As Boolean
            Get
                Return Visible
            End Get
            Set(value As Boolean)
                If Not value OrElse Owner Is Nothing Then Visible = value : Return
                For Each t As RibbonTab In Owner.CommandTabs
                    t.Visible = t Is Me
                    t.Header.BackColor = If(t Is Me, Owner.Content.BackColor, Color.Transparent)
                    t.Header.Font = New Font(Header.Font, If(t Is Me, FontStyle.Bold, FontStyle.Regular))
                Next
            End Set
        End Property
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Header.Text = Text
        End Sub
    End Class

    ''' <summary>A group of a tab, its Text drawn at the bottom; Items are its elements.</summary>
    Public Class RadRibbonBarGroup
        Inherits FlowLayoutPanel
        Public Sub New()
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
            WrapContents = False
            MinimumSize = New Size(60, 104)
            Padding = New Padding(3, 3, 3, 20)
        End Sub
        Public ReadOnly Property Items As ControlCollection
            Get
                Return Controls
            End Get
        End Property
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            TextRenderer.DrawText(e.Graphics, Text, Font, New Rectangle(0, Height - 18, Width, 16), Color.DimGray, TextFormatFlags.HorizontalCenter)
            e.Graphics.DrawLine(Pens.LightGray, Width - 1, 4, Width - 1, Height - 4)
        End Sub
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub
    End Class

    ''' <summary>A row (Orientation Horizontal) or column (Vertical) of elements.</summary>
    Public Class RadRibbonBarButtonGroup
        Inherits FlowLayoutPanel
        Public Sub New()
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
            WrapContents = False
            Margin = New Padding(1)
        End Sub
        Public ReadOnly Property Items As ControlCollection
            Get
                Return Controls
            End Get
        End Property
        Public Property Orientation As Orientation
            Get
                Return If(FlowDirection = FlowDirection.TopDown, Orientation.Vertical, Orientation.Horizontal)
            End Get
            Set(value As Orientation)
                FlowDirection = If(value = Orientation.Vertical, FlowDirection.TopDown, FlowDirection.LeftToRight)
            End Set
        End Property
    End Class

    Public Class RadButtonElement
        Inherits Button
        Public Sub New()
            AutoSize = True
            Margin = New Padding(1)
        End Sub
    End Class

    ''' <summary>A drop-down list: SelectedIndexChanged carries the new position; PopupOpening is raised before the list opens.</summary>
    Public Class RadDropDownListElement
        Inherits ComboBox
        Public Shadows Event SelectedIndexChanged(sender As Object, e As PositionChangedEventArgs)
        Public Event PopupOpening(sender As Object, e As CancelEventArgs)
        Public Sub New()
            DropDownStyle = ComboBoxStyle.DropDownList
            Width = 240
        End Sub
        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            RaiseEvent SelectedIndexChanged(Me, New PositionChangedEventArgs(SelectedIndex))
        End Sub
        Protected Overrides Sub OnDropDown(e As EventArgs)
            ' A handler that sets Cancel has no effect here, because the list opens anyway. In
            ' Telerik's PopupOpening, setting Cancel keeps the popup closed.
            RaiseEvent PopupOpening(Me, New CancelEventArgs())
            MyBase.OnDropDown(e)
        End Sub
    End Class

    ''' <summary>
    ''' The backstage view: hidden until ShowView (the application button) lays it over the whole form;
    ''' the back button (HideView) closes it. Items are its tab items; the pages are added to Controls.
    ''' </summary>
    Public Class RadRibbonBarBackstageView
        Inherits Panel
        Implements ISupportInitialize
        Public Event BackstageViewOpened As EventHandler
        Public Event BackstageViewClosing As CancelEventHandler
        Private ReadOnly Menu As New FlowLayoutPanel With {.Dock = DockStyle.Left, .Width = 170, .FlowDirection = FlowDirection.TopDown, .BackColor = Color.FromArgb(43, 87, 154)}
        Private ReadOnly BackButton As New BackstageTabItem With {.Name = "BackButton", .Text = "◄  Retour"}
        Private selItem As BackstageTabItem
        Private entered As Boolean

        Public Sub New()
            Visible = False
            BackColor = Color.White
            Menu.Controls.Add(BackButton)
            Controls.Add(Menu)
            AddHandler BackButton.Click, Sub() HideView()
        End Sub

        Public ReadOnly Property Items As ControlCollection
            Get
                Return Menu.Controls
            End Get
        End Property

        Public Property SelectedItem As BackstageTabItem
            Get
                Return selItem
            End Get
            Set(value As BackstageTabItem)
                selItem = value
                For Each item As Control In Menu.Controls
                    Dim tab As BackstageTabItem = CType(item, BackstageTabItem)
                    tab.BackColor = If(tab Is value, Color.FromArgb(25, 60, 115), Menu.BackColor)
                    If tab.Page IsNot Nothing Then tab.Page.Visible = tab Is value
                Next
            End Set
        End Property

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is BackstageViewPage Then e.Control.Dock = DockStyle.Fill : e.Control.BringToFront()
        End Sub

        Public Sub ShowView()
            Bounds = Parent.ClientRectangle
            Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            SelectedItem = If(selItem, If(Menu.Controls.Count > 1, CType(Menu.Controls(1), BackstageTabItem), Nothing))
            Visible = True
            BringToFront()
            BackButton.Focus()
            RaiseEvent BackstageViewOpened(Me, EventArgs.Empty)
        End Sub

        Public Sub HideView()
            ' Focus moves first, so the box being edited raises its Leave before the closing event.
            BackButton.Focus()
            Dim e As New CancelEventArgs()
            RaiseEvent BackstageViewClosing(Me, e)
            If Not e.Cancel Then Visible = False : entered = False
        End Sub

        ''' <summary>Enter is raised once per opening (Mono raises it again at each focus move inside).</summary>
        Protected Overrides Sub OnEnter(e As EventArgs)
            If entered Then Return
            entered = True
            MyBase.OnEnter(e)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
    End Class

    Public Class BackstageViewPage
        Inherits Panel
        Public Sub New()
            AutoScroll = True
            BackColor = Color.White
        End Sub
    End Class

    ''' <summary>An entry of the backstage menu; its click shows its Page.</summary>
    Public Class BackstageTabItem
        Inherits Button
        Public Property Page As BackstageViewPage
        Public Sub New()
            Size = New Size(164, 34)
            FlatStyle = FlatStyle.Flat
            FlatAppearance.BorderSize = 0
            ForeColor = Color.White
            TextAlign = ContentAlignment.MiddleLeft
        End Sub
        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            Dim view As RadRibbonBarBackstageView = TryCast(Parent?.Parent, RadRibbonBarBackstageView)
            If view IsNot Nothing AndAlso Name <> "BackButton" Then view.SelectedItem = Me
        End Sub
    End Class

End Namespace
