' Stand-in for the Visual WebGUI framework (Gizmox.WebGUI.Forms): the common control type, enums,
' structures and event arguments, on System.Windows.Forms.
Imports System.Runtime.CompilerServices
Imports SWF = System.Windows.Forms

Namespace Gizmox.WebGUI.Forms

    ' The common type of every control: each stand-in control (a System.Windows.Forms class of the
    ' same name) implements it; the read-only members come from ControlExtensions.
    Public Interface Control
        Inherits IDisposable
        Property Enabled As Boolean
        Property Visible As Boolean
        Property Text As String
        Property CustomTemplate As String
    End Interface

    Public Module ControlExtensions

        ''' <summary>
        ''' Each helper casts to the WinForms control, so calling it on a Control that is not also a
        ''' System.Windows.Forms.Control throws InvalidCastException. In Visual WebGUI, Control is a
        ''' base class whose Height, Width and Margin are settable properties. Here they are methods
        ''' that only read.
        ''' </summary>
        <Extension>
        Public Function Controls(c As Control) As SWF.Control.ControlCollection
            Return DirectCast(c, SWF.Control).Controls
        End Function

        <Extension>
        Public Function HasChildren(c As Control) As Boolean
            Return DirectCast(c, SWF.Control).HasChildren
        End Function

        <Extension>
        Public Function Height(c As Control) As Integer
            Return DirectCast(c, SWF.Control).Height
        End Function

        <Extension>
        Public Function Width(c As Control) As Integer
            Return DirectCast(c, SWF.Control).Width
        End Function

        <Extension>
        Public Function Margin(c As Control) As SWF.Padding
            Return DirectCast(c, SWF.Control).Margin
        End Function

        <Extension>
        Public Sub Update(c As Control)
            DirectCast(c, SWF.Control).Update()
        End Sub

        ' The browser's client actions: a desktop control has none.
        <Extension>
        Public Sub UnregisterClientAction(c As Control)
        End Sub

    End Module

    <Flags>
    Public Enum AnchorStyles
        None = 0
        Top = 1
        Bottom = 2
        Left = 4
        Right = 8
    End Enum

    Public Enum DockStyle
        Top = 1
        Bottom = 2
        Left = 3
        Right = 4
        Fill = 5
    End Enum

    Public Enum BorderStyle
        None = 0
        FixedSingle = 1
        Solid = 1
    End Enum

    Public Enum FormBorderStyle
        FixedSingle = 1
        FixedDialog = 3
        Sizable = 4
        FixedToolWindow = 5
    End Enum

    Public Enum ComboBoxStyle
        DropDownList = 2
    End Enum

    Public Enum FlatStyle
        Flat = 0
    End Enum

    Public Enum CheckState
        Checked = 1
    End Enum

    Public Enum ScrollBars
        Vertical = 2
    End Enum

    Public Enum RightToLeft
        No = 0
    End Enum

    Public Enum ImageLayout
        Stretch = 3
    End Enum

    Public Enum SizeType
        Absolute = 1
        Percent = 2
    End Enum

    Public Enum DataGridViewContentAlignment
        MiddleLeft = 16
        MiddleCenter = 32
        MiddleRight = 64
    End Enum

    Public Enum DataGridViewAutoSizeColumnMode
        NotSet = 0
        None = 1
        AllCells = 6
        Fill = 16
    End Enum

    Public Enum DataGridViewAutoSizeRowsMode
        AllCells = 7
    End Enum

    Public Enum DataGridViewColumnHeadersHeightSizeMode
        AutoSize = 2
    End Enum

    Public Enum DataGridViewSelectionMode
        FullColumnSelect = 2
    End Enum

    Public Enum DataGridViewTriState
        [True] = 1
        [False] = 2
    End Enum

    Public Enum DataGridViewColumnSortMode
        NotSortable = 0
        Automatic = 1
    End Enum

    Public Structure Padding
        Private ReadOnly _value As SWF.Padding

        Public Sub New(all As Integer)
            _value = New SWF.Padding(all)
        End Sub

        Public Sub New(left As Integer, top As Integer, right As Integer, bottom As Integer)
            _value = New SWF.Padding(left, top, right, bottom)
        End Sub

        Public Shared Widening Operator CType(p As Padding) As SWF.Padding
            Return p._value
        End Operator
    End Structure

    ' Border colour and widths of the web skin: the desktop controls keep them.
    Public Structure BorderColor
        Public ReadOnly Color As System.Drawing.Color

        Public Sub New(color As System.Drawing.Color)
            Me.Color = color
        End Sub

        Public Shared Widening Operator CType(color As System.Drawing.Color) As BorderColor
            Return New BorderColor(color)
        End Operator
    End Structure

    Public Structure BorderWidth
        Public ReadOnly Left, Top, Right, Bottom As Integer

        Public Sub New(all As Integer)
            Me.New(all, all, all, all)
        End Sub

        Public Sub New(left As Integer, top As Integer, right As Integer, bottom As Integer)
            Me.Left = left
            Me.Top = top
            Me.Right = right
            Me.Bottom = bottom
        End Sub
    End Structure

    Public NotInheritable Class Cursors
        Public Shared ReadOnly Property Hand As SWF.Cursor
            Get
                Return SWF.Cursors.Hand
            End Get
        End Property
    End Class

    Public Class FormClosingEventArgs
        Inherits SWF.FormClosingEventArgs

        Public Sub New(closeReason As SWF.CloseReason, cancel As Boolean)
            MyBase.New(closeReason, cancel)
        End Sub
    End Class

    Public Class FormClosedEventArgs
        Inherits SWF.FormClosedEventArgs

        Public Sub New(closeReason As SWF.CloseReason)
            MyBase.New(closeReason)
        End Sub
    End Class

    Public Class LinkLabelLinkClickedEventArgs
        Inherits SWF.LinkLabelLinkClickedEventArgs

        Public Sub New(link As SWF.LinkLabel.Link, button As SWF.MouseButtons)
            MyBase.New(link, button)
        End Sub
    End Class

    Public Class KeyEventArgs
        Inherits SWF.KeyEventArgs

        Public Sub New(keyData As SWF.Keys)
            MyBase.New(keyData)
        End Sub
    End Class

    Public Delegate Sub KeyEventHandler(sender As Object, e As KeyEventArgs)

    Public Class DataGridViewCellEventArgs
        Inherits SWF.DataGridViewCellEventArgs

        Public Sub New(columnIndex As Integer, rowIndex As Integer)
            MyBase.New(columnIndex, rowIndex)
        End Sub
    End Class

End Namespace
