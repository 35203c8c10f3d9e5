' Stand-in for the maker's EnsinoBasico candidate-list report buttons (the common part of MLR and MLC).
' Same shape as the project's own MLIM: Print(send) builds the pages (warning when there are none), asks for the
' format (PrePrint), then adds and publishes them in the background (ASyncTask, ButtonTelerik) and raises
' PodesImprimir with the document in PDF.
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarSisoDal.CentralCandidaturas

Namespace EnsinoBasico

    Public MustInherit Class BotaoListaCandidatos
        Inherits ButtonTelerik
        Implements IAmReportButton

        Private _send As Boolean = True
        Private _pdf As Byte()
        Private _paginas As List(Of Global.Telerik.Reporting.Report)
        Public Extensao As String
        Public tipoFicheiro As DownloadContentType
        Public Event PodesImprimir()

        Protected ReadOnly Candidaturas As List(Of CandidaturaCab)
        Protected ReadOnly CodAgrupamento As Integer
        Protected ReadOnly NomeAno As String

        Protected Sub New(codigo As String, nomeExtenso As String, l As List(Of CandidaturaCab), codAgrupamento As Integer, nomeAno As String)
            ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, codigo)
            ButtonToolTip = nomeExtenso
            Candidaturas = If(l, New List(Of CandidaturaCab))
            Me.CodAgrupamento = codAgrupamento
            Me.NomeAno = nomeAno
        End Sub

        ''' <summary>The pages of the list, in order: each a title and a DataTable of rows.</summary>
        Protected MustOverride Function Paginas() As List(Of Global.Telerik.Reporting.Report)

        ''' <summary>Nothing until the document has been published.</summary>
        Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
            Get
                Return _pdf
            End Get
        End Property

        Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
            Get
                Return ButtonToolTip
            End Get
        End Property

        Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
            Get
                Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, ButtonText)
            End Get
        End Property

        Public ReadOnly Property NiveisEnsino As Global.InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
            Get
                Return New Global.InovarServices.EnsinoBasico.NivelEnsino() {
                    Global.InovarServices.EnsinoBasico.NivelEnsino.PRE, Global.InovarServices.EnsinoBasico.NivelEnsino.ES,
                    Global.InovarServices.EnsinoBasico.NivelEnsino.PR, Global.InovarServices.EnsinoBasico.NivelEnsino.S3C}
            End Get
        End Property

        ''' <summary>All False: the rows come from the list handed to the constructor.</summary>
        Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
            Get
                Dim needed As New Dictionary(Of ReportDataNeeded, Boolean)
                For Each e As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                    needed(e) = False
                Next
                Return needed
            End Get
        End Property

        ''' <summary>Warns and stops when the list has no row; otherwise opens PrePrint.</summary>
        Public Sub Print(send As Boolean)
            _send = send
            _paginas = Paginas()
            If _paginas.Count = 0 Then
                MyMsg.W("Não existem candidatos para listar.")
                Return
            End If
            PrePrint.Open(AddressOf StartPrint, {PrePrint.Opcao.TOP_DownloadBouncer})
        End Sub

        Private Sub StartPrint(data As PrePrintDTO)
            tipoFicheiro = data.Formato
            Extensao = data.Extensao
            Dim task = New ASyncTask(300, "", Nothing)
            task.Run(AddressOf Imprime, AddressOf Final)
        End Sub

        Private Sub Imprime()
            For Each p In _paginas
                AddPage(p, tipoFicheiro)
                p.Dispose()
            Next
            _pdf = Publish(_send, tipoFicheiro, Extensao, "", False)
        End Sub

        Private Sub Final()
            RaiseEvent PodesImprimir()
        End Sub

        ''' <summary>A page of the list: its title and an empty DataTable with these column names.</summary>
        Protected Shared Function NovaPagina(titulo As String, colunas As IEnumerable(Of String)) As Global.Telerik.Reporting.Report
            Dim dt As New DataTable
            For Each c In colunas
                dt.Columns.Add(c, GetType(String))
            Next
            Return New Global.Telerik.Reporting.Report With {.DocumentName = titulo, .DataSource = dt}
        End Function

        ''' <summary>Preference as the project writes it: 1 gives "1.ª".</summary>
        Protected Shared Function Preferencia(l As CandidaturaLinha) As String
            Return l.OrdemPreferencia & ".ª"
        End Function

        ''' <summary>The school's name, or "Escola" and its code when the line has no name.</summary>
        Protected Shared Function NomeEscola(l As CandidaturaLinha) As String
            Return If(String.IsNullOrWhiteSpace(l.NomeEscola), "Escola " & l.CodigoEscola, l.NomeEscola.Trim)
        End Function

        ''' <summary>Process number, empty when the pupil has none (0).</summary>
        Protected Shared Function Processo(c As CandidaturaCab) As String
            Return If(c.Processo > 0, c.Processo.ToString, "")
        End Function
    End Class

End Namespace
