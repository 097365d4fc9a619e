Imports SWF = System.Windows.Forms

Namespace EnsinoBasico

    ''' <summary>
    ''' Shows the result of a long task (e.g. the server's answer per application sent): a title
    ''' and the result text, line by line.
    ''' </summary>
    Public Class JErrosProgressBar
        Inherits Gizmox.WebGUI.Forms.Form

        ''' <summary>
        ''' Read only by PopulateForm; set it before that call, since a later change shows only when
        ''' PopulateForm runs again.
        ''' </summary>
        Public Property Erro As String

        Private ReadOnly lblTitulo As New Gizmox.WebGUI.Forms.Label With {.Dock = SWF.DockStyle.Top, .Height = 32,
            .TextAlign = ContentAlignment.MiddleLeft, .Padding = New SWF.Padding(8, 0, 0, 0)}
        Private ReadOnly txtErro As New Gizmox.WebGUI.Forms.TextBox With {.Dock = SWF.DockStyle.Fill, .Multiline = True,
            .ReadOnly = True, .ScrollBars = SWF.ScrollBars.Both, .WordWrap = False, .BackColor = SystemColors.Window}
        Private ReadOnly btnFechar As New Gizmox.WebGUI.Forms.Button With {.Text = "Fechar", .Dock = SWF.DockStyle.Bottom, .Height = 30}

        Public Sub New()
            Text = "Resultado"
            ClientSize = New Size(640, 360)
            lblTitulo.Font = New Font(lblTitulo.Font, FontStyle.Bold)
            ' The text box is added first so that, docked last as in Windows Forms, its Fill keeps
            ' only the space the title and the button leave.
            Controls.AddRange({txtErro, btnFechar, lblTitulo})
            ' Enter and Esc both press Fechar, so either key closes the window.
            AcceptButton = btnFechar
            CancelButton = btnFechar
            AddHandler btnFechar.Click, Sub() Close()
        End Sub

        Public Sub SetTitulo(titulo As String)
            lblTitulo.Text = titulo
        End Sub

        Public Sub PopulateForm()
            ' Line ends are made uniform: CRLF becomes LF, then every LF becomes CRLF, so
            ' "a"+LF+"b"+CRLF+"c" shows as three lines; Nothing gives an empty box.
            txtErro.Text = If(Erro, "").Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
            ' Caret at the start with nothing selected, so the text opens at its top.
            txtErro.Select(0, 0)
        End Sub

    End Class

End Namespace
