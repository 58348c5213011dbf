Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace EnsinoBasico

Partial Public Class MatriculasNovoLayoutService

    ''' <summary>
    ''' A student's grade, alinea and synthesis of a term (periodo 1 to 3) in each subject given as
    ''' (subject, option group): one entry per subject, in the order given, also where there is no
    ''' grade. The enrolment line's grade row gives them; a curriculum addition of the subject replaces
    ''' its grade and alinea. excluiNF leaves out the lines the student does not attend (situation 5).
    ''' </summary>
    Public Function DaNotasAlineasSinteseDoAlunoEDisciplinas(pkMatricula As Integer, disciplinas As IEnumerable(Of Tuple(Of Integer, Integer)), periodo As Integer, excluiNF As Boolean) As List(Of DTONotaAlineaSinteseAlunoDisciplina)
        Return DaNotasAlineasSintese(0, pkMatricula, disciplinas, periodo, excluiNF, False)
    End Function

    ''' <summary>
    ''' The same from the mid-term (intercalar) grades of the term, of the enrolment's lines in the
    ''' class, and the additions' mid-term grades; PK_LinhaMatriculaNota holds the mid-term grade row.
    ''' </summary>
    Public Function DaNotasAlineasSinteseDoAlunoEDisciplinasIntercalar(pkTurma As Integer, pkMatricula As Integer, disciplinas As IEnumerable(Of Tuple(Of Integer, Integer)), periodo As Integer, excluiNF As Boolean) As List(Of DTONotaAlineaSinteseAlunoDisciplina)
        Return DaNotasAlineasSintese(pkTurma, pkMatricula, disciplinas, periodo, excluiNF, True)
    End Function

    Private Function DaNotasAlineasSintese(pkTurma As Integer, pkMatricula As Integer, disciplinas As IEnumerable(Of Tuple(Of Integer, Integer)), periodo As Integer, excluiNF As Boolean, intercalar As Boolean) As List(Of DTONotaAlineaSinteseAlunoDisciplina)
        Dim chaves = disciplinas.ToList()
        If chaves.Count = 0 Then Return New List(Of DTONotaAlineaSinteseAlunoDisciplina)
        Dim idsDisciplinas = chaves.Select(Function(x) x.Item1).Distinct().ToList()
        Dim comNotas As Boolean = periodo >= 1 AndAlso periodo <= 3

        ' The mid-term grade rows have the columns of the term's ones, in their own table.
        Dim tabela = If(intercalar, Tables.LinhaMatriculaNotasIntercalare, Tables.LinhaMatriculaNota)
        Dim campos As New List(Of String) From {
            MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina",
            MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
            LinhaMatricula.Columns.Fk_SituacaoMatricula & " Fk_SituacaoMatricula",
            If(intercalar, LinhaMatriculaNotasIntercalare.Columns.Pk_LinhaMatriculaNotasIntercalares, LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota) & " Pk_LinhaMatriculaNota"}
        If comNotas Then
            Dim p = tabela & ".Nota" & periodo & "P"
            campos.AddRange({p & " Nota", p & "Descricao NotaDescricao", p & "Positiva NotaPositiva", p & "Fantasia NotaFantasia",
                             tabela & ".FK_Alinea" & periodo & "Periodo Fk_Alinea", tabela & ".Sintese" & periodo & "Periodo Sintese"})
        End If
        Dim q = DB.Select(campos.ToArray()).From(LinhaMatricula.Schema).
            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
            InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
            InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn)
        If intercalar Then
            q = q.LeftOuterJoin(LinhaMatriculaNotasIntercalare.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn)
        Else
            q = q.LeftOuterJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn)
        End If
        q = q.Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
            And(MatrizCurricular.Columns.Fk_Disciplina).In(idsDisciplinas)
        If pkTurma > 0 Then q = q.And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma)
        If excluiNF Then q = q.And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5)
        Dim linhas As DataTable = q.ExecuteDataSet().Tables(0)

        Dim adicoes As DataTable = Nothing
        If comNotas Then
            ' An addition keeps its mid-term grade beside the term's (Nota1PIntercalar, ...,
            ' FK_Alinea1PeriodoIntercalar).
            Dim n = Tables.AdicaoCurriculoAluno & ".Nota" & periodo & "P" & If(intercalar, "Intercalar", "")
            Dim a = Tables.AdicaoCurriculoAluno & ".FK_Alinea" & periodo & "Periodo" & If(intercalar, "Intercalar", "")
            adicoes = DB.Select(AdicaoCurriculoAluno.Columns.Fk_Disciplina & " Fk_Disciplina", n & " Nota", n & "Descricao NotaDescricao", n & "Positiva NotaPositiva", a & " Fk_Alinea").
                From(AdicaoCurriculoAluno.Schema).
                Where(AdicaoCurriculoAluno.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                And(AdicaoCurriculoAluno.Columns.Fk_Disciplina).In(idsDisciplinas).
                ExecuteDataSet().Tables(0)
        End If

        Dim idsAlineas = linhas.Rows.Cast(Of DataRow).Concat(If(adicoes Is Nothing, Enumerable.Empty(Of DataRow), adicoes.Rows.Cast(Of DataRow))).
            Select(Function(r) r.Try("Fk_Alinea", 0)).Where(Function(x) x > 0).Distinct().ToList()
        Dim alineas = UtilService.HashAvaliacaoAlineas(idsAlineas).ToDictionary(Function(x) x.Key, Function(x) Tuple.Create(x.Value.Valor, x.Value.Descricao))

        Return ConstroiNotasAlineasSintese(chaves, linhas, adicoes, alineas)
    End Function

    ''' <summary>
    ''' One entry per (subject, group): the first line of the subject and group, then every curriculum
    ''' addition of the subject (additions have no group), which replaces grade, description, pass flag
    ''' and alinea. An entry with a grade is a grade (IsNota); without one, its alinea (alineas: id to
    ''' value and description) gives value and description. A line in situation 5 is not attended.
    ''' linhas: Fk_Disciplina, Fk_GrupoOpcaoDisciplinar, Fk_SituacaoMatricula, Pk_LinhaMatriculaNota and,
    ''' like adicoes (Fk_Disciplina), Nota, NotaDescricao, NotaPositiva, NotaFantasia, Fk_Alinea, Sintese
    ''' where known.
    ''' </summary>
    Public Shared Function ConstroiNotasAlineasSintese(chaves As IEnumerable(Of Tuple(Of Integer, Integer)), linhas As DataTable, adicoes As DataTable,
                                                      alineas As IDictionary(Of Integer, Tuple(Of String, String))) As List(Of DTONotaAlineaSinteseAlunoDisciplina)
        Dim res As New List(Of DTONotaAlineaSinteseAlunoDisciplina)
        For Each chave In chaves
            Dim idDisciplina = chave.Item1, idGrupo = chave.Item2
            Dim linha = linhas.Rows.Cast(Of DataRow).FirstOrDefault(Function(r) r.Try("Fk_Disciplina", 0) = idDisciplina AndAlso r.Try("Fk_GrupoOpcaoDisciplinar", 0) = idGrupo)
            Dim valor = "", descricao = "", fantasia = "", sintese = ""
            Dim positiva = False, idAlinea = 0
            Dim registos As New List(Of DataRow)
            If linha IsNot Nothing Then registos.Add(linha)
            If adicoes IsNot Nothing Then registos.AddRange(adicoes.Rows.Cast(Of DataRow).Where(Function(r) r.Try("Fk_Disciplina", 0) = idDisciplina))
            For Each r In registos
                valor = r.Try("Nota", "")
                descricao = r.Try("NotaDescricao", "")
                positiva = r.Try("NotaPositiva", False)
                idAlinea = r.Try("Fk_Alinea", 0)
            Next
            If linha IsNot Nothing Then
                fantasia = linha.Try("NotaFantasia", "")
                sintese = linha.Try("Sintese", "")
            End If

            Dim isNota = valor <> ""
            Dim alinea As Tuple(Of String, String) = Nothing
            If idAlinea > 0 AndAlso alineas IsNot Nothing Then alineas.TryGetValue(idAlinea, alinea)
            If Not isNota AndAlso alinea IsNot Nothing Then
                valor = alinea.Item1
                descricao = alinea.Item2
            End If

            Dim dto As New DTONotaAlineaSinteseAlunoDisciplina(idDisciplina, idAlinea, valor, descricao, isNota, sintese,
                                                               If(linha Is Nothing, 0, linha.Try("Pk_LinhaMatriculaNota", 0)),
                                                               linha IsNot Nothing AndAlso linha.Try("Fk_SituacaoMatricula", 0) = 5, idGrupo, positiva)
            dto.NotaFantasia = fantasia
            dto.NotaIsAlinea = Not isNota AndAlso alinea IsNot Nothing
            If alinea IsNot Nothing Then
                dto.AlineaValor = alinea.Item1
                dto.AlineaDescricao = alinea.Item2
            End If
            res.Add(dto)
        Next
        Return res
    End Function

End Class

End Namespace
