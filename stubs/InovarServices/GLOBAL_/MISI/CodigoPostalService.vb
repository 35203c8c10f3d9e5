' Stand-in for the maker's InovarServices library (GLOBAL_.MISI): postal codes (T_Codigos_Postais) read once and kept.
Imports InovarMais.Core
Imports InovarMais.Core.[Shared]

Namespace InovarServices.GLOBAL_.MISI

    Public Class CodigoPostalService

        ''' <summary>A postal code: four digits, three digits and the locality.</summary>
        Public Class CodigoPostal
            Public Property Codigo4Dig As String = ""
            Public Property Codigo3Dig As String = ""
            Public Property Localidade As String = ""
        End Class

        ''' <summary>Looks postal codes up by id, each id read from the database once per loader.</summary>
        Public Class CachedLoader
            Private ReadOnly lidos As New Dictionary(Of Integer, CodigoPostal)

            ''' <summary>The postal code with that id; one with empty texts when there is none (id 0 included).</summary>
            Public Function GetCodigoPostal(id As Integer) As CodigoPostal
                Dim cp As CodigoPostal = Nothing
                If lidos.TryGetValue(id, cp) Then Return cp
                cp = New CodigoPostal()
                Dim dt = SQL.QP(BdItem.Misi, "SELECT Codigo, CP3, Localidade FROM T_Codigos_Postais WHERE PK_CodigoPostal = @p0", id)
                If dt.Rows.Count > 0 Then
                    cp.Codigo4Dig = Texto(dt.Rows(0)("Codigo"))
                    cp.Codigo3Dig = Texto(dt.Rows(0)("CP3"))
                    cp.Localidade = Texto(dt.Rows(0)("Localidade"))
                End If
                lidos(id) = cp
                Return cp
            End Function
        End Class

    End Class

End Namespace
