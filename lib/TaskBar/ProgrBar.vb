Imports SWF = System.Windows.Forms

Namespace TaskBar

    Public Class MProgressValueEventArgs
        Inherits EventArgs

        Public ReadOnly Property Value As Integer
        Public ReadOnly Property Message As String

        Public Sub New(value As Integer, message As String)
            Me.Value = value
            Me.Message = message
        End Sub
    End Class

    Public Class MDataReceivedEventArgs
        Inherits EventArgs

        Public ReadOnly Property Data As String

        Public Sub New(data As String)
            Me.Data = data
        End Sub
    End Class

    ''' <summary>
    ''' A background task with a progress window: RunTask shows the window and runs the work off
    ''' the UI thread; the work reports through SetMinMaxProgressBar and ReportProgress (from any
    ''' thread); at the end the window closes (fechaNoFim) or stays until closed, and the Terminou
    ''' handlers run on the UI thread.
    ''' </summary>
    Public Class ProgrBar
        Inherits Gizmox.WebGUI.Forms.Form

        Private ReadOnly _podeFechar As Boolean
        Private ReadOnly _fechaNoFim As Boolean
        Private _aCorrer As Boolean
        Private ReadOnly _terminou As New List(Of EventHandler)
        Private ReadOnly _valor As New List(Of EventHandler(Of MProgressValueEventArgs))
        Private ReadOnly _dados As New List(Of EventHandler(Of MDataReceivedEventArgs))

        Private ReadOnly lblTitulo As New Gizmox.WebGUI.Forms.Label With {.Location = New Point(16, 14), .Size = New Size(388, 20)}
        Private ReadOnly barra As New SWF.ProgressBar With {.Location = New Point(16, 40), .Size = New Size(388, 22)}
        Private ReadOnly lblMensagem As New Gizmox.WebGUI.Forms.Label With {.Location = New Point(16, 70), .Size = New Size(388, 20)}

        ''' <param name="chave">Names the task (the window's Name).</param>
        ''' <param name="podeFechar">Whether the user may close the window while the task runs (it goes on unseen).</param>
        ''' <param name="fechaNoFim">Whether the window closes by itself when the task ends.</param>
        Public Sub New(chave As String, podeFechar As Boolean, fechaNoFim As Boolean)
            Name = chave
            _podeFechar = podeFechar
            _fechaNoFim = fechaNoFim
            Text = "A processar..."
            FormBorderStyle = SWF.FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            TopMost = True
            StartPosition = SWF.FormStartPosition.CenterScreen
            ClientSize = New Size(420, 100)
            lblTitulo.Font = New Font(lblTitulo.Font, FontStyle.Bold)
            Controls.AddRange({lblTitulo, barra, lblMensagem})
        End Sub

        Public Sub SetTitle(titulo As String)
            Text = titulo
            lblTitulo.Text = titulo
        End Sub

        Public Sub Terminou(handler As EventHandler)
            _terminou.Add(handler)
        End Sub

        Public Sub ProgressBarValueChanged(handler As EventHandler(Of MProgressValueEventArgs))
            _valor.Add(handler)
        End Sub

        Public Sub DataReceived(handler As EventHandler(Of MDataReceivedEventArgs))
            _dados.Add(handler)
        End Sub

        Public Sub SetMinMaxProgressBar(min As Integer, max As Integer)
            NaJanela(Sub()
                         barra.Minimum = min
                         barra.Maximum = max
                         barra.Value = min
                     End Sub)
        End Sub

        ''' <summary>Moves the bar to value and shows message; data, when not empty, goes to the DataReceived handlers.</summary>
        Public Sub ReportProgress(value As Integer, data As String, message As String)
            NaJanela(Sub()
                         barra.Value = Math.Max(barra.Minimum, Math.Min(barra.Maximum, value))
                         lblMensagem.Text = message
                         _valor.ForEach(Sub(h) h(Me, New MProgressValueEventArgs(value, message)))
                         If Not String.IsNullOrEmpty(data) Then _dados.ForEach(Sub(h) h(Me, New MDataReceivedEventArgs(data)))
                     End Sub)
        End Sub

        ''' <summary>An error in the work is shown to the user; the Terminou handlers run all the same.</summary>
        Public Sub RunTask(work As Action)
            Show()
            _aCorrer = True
            Dim fio As New Threading.Thread(Sub()
                                                Dim erro As Exception = Nothing
                                                Try
                                                    work()
                                                Catch ex As Exception
                                                    erro = ex
                                                End Try
                                                BeginInvoke(Sub() Fim(erro))
                                            End Sub) With {.IsBackground = True}
            fio.Start()
        End Sub

        Private Sub Fim(erro As Exception)
            _aCorrer = False
            If _fechaNoFim Then Close()
            If erro IsNot Nothing Then EnsinoBasico.MyMsg.W(erro.Message)
            _terminou.ForEach(Sub(h) h(Me, EventArgs.Empty))
        End Sub

        ' The work reports from its own thread; the window is updated on the UI thread.
        Private Sub NaJanela(accao As Action)
            If InvokeRequired Then
                BeginInvoke(accao)
            Else
                accao()
            End If
        End Sub

        Protected Overrides Sub OnFormClosing(e As SWF.FormClosingEventArgs)
            ' While the task runs the window stays alive for its reports: closing it only hides it, if allowed.
            If _aCorrer AndAlso e.CloseReason = SWF.CloseReason.UserClosing Then
                e.Cancel = True
                If _podeFechar Then Hide()
            End If
            MyBase.OnFormClosing(e)
        End Sub

    End Class

End Namespace
