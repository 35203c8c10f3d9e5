' Stand-in for the maker's InovarMais.Core.Web library: the base classes of the program's pop-up forms
' (FormBase) and tab panels (UserControlBase) on the Visual WebGUI stand-in, with SendFile.
' In the web program SendFile sent the bytes to the browser as a download; here the file is written
' into the folder named by the appSetting "PastaFicheiros" (relative to the current directory when
' not rooted; the current directory when unset), and where it went is printed and shown in a tip
' over the control, which does not stop anything. The content type only mattered to the browser.
Imports System.Configuration
Imports System.IO
Imports InovarMais.Core.Shared
Imports SWF = System.Windows.Forms

Namespace InovarMais.Core.Web

    Public Class FormBase
        Inherits Gizmox.WebGUI.Forms.Form

        ''' <summary>Hands the file to the user; returns the path it was written to.</summary>
        Public Function SendFile(data As Byte(), fileName As String) As String
            Return Ficheiros.Entrega(Me, data, fileName)
        End Function

        Public Function SendFile(data As Byte(), fileName As String, type As DownloadContentType) As String
            Return Ficheiros.Entrega(Me, data, fileName)
        End Function
    End Class

    Public Class UserControlBase
        Inherits Gizmox.WebGUI.Forms.UserControl

        ''' <summary>Hands the file to the user; returns the path it was written to.</summary>
        Public Function SendFile(data As Byte(), fileName As String, type As DownloadContentType) As String
            Return Ficheiros.Entrega(Me, data, fileName)
        End Function
    End Class

    Friend Module Ficheiros

        Private _aviso As SWF.ToolTip

        ''' <summary>Writes the bytes as fileName into the files folder and tells the user where.</summary>
        Friend Function Entrega(quem As SWF.Control, data As Byte(), fileName As String) As String
            Dim pasta = ConfigurationManager.AppSettings("PastaFicheiros")
            If String.IsNullOrWhiteSpace(pasta) Then pasta = Directory.GetCurrentDirectory()
            pasta = Path.GetFullPath(pasta)
            Directory.CreateDirectory(pasta)

            Dim caminho = Path.Combine(pasta, Path.GetFileName(fileName))
            File.WriteAllBytes(caminho, data)

            Dim texto = "Ficheiro gravado em " & caminho
            Console.WriteLine(texto)
            ' Callers may run on a worker thread (report callbacks): the tip is shown on the UI thread.
            If quem.IsHandleCreated AndAlso Not quem.IsDisposed Then
                quem.BeginInvoke(Sub()
                                     If _aviso Is Nothing Then _aviso = New SWF.ToolTip()
                                     _aviso.Show(texto, quem, 0, 0, 8000)
                                 End Sub)
            End If
            Return caminho
        End Function

    End Module

End Namespace

Namespace InovarMais.Core.Web.Style

    Public NotInheritable Class Styler
        Private Sub New()
        End Sub

        ''' <summary>Applies again the look named by the control's CustomTemplate: the templates carry no
        ''' drawing of their own here, so the control and its children are repainted.</summary>
        Public Shared Sub ForceApply(c As SWF.Control)
            c.Invalidate(True)
        End Sub
    End Class

End Namespace
