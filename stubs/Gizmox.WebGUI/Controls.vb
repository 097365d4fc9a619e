' Stand-in for the Visual WebGUI framework (Gizmox.WebGUI.Forms): buttons, labels, boxes, containers,
' tabs, lists and the tool tip, on System.Windows.Forms. Web-only members keep their values where a web
' skin is all they set.
Imports System.ComponentModel
Imports SWF = System.Windows.Forms

Namespace Gizmox.WebGUI.Forms

    Public Class Button
        Inherits SWF.Button
        Implements Control

        Public Property CustomTemplate As String = "" Implements Control.CustomTemplate
        Public Property CustomStyle As String = ""

        ' The web button's border: here the border of its flat style.
        Public Property BorderStyle As BorderStyle
            Get
                Return If(FlatAppearance.BorderSize = 0, BorderStyle.None, BorderStyle.FixedSingle)
            End Get
            Set(value As BorderStyle)
                FlatAppearance.BorderSize = If(value = BorderStyle.None, 0, 1)
            End Set
        End Property

        Private Property C_Enabled As Boolean Implements Control.Enabled
            Get
                Return Enabled
            End Get
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        Private Property C_Visible As Boolean Implements Control.Visible
            Get
                Return Visible
            End Get
            Set(value As Boolean)
                Visible = value
            End Set
        End Property

        Private Property C_Text As String Implements Control.Text
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    Public Class Label
        Inherits SWF.Label
        Implements Control

        Public Property CustomTemplate As String = "" Implements Control.CustomTemplate
        Public Property BorderColor As BorderColor
        Public Property BorderWidth As BorderWidth

        Private Property C_Enabled As Boolean Implements Control.Enabled
            Get
                Return Enabled
            End Get
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        Private Property C_Visible As Boolean Implements Control.Visible
            Get
                Return Visible
            End Get
            Set(value As Boolean)
                Visible = value
            End Set
        End Property

        Private Property C_Text As String Implements Control.Text
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    Public Class LinkLabel
        Inherits SWF.LinkLabel
        Implements Control

        Public Property CustomTemplate As String = "" Implements Control.CustomTemplate
        Public Property ClientMode As Boolean

        Protected Overrides Sub OnLinkClicked(e As SWF.LinkLabelLinkClickedEventArgs)
            MyBase.OnLinkClicked(New LinkLabelLinkClickedEventArgs(e.Link, e.Button))
        End Sub

        Private Property C_Enabled As Boolean Implements Control.Enabled
            Get
                Return Enabled
            End Get
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        Private Property C_Visible As Boolean Implements Control.Visible
            Get
                Return Visible
            End Get
            Set(value As Boolean)
                Visible = value
            End Set
        End Property

        Private Property C_Text As String Implements Control.Text
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    Public Class TextBox
        Inherits SWF.TextBox
        Implements Control

        Public Property CustomTemplate As String = "" Implements Control.CustomTemplate
        Public Property AllowDrag As Boolean

        ' Raised when Enter is pressed in the box.
        Public Event EnterKeyDown As KeyEventHandler

        Protected Overrides Sub OnKeyDown(e As SWF.KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = SWF.Keys.Enter Then RaiseEvent EnterKeyDown(Me, New KeyEventArgs(e.KeyData))
        End Sub

        Private Property C_Enabled As Boolean Implements Control.Enabled
            Get
                Return Enabled
            End Get
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        Private Property C_Visible As Boolean Implements Control.Visible
            Get
                Return Visible
            End Get
            Set(value As Boolean)
                Visible = value
            End Set
        End Property

        Private Property C_Text As String Implements Control.Text
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    Public Class MaskedTextBox
        Inherits SWF.MaskedTextBox
        Implements Control

        Public Property CustomTemplate As String = "" Implements Control.CustomTemplate
        Public Property AllowDrag As Boolean
        Public Property CustomStyle As String = ""

        ' Nothing empties the box, as on .NET; Mono's mask throws on it.
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = If(value, "")
            End Set
        End Property

        Private Property C_Enabled As Boolean Implements Control.Enabled
            Get
                Return Enabled
            End Get
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        Private Property C_Visible As Boolean Implements Control.Visible
            Get
                Return Visible
            End Get
            Set(value As Boolean)
                Visible = value
            End Set
        End Property

        Private Property C_Text As String Implements Control.Text
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    Public Class ComboBox
        Inherits SWF.ComboBox
        Implements Control

        Public Property CustomTemplate As String = "" Implements Control.CustomTemplate
        Public Property AllowDrag As Boolean

        Private Property C_Enabled As Boolean Implements Control.Enabled
            Get
                Return Enabled
            End Get
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        Private Property C_Visible As Boolean Implements Control.Visible
            Get
                Return Visible
            End Get
            Set(value As Boolean)
                Visible = value
            End Set
        End Property

        Private Property C_Text As String Implements Control.Text
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    Public Class CheckBox
        Inherits SWF.CheckBox
        Implements Control

        Public Property CustomTemplate As String = "" Implements Control.CustomTemplate

        Private Property C_Enabled As Boolean Implements Control.Enabled
            Get
                Return Enabled
            End Get
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        Private Property C_Visible As Boolean Implements Control.Visible
            Get
                Return Visible
            End Get
            Set(value As Boolean)
                Visible = value
            End Set
        End Property

        Private Property C_Text As String Implements Control.Text
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    Public Class RadioButton
        Inherits SWF.RadioButton
        Implements Control

        Public Property CustomTemplate As String = "" Implements Control.CustomTemplate

        Private Property C_Enabled As Boolean Implements Control.Enabled
            Get
                Return Enabled
            End Get
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        Private Property C_Visible As Boolean Implements Control.Visible
            Get
                Return Visible
            End Get
            Set(value As Boolean)
                Visible = value
            End Set
        End Property

        Private Property C_Text As String Implements Control.Text
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    Public Class CheckedListBox
        Inherits SWF.CheckedListBox
        Implements Control

        Public Property CustomTemplate As String = "" Implements Control.CustomTemplate

        Private Property C_Enabled As Boolean Implements Control.Enabled
            Get
                Return Enabled
            End Get
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        Private Property C_Visible As Boolean Implements Control.Visible
            Get
                Return Visible
            End Get
            Set(value As Boolean)
                Visible = value
            End Set
        End Property

        Private Property C_Text As String Implements Control.Text
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    Public Class Panel
        Inherits SWF.Panel
        Implements Control

        Public Property CustomTemplate As String = "" Implements Control.CustomTemplate
        Public Property BorderColor As BorderColor
        Public Property BorderWidth As BorderWidth

        ' An empty web panel (no child, no picture) is see-through: laid over other controls it
        ' takes their clicks while they still show. Here it draws them, and again when they change.
        Private ReadOnly vigiados As New HashSet(Of SWF.Control)

        Protected Overrides Sub OnPaintBackground(e As SWF.PaintEventArgs)
            MyBase.OnPaintBackground(e)
            If Controls.Count > 0 OrElse BackgroundImage IsNot Nothing OrElse Parent Is Nothing Then Return
            ' Windows Forms keeps higher indices further back in the z-order, so this loop starts
            ' at the rearmost sibling and moves forward to the one just behind this panel, so
            ' nearer siblings are drawn over farther ones; siblings in front of the panel are not
            ' drawn here.
            For i = Parent.Controls.Count - 1 To Parent.Controls.GetChildIndex(Me) + 1 Step -1
                Dim c = Parent.Controls(i)
                If Not c.Visible OrElse Not c.Bounds.IntersectsWith(Bounds) Then Continue For
                Vigia(c)
                ' Moves the sibling's position from the parent's coordinates into the panel's: a
                ' sibling at (120, 40) under a panel at (100, 30) is drawn at (20, 10).
                Desenha(e.Graphics, c, c.Left - Left, c.Top - Top)
            Next
        End Sub

        Private Shared Sub Desenha(g As Graphics, c As SWF.Control, x As Integer, y As Integer)
            Using b As New Bitmap(c.Width, c.Height)
                c.DrawToBitmap(b, New Rectangle(Point.Empty, c.Size))
                g.DrawImage(b, x, y)
            End Using
            For i = c.Controls.Count - 1 To 0 Step -1
                Dim f = c.Controls(i)
                ' Child positions are relative to their parent, so each child's offset adds to the
                ' parent's offset. The children are walked from last to first so that the ones
                ' nearer the front are drawn last and land on top.
                If f.Visible Then Desenha(g, f, x + f.Left, y + f.Top)
            Next
        End Sub

        Private Sub Vigia(c As SWF.Control)
            ' HashSet.Add returns False for a control already in the set, so each control gets its
            ' repaint handlers only once, however often the panel is painted.
            If Not vigiados.Add(c) Then Return
            AddHandler c.TextChanged, Sub() Invalidate()
            AddHandler c.EnabledChanged, Sub() Invalidate()
            Dim ck = TryCast(c, SWF.CheckBox)
            If ck IsNot Nothing Then AddHandler ck.CheckedChanged, Sub() Invalidate()
            For Each filho As SWF.Control In c.Controls
                Vigia(filho)
            Next
        End Sub

        Private Property C_Enabled As Boolean Implements Control.Enabled
            Get
                Return Enabled
            End Get
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        Private Property C_Visible As Boolean Implements Control.Visible
            Get
                Return Visible
            End Get
            Set(value As Boolean)
                Visible = value
            End Set
        End Property

        Private Property C_Text As String Implements Control.Text
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    Public Class GroupBox
        Inherits SWF.GroupBox
        Implements Control

        Public Property CustomTemplate As String = "" Implements Control.CustomTemplate

        Private Property C_Enabled As Boolean Implements Control.Enabled
            Get
                Return Enabled
            End Get
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        Private Property C_Visible As Boolean Implements Control.Visible
            Get
                Return Visible
            End Get
            Set(value As Boolean)
                Visible = value
            End Set
        End Property

        Private Property C_Text As String Implements Control.Text
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    Public Class TableLayoutPanel
        Inherits SWF.TableLayoutPanel
        Implements Control

        Public Property CustomTemplate As String = "" Implements Control.CustomTemplate
        Public Property BorderColor As BorderColor

        Private Property C_Enabled As Boolean Implements Control.Enabled
            Get
                Return Enabled
            End Get
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        Private Property C_Visible As Boolean Implements Control.Visible
            Get
                Return Visible
            End Get
            Set(value As Boolean)
                Visible = value
            End Set
        End Property

        Private Property C_Text As String Implements Control.Text
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    Public Class TabControl
        Inherits SWF.TabControl
        Implements Control, ISupportInitialize

        Public Property CustomTemplate As String = "" Implements Control.CustomTemplate

        ' The web tab control is initialised like the grid (ISupportInitialize): nothing to do here.
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Property SelectedItem As TabPage
            Get
                Return TryCast(SelectedTab, TabPage)
            End Get
            Set(value As TabPage)
                SelectedTab = value
            End Set
        End Property

        Private Property C_Enabled As Boolean Implements Control.Enabled
            Get
                Return Enabled
            End Get
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        Private Property C_Visible As Boolean Implements Control.Visible
            Get
                Return Visible
            End Get
            Set(value As Boolean)
                Visible = value
            End Set
        End Property

        Private Property C_Text As String Implements Control.Text
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    Public Class TabPage
        Inherits SWF.TabPage
        Implements Control

        Public Property CustomTemplate As String = "" Implements Control.CustomTemplate

        ' Hiding a page hides its tab: the page leaves its tab control.
        Public Shadows Sub Hide()
            Dim tabs = TryCast(Parent, SWF.TabControl)
            If tabs IsNot Nothing Then tabs.TabPages.Remove(Me)
            MyBase.Hide()
        End Sub

        Private Property C_Enabled As Boolean Implements Control.Enabled
            Get
                Return Enabled
            End Get
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        Private Property C_Visible As Boolean Implements Control.Visible
            Get
                Return Visible
            End Get
            Set(value As Boolean)
                Visible = value
            End Set
        End Property

        Private Property C_Text As String Implements Control.Text
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    Public Class ListView
        Inherits SWF.ListView
        Implements Control

        Public Property CustomTemplate As String = "" Implements Control.CustomTemplate

        Private Property C_Enabled As Boolean Implements Control.Enabled
            Get
                Return Enabled
            End Get
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        Private Property C_Visible As Boolean Implements Control.Visible
            Get
                Return Visible
            End Get
            Set(value As Boolean)
                Visible = value
            End Set
        End Property

        Private Property C_Text As String Implements Control.Text
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    Public Class ListViewItem
        Inherits SWF.ListViewItem

        ' A sub item that holds a control.
        Public Class ListViewSubControlItem
            Inherits ListViewSubItem

            Public Property Control As Control
        End Class
    End Class

    ' A list item that holds a panel.
    Public Class ListViewPanelItem
        Inherits ListViewItem

        Public Property Panel As Panel
    End Class

    Public Class ToolTip
        Inherits SWF.ToolTip
    End Class

    Public Class ColumnStyle
        Inherits SWF.ColumnStyle

        Public Sub New(sizeType As SizeType, width As Single)
            MyBase.New(CType(sizeType, SWF.SizeType), width)
        End Sub
    End Class

    Public Class RowStyle
        Inherits SWF.RowStyle

        Public Sub New(sizeType As SizeType, height As Single)
            MyBase.New(CType(sizeType, SWF.SizeType), height)
        End Sub
    End Class

End Namespace
