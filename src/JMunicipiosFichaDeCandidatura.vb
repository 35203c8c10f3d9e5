Imports InovarServices.Settings
Imports InovarServices.BootStrapping
Imports InovarServices.Storage.Interfaces
Imports InovarServices.Data.Interfaces
Imports InovarSisoDal.CentralMatriculas
Imports Gizmox.WebGUI.Forms

Imports System.ComponentModel
Imports InovarSisoDal.CentralCandidaturas
Imports System.Drawing

Imports ManageExcel
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing
Imports EnsinoBasico
Imports InovarSisoDal.Siso
Imports InovarMais.Core.NotificationCenter.Lib
Imports InovarMais.Core.NotificationCenter.Enums

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class JMunicipiosFichaDeCandidatura
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' InitializeComponent creates every control declared below, so nothing in the form may touch a
    ''' control before this call returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only release the component container on an explicit Dispose. It stays Nothing when the
        ' designer added no non-visual components, hence the check.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form must always run its own cleanup, whether or not the container existed.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btCondicional As Gizmox.WebGUI.Forms.Button
    Friend WithEvents btCondicionalSecundario As Gizmox.WebGUI.Forms.Button
    Friend WithEvents Label19 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtContactos As Gizmox.WebGUI.Forms.TextBox

#Region "Propriedades"
    ''' <summary>
    ''' Created together with the form, so it is never Nothing when handlers use it to warn about
    ''' unsaved changes.
    ''' </summary>
    Private dirtyWarning As New WarningOnDirty
    ''' <summary>
    ''' Raised so other screens can refresh after this application changes. Handlers attached by
    ''' those screens run in the order they were added.
    ''' </summary>
    Public Event AtualizaCandidatura As AtualizaCandidaturaEventHandler
    ''' <summary>
    ''' Public so the opening screen can switch editing on. It defaults to False, and Load
    ''' recomputes it for an application with lines, so the caller's value counts only without them.
    ''' </summary>
    Public CentralPermiteEdicao As Boolean = False
    ''' <summary>
    ''' Defaults to False, so the extra fields stay locked until the form turns them on.
    ''' </summary>
    Private EditaCamposExtra As Boolean = False
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so string calls on it need no null check.
    ''' </summary>
    Private nomeFicheiroRTP As String = ""
    ''' <summary>
    ''' Nothing means no file contents are held. Check for Nothing before reading its length or
    ''' saving it.
    ''' </summary>
    Private ficheiroRTP As Byte() = Nothing
    ''' <summary>
    ''' Nothing until assigned; no default user is set here.
    ''' </summary>
    Private Utilizador As String
#End Region
End Class
