' Stand-in for the Visual WebGUI framework (Gizmox.WebGUI.Forms): its controls, as subclasses of the
' System.Windows.Forms controls with the Visual WebGUI members the program's files use.
' CustomTemplate, CustomStyle and AllowDrag name web skins and browser drag behaviour; here they are
' kept as plain values (CustomTemplate is read back through ControlExtensions.CustomTemplate).
Imports System.ComponentModel
Imports SWF = System.Windows.Forms

Namespace Gizmox.WebGUI.Forms

    Public Class Button
        Inherits SWF.Button
        Implements ICustomTemplate

        Public Property CustomTemplate As String = "" Implements ICustomTemplate.CustomTemplate
    End Class

    Public Class Label
        Inherits SWF.Label
        Implements ICustomTemplate

        Public Property CustomTemplate As String = "" Implements ICustomTemplate.CustomTemplate
        Public Property BorderColor As BorderColor
        Public Property BorderWidth As BorderWidth

        Protected Overrides Sub OnPaint(e As SWF.PaintEventArgs)
            MyBase.OnPaint(e)
            Bordas.Pinta(e.Graphics, ClientRectangle, BorderColor, BorderWidth)
        End Sub
    End Class

    Public Class TextBox
        Inherits SWF.TextBox
        Implements ICustomTemplate

        Public Property CustomTemplate As String = "" Implements ICustomTemplate.CustomTemplate
        Public Property AllowDrag As Boolean

        ''' <summary>Raised when the user presses Enter in the box.</summary>
        Public Event EnterKeyDown As SWF.KeyEventHandler

        Protected Overrides Sub OnKeyDown(e As SWF.KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = SWF.Keys.Enter Then RaiseEvent EnterKeyDown(Me, e)
        End Sub
    End Class

    Public Class MaskedTextBox
        Inherits SWF.MaskedTextBox
        Implements ICustomTemplate

        Public Property CustomTemplate As String = "" Implements ICustomTemplate.CustomTemplate
        Public Property CustomStyle As String = ""
        Public Property AllowDrag As Boolean

        ''' <summary>Nothing is no text, as in Visual WebGUI (Mono's MaskedTextBox throws on it).</summary>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = If(value, "")
            End Set
        End Property
    End Class

    Public Class CheckBox
        Inherits SWF.CheckBox
        Implements ICustomTemplate

        Public Property CustomTemplate As String = "" Implements ICustomTemplate.CustomTemplate
    End Class

    Public Class RadioButton
        Inherits SWF.RadioButton
    End Class

    Public Class ComboBox
        Inherits SWF.ComboBox
        Implements ICustomTemplate

        Public Property CustomTemplate As String = "" Implements ICustomTemplate.CustomTemplate
        Public Property AllowDrag As Boolean
    End Class

    Public Class GroupBox
        Inherits SWF.GroupBox
        Implements ICustomTemplate

        Public Property CustomTemplate As String = "" Implements ICustomTemplate.CustomTemplate
    End Class

    ''' <summary>
    ''' A Visual WebGUI panel without a colour of its own is transparent: the controls under it show through, while it
    ''' still takes the clicks over its area. Here it paints the sibling controls it lies over, and again when they change.
    ''' </summary>
    Public Class Panel
        Inherits SWF.Panel

        Public Property BorderColor As BorderColor
        Public Property BorderWidth As BorderWidth
        Private ReadOnly _vistos As New HashSet(Of SWF.Control)

        Protected Overrides Sub OnPaint(e As SWF.PaintEventArgs)
            MyBase.OnPaint(e)
            Bordas.Pinta(e.Graphics, ClientRectangle, BorderColor, BorderWidth)
        End Sub

        Protected Overrides Sub OnPaintBackground(e As SWF.PaintEventArgs)
            MyBase.OnPaintBackground(e)
            If Parent Is Nothing OrElse BackColor <> Parent.BackColor Then Return
            For i = Parent.Controls.Count - 1 To Parent.Controls.GetChildIndex(Me) + 1 Step -1
                Dim c = Parent.Controls(i)
                If c.Visible AndAlso c.Bounds.IntersectsWith(Bounds) Then PintaPorBaixo(e.Graphics, c, c.Left - Left, c.Top - Top)
            Next
        End Sub

        Private Sub PintaPorBaixo(g As Drawing.Graphics, c As SWF.Control, x As Integer, y As Integer)
            If _vistos.Add(c) Then AddHandler c.Invalidated, Sub() Invalidate()
            Using imagem As New Drawing.Bitmap(c.Width, c.Height)
                c.DrawToBitmap(imagem, New Drawing.Rectangle(0, 0, c.Width, c.Height))
                g.DrawImage(imagem, x, y)
            End Using
            For i = c.Controls.Count - 1 To 0 Step -1
                If c.Controls(i).Visible Then PintaPorBaixo(g, c.Controls(i), x + c.Controls(i).Left, y + c.Controls(i).Top)
            Next
        End Sub
    End Class

    Public Class LinkLabel
        Inherits SWF.LinkLabel

        ''' <summary>True would run the click in the browser only; False (the only value used) raises LinkClicked.</summary>
        Public Property ClientMode As Boolean

        Protected Overrides Sub OnLinkClicked(e As SWF.LinkLabelLinkClickedEventArgs)
            MyBase.OnLinkClicked(New LinkLabelLinkClickedEventArgs(e.Link, e.Button))
        End Sub
    End Class

    Public Class LinkLabelLinkClickedEventArgs
        Inherits SWF.LinkLabelLinkClickedEventArgs

        Public Sub New(link As SWF.LinkLabel.Link, button As SWF.MouseButtons)
            MyBase.New(link, button)
        End Sub
    End Class

    Public Class TabControl
        Inherits SWF.TabControl
        Implements ISupportInitialize

        Public Property SelectedItem As SWF.TabPage
            Get
                Return SelectedTab
            End Get
            Set(value As SWF.TabPage)
                SelectedTab = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ResumeLayout()
        End Sub
    End Class

    Public Class TabPage
        Inherits SWF.TabPage
    End Class

    Public Class ToolTip
        Inherits SWF.ToolTip
    End Class

    Public Class UserControl
        Inherits SWF.UserControl
        Implements ICustomTemplate

        Public Property CustomTemplate As String = "" Implements ICustomTemplate.CustomTemplate
        Public Property CustomStyle As String = ""
        Public Property BorderWidth As BorderWidth

        Protected Overrides Sub OnPaint(e As SWF.PaintEventArgs)
            MyBase.OnPaint(e)
            Bordas.Pinta(e.Graphics, ClientRectangle, Nothing, BorderWidth)
        End Sub
    End Class

End Namespace
