' Looks up EFA class data: the identity records of the students enrolled in a class, and one
' student's absences in that class.
Imports System.Data.SqlClient
Imports InovarDal.DALIDENT
Imports InovarDal
Imports MilaLia.Core

Namespace EducacaoFormacaoAdultos
Public Class ConsultaService

    Public Function DaListaAlunosTurma(idTurma As Integer) As IdentAlunoCollection

        Dim oMatriculas = DataAcessFactorys.EFAFactory.GetMatriculasTurma(idTurma)

        ' Student ids come from the class enrolments, with duplicates removed. When there are
        ' none, an empty collection is returned without running the IN query.
        Dim oListaAlunos As List(Of Integer) = oMatriculas.Select(Function(x) x.IdAluno).Distinct.ToList
        If oListaAlunos.Count = 0 Then Return New IdentAlunoCollection()

        Dim oColIdentAluno = DB.Select.From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(oListaAlunos).ExecuteAsCollection(Of IdentAlunoCollection)()

        Return oColIdentAluno

    End Function

    ''' <summary>
    ''' The result has the columns Inicio, Fim, Data and HorasAusencia, one row per absence that
    ''' joins a session summary, filtered by student and class through parameters.
    ''' </summary>
    Public Function DaAusenciasDoAluno(idAluno As Integer, idTurma As Integer) As DataTable

        Dim oUtils As New GLOBAL_.UtilService
        Dim consulta As String = "select Inicio, Fim, Data, HorasAusencia from EFA_Sumario s join EFA_SumarioAusencia a on s.Id = a.IdSumario" &
                            " where IdAluno = @idAluno and IdTurma = @idTurma"

        Return SQL.Q(MilaLia.Core.Shared.BdItem.Schools, consulta, SQL.Parameter("idAluno", idAluno), SQL.Parameter("idTurma", idTurma))

    End Function


End Class
End Namespace
