' Stand-in for the maker's EnsinoBasico report button (ButtonTelerik), which in the original gathered
' Telerik report pages and rendered them. The renderer is not rebuilt: each page added is kept as its
' title and its rows, and Publish writes them out as one plain CSV document (the format PrePrint offers).
Imports System.Text
Imports InovarMais.Core
Imports InovarMais.Core.Shared

Namespace EnsinoBasico

    Public Class ButtonTelerik
        Inherits Gizmox.WebGUI.Forms.Button

        ''' <summary>The pages added since the last Publish: title and a copy of the rows.</summary>
        Private ReadOnly _paginas As New List(Of KeyValuePair(Of String, DataTable))

        Public Property ButtonText As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property

        Public Property ButtonToolTip As String

        ''' <summary>
        ''' Adds one page: the report's DocumentName and the rows of its DataSource (a DataTable). The rows
        ''' are copied, so the report can be disposed right after.
        ''' </summary>
        Public Sub AddPage(report As Global.Telerik.Reporting.Report, tipo As DownloadContentType)
            Dim dt = TryCast(report.DataSource, DataTable)
            If dt Is Nothing Then Throw New ArgumentException("O relatório não tem dados (DataSource deve ser uma DataTable).")
            _paginas.Add(New KeyValuePair(Of String, DataTable)(report.DocumentName, dt.Copy()))
        End Sub

        ''' <summary>
        ''' Writes every page added since the last call into one document and returns its bytes; the pages
        ''' are then cleared. Only CSV (".csv", the one format PrePrint offers) is produced: UTF-8 with BOM,
        ''' fields separated by ";". Each page is its title line, its header line, its rows, and a blank line.
        ''' The stand-in never downloads by itself (send), and does not use the last two arguments (every
        ''' caller passes "" and False).
        ''' </summary>
        Public Function Publish(send As Boolean, tipo As DownloadContentType, extensao As String, texto As String, opcao As Boolean) As Byte()
            If Not String.Equals(extensao, PrePrint.ExtensaoCsv, StringComparison.OrdinalIgnoreCase) Then
                Throw New NotSupportedException("Formato de impressão não disponível: " & extensao)
            End If

            Dim sb As New StringBuilder
            For Each pagina In _paginas
                sb.Append(Campo(pagina.Key)).Append(vbCrLf)
                Dim dt = pagina.Value
                sb.Append(String.Join(";", dt.Columns.Cast(Of DataColumn).Select(Function(c) Campo(c.ColumnName)))).Append(vbCrLf)
                For Each row As DataRow In dt.Rows
                    sb.Append(String.Join(";", row.ItemArray.Select(Function(v) Campo(If(IsDBNull(v) OrElse v Is Nothing, "", v.ToString))))).Append(vbCrLf)
                Next
                sb.Append(vbCrLf)
            Next
            _paginas.Clear()

            Dim enc As New UTF8Encoding(True)
            Return enc.GetPreamble().Concat(enc.GetBytes(sb.ToString)).ToArray()
        End Function

        ''' <summary>A CSV field: quoted (with inner quotes doubled) when it holds ";", a quote or a line break.</summary>
        Private Shared Function Campo(valor As String) As String
            If valor Is Nothing Then Return ""
            If valor.IndexOfAny({";"c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return valor
            Return """" & valor.Replace("""", """""") & """"
        End Function
    End Class

End Namespace
