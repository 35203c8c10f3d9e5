' Stand-in for the maker's EnsinoBasico library: WarningOnDirty, which notices unsaved edits in a form's
' controls and shows it on the form's save button.
Imports System.Windows.Forms

Namespace EnsinoBasico

    ''' <summary>
    ''' Once SetControlsToHandlerWhenDirty has hooked a container's controls, any change to one of them (text,
    ''' selection, tick, value; grids are filled by code and are not watched) sets IsInEditMode, whether or
    ''' not the code made the change, so callers clear IsInEditMode after filling a form. The warning is the
    ''' save button of the container's form (btnGuardar, btnGravar or btnEnviar) taking the template given to
    ''' SetWarningCostumeTemplate while the form is dirty and warnings are enabled; otherwise it keeps its
    ''' original template.
    ''' </summary>
    Public Class WarningOnDirty

        Private ReadOnly _ligados As New HashSet(Of Control)
        Private _emEdicao As Boolean
        Private _avisosLigados As Boolean = True
        Private _templateAviso As String = ""
        Private _controloAviso As Control
        Private _templateOriginal As String

        Private Shared ReadOnly NomesGuardar As String() = {"btnGuardar", "btnGravar", "btnEnviar"}

        ''' <summary>True once a watched control changed; the callers clear it after filling and after saving.</summary>
        Public Property IsInEditMode As Boolean
            Get
                Return _emEdicao
            End Get
            Set(value As Boolean)
                _emEdicao = value
                MostraAviso()
            End Set
        End Property

        ''' <summary>Watches every control inside the container (at any depth).</summary>
        Public Sub SetControlsToHandlerWhenDirty(container As Control)
            If container Is Nothing Then Return
            For Each c As Control In container.Controls
                Liga(c)
            Next
            If _controloAviso Is Nothing Then
                Dim janela = If(TryCast(container, Form), container.FindForm())
                _controloAviso = BotaoGuardar(If(janela, container))
                If _controloAviso IsNot Nothing Then _templateOriginal = LeTemplate(_controloAviso)
            End If
        End Sub

        ''' <summary>Stops watching the control (and the controls inside it).</summary>
        Public Sub RemoveControlToHandlerWhenDirty(controlo As Control)
            If controlo Is Nothing Then Return
            For Each c As Control In controlo.Controls
                RemoveControlToHandlerWhenDirty(c)
            Next
            If Not _ligados.Remove(controlo) Then Return
            Dim h As EventHandler = AddressOf Mudou
            Select Case True
                Case TypeOf controlo Is TextBoxBase : RemoveHandler controlo.TextChanged, h
                Case TypeOf controlo Is ComboBox : RemoveHandler DirectCast(controlo, ComboBox).SelectedIndexChanged, h
                Case TypeOf controlo Is CheckBox : RemoveHandler DirectCast(controlo, CheckBox).CheckedChanged, h
                Case TypeOf controlo Is RadioButton : RemoveHandler DirectCast(controlo, RadioButton).CheckedChanged, h
                Case TypeOf controlo Is DateTimePicker : RemoveHandler DirectCast(controlo, DateTimePicker).ValueChanged, h
                Case TypeOf controlo Is NumericUpDown : RemoveHandler DirectCast(controlo, NumericUpDown).ValueChanged, h
                Case TypeOf controlo Is CheckedListBox : RemoveHandler DirectCast(controlo, CheckedListBox).ItemCheck, AddressOf MudouItem
                Case TypeOf controlo Is ListBox : RemoveHandler DirectCast(controlo, ListBox).SelectedIndexChanged, h
            End Select
        End Sub

        ''' <summary>The template the warning control takes while the form is dirty.</summary>
        Public Sub SetWarningCostumeTemplate(template As String)
            _templateAviso = If(template, "")
            MostraAviso()
        End Sub

        ''' <summary>Shows (True) or holds back (False) the warning; edits are still noticed meanwhile.</summary>
        Public Sub SetWarningsToEnableTo(enabled As Boolean)
            _avisosLigados = enabled
            MostraAviso()
        End Sub

        ''' <summary>Puts the warning control's original template back.</summary>
        Public Sub SetOriginalWarningControlTemplate()
            If _controloAviso IsNot Nothing Then EscreveTemplate(_controloAviso, _templateOriginal)
        End Sub

        Private Sub Liga(controlo As Control)
            For Each c As Control In controlo.Controls
                Liga(c)
            Next
            If _ligados.Contains(controlo) Then Return
            Dim h As EventHandler = AddressOf Mudou
            Select Case True
                Case TypeOf controlo Is TextBoxBase : AddHandler controlo.TextChanged, h
                Case TypeOf controlo Is ComboBox : AddHandler DirectCast(controlo, ComboBox).SelectedIndexChanged, h
                Case TypeOf controlo Is CheckBox : AddHandler DirectCast(controlo, CheckBox).CheckedChanged, h
                Case TypeOf controlo Is RadioButton : AddHandler DirectCast(controlo, RadioButton).CheckedChanged, h
                Case TypeOf controlo Is DateTimePicker : AddHandler DirectCast(controlo, DateTimePicker).ValueChanged, h
                Case TypeOf controlo Is NumericUpDown : AddHandler DirectCast(controlo, NumericUpDown).ValueChanged, h
                Case TypeOf controlo Is CheckedListBox : AddHandler DirectCast(controlo, CheckedListBox).ItemCheck, AddressOf MudouItem
                Case TypeOf controlo Is ListBox : AddHandler DirectCast(controlo, ListBox).SelectedIndexChanged, h
                Case Else : Return
            End Select
            _ligados.Add(controlo)
        End Sub

        Private Sub Mudou(sender As Object, e As EventArgs)
            If _ligados.Contains(TryCast(sender, Control)) Then IsInEditMode = True
        End Sub

        Private Sub MudouItem(sender As Object, e As ItemCheckEventArgs)
            Mudou(sender, e)
        End Sub

        Private Sub MostraAviso()
            If _controloAviso Is Nothing Then Return
            If _emEdicao AndAlso _avisosLigados AndAlso _templateAviso <> "" Then
                EscreveTemplate(_controloAviso, _templateAviso)
            Else
                EscreveTemplate(_controloAviso, _templateOriginal)
            End If
        End Sub

        Private Shared Function BotaoGuardar(raiz As Control) As Control
            For Each nome In NomesGuardar
                Dim achados = raiz.Controls.Find(nome, True)
                If achados.Length > 0 Then Return achados(0)
            Next
            Return Nothing
        End Function

        ' CustomTemplate is a Visual WebGUI property (the skin of a control), on the stand-in's controls that have it.
        Private Shared Function LeTemplate(c As Control) As String
            Dim t = TryCast(c, Gizmox.WebGUI.Forms.ICustomTemplate)
            Return If(t Is Nothing, Nothing, t.CustomTemplate)
        End Function

        Private Shared Sub EscreveTemplate(c As Control, template As String)
            Dim t = TryCast(c, Gizmox.WebGUI.Forms.ICustomTemplate)
            If t IsNot Nothing Then t.CustomTemplate = template
        End Sub

    End Class

End Namespace
