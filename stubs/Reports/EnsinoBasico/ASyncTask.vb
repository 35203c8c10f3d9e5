' Stand-in for the maker's EnsinoBasico ASyncTask: runs a piece of work in the background and, when it
' has finished, runs the completion on the thread that started it (the form's thread).
Imports System.Threading
Imports System.Threading.Tasks

Namespace EnsinoBasico

    Public Class ASyncTask

        Private ReadOnly _timeoutSegundos As Integer
        Private ReadOnly _titulo As String

        ''' <param name="timeoutSegundos">How long the work may take; past it the completion is not run and the user is told.</param>
        ''' <param name="titulo">Name of the task in the messages ("" for a generic one).</param>
        ''' <param name="dono">Not used (every caller passes Nothing).</param>
        Public Sub New(timeoutSegundos As Integer, titulo As String, dono As Object)
            _timeoutSegundos = timeoutSegundos
            _titulo = If(String.IsNullOrWhiteSpace(titulo), "A tarefa", titulo)
        End Sub

        ''' <summary>
        ''' Starts trabalho on a worker thread and returns. When it ends, fim is posted to the caller's
        ''' synchronization context (run on the worker thread when there is none). When trabalho fails or
        ''' runs past the timeout, fim is not run and MyMsg.W says why.
        ''' </summary>
        Public Sub Run(trabalho As Action, fim As Action)
            Dim contexto = SynchronizationContext.Current
            Dim tarefa = Task.Run(trabalho)
            Dim limite = If(_timeoutSegundos > 0, Task.Delay(TimeSpan.FromSeconds(_timeoutSegundos)), Task.Delay(Timeout.Infinite))
            Task.WhenAny(tarefa, limite).ContinueWith(
                Sub(primeira)
                    Dim depois As Action
                    If primeira.Result IsNot tarefa Then
                        depois = Sub() MyMsg.W(_titulo & " excedeu o tempo limite de " & _timeoutSegundos & " segundos.")
                    ElseIf tarefa.IsFaulted Then
                        Dim erro = tarefa.Exception.GetBaseException().Message
                        depois = Sub() MyMsg.W(_titulo & " terminou com erro: " & erro)
                    Else
                        depois = fim
                    End If
                    If contexto IsNot Nothing Then
                        contexto.Post(Sub(estado) depois(), Nothing)
                    Else
                        depois()
                    End If
                End Sub)
        End Sub
    End Class

End Namespace
