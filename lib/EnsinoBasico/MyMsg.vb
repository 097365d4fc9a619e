Imports SWF = System.Windows.Forms

Namespace EnsinoBasico

    ''' <summary>
    ''' Message boxes as the web framework shows them: the call returns at once, the box stays on
    ''' top of the program until answered, and the answer runs the matching callback.
    ''' </summary>
    Public NotInheritable Class MyMsg

        Public Shared Sub W(msg As String)
            Mostra("Aviso", msg, SystemIcons.Warning, Nothing, Nothing, False)
        End Sub

        ''' <summary>Sim runs onYes, Não (or closing the box) runs onNo; either may be Nothing.</summary>
        Public Shared Sub YN(msg As String, onYes As Action, Optional onNo As Action = Nothing)
            Mostra("Confirmação", msg, SystemIcons.Question, onYes, onNo, True)
        End Sub

        ''' <summary>The confirmation asked before printing or changing a record: the same box as YN.</summary>
        Public Shared Sub PrintYN(msg As String, onYes As Action, onNo As Action)
            YN(msg, onYes, onNo)
        End Sub

        Private Shared Sub Mostra(titulo As String, msg As String, icone As Icon, onYes As Action, onNo As Action, simNao As Boolean)
            Dim f As New Gizmox.WebGUI.Forms.Form With {.Text = titulo, .FormBorderStyle = SWF.FormBorderStyle.FixedDialog,
                .MaximizeBox = False, .MinimizeBox = False, .ShowInTaskbar = False, .TopMost = True,
                .StartPosition = SWF.FormStartPosition.CenterScreen}
            Dim imagem As New SWF.PictureBox With {.Image = icone.ToBitmap(), .Location = New Point(16, 16), .Size = New Size(32, 32)}
            Dim texto As New Gizmox.WebGUI.Forms.Label With {.Text = msg, .Location = New Point(60, 20), .AutoSize = False}
            texto.Size = SWF.TextRenderer.MeasureText(If(msg, ""), texto.Font, New Size(420, 0), SWF.TextFormatFlags.WordBreak)
            texto.Width += 8
            Dim altura = Math.Max(48, texto.Bottom) + 16
            f.ClientSize = New Size(Math.Max(300, texto.Right + 20), altura + 40)
            f.Controls.AddRange({imagem, texto})

            ' Which callback runs is decided once, by the button pressed or by closing the box.
            Dim resposta As Action = onNo
            Dim botao = Function(legenda As String, accao As Action, x As Integer)
                            Dim b As New Gizmox.WebGUI.Forms.Button With {.Text = legenda, .Size = New Size(80, 26), .Location = New Point(x, altura)}
                            AddHandler b.Click, Sub()
                                                    resposta = accao
                                                    f.Close()
                                                End Sub
                            f.Controls.Add(b)
                            Return b
                        End Function
            If simNao Then
                f.AcceptButton = botao("Sim", onYes, f.ClientSize.Width - 180)
                f.CancelButton = botao("Não", onNo, f.ClientSize.Width - 92)
            Else
                f.AcceptButton = botao("OK", Nothing, f.ClientSize.Width - 92)
            End If
            AddHandler f.FormClosed, Sub()
                                         If resposta IsNot Nothing Then resposta.Invoke()
                                     End Sub
            f.Show()
        End Sub

    End Class

End Namespace
