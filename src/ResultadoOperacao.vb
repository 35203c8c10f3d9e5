''' <summary>
''' Pairs a success flag with a message; the empty constructor leaves Sucesso False and Mensagem
''' Nothing.
''' </summary>
Public Class ResultadoOperacao
    Public Property Sucesso As Boolean
    Public Property Mensagem As String

    Public Sub New()

    End Sub

    Public Sub New(_sucesso As Boolean, _mensagem As String)
        Me.Sucesso = _sucesso
        Me.Mensagem = _mensagem
    End Sub
End Class
