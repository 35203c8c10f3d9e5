' Stand-in for the Visual WebGUI framework (Gizmox.WebGUI.Forms): Form (its Size is the content area, as in Visual WebGUI).
' Visual WebGUI's ShowDialog does not block: the code after it runs at once (the files configure
' dialogs after ShowDialog and dispose them in Using blocks while they are open). This Form keeps
' that: ShowDialog shows the form over the active form and returns at once, and disposing a dialog
' that is still open waits until it is closed (Windows Forms disposes a form shown this way when it
' closes).
Imports SWF = System.Windows.Forms

Namespace Gizmox.WebGUI.Forms

    Public Class Form
        Inherits SWF.Form
        Implements ICustomTemplate, IDisposable

        Private _dialogo As Boolean

        Public Property CustomTemplate As String = "" Implements ICustomTemplate.CustomTemplate

        ''' <summary>A Visual WebGUI form's Size is the room its content is laid out in (the window's frame comes outside it).</summary>
        Public Shadows Property Size As Drawing.Size
            Get
                Return ClientSize
            End Get
            Set(value As Drawing.Size)
                ClientSize = value
            End Set
        End Property

        Private _ativa As Boolean = True

        ''' <summary>A disabled Visual WebGUI form keeps its frame, so it can still be closed: its controls are disabled instead.</summary>
        Public Shadows Property Enabled As Boolean
            Get
                Return _ativa
            End Get
            Set(value As Boolean)
                _ativa = value
                For Each c As SWF.Control In Controls
                    c.Enabled = value
                Next
            End Set
        End Property

        ''' <summary>Shows the form as a dialog of the active form and returns at once.</summary>
        Public Shadows Function ShowDialog() As SWF.DialogResult
            Dim dono = FormAtivo()
            If dono IsNot Nothing Then
                ' Not made the dialog's Owner: a Visual WebGUI dialog outlives the form that opened it (a result is
                ' shown just before that form closes), while Windows Forms (Mono) takes an owned form down with it.
                ' Modal-like: bringing the opener forward brings the open dialog forward instead.
                Dim volta As EventHandler = Sub() If Visible Then Activate()
                AddHandler dono.Activated, volta
                AddHandler FormClosed, Sub() RemoveHandler dono.Activated, volta
            End If
            _dialogo = True
            Show()
            Return DialogResult
        End Function

        Private Function FormAtivo() As SWF.Form
            Dim ativo = SWF.Form.ActiveForm
            If ativo IsNot Nothing AndAlso ativo IsNot Me AndAlso ativo.Visible Then Return ativo
            ' Without a window manager there may be no active form: the last form opened is on top.
            For i = SWF.Application.OpenForms.Count - 1 To 0 Step -1
                Dim f = SWF.Application.OpenForms(i)
                If f IsNot Me AndAlso f.Visible Then Return f
            Next
            Return Nothing
        End Function

        ''' <summary>Disposes the form; a dialog still open is disposed when it closes.</summary>
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            If _dialogo AndAlso Visible AndAlso Not IsDisposed Then Return
            MyBase.Dispose()
        End Sub

        Protected Overrides Sub OnFormClosing(e As SWF.FormClosingEventArgs)
            Dim args As New FormClosingEventArgs(e.CloseReason, e.Cancel)
            MyBase.OnFormClosing(args)
            e.Cancel = args.Cancel
        End Sub

    End Class

    Public Class FormClosingEventArgs
        Inherits SWF.FormClosingEventArgs

        Public Sub New(closeReason As SWF.CloseReason, cancel As Boolean)
            MyBase.New(closeReason, cancel)
        End Sub
    End Class

End Namespace
