' Stand-in for the maker's ManageExcel library: reads the first sheet of an Excel workbook (.xlsx) into a
' DataTable, through the MiniExcel package.
Imports System.Globalization
Imports MiniExcelLibs

Namespace ManageExcel

    Public NotInheritable Class Extensions

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The first sheet of the .xlsx file: its first row gives the column names (e.g. "N Processo",
        ''' "Nr de Documento"), each further row becomes a row. Every cell comes as text (String columns, the
        ''' callers convert): whole numbers without decimals ("123456789"), other numbers in invariant form
        ''' ("12.5"), dates as yyyy-MM-dd (with HH:mm:ss when they have a time); empty cells are null.
        ''' </summary>
        Public Shared Function ExportFirstSheetToDataTable(path As String) As DataTable
            Dim lida As DataTable = MiniExcel.QueryAsDataTable(path, useHeaderRow:=True)
            Dim tabela As New DataTable(lida.TableName)
            For Each c As DataColumn In lida.Columns
                tabela.Columns.Add(c.ColumnName, GetType(String))
            Next
            For Each linha As DataRow In lida.Rows
                Dim nova = tabela.NewRow()
                For i = 0 To lida.Columns.Count - 1
                    nova(i) = ComoTexto(linha(i))
                Next
                tabela.Rows.Add(nova)
            Next
            tabela.AcceptChanges()
            Return tabela
        End Function

        Private Shared Function ComoTexto(valor As Object) As Object
            If valor Is Nothing OrElse TypeOf valor Is DBNull Then Return DBNull.Value
            If TypeOf valor Is DateTime Then
                Dim d = DirectCast(valor, DateTime)
                Return d.ToString(If(d.TimeOfDay = TimeSpan.Zero, "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"), CultureInfo.InvariantCulture)
            End If
            If TypeOf valor Is Double Then
                Dim n = DirectCast(valor, Double)
                If n = Math.Truncate(n) AndAlso Math.Abs(n) < 1.0E+15 Then Return CLng(n).ToString(CultureInfo.InvariantCulture)
                Return n.ToString("R", CultureInfo.InvariantCulture)
            End If
            Dim texto = Convert.ToString(valor, CultureInfo.InvariantCulture)
            Return If(texto = "", CObj(DBNull.Value), texto)
        End Function

    End Class

End Namespace
