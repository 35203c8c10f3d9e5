' Stand-in for the maker's InovarSisoDal library: the municipality's own records of candidaturas (SISO) and their
' service. There is no SISO database here, so the records are kept in memory for the running process.
Namespace InovarSisoDal.CentralCandidaturas

    Public Class Candidatura
        Public Property Id As Integer
        Public Property IdAluno As Integer
        Public Property AnoLetivo As Integer
        Public Property Linhas As New List(Of CandidaturaLinha)
    End Class

    Public Class MunicipioSISOService

        Private Shared ReadOnly Registos As New List(Of Candidatura)

        ' The pupils with more than one candidatura in the year.
        Public Shared Function GetAlunosComCandidaturasEmDuplicado(anoLetivo As Integer) As List(Of Integer)
            Return Registos.Where(Function(c) c.AnoLetivo = anoLetivo).GroupBy(Function(c) c.IdAluno).
                Where(Function(g) g.Count() > 1).Select(Function(g) g.Key).ToList()
        End Function

        Public Shared Function GetRegistosAlunos(anoLetivo As Integer, idAluno As Integer) As List(Of Candidatura)
            Return Registos.Where(Function(c) c.AnoLetivo = anoLetivo AndAlso c.IdAluno = idAluno).ToList()
        End Function

        ' Adds the candidatura, or replaces the record with its Id.
        Public Shared Sub Save(candidatura As Candidatura)
            SyncLock Registos
                If candidatura.Id = 0 Then candidatura.Id = If(Registos.Count = 0, 1, Registos.Max(Function(c) c.Id) + 1)
                Registos.RemoveAll(Function(c) c.Id = candidatura.Id)
                Registos.Add(candidatura)
            End SyncLock
        End Sub

        Public Shared Sub Delete(candidatura As Candidatura)
            SyncLock Registos
                Registos.RemoveAll(Function(c) c.Id = candidatura.Id)
            End SyncLock
        End Sub

    End Class

End Namespace
