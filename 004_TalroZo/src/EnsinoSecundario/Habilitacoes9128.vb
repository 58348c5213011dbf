' Two shared lookups over secondary qualification records. One returns a student's qualifications
' whose internal course code is 9128; the other returns the grade rows stored under a single
' qualification, so ids from the first can feed the second.
Imports InovarDal
Imports InovarDal.DALIDENT

Namespace EnsinoSecundario
Public Class Habilitacoes9128
    Public Shared Function GetHabilitacoesAluno(idAluno As Integer) As List(Of HabilitacoesSecundario)
        Return DB.Select().From(Tables.HabilitacoesSecundario).Where(HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno).And(HabilitacoesSecundario.Columns.CodigoInternoCurso).IsEqualTo(9128).ExecuteAsCollection(Of HabilitacoesSecundarioCollection).GetList
    End Function

    Public Shared Function GetDisciplinasHabilitacao(idHabilitacacao As Integer) As List(Of HabilitacoesSecundarioNota)
        Dim disciplinas9128 As List(Of HabilitacoesSecundarioNota) = _
      New HabilitacoesSecundarioNotaCollection().Where(HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, idHabilitacacao).Load.GetList

        Return disciplinas9128
    End Function
End Class

End Namespace
