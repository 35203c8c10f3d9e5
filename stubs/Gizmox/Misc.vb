' Stand-in for the Visual WebGUI framework (Gizmox.WebGUI.Forms): small types and helpers — border
' colour and width, Padding and Cursors (sealed or structures in Windows Forms), the list view item
' types, and the Visual WebGUI members that the files call on a plain Control.
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports SWF = System.Windows.Forms

Namespace Gizmox.WebGUI.Forms

    ''' <summary>Controls that carry a CustomTemplate, so it can be read on a plain Control.</summary>
    Friend Interface ICustomTemplate
        Property CustomTemplate As String
    End Interface

    Public Module ControlExtensions

        ''' <summary>The control's CustomTemplate ("" for a control without one).</summary>
        <Extension>
        Public Function CustomTemplate(c As SWF.Control) As String
            Dim t = TryCast(c, ICustomTemplate)
            Return If(t Is Nothing OrElse t.CustomTemplate Is Nothing, "", t.CustomTemplate)
        End Function

        ''' <summary>Visual WebGUI drops the browser-side actions of the control; a desktop control has none.</summary>
        <Extension>
        Public Sub UnregisterClientAction(c As SWF.Control)
        End Sub

    End Module

    ''' <summary>Colour of a control's border.</summary>
    Public Class BorderColor
        Friend ReadOnly Cor As Color

        Public Sub New(cor As Color)
            Me.Cor = cor
        End Sub
    End Class

    ''' <summary>Width in pixels of each side of a control's border.</summary>
    Public Class BorderWidth
        Friend ReadOnly Esquerda, Cima, Direita, Baixo As Integer

        Public Sub New(all As Integer)
            Me.New(all, all, all, all)
        End Sub

        Public Sub New(left As Integer, top As Integer, right As Integer, bottom As Integer)
            Esquerda = left : Cima = top : Direita = right : Baixo = bottom
        End Sub
    End Class

    Friend Module Bordas

        ''' <summary>Paints each side of the border with its width, in the border colour (black when none).</summary>
        Friend Sub Pinta(g As Graphics, r As Rectangle, cor As BorderColor, largura As BorderWidth)
            If largura Is Nothing Then Return
            Using b As New SolidBrush(If(cor Is Nothing, Color.Black, cor.Cor))
                g.FillRectangle(b, r.Left, r.Top, largura.Esquerda, r.Height)
                g.FillRectangle(b, r.Left, r.Top, r.Width, largura.Cima)
                g.FillRectangle(b, r.Right - largura.Direita, r.Top, largura.Direita, r.Height)
                g.FillRectangle(b, r.Left, r.Bottom - largura.Baixo, r.Width, largura.Baixo)
            End Using
        End Sub

    End Module

    ''' <summary>Inner spacing of a control; converts to the Windows Forms Padding it is assigned to.</summary>
    Public Structure Padding
        Private ReadOnly _p As SWF.Padding

        Public Sub New(all As Integer)
            _p = New SWF.Padding(all)
        End Sub

        Public Sub New(left As Integer, top As Integer, right As Integer, bottom As Integer)
            _p = New SWF.Padding(left, top, right, bottom)
        End Sub

        Public Shared Widening Operator CType(p As Padding) As SWF.Padding
            Return p._p
        End Operator
    End Structure

    Public NotInheritable Class Cursors
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Hand As SWF.Cursor
            Get
                Return SWF.Cursors.Hand
            End Get
        End Property
    End Class

    Public Class ListViewItem
        Inherits SWF.ListViewItem

        ''' <summary>A list view cell that hosts a control.</summary>
        Public Class ListViewSubControlItem
            Inherits SWF.ListViewItem.ListViewSubItem

            Public Property Control As SWF.Control
        End Class
    End Class

    ''' <summary>A list view item shown as a panel.</summary>
    Public Class ListViewPanelItem
        Inherits ListViewItem

        Public Property Panel As Panel
    End Class

End Namespace

' Namespaces the files import without using anything from them.
Namespace Gizmox.WebGUI.Common.Interfaces
    Friend Class NamespaceMarker
    End Class
End Namespace

Namespace Gizmox.WebGUI.Common.Dialogs
    Friend Class NamespaceMarker
    End Class
End Namespace
