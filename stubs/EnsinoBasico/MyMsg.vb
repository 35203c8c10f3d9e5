' Stand-in for the maker's EnsinoBasico library: MyMsg, the program's message boxes (Windows Forms).
Imports System.Threading
Imports System.Windows.Forms

Namespace EnsinoBasico

    ''' <summary>
    ''' Message boxes. As in Visual WebGUI they do not hold up the caller: on a Windows Forms thread the box
    ''' is shown once the current event is done (the code after the call runs first, e.g. a FormClosing
    ''' handler sets e.Cancel before the answer closes the form), and the chosen callback runs then.
    ''' Tests: when Resposta is set, questions are put to it instead of a box (True = Yes) and W's messages
    ''' are kept in Mostradas instead of shown. On a Windows Forms thread the question still waits for the
    ''' message queue (Application.DoEvents).
    ''' </summary>
    Public NotInheritable Class MyMsg

        Private Sub New()
        End Sub

        Private Shared ReadOnly _mostradas As New List(Of String)

        ''' <summary>Test seam: answers the questions (True = Yes) instead of a box.</summary>
        Public Shared Property Resposta As Func(Of String, Boolean)

        ''' <summary>Test seam: the messages W was given while Resposta is set.</summary>
        Public Shared ReadOnly Property Mostradas As List(Of String)
            Get
                Return _mostradas
            End Get
        End Property

        ''' <summary>An informative message.</summary>
        Public Shared Sub W(msg As String)
            If Resposta IsNot Nothing Then
                SyncLock _mostradas
                    _mostradas.Add(msg)
                End SyncLock
                Return
            End If
            Depois(Sub() MessageBox.Show(Form.ActiveForm, msg, "", MessageBoxButtons.OK, MessageBoxIcon.Information))
        End Sub

        ''' <summary>A yes/no question: onYes runs on Yes, onNo (when given) on No.</summary>
        Public Shared Sub YN(msg As String, onYes As Action, Optional onNo As Action = Nothing)
            Pergunta(msg, onYes, onNo)
        End Sub

        ''' <summary>The same yes/no question, as asked before printing.</summary>
        Public Shared Sub PrintYN(msg As String, onYes As Action, onNo As Action)
            Pergunta(msg, onYes, onNo)
        End Sub

        Private Shared Sub Pergunta(msg As String, onYes As Action, onNo As Action)
            Depois(Sub()
                       Dim responde = Resposta
                       Dim sim As Boolean
                       If responde IsNot Nothing Then
                           sim = responde(msg)
                       Else
                           sim = MessageBox.Show(Form.ActiveForm, msg, "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
                       End If
                       Dim acao = If(sim, onYes, onNo)
                       If acao IsNot Nothing Then acao()
                   End Sub)
        End Sub

        ''' <summary>Runs the action after the current Windows Forms event, or at once on a thread without one.</summary>
        Private Shared Sub Depois(acao As Action)
            Dim contexto = SynchronizationContext.Current
            If TypeOf contexto Is WindowsFormsSynchronizationContext Then
                contexto.Post(Sub(estado) acao(), Nothing)
            Else
                acao()
            End If
        End Sub

    End Class

End Namespace
