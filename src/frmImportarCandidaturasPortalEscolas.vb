' Imports applications from a file the user picks. Populate opens the file dialog, and choosing a
' file records its path and starts the import. A yes/no prompt guards the actual run. The public
' AnoCurricular, AnoCurricularDescricao and candidaturasNoSistema fields must be set before
' Populate, since the generator and the prompt read them. The generator runs as a progress-bar
' task whose result text is shown when the task ends. After that the file is zipped and uploaded,
' the form closes and CandidaturasImportadas is raised.
Imports Gizmox.WebGUI.Forms
Imports EnsinoBasico
Imports TaskBar
Imports InovarMais.Core.Web
Imports InovarSisoDal.CentralCandidaturas
Imports System.IO
Imports InovarMais.Core

Public Class frmImportarCandidaturasPortalEscolas
    Inherits FormBase

    Public Event CandidaturasImportadas()
    Public AnoCurricular As Integer
    Public AnoCurricularDescricao As String
    Public candidaturasNoSistema As List(Of CandidaturaCab)

    Private LoadedXml As String = ""
    Private LoadedCsv As String = ""
    ''' <summary>
    ''' Holds the generator's result text, or the exception text if starting the task threw;
    ''' FinalizaTarefa shows it.
    ''' </summary>
    Private resultadoExportacao As String
    Private Gerador As Centralmatriculas.GeradorCandidaturasController
    Private PBar As TaskBar.ProgrBar
    ''' <summary>
    ''' Set from the dialog's chosen file name and read both by the generator and by BuildZip.
    ''' </summary>
    Private caminhoFicheiro As String = ""

    Public Sub Populate()
        lnkXml_LinkClicked(lnkXml, Nothing)
    End Sub

    Private Sub lnkXml_LinkClicked(sender As Object, e As Gizmox.WebGUI.Forms.LinkLabelLinkClickedEventArgs) Handles lnkXml.LinkClicked
        Dim dlg = New OpenFileDialog()
        dlg.MaxFileSize = 200000
        dlg.Title = "Ficheiro Excel de candidatos do Portal das Matriculas"
        AddHandler dlg.FileOk, AddressOf XmlCsvSelected
        dlg.ShowDialog()
    End Sub

    Private Sub XmlCsvSelected(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim dlg As OpenFileDialog = sender
        ' Only the first chosen file is used.
        Dim file As Gizmox.WebGUI.Common.Resources.HttpPostedFileHandle = dlg.Files(0)
        caminhoFicheiro = file.FileName

        btnImport_Click(btnImport, Nothing)
    End Sub

    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        Try
            Gerador = New GeradorCandidaturasController(SharedFunctions.GetAnoLetivoCentral, SharedFunctions.GetCodMunicipio,
                                                        SharedFunctions.GetCodAgrupamento, AnoCurricular, SessionHelper.Username, candidaturasNoSistema)

            Dim msg As String = "Vai importar candidaturas para o ano curricular " + AnoCurricularDescricao + ". Quer continuar?"
            ' The import itself runs only from the yes callback, not from this method.
            MyMsg.YN(msg, Sub() Me.FazerMesmoImportacao())

        Catch ex As Exception
            MyMsg.W("Não foi possivel ler os ficheiros.")
        End Try
    End Sub

    Private Function FazerMesmoImportacao() As Boolean
        PBar = New TaskBar.ProgrBar("CentralM_ImportaPortalEscolas", False, True)
        PBar.SetTitle("A importar candidaturas...")

        ' Handlers are attached before RunTask so the end notification reaches FinalizaTarefa.
        AddHandler PBar.Terminou, AddressOf Me.FinalizaTarefa
        AddHandler PBar.ProgressBarValueChanged, AddressOf Me.ProgressBarValueChanged
        AddHandler PBar.DataReceived, AddressOf Me.DataReceived

        Try
            PBar.RunTask(AddressOf Me.EnviaCandidaturas)
        Catch ex As Exception
            resultadoExportacao = ex.ToString
        End Try
    End Function

    Private Sub ProgressBarValueChanged(sender As Object, e As TaskBar.MProgressValueEventArgs)

    End Sub
    Private Sub DataReceived(sender As Object, e As TaskBar.MDataReceivedEventArgs)

    End Sub
    Private Sub EnviaCandidaturas()
        resultadoExportacao = Gerador.ProcessarEEnviarCandidaturasXLSX(PBar, caminhoFicheiro)
    End Sub

    Private Sub FinalizaTarefa(sender As Object, e As EventArgs)
        ' The result is shown modally before the upload, and the dialog is disposed once it
        ' closes.
        Using jerros = New JErrosProgressBar()
            jerros.SetTitulo("RESULTADO DO ENVIO")
            jerros.Erro = resultadoExportacao
            jerros.PopulateForm()
            jerros.ShowDialog()
        End Using

        ' upload xlsx
        Try
            ' Upload errors are swallowed, so the form still closes and the event is still raised.
            Centralmatriculas.CentralCandidaturasService.EnviaFicheiro(AnoCurricular, Me.BuildZip())
        Catch ex As Exception

        End Try

        Me.Close()
        Me.Dispose()
        RaiseEvent CandidaturasImportadas()
    End Sub

    Private Function BuildZip() As Byte()
        Dim ret As Byte()
        Using ms As New MemoryStream(System.IO.File.ReadAllBytes(caminhoFicheiro))

            ' The file's bytes are packed as a single entry named xlsx.xlsx.
            Dim lst As List(Of MemoryStream) = {ms}.ToList()
            Dim names As List(Of String) = {"xlsx.xlsx"}.ToList()
            ret = Zip.CompressStreamsToByteArray(lst, names)
        End Using

        Return ret
    End Function

End Class
