Namespace Global.InovarSisoDal.CentralCandidaturas
    ''' <summary>The renewal applications (Candidatura) kept in the SISO document store of the GLOBAL database.</summary>
    Public NotInheritable Class MunicipioSISOService
        Private Sub New()
        End Sub

        ''' <summary>Stores a new application, or replaces the stored one with the same Id, and returns it.</summary>
        Public Shared Function Save(candidatura As Candidatura) As Candidatura
            Using session = TalroZo.GLOBAL_.DBSiso.GetSession()
                If candidatura.Id = 0 Then
                    session.Insert(candidatura)
                Else
                    session.Update(candidatura)
                End If
            End Using
            Return candidatura
        End Function

        Public Shared Sub Delete(candidatura As Candidatura)
            Dim id = candidatura.Id
            Using session = TalroZo.GLOBAL_.DBSiso.GetSession()
                session.DeleteByQuery(Of Candidatura)(Function(c) c.Id = id)
            End Using
        End Sub

        ''' <summary>The applications of the school year of one student.</summary>
        Public Shared Function GetRegistosAlunos(anoLetivo As Integer, pkAluno As Integer) As List(Of Candidatura)
            Using session = TalroZo.GLOBAL_.DBSiso.GetSession()
                Return session.Query(Of Candidatura)().Where(Function(c) c.AnoLetivo = anoLetivo AndAlso c.PKAluno = pkAluno).ToList()
            End Using
        End Function

        ''' <summary>The students with more than one application in the school year.</summary>
        Public Shared Function GetAlunosComCandidaturasEmDuplicado(anoLetivo As Integer) As List(Of Integer)
            Using session = TalroZo.GLOBAL_.DBSiso.GetSession()
                Dim candidaturas = session.Query(Of Candidatura)().Where(Function(c) c.AnoLetivo = anoLetivo).ToList()
                Return candidaturas.GroupBy(Function(c) c.PKAluno).Where(Function(g) g.Count() > 1).Select(Function(g) g.Key).ToList()
            End Using
        End Function
    End Class
End Namespace
