' Stands in for Telerik UI for WinForms (Telerik.WinControls.UI): forms, labels, buttons, text boxes,
' panels, group boxes, radio buttons, check boxes, status strip and progress bar, built on
' System.Windows.Forms. Own code.
Imports System.ComponentModel
Imports Telerik.WinControls.Enumerations

Namespace Telerik.WinControls.UI

    Public Class RadForm
        Inherits Form
        Implements ISupportInitialize
        Public ReadOnly Property RootElement As New RadElement
        Public ReadOnly Property FormBehavior As New RadFormBehavior
        ''' <summary>
        ''' Only stored here. Telerik's RadForm uses this flag to decide whether Aero effects are
        ''' enabled on the form.
        ''' </summary>
        Public Property AllowAero As Boolean
        ''' <summary>The form's product version, read as .NET Framework does (Mono's own reads a version attribute that compilers do not emit).</summary>
        Public Shadows ReadOnly Property ProductVersion As String
            Get
                Dim info = CType(Attribute.GetCustomAttribute(Me.GetType().Assembly, GetType(Reflection.AssemblyInformationalVersionAttribute)), Reflection.AssemblyInformationalVersionAttribute)
                Return If(info Is Nothing, Me.GetType().Assembly.GetName().Version.ToString(), info.InformationalVersion)
            End Get
        End Property
        ''' <summary>A modal form that disposes itself is closed instead (Mono would leave ShowDialog running).</summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso Modal AndAlso Visible Then DialogResult = DialogResult.Cancel : Return
            MyBase.Dispose(disposing)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
    End Class

    Public Class RadRibbonForm
        Inherits RadForm
    End Class

    Public Class RadFormBehavior
        Public ReadOnly Property FormElement As New RadElement
    End Class

    Public Class RadLabel
        Inherits Label
        Implements ISupportInitialize
        Public Sub New()
            AutoSize = True
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
    End Class

    Public Class RadButton
        Inherits Button
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
    End Class

    Public Class RadTextBox
        Inherits TextBox
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
    End Class

    Public Class RadPanel
        Inherits Panel
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
    End Class

    Public Class RadGroupBox
        Inherits GroupBox
        Implements ISupportInitialize
        Public Property HeaderText As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
    End Class

    Public Class StateChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property ToggleState As ToggleState
        Public Sub New(state As ToggleState)
            ToggleState = state
        End Sub
    End Class

    ''' <summary>A RadioButton: ToggleState On when checked; any value other than Off and Indeterminate (such as -1) means On.</summary>
    Public Class RadRadioButton
        Inherits RadioButton
        Implements ISupportInitialize
        Public Event ToggleStateChanged(sender As Object, args As StateChangedEventArgs)
        Public Event CheckStateChanged As EventHandler
        Public ReadOnly Property RootElement As New RadElement
        Public Property DisplayStyle As DisplayStyle
        Public Sub New()
            AutoSize = True
        End Sub
        Public Property ToggleState As ToggleState
            Get
                Return If(Checked, ToggleState.On, ToggleState.Off)
            End Get
            Set(value As ToggleState)
                Checked = value <> ToggleState.Off AndAlso value <> ToggleState.Indeterminate
            End Set
        End Property
        Public Property IsChecked As Boolean
            Get
                Return Checked
            End Get
            Set(value As Boolean)
                Checked = value
            End Set
        End Property
        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            MyBase.OnCheckedChanged(e)
            RaiseEvent ToggleStateChanged(Me, New StateChangedEventArgs(ToggleState))
            RaiseEvent CheckStateChanged(Me, e)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
    End Class

    Public Class RadCheckBox
        Inherits CheckBox
        Implements ISupportInitialize
        Public Event ToggleStateChanged(sender As Object, args As StateChangedEventArgs)
        Public Sub New()
            AutoSize = True
        End Sub
        ''' <summary>
        ''' Indeterminate is never reported here, and setting it unchecks the box. Telerik's
        ''' RadCheckBox keeps the Indeterminate state when IsThreeState is on.
        ''' </summary>
        Public Property ToggleState As ToggleState
            Get
                Return If(Checked, ToggleState.On, ToggleState.Off)
            End Get
            Set(value As ToggleState)
                Checked = value <> ToggleState.Off AndAlso value <> ToggleState.Indeterminate
            End Set
        End Property
        Public Property IsChecked As Boolean
            Get
                Return Checked
            End Get
            Set(value As Boolean)
                Checked = value
            End Set
        End Property
        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            MyBase.OnCheckedChanged(e)
            RaiseEvent ToggleStateChanged(Me, New StateChangedEventArgs(ToggleState))
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
    End Class

    Public Class RadStatusStrip
        Inherits StatusStrip
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
    End Class

    Public Class RadLabelElement
        Inherits ToolStripStatusLabel
    End Class

    Public Class CommandBarSeparator
        Inherits ToolStripSeparator
    End Class

    ''' <summary>Bar drawn from Minimum to Value1 (Value2 as a lighter second bar) with Text centred on it.</summary>
    Public Class RadProgressBar
        Inherits Control
        Implements ISupportInitialize
        Private min, max As Integer, v1, v2 As Integer
        Public Sub New()
            max = 100
            DoubleBuffered = True : ResizeRedraw = True
            BackColor = Color.White
            Size = New Size(200, 24)
        End Sub
        Public Property Minimum As Integer
            Get
                Return min
            End Get
            Set(value As Integer)
                min = value : Invalidate()
            End Set
        End Property
        Public Property Maximum As Integer
            Get
                Return max
            End Get
            Set(value As Integer)
                max = value : Invalidate()
            End Set
        End Property
        Public Property Value1 As Integer
            Get
                Return v1
            End Get
            Set(value As Integer)
                v1 = value : Invalidate()
            End Set
        End Property
        Public Property Value2 As Integer
            Get
                Return v2
            End Get
            Set(value As Integer)
                v2 = value : Invalidate()
            End Set
        End Property
        Private Function BarWidth(v As Integer) As Integer
            Return CInt(ClientSize.Width * Math.Min(1, Math.Max(0, (v - min) / Math.Max(1, max - min))))
        End Function
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.FillRectangle(Brushes.LightSteelBlue, 0, 0, BarWidth(v2), ClientSize.Height)
            e.Graphics.FillRectangle(Brushes.CornflowerBlue, 0, 0, BarWidth(v1), ClientSize.Height)
            TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            ControlPaint.DrawBorder(e.Graphics, ClientRectangle, Color.Gray, ButtonBorderStyle.Solid)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
    End Class

End Namespace
