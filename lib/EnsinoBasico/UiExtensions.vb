Imports System.Runtime.CompilerServices
Imports SWF = System.Windows.Forms

Namespace EnsinoBasico

    ''' <summary>
    ''' Button looks for grid columns: each cell of the column shows the button's icon (a small
    ''' picture of its word, for lack of the maker's art) and a click on it reaches CellClick.
    ''' </summary>
    Public Module UiExtensions

        Private ReadOnly Icones As New Dictionary(Of String, Image)

        <Extension>
        Public Sub SetBtConfigTemplate(col As Gizmox.WebGUI.Forms.DataGridViewColumn)
            Botao(col, "...", Color.DimGray)
        End Sub

        <Extension>
        Public Sub SetBtAlertTemplate(col As Gizmox.WebGUI.Forms.DataGridViewColumn)
            Botao(col, "i", Color.SteelBlue)
        End Sub

        <Extension>
        Public Sub SetBtPDFTemplate(col As Gizmox.WebGUI.Forms.DataGridViewColumn)
            Botao(col, "PDF", Color.Firebrick)
        End Sub

        <Extension>
        Public Sub SetBtExcelTemplate(col As Gizmox.WebGUI.Forms.DataGridViewColumn)
            Botao(col, "XLS", Color.SeaGreen)
        End Sub

        Private Sub Botao(col As SWF.DataGridViewColumn, texto As String, cor As Color)
            If Not Icones.ContainsKey(texto) Then
                Dim bmp As New Bitmap(22, 16)
                Using g = Graphics.FromImage(bmp), fonte As New Font("Arial", If(texto.Length > 1, 6.0F, 8.0F), FontStyle.Bold), pincel As New SolidBrush(cor)
                    g.FillRectangle(pincel, 0, 0, 22, 16)
                    g.DrawString(texto, fonte, Brushes.White, New RectangleF(0, 0, 22, 16), New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center})
                End Using
                Icones(texto) = bmp
            End If
            col.CellTemplate = New CelulaIcone With {.Icone = Icones(texto)}
            col.DefaultCellStyle.Alignment = SWF.DataGridViewContentAlignment.MiddleCenter
        End Sub

        ' An image cell that shows the icon while it holds no value of its own.
        Private Class CelulaIcone
            Inherits SWF.DataGridViewImageCell

            Public Icone As Image

            Protected Overrides Function GetFormattedValue(value As Object, rowIndex As Integer, ByRef cellStyle As SWF.DataGridViewCellStyle, valueTypeConverter As ComponentModel.TypeConverter,
                                                           formattedValueTypeConverter As ComponentModel.TypeConverter, context As SWF.DataGridViewDataErrorContexts) As Object
                If value Is Nothing OrElse IsDBNull(value) Then Return Icone
                Return MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context)
            End Function

            Public Overrides Function Clone() As Object
                Dim c = DirectCast(MyBase.Clone(), CelulaIcone)
                c.Icone = Icone
                Return c
            End Function
        End Class

        ''' <summary>
        ''' The cell's text shows plain, without link colour or underline; the cell stays as it was
        ''' otherwise (clickable unless read-only).
        ''' </summary>
        Public Sub removeLink(cell As SWF.DataGridViewCell)
            If cell.DataGridView IsNot Nothing Then cell.Style.ForeColor = cell.DataGridView.DefaultCellStyle.ForeColor
            Dim fonte = cell.InheritedStyle.Font
            If fonte IsNot Nothing AndAlso fonte.Underline Then cell.Style.Font = New Font(fonte, fonte.Style And Not FontStyle.Underline)
        End Sub

    End Module

End Namespace
