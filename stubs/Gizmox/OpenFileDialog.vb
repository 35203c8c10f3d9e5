' Stand-in for the Visual WebGUI framework: OpenFileDialog (Gizmox.WebGUI.Forms) and the uploaded
' file it hands over (Gizmox.WebGUI.Common.Resources.HttpPostedFileHandle).
' In Visual WebGUI the user uploads a file and FileOk is raised with it in Files. Here the user
' picks a local file with the Windows Forms dialog. Tests set the Shared Escolher to give the path
' to pick instead of showing the dialog (Nothing or "" = cancel).
Imports System.ComponentModel
Imports System.IO
Imports Gizmox.WebGUI.Common.Resources
Imports SWF = System.Windows.Forms

Namespace Gizmox.WebGUI.Forms

    Public Class OpenFileDialog
        Inherits Component

        ''' <summary>When set, gives the path of the file to pick instead of showing the dialog.</summary>
        Public Shared Property Escolher As Func(Of String)

        Public Property Title As String = ""
        ''' <summary>Largest file accepted, in bytes (0 = any size).</summary>
        Public Property MaxFileSize As Integer
        Public ReadOnly Property Files As New List(Of HttpPostedFileHandle)

        Public Event FileOk As CancelEventHandler

        ''' <summary>Lets the user pick a file; when one is picked, Files holds it and FileOk is raised.</summary>
        Public Function ShowDialog() As SWF.DialogResult
            Files.Clear()
            Dim caminho As String
            If Escolher IsNot Nothing Then
                caminho = Escolher.Invoke()
                If Not String.IsNullOrEmpty(caminho) AndAlso Excede(caminho) Then caminho = Nothing
            Else
                Using dlg As New SWF.OpenFileDialog With {.Title = Title}
                    AddHandler dlg.FileOk, Sub(s, e)
                                               If Excede(dlg.FileName) Then
                                                   SWF.MessageBox.Show("O ficheiro excede o tamanho máximo de " & MaxFileSize & " bytes.", Title)
                                                   e.Cancel = True
                                               End If
                                           End Sub
                    caminho = If(dlg.ShowDialog() = SWF.DialogResult.OK, dlg.FileName, Nothing)
                End Using
            End If
            If String.IsNullOrEmpty(caminho) Then Return SWF.DialogResult.Cancel

            Files.Add(New HttpPostedFileHandle(caminho))
            Dim args As New CancelEventArgs()
            RaiseEvent FileOk(Me, args)
            Return If(args.Cancel, SWF.DialogResult.Cancel, SWF.DialogResult.OK)
        End Function

        Private Function Excede(caminho As String) As Boolean
            Return MaxFileSize > 0 AndAlso New FileInfo(caminho).Length > MaxFileSize
        End Function

    End Class

End Namespace

Namespace Gizmox.WebGUI.Common.Resources

    ''' <summary>A file the user handed over: FileName is where it can be read, PostedFileName its name on the user's side.</summary>
    Public Class HttpPostedFileHandle
        Public ReadOnly Property FileName As String
        Public ReadOnly Property PostedFileName As String

        Friend Sub New(caminho As String)
            FileName = Path.GetFullPath(caminho)
            PostedFileName = caminho
        End Sub
    End Class

End Namespace
