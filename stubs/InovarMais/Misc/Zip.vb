' Stand-in for the maker's InovarMais.Core library: Zip, a zip archive built in memory.
Imports System.IO
Imports System.IO.Compression

Namespace InovarMais.Core

    Public NotInheritable Class Zip

        Private Sub New()
        End Sub

        ''' <summary>A zip archive holding one entry per stream (its whole content), named by the name at the same position.</summary>
        Public Shared Function CompressStreamsToByteArray(streams As List(Of MemoryStream), names As List(Of String)) As Byte()
            If streams Is Nothing Then Throw New ArgumentNullException(NameOf(streams))
            If names Is Nothing OrElse names.Count <> streams.Count Then
                Throw New ArgumentException("There must be one name per stream.", NameOf(names))
            End If
            Using destino As New MemoryStream()
                Using arquivo As New ZipArchive(destino, ZipArchiveMode.Create, True)
                    For i = 0 To streams.Count - 1
                        Dim entrada = arquivo.CreateEntry(names(i), CompressionLevel.Optimal)
                        Using escrita = entrada.Open()
                            Dim conteudo = streams(i).ToArray()
                            escrita.Write(conteudo, 0, conteudo.Length)
                        End Using
                    Next
                End Using
                Return destino.ToArray()
            End Using
        End Function

    End Class

End Namespace
