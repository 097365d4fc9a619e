Imports System.ComponentModel
Imports System.Threading

Namespace EnsinoBasico

    ''' <summary>
    ''' Runs a piece of work off the UI thread and then the final callback back on the thread that
    ''' called Run (or on owner's thread, when owner is a control).
    ''' </summary>
    Public Class ASyncTask

        Private ReadOnly _tempoLimite As TimeSpan
        Private ReadOnly _mensagem As String
        Private ReadOnly _owner As Object

        ''' <param name="tempoLimite">Seconds the work may take; past them the final callback is dropped and the user told.</param>
        ''' <param name="mensagem">Text put before the error shown when the work fails or runs out of time.</param>
        Public Sub New(tempoLimite As Integer, mensagem As String, owner As Object)
            _tempoLimite = TimeSpan.FromSeconds(tempoLimite)
            _mensagem = mensagem
            _owner = owner
        End Sub

        ''' <summary>The final callback runs only when the work ends without error in time.</summary>
        Public Sub Run(work As Action, onDone As Action)
            Dim contexto = SynchronizationContext.Current
            Dim volta = Sub(accao As Action)
                            Dim alvo = TryCast(_owner, ISynchronizeInvoke)
                            If alvo IsNot Nothing Then
                                alvo.BeginInvoke(accao, Nothing)
                            ElseIf contexto IsNot Nothing Then
                                contexto.Post(Sub() accao(), Nothing)
                            Else
                                accao()
                            End If
                        End Sub
            Dim fio As New Thread(Sub()
                                      Dim tarefa = Tasks.Task.Run(work)
                                      Dim erro As String = Nothing
                                      Try
                                          If Not tarefa.Wait(_tempoLimite) Then erro = "A tarefa excedeu o tempo limite."
                                      Catch ex As AggregateException
                                          erro = ex.InnerException.Message
                                      End Try
                                      If erro Is Nothing Then
                                          volta(onDone)
                                      Else
                                          volta(Sub() MyMsg.W(If(String.IsNullOrEmpty(_mensagem), "", _mensagem & vbCrLf) & erro))
                                      End If
                                  End Sub) With {.IsBackground = True}
            fio.Start()
        End Sub

    End Class

End Namespace
