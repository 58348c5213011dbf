Imports MilaLia.Core.Extensions.Data

Namespace DAL
    Partial Public Class ProvasRecuperacaoService

        ''' <summary>
        ''' The id of the season's calendar row of a module of a subject; 0 when the exam has no
        ''' calendar row (never scheduled).
        ''' </summary>
        Public Function DAIDCalendarioProvaRecuperacao(IDEpoca As Int32, IDDisciplina As Int32, IDModulo As Int32) As Int32
            Return DB.Select(CalendarioEpocaRecuperacao.Columns.Pk_CalendarioEpocaRecuperacao) _
                .From(CalendarioEpocaRecuperacao.Schema) _
                .Where(CalendarioEpocaRecuperacao.Columns.Fk_EpocaRecuperacao).IsEqualTo(IDEpoca) _
                .And(CalendarioEpocaRecuperacao.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
                .And(CalendarioEpocaRecuperacao.Columns.Fk_Modulo).IsEqualTo(IDModulo) _
                .ExecuteScalar(Of Int32)
        End Function

        ''' <summary>
        ''' The students enrolled in the season's exam of a module under any of the subjects (a
        ''' module shared by several subjects is one exam). AnoCurricular123 only names the course
        ''' years (UtilService.GetDescricaoAnoCurricular); these rows carry no year, so it changes nothing here.
        ''' </summary>
        Public Function DaListaAlunosClassificacaoProvaRecuperacao(IDEpoca As Int32, LIDDisciplinas As List(Of Int32), IDModulo As Int32, AnoCurricular123 As Boolean) As List(Of AlunoProvaRecuperacao)
            Dim lista As New List(Of AlunoProvaRecuperacao)
            For Each IDDisciplina In LIDDisciplinas.Distinct
                lista.AddRange(DaListaAlunosClassificacaoProvaRecuperacao(IDEpoca, IDDisciplina, IDModulo))
            Next
            Return lista.OrderBy(Function(x) x.FK_Aluno).ToList
        End Function

    End Class
End Namespace
