' Stand-in for the Visual WebGUI framework (Gizmox.WebGUI.Forms): the grid, its rows, columns and
' cell styles, on System.Windows.Forms.
Imports SWF = System.Windows.Forms

Namespace Gizmox.WebGUI.Forms

    Public Class DataGridView
        Inherits SWF.DataGridView
        Implements Control

        Public Property CustomTemplate As String = "" Implements Control.CustomTemplate
        Public Property AllowDrag As Boolean

        ' Paging of the web grid: the desktop grid shows every row, and choosing a page scrolls to
        ' its first row.
        Public Property UseInternalPaging As Boolean
        Public Property ItemsPerPage As Integer
        Private _currentPage As Integer = 1

        Public Property CurrentPage As Integer
            Get
                Return _currentPage
            End Get
            Set(value As Integer)
                _currentPage = value
                Dim first = (value - 1) * ItemsPerPage
                If UseInternalPaging AndAlso first >= 0 AndAlso first < RowCount AndAlso Rows(first).Visible Then
                    FirstDisplayedScrollingRowIndex = first
                End If
            End Set
        End Property

        ' The web grid selects whole columns over sortable columns; WinForms refuses that unless
        ' they sort from code only, which is all that a header click then leaves them.
        Public Shadows Property SelectionMode As SWF.DataGridViewSelectionMode
            Get
                Return MyBase.SelectionMode
            End Get
            Set(value As SWF.DataGridViewSelectionMode)
                If value = SWF.DataGridViewSelectionMode.FullColumnSelect Then
                    For Each column As SWF.DataGridViewColumn In Columns
                        If column.SortMode = SWF.DataGridViewColumnSortMode.Automatic Then column.SortMode = SWF.DataGridViewColumnSortMode.Programmatic
                    Next
                End If
                MyBase.SelectionMode = value
            End Set
        End Property

        Public Sub New()
            ' Rows added to the grid are clones of the template, so they are stand-in rows.
            RowTemplate = New DataGridViewRow()
            ' No new-row placeholder unless a form asks for one: a row added from code is then the
            ' last row (JComparadorCandidaturas fills Rows(Rows.Count - 1) after Rows.Add()).
            AllowUserToAddRows = False
        End Sub

        ' Mono paints a cell's text on one line whatever its WrapMode (JGerarCandidaturasRepetentes puts
        ' the reason a pupil is refused on a second line): such a cell's text is painted here.
        Protected Overrides Sub OnCellPainting(e As SWF.DataGridViewCellPaintingEventArgs)
            MyBase.OnCellPainting(e)
            Dim texto = TryCast(e.FormattedValue, String)
            If e.Handled OrElse e.RowIndex < 0 OrElse e.CellStyle.WrapMode <> SWF.DataGridViewTriState.True OrElse texto Is Nothing OrElse Not texto.Contains(vbLf) Then Return
            e.Paint(e.CellBounds, SWF.DataGridViewPaintParts.All And Not SWF.DataGridViewPaintParts.ContentForeground)
            Dim cor = If((e.State And SWF.DataGridViewElementStates.Selected) <> 0, e.CellStyle.SelectionForeColor, e.CellStyle.ForeColor)
            SWF.TextRenderer.DrawText(e.Graphics, texto, e.CellStyle.Font, e.CellBounds, cor, SWF.TextFormatFlags.WordBreak Or SWF.TextFormatFlags.VerticalCenter)
            e.Handled = True
        End Sub

        Public Overloads Sub Update(redraw As Boolean)
            Refresh()
        End Sub

        Protected Overrides Sub OnCellClick(e As SWF.DataGridViewCellEventArgs)
            MyBase.OnCellClick(New DataGridViewCellEventArgs(e.ColumnIndex, e.RowIndex))
        End Sub

        Protected Overrides Sub OnCellDoubleClick(e As SWF.DataGridViewCellEventArgs)
            MyBase.OnCellDoubleClick(New DataGridViewCellEventArgs(e.ColumnIndex, e.RowIndex))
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

    Public Class DataGridViewRow
        Inherits SWF.DataGridViewRow

        ' Mono's clone shares the template's style object, so colouring one row coloured them all.
        Public Overrides Function Clone() As Object
            Dim row = CType(MyBase.Clone(), SWF.DataGridViewRow)
            If HasDefaultCellStyle Then row.DefaultCellStyle = New SWF.DataGridViewCellStyle(DefaultCellStyle)
            Return row
        End Function
    End Class

    Public Class DataGridViewCellStyle
        Inherits SWF.DataGridViewCellStyle
    End Class

    ' The common base of the stand-in column types; each one is a column with the cell template of
    ' the WinForms column of the same name.
    Public Class DataGridViewColumn
        Inherits SWF.DataGridViewColumn

        Protected Sub New(cellTemplate As SWF.DataGridViewCell)
            MyBase.New(cellTemplate)
        End Sub

        ' In a grid that selects whole columns, a sortable column sorts from code only (see
        ' DataGridView.SelectionMode).
        Public Shadows Property SortMode As SWF.DataGridViewColumnSortMode
            Get
                Return MyBase.SortMode
            End Get
            Set(value As SWF.DataGridViewColumnSortMode)
                If value = SWF.DataGridViewColumnSortMode.Automatic AndAlso DataGridView IsNot Nothing AndAlso
                   DataGridView.SelectionMode = SWF.DataGridViewSelectionMode.FullColumnSelect Then
                    value = SWF.DataGridViewColumnSortMode.Programmatic
                End If
                MyBase.SortMode = value
            End Set
        End Property
    End Class

    Public Class DataGridViewTextBoxColumn
        Inherits DataGridViewColumn

        Public Sub New()
            MyBase.New(New SWF.DataGridViewTextBoxCell())
            SortMode = SWF.DataGridViewColumnSortMode.Automatic
        End Sub
    End Class

    Public Class DataGridViewCheckBoxColumn
        Inherits DataGridViewColumn

        Public Sub New()
            MyBase.New(New SWF.DataGridViewCheckBoxCell())
            DefaultCellStyle.Alignment = SWF.DataGridViewContentAlignment.MiddleCenter
        End Sub
    End Class

    Public Class DataGridViewImageColumn
        Inherits DataGridViewColumn

        Public Sub New()
            MyBase.New(New ImageCell())
            DefaultCellStyle.Alignment = SWF.DataGridViewContentAlignment.MiddleCenter
        End Sub

        ' A web image cell without an image shows nothing (WinForms paints its error image).
        Private Class ImageCell
            Inherits SWF.DataGridViewImageCell

            Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer,
                                          cellState As SWF.DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String,
                                          cellStyle As SWF.DataGridViewCellStyle, advancedBorderStyle As SWF.DataGridViewAdvancedBorderStyle,
                                          paintParts As SWF.DataGridViewPaintParts)
                If (value Is Nothing OrElse TypeOf value Is DBNull) AndAlso Not TypeOf cellStyle.NullValue Is Image Then
                    paintParts = paintParts And Not SWF.DataGridViewPaintParts.ContentForeground
                End If
                MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
            End Sub
        End Class
    End Class

    Public Class DataGridViewLinkColumn
        Inherits DataGridViewColumn

        ' Link behaviour of the web grid (a client-side or URL link): here the click reaches CellClick.
        ' An empty link colour is the skin's: the desktop default stays.
        Public Property ClientMode As Boolean
        Public Property Url As String = ""

        Public Sub New()
            MyBase.New(New SWF.DataGridViewLinkCell())
        End Sub

        Private ReadOnly Property Link As SWF.DataGridViewLinkCell
            Get
                Return DirectCast(CellTemplate, SWF.DataGridViewLinkCell)
            End Get
        End Property

        Public Property ActiveLinkColor As Color
            Get
                Return Link.ActiveLinkColor
            End Get
            Set(value As Color)
                If Not value.IsEmpty Then Link.ActiveLinkColor = value
            End Set
        End Property

        Public Property LinkColor As Color
            Get
                Return Link.LinkColor
            End Get
            Set(value As Color)
                If Not value.IsEmpty Then Link.LinkColor = value
            End Set
        End Property

        Public Property VisitedLinkColor As Color
            Get
                Return Link.VisitedLinkColor
            End Get
            Set(value As Color)
                If Not value.IsEmpty Then Link.VisitedLinkColor = value
            End Set
        End Property

        Public Property TrackVisitedState As Boolean
            Get
                Return Link.TrackVisitedState
            End Get
            Set(value As Boolean)
                Link.TrackVisitedState = value
            End Set
        End Property
    End Class

    Public Class DataGridViewComboBoxColumn
        Inherits DataGridViewColumn

        Public Sub New()
            MyBase.New(New SWF.DataGridViewComboBoxCell())
        End Sub

        Private ReadOnly Property Combo As SWF.DataGridViewComboBoxCell
            Get
                Return DirectCast(CellTemplate, SWF.DataGridViewComboBoxCell)
            End Get
        End Property

        Public Property DataSource As Object
            Get
                Return Combo.DataSource
            End Get
            Set(value As Object)
                Combo.DataSource = value
            End Set
        End Property

        Public Property DisplayMember As String
            Get
                Return Combo.DisplayMember
            End Get
            Set(value As String)
                Combo.DisplayMember = value
            End Set
        End Property

        Public Property ValueMember As String
            Get
                Return Combo.ValueMember
            End Get
            Set(value As String)
                Combo.ValueMember = value
            End Set
        End Property
    End Class

End Namespace
