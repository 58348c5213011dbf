Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace EnsinoSecundario
    Partial Public Class ExamesSecundarioService

        ''' <summary>
        ''' The student's national exams of a school year, one entry per exam and subject, with the
        ''' grades of each phase (ExameSecundario joined to its subject as GetExamesParaTermos joins it).
        ''' Exams taken for admission only (Ingresso) are included and flagged.
        ''' </summary>
        Public Function DaExamesDoAluno(idAluno As Integer, anoLectivo As Integer) As List(Of DTODisciplinaParaExame)
            Dim sqlExames As String =
"SELECT " & Tables.ExameSecundario & ".*, " &
DisciplinaENE.Fk_DisciplinaColumn.QualifiedName & " AS IdDisciplina, " &
DisciplinaENE.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " AS IdGrupo, " &
DisciplinaENE.Fk_TipoDisciplinaColumn.QualifiedName & " AS IdTipo " &
" FROM " & Tables.ExameSecundario &
" JOIN " & Tables.LigacaoExameDisciplinaENE & " ON " & ExameSecundario.CodExameColumn.QualifiedName & " = " & LigacaoExameDisciplinaENE.CodExameColumn.QualifiedName &
" JOIN " & Tables.DisciplinaENE & " ON " & LigacaoExameDisciplinaENE.Fk_DisciplinaENESColumn.QualifiedName & " = " & DisciplinaENE.Pk_DisciplinaEnesColumn.QualifiedName &
" WHERE " & ExameSecundario.Fk_AlunoColumn.QualifiedName & " = @idAluno AND " & ExameSecundario.AnoLectivoColumn.QualifiedName & " = @anoLectivo"

            Dim dt = SQL.Q(BdItem.Secundario, sqlExames, SQL.Parameter(Of Integer)("idAluno", idAluno), SQL.Parameter(Of Integer)("anoLectivo", anoLectivo))
            Return JuntaFasesPorExame(dt.Rows.Cast(Of DataRow))
        End Function

        ''' <summary>
        ''' Folds the per-phase exam rows into one entry per exam code and subject (group, type): each
        ''' phase's exam, reappraisal, other and final grades go to its 1F/2F/3F fields; Fase is the
        ''' latest phase present.
        ''' </summary>
        Public Shared Function JuntaFasesPorExame(linhas As IEnumerable(Of DataRow)) As List(Of DTODisciplinaParaExame)
            Dim result As New List(Of DTODisciplinaParaExame)
            Dim grupos = linhas.GroupBy(Function(r) Tuple.Create(r.Try(Of String)(ExameSecundario.Columns.CodExame, ""), r.Try(Of Integer)("IdDisciplina", 0),
                                                                 r.Try(Of Integer)("IdGrupo", 0), r.Try(Of Integer)("IdTipo", 0)))
            For Each g In grupos
                Dim porFase = Function(f As Integer) g.FirstOrDefault(Function(r) r.Try(Of Integer)(ExameSecundario.Columns.Fase, 1) = f)
                Dim campo = Function(r As DataRow, col As String) If(r Is Nothing, "", r.Try(Of String)(col, ""))
                Dim f1 = porFase(1), f2 = porFase(2), f3 = porFase(3)
                Dim primeira = g.First()
                ' Ingresso is a text column; GetExamesParaTermos counts it unset when null or 0.
                Dim ingresso = g.Any(Function(r) Not {"", "0"}.Contains(r.Try(Of String)(ExameSecundario.Columns.Ingresso, "").Trim()))
                result.Add(New DTODisciplinaParaExame(g.Key.Item1, "", campo(primeira, ExameSecundario.Columns.CodDisciplina), "", "",
                                                      campo(f1, ExameSecundario.Columns.ExameValores), campo(f1, ExameSecundario.Columns.Reapreciação), campo(f1, ExameSecundario.Columns.Outras), campo(f1, ExameSecundario.Columns.Final),
                                                      campo(f2, ExameSecundario.Columns.ExameValores), campo(f2, ExameSecundario.Columns.Reapreciação), campo(f2, ExameSecundario.Columns.Outras), campo(f2, ExameSecundario.Columns.Final),
                                                      "", g.Key.Item2, g.Key.Item3, g.Key.Item4, ingresso, primeira.Try(Of Integer)(ExameSecundario.Columns.Pk_ExameSecundario, 0),
                                                      campo(f3, ExameSecundario.Columns.ExameValores), campo(f3, ExameSecundario.Columns.Reapreciação), campo(f3, ExameSecundario.Columns.Outras), campo(f3, ExameSecundario.Columns.Final),
                                                      g.Max(Function(r) r.Try(Of Integer)(ExameSecundario.Columns.Fase, 1))))
            Next
            Return result
        End Function

    End Class
End Namespace
