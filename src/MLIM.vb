' Builds a downloadable report of inter-municipal applications from the controller given to the
' constructor, adding the incoming list and then the outgoing list as report pages. Print(send)
' records whether to send, and warns and stops when both lists are empty; otherwise it opens the
' pre-print dialog. The dialog's callback stores the chosen format and extension and starts a
' background task, which fills the pages, publishes the result into the PDF property and then
' raises PodesImprimir. Listeners should read PDF only after that event.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports EnsinoBasico
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports Relatorios.Alunos
Imports InovarSisoDal
Imports InovarSisoDal.CentralCandidaturas
Imports InovarServices
Imports InovarMais.Core

Public CLass MLIM
    Inherits ButtonTelerik
    Implements EnsinoBasico.IAmReportButton

    ''' <summary>
    ''' Passed to Publish in Imprime; only Print(send) changes it, before the dialog opens.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Stays Nothing until Imprime has published.
    ''' </summary>
    Dim _pdf As Byte()
    Public Extensao As String
    Public tipoFicheiro As DownloadContentType
    Public Event PodesImprimir()
    Private InterMunicipalCtrl As CandidaturasInterMunicipaisController
    Public Sub New(_InterMunicipalCtrl As CandidaturasInterMunicipaisController)
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "MLIM")
        ButtonToolTip = "Lista de candidatos com candidaturas inter municipais "
        InterMunicipalCtrl = _InterMunicipalCtrl
    End Sub

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements EnsinoBasico.IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements EnsinoBasico.IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean)
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements EnsinoBasico.IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.PRE, InovarServices.EnsinoBasico.NivelEnsino.ES, InovarServices.EnsinoBasico.NivelEnsino.PR, InovarServices.EnsinoBasico.NivelEnsino.S3C}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements EnsinoBasico.IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value is mapped to False, so this report asks for none of
            ' that data; the loop keeps the map complete if the enum gains members.
            Dim needed As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each e In [Enum].GetValues(GetType(ReportDataNeeded))
                needed.Item(CInt(e)) = False
            Next
            Return needed
        End Get
    End Property

    Private Sub Print()
        ' The warning appears only when both lists are null or empty; one non-empty list is enough
        ' to go on.
        If InterMunicipalCtrl.CandidaturasDeFora Is Nothing OrElse InterMunicipalCtrl.CandidaturasDeFora.Count = 0 Then
            If InterMunicipalCtrl.CandidaturasParaFora Is Nothing OrElse InterMunicipalCtrl.CandidaturasParaFora.Count = 0 Then
                MyMsg.W("Não existem candidaturas intermunicipais para listar.")
                Return
            End If
        End If
        Dim ops As PrePrint.Opcao() = {PrePrint.Opcao.TOP_DownloadBouncer}

        ' StartPrint runs only after the user confirms the dialog, receiving the chosen format.
        PrePrint.Open(AddressOf StartPrint, ops)
    End Sub
    Private Sub StartPrint(data As PrePrintDTO)
        tipoFicheiro = data.Formato
        Extensao = data.Extensao
        ' Imprime is passed as the work and Final as the completion step, so the event follows the
        ' publishing.
        Dim task = New EnsinoBasico.ASyncTask(300, "", Nothing)
        task.Run(AddressOf Imprime, AddressOf Final)
    End Sub

    Private Sub Imprime()
        ' Incoming applications are added before outgoing ones, which sets the page order in the
        ' published file.
        PrintEntradas()
        PrintSaidas()
        _pdf = Publish(_send, tipoFicheiro, Extensao, "", False)
    End Sub

    Private Sub Final()
        RaiseEvent PodesImprimir()
    End Sub

    Private Sub PrintEntradas()
        PrintRelatorio(InterMunicipalCtrl.CandidaturasDeFora, False)
    End Sub

    Private Sub PrintSaidas()
        PrintRelatorio(InterMunicipalCtrl.CandidaturasParaFora, True)
    End Sub

    ''' <summary>
    ''' Rows are sorted by the other agrupamento and then by student name, and six fields are copied
    ''' into each. The saida flag tells the report which direction it lists. Using disposes the
    ''' report once AddPage has taken it.
    ''' </summary>
    Private Sub PrintRelatorio(linhas As List(Of CandidaturasInterMunicipais), saida As Boolean)
        Using rpt As New ListaDeCandidaturasInterMunicipais
            Dim lst As New List(Of ListaDeCandidaturasInterMunicipais.Formula)
            For Each l As CandidaturasInterMunicipais In linhas.OrderBy(Function(x) x.AgrupamentoFora).ThenBy(Function(x) x.NomeAluno)
                Dim item As New ListaDeCandidaturasInterMunicipais.Formula
                item.MunicipioFora = l.MunicipioFora
                item.AgrupamentoFora = l.AgrupamentoFora
                item.NomeAluno = l.NomeAluno
                item.NomeEncarregado = l.NomeEncarregado
                item.NrsIdetificacao = l.NrsIdetificacao
                item.OrdemPreferencia = l.OrdemPreferencia
                lst.Add(item)
            Next
            rpt.SetFormula(lst, saida)
            AddPage(rpt, tipoFicheiro)
        End Using
    End Sub
    Private Function RemoveMunicipio(textoATratar As String) As String
        ' Cuts at the last comma, so "EB Centro, Vila" gives "EB Centro". Text with no comma, or
        ' with a comma only at position 0, comes back unchanged.
        Dim ind = textoATratar.LastIndexOf(",")
        Dim rtn As String = textoATratar
        If ind > 0 Then
            rtn = textoATratar.Substring(0, ind)
        End If
        Return rtn
    End Function
    Private Function ConverteNomeEscola(nomeDaEscola As String) As String
        nomeDaEscola = nomeDaEscola.Replace("Jardim de Infância", "JI")
        ' This must run before the "Escola Básica" replacement. Otherwise "Escola Básica e
        ' Secundária" would become "EB e Secundária" and never reach EBS.
        nomeDaEscola = nomeDaEscola.Replace("Escola Básica e Secundária", "EBS")
        nomeDaEscola = nomeDaEscola.Replace("Escola Básica", "EB")
        nomeDaEscola = nomeDaEscola.Replace("Escola Secundária", "ES")
        nomeDaEscola = RemoveMunicipio(nomeDaEscola)
        Return nomeDaEscola
    End Function
End Class
