' Stand-in for the maker's TaskBar library: ProgrBar, a small progress window that runs a long task in the
' background and reports its progress and its end to the form that started it, and its failure by an exception.
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Windows.Forms

Namespace TaskBar

    ''' <summary>
    ''' Create it on the form's (UI) thread. RunTask shows the window and runs the work on a pool thread,
    ''' waiting for it; an exception of the work is thrown on to RunTask's caller. ReportProgress may be called
    ''' from the work. ProgressBarValueChanged, DataReceived and Terminou are raised on the thread that created
    ''' the ProgrBar (through its Windows Forms synchronization context; Terminou after RunTask has returned or
    ''' thrown), so their handlers may touch the form; without such a context the first two are raised on the
    ''' worker thread. Terminou is raised once the work ends, whether it ended well or with an exception.
    ''' </summary>
    Public Class ProgrBar

        Public Event Terminou As EventHandler
        Public Event ProgressBarValueChanged(sender As Object, e As MProgressValueEventArgs)
        Public Event DataReceived(sender As Object, e As MDataReceivedEventArgs)

        Private ReadOnly _contexto As SynchronizationContext
        Private ReadOnly _fioCriador As Integer = Thread.CurrentThread.ManagedThreadId
        Private ReadOnly _janela As Form
        Private ReadOnly _barra As ProgressBar
        Private ReadOnly _mensagem As Label

        ''' <summary>
        ''' key names the window. The two Booleans ("CentralM_ImportaPortalEscolas", False, True at the one
        ''' caller) are not settled by the program's code and are not used by this stand-in.
        ''' </summary>
        Public Sub New(key As String, naoUsado1 As Boolean, naoUsado2 As Boolean)
            _janela = New Form With {.Name = key, .Width = 420, .Height = 120, .FormBorderStyle = FormBorderStyle.FixedDialog,
                                     .ControlBox = False, .ShowInTaskbar = False, .StartPosition = FormStartPosition.CenterScreen}
            _mensagem = New Label With {.Dock = DockStyle.Top, .Height = 30}
            _barra = New ProgressBar With {.Dock = DockStyle.Top, .Minimum = 0, .Maximum = 100}
            _janela.Controls.Add(_barra)
            _janela.Controls.Add(_mensagem)
            ' creating a control on a UI thread installs the Windows Forms context there
            _contexto = TryCast(SynchronizationContext.Current, WindowsFormsSynchronizationContext)
        End Sub

        Public Sub SetTitle(titulo As String)
            NaJanela(Sub() _janela.Text = titulo)
        End Sub

        Public Sub SetMinMaxProgressBar(minimo As Integer, maximo As Integer)
            NaJanela(Sub()
                         _barra.Minimum = Math.Min(minimo, maximo)
                         _barra.Maximum = Math.Max(minimo, maximo)
                         _barra.Value = _barra.Minimum
                     End Sub)
        End Sub

        ''' <summary>Moves the bar to value and shows the message; DataReceived is raised when data is not empty.</summary>
        Public Sub ReportProgress(value As Integer, data As String, message As String)
            NaJanela(Sub()
                         _barra.Value = Math.Max(_barra.Minimum, Math.Min(_barra.Maximum, value))
                         _mensagem.Text = message
                         RaiseEvent ProgressBarValueChanged(Me, New MProgressValueEventArgs())
                         If Not String.IsNullOrEmpty(data) Then RaiseEvent DataReceived(Me, New MDataReceivedEventArgs())
                     End Sub)
        End Sub

        ''' <summary>
        ''' Shows the window and runs the work in the background, returning when it ends (the window goes on showing
        ''' progress meanwhile); an exception of the work is thrown on to the caller. Closes the window and raises
        ''' Terminou when the work ends, after the caller has had the return or the exception.
        ''' </summary>
        Public Sub RunTask(work As Action)
            If work Is Nothing Then Throw New ArgumentNullException(NameOf(work))
            If _contexto IsNot Nothing Then _janela.Show(Form.ActiveForm)
            Dim tarefa = Task.Run(work)
            While Not tarefa.IsCompleted
                Application.DoEvents()
                Thread.Sleep(10)
            End While
            Dim fim As SendOrPostCallback = Sub(estado)
                                                _janela.Close()
                                                _janela.Dispose()
                                                RaiseEvent Terminou(Me, EventArgs.Empty)
                                            End Sub
            If _contexto Is Nothing Then fim(Nothing) Else _contexto.Post(fim, Nothing)
            tarefa.GetAwaiter().GetResult()
        End Sub

        ''' <summary>Runs the action on the creating thread (posted when called from another thread).</summary>
        Private Sub NaJanela(acao As Action)
            If _contexto Is Nothing OrElse Thread.CurrentThread.ManagedThreadId = _fioCriador Then
                acao()
            Else
                _contexto.Post(Sub(estado) acao(), Nothing)
            End If
        End Sub

    End Class

    ''' <summary>Progress reported by the task (the program's handler reads nothing from it).</summary>
    Public Class MProgressValueEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>Data passed on by the task (the program's handler reads nothing from it).</summary>
    Public Class MDataReceivedEventArgs
        Inherits EventArgs
    End Class

End Namespace
