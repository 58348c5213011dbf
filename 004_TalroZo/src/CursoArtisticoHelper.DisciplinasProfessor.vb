' Looks up a teacher's disciplines, classes, enrolment lines and lesson summaries for one school
' year. Most queries share one join chain: Matricula to LinhaMatricula, OfertaTurno,
' OfertaCurricular, MatrizCurricular, OfertaProfessor and Turma, filtered by year and by
' OfertaProfessor.Fk_Professor. DaListaTurmasProfessorDisciplinaGrupo and DaListaMatricula first
' read the stored student list from AlunosDisciplinaProfessor, then narrow the join to those
' students or to a list the caller passes. ProfessorTemGrupoAlunos only checks that such stored
' rows exist. The methods are Shared, keep no state between calls and need no call order.
Imports System.Linq
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports System.Data
Imports System.Text.RegularExpressions
Imports SubSonic

Partial Public Class CursoArtisticoHelper

    ''' <summary>
    ''' Returns one OfertasDaTurma per discipline the teacher has in the year's classes. Only
    ''' enrolment lines with Grau above zero count. The Distinct query can give several rows per
    ''' discipline, one per curricular offer or matrix. The loop below merges these rows by
    ''' IDDisciplina.
    ''' </summary>
    Public Shared Function DaDisciplinasProfessorAnoLetivo(anoLetivo As Integer, pk_professor As Integer) As List(Of InstrumentosDeAvaliacao.OfertasDaTurma)

        Dim resultado As New List(Of InstrumentosDeAvaliacao.OfertasDaTurma)

        'FILTRO POR PK_PROFESSOR E ANOLETIVO
        Dim dt As DataTable = DALENSINOBASICO.DB.Select(
                " Distinct " + DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina,
                DALENSINOBASICO.Disciplina.Columns.NomeExtenso,
                DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular,
                 DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                 DALENSINOBASICO.MatrizCurricular.Columns.Ordem,
                 DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular
                ).From(DALENSINOBASICO.Matricula.Schema).
                    InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).
                    InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
                    InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
                    InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                    InnerJoin(DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn).
                    InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).
                    InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).
                    Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).
                    And(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pk_professor).
                    And(DALENSINOBASICO.LinhaMatricula.Columns.Grau).IsGreaterThan(0).
                    ExecuteDataSet().Tables(0)

        ' With no rows there are no offer ids, so the IN query below is never built with an empty
        ' list.
        If dt.Rows.Count = 0 Then Return resultado

        ' Gathers the curricular offer ids so that every matching OfertaTurno loads in one IN
        ' query, not one query per row.
        Dim lOferta As List(Of Integer) = dt.Distinct("PK_OfertaCurricular")
        If Not lOferta.Any Then Return resultado

        ' This filters by curricular offer alone. IDsOfertaTurno therefore gets every OfertaTurno
        ' of each offer, not only those linked to this teacher through OfertaProfessor.
        Dim ofertas As List(Of DALENSINOBASICO.OfertaTurno) = New DALENSINOBASICO.OfertaTurnoCollection().Where(
            DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular, SubSonic.Comparison.In, lOferta).Load.GetList

        For Each dr As DataRow In dt.Rows

            Dim IDDisciplinaTabela As Integer = dr.Try("PK_Disciplina")
            Dim idOfertaDisciplina As Integer = dr.Try("Pk_OfertaCurricular")

            ' The first row for a discipline creates its entry, and later rows only add
            ' OfertaTurno ids. Example: discipline 7 in rows for offers 100 and 101. The row for
            ' 100 creates the entry with 100's turn ids, and the row for 101 appends 101's ids and
            ' removes duplicates.
            Dim disciplinaEncontrada As InstrumentosDeAvaliacao.OfertasDaTurma = resultado.Find(Function(d) d.IDDisciplina = IDDisciplinaTabela)
            If disciplinaEncontrada IsNot Nothing Then
                Dim _ofertas As List(Of DALENSINOBASICO.OfertaTurno) = ofertas.FindAll(
                    Function(ofe) ofe.Fk_OfertaCurricular = idOfertaDisciplina)

                ' The existing array is copied into a list so that it can be extended. Distinct
                ' then drops ids that are already present and keeps the first occurrence order.
                Dim _lOfertas As New List(Of Integer)(disciplinaEncontrada.IDsOfertaTurno)
                _lOfertas.AddRange((From ofe In _ofertas Select ofe.Pk_OfertaTurno))
                disciplinaEncontrada.IDsOfertaTurno = _lOfertas.Distinct.ToArray()
            Else
                ' Group, matrix, order and name come from the first row seen for the discipline. A
                ' later row with another matrix does not change them.
                Dim IDGrupoOpcao As Integer = dr.Try("Fk_GrupoOpcaoDisciplinar")
                Dim idMatrizCurricular As Integer = dr.Try("PK_MatrizCurricular")
                Dim ordemDisciplina As Integer = dr.Try("Ordem")

                Dim NomeDisciplina As String = dr.Try("NomeExtenso")
                ' IsNew being false means a group row was loaded for this id. The name then gets
                ' the group abbreviation in parentheses, e.g. "Música (A)". Otherwise the plain
                ' name stays.
                Dim grupodisc As New DALMISI.GrupoOpcaoDisciplinar(IDGrupoOpcao)
                If Not grupodisc.IsNew Then
                    NomeDisciplina = NomeDisciplina & " (" & grupodisc.Abreviatura & ")"
                End If

                ' Abreviatura and Disciplina both receive the same composed name.
                disciplinaEncontrada = New InstrumentosDeAvaliacao.OfertasDaTurma With {
                    .Abreviatura = NomeDisciplina,
                    .Disciplina = NomeDisciplina,
                    .IDGrupoOpcaoDisciplinar = IDGrupoOpcao,
                    .IDDisciplina = IDDisciplinaTabela,
                    .Ordem = ordemDisciplina,
                    .IDMatrizCurricular = idMatrizCurricular,
                    .AplicacaoOrigem = MilaLia.Core.Shared.AppItem.Insignia}


                ' The discipline type is read from the correspondence row whose
                ' Fk_MatrizCurricular is this matrix id.
                disciplinaEncontrada.IdTipo = New DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, idMatrizCurricular).Fk_TipoDisciplina

                Dim _ofertas As List(Of DALENSINOBASICO.OfertaTurno) = ofertas.FindAll(
                    Function(ofe) ofe.Fk_OfertaCurricular = idOfertaDisciplina)

                disciplinaEncontrada.IDsOfertaTurno =
                (From ofe In _ofertas Select ofe.Pk_OfertaTurno).Distinct.ToArray

                resultado.Add(disciplinaEncontrada)
            End If
        Next

        Return resultado

    End Function


    ''' <summary>
    ''' Returns the distinct class ids where the teacher teaches the discipline in the year. Only
    ''' students from the stored AlunosDisciplinaProfessor list are counted, or from lAlunos when
    ''' the caller supplies it.
    ''' </summary>
    Public Shared Function DaListaTurmasProfessorDisciplinaGrupo(anoLetivo As Integer, pk_professor As Integer, pk_disciplina As Integer, Optional lAlunos As List(Of Integer) = Nothing) As List(Of Integer)

        Dim resultado As New List(Of Integer)

        'verificar a lista de alunos da disciplina/professor/ano - ALUNOSDISCIPLINAPROFESSOR

        Dim dtt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.AlunosDisciplinaProfessor.Columns.Alunos).
            From(DALENSINOBASICO.AlunosDisciplinaProfessor.Schema).
            Where(DALENSINOBASICO.AlunosDisciplinaProfessor.Columns.Fk_Disciplina).IsEqualTo(pk_disciplina).
            And(DALENSINOBASICO.AlunosDisciplinaProfessor.Columns.Fk_Professor).IsEqualTo(pk_professor).
            And(DALENSINOBASICO.AlunosDisciplinaProfessor.Columns.AnoLetivo).IsEqualTo(anoLetivo).
            ExecuteDataSet().Tables(0)

        ' With no stored row the result is empty, even when lAlunos is given. The stored row acts
        ' as a gate for both branches.
        If dtt.Rows.Count = 0 Then Return resultado

        ' Only the first stored row is used. Square brackets become parentheses, so stored text
        ' like "[3,8]" becomes "(3,8)" and can follow IN directly.
        Dim alunos As String = dtt(0)("Alunos").ToString
        alunos = alunos.Replace("[", "(").Replace("]", ")")


        ' BuildSqlStatement yields only the SELECT with its joins. The WHERE clause is appended as
        ' text below, so every condition must start with AND after the first.
        Dim sql As String = DALENSINOBASICO.DB.Select("Distinct " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName).
                From(DALENSINOBASICO.Matricula.Schema).
                    InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).
                    InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
                    InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
                    InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                    InnerJoin(DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn).
                    InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).
                    BuildSqlStatement

        ' Year, discipline and teacher go in as named parameters, which match the three Parameter
        ' calls in the Q call below.
        sql &= " where " & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @anoLetivo"
        sql &= " AND " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = @pk_disciplina"
        sql &= " AND " & DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor & " = @pk_professor"

        If lAlunos Is Nothing Then
            ' The stored text is concatenated only if it holds nothing but digits, whitespace,
            ' commas and parentheses, with at least one digit. Anything else returns an empty list.
            If Not Regex.IsMatch(alunos, "^[\d\s,()]*$") OrElse Not Regex.IsMatch(alunos, "\d") Then Return resultado
            sql &= " AND " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " IN " & alunos
        Else
            ' The caller's list replaces the stored text in the IN clause. BuildIN formats the
            ' ids.
            sql &= " AND " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " IN " & GLOBAL_.UtilService.BuildIN(lAlunos, "")
        End If

        ' Runs the composed text on the Basico connection with the three named values bound.
        Dim dt As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sql, MilaLia.Core.SQL.Parameter("anoLetivo", anoLetivo), MilaLia.Core.SQL.Parameter("pk_disciplina", pk_disciplina), MilaLia.Core.SQL.Parameter("pk_professor", pk_professor))

        If dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows
                ' DataRow lookup by name ignores case, so "fk_turma" finds the Fk_Turma column.
                ' The Object value is converted to Integer when added.
                resultado.Add(dr("fk_turma"))
            Next
        End If

        Return resultado

    End Function

    ''' <summary>
    ''' Same gating, filtering and student restriction as DaListaTurmasProfessorDisciplinaGrupo, but
    ''' it returns the distinct Pk_LinhaMatricula ids of the matching enrolment lines instead of
    ''' class ids.
    ''' </summary>
    Public Shared Function DaListaMatricula(anoLetivo As Integer, pk_professor As Integer, pk_disciplina As Integer, Optional lAlunos As List(Of Integer) = Nothing) As List(Of Integer)

        Dim resultado As New List(Of Integer)

        'verificar a lista de alunos da disciplina/professor/ano - ALUNOSDISCIPLINAPROFESSOR

        Dim dtt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.AlunosDisciplinaProfessor.Columns.Alunos).
            From(DALENSINOBASICO.AlunosDisciplinaProfessor.Schema).
            Where(DALENSINOBASICO.AlunosDisciplinaProfessor.Columns.Fk_Disciplina).IsEqualTo(pk_disciplina).
            And(DALENSINOBASICO.AlunosDisciplinaProfessor.Columns.Fk_Professor).IsEqualTo(pk_professor).
            And(DALENSINOBASICO.AlunosDisciplinaProfessor.Columns.AnoLetivo).IsEqualTo(anoLetivo).
            ExecuteDataSet().Tables(0)

        If dtt.Rows.Count = 0 Then Return resultado

        Dim alunos As String = dtt(0)("Alunos").ToString
        alunos = alunos.Replace("[", "(").Replace("]", ")")


        Dim sql As String = DALENSINOBASICO.DB.Select("Distinct " & DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName).
                From(DALENSINOBASICO.Matricula.Schema).
                    InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).
                    InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
                    InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
                    InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                    InnerJoin(DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn).
                    InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).
                    BuildSqlStatement

        sql &= " where " & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @anoLetivo"
        sql &= " AND " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = @pk_disciplina"
        sql &= " AND " & DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor & " = @pk_professor"

        If lAlunos Is Nothing Then
            ' Same character check as in DaListaTurmasProfessorDisciplinaGrupo: stored text
            ' outside digits, whitespace, commas and parentheses, or with no digit, yields an
            ' empty list.
            If Not Regex.IsMatch(alunos, "^[\d\s,()]*$") OrElse Not Regex.IsMatch(alunos, "\d") Then Return resultado
            sql &= " AND " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " IN " & alunos
        Else
            sql &= " AND " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " IN " & GLOBAL_.UtilService.BuildIN(lAlunos, "")
        End If

        Dim dt As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sql, MilaLia.Core.SQL.Parameter("anoLetivo", anoLetivo), MilaLia.Core.SQL.Parameter("pk_disciplina", pk_disciplina), MilaLia.Core.SQL.Parameter("pk_professor", pk_professor))

        If dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows
                ' The column is read by the name Pk_LinhaMatricula, taken from the QualifiedName
                ' selected above.
                resultado.Add(dr("Pk_LinhaMatricula"))
            Next
        End If

        Return resultado

    End Function

    ''' <summary>
    ''' True when at least one AlunosDisciplinaProfessor row exists for the teacher and year,
    ''' whatever the discipline.
    ''' </summary>
    Public Shared Function ProfessorTemGrupoAlunos(anoLetivo As Integer, pk_professor As Integer) As Boolean

        Dim resultado As Boolean = False

        'verificar a lista de alunos da disciplina/professor/ano - ALUNOSDISCIPLINAPROFESSOR
        Dim dtt As DataTable = DALENSINOBASICO.DB.Select().
            From(DALENSINOBASICO.AlunosDisciplinaProfessor.Schema).
            Where(DALENSINOBASICO.AlunosDisciplinaProfessor.Columns.Fk_Professor).IsEqualTo(pk_professor).
            And(DALENSINOBASICO.AlunosDisciplinaProfessor.Columns.AnoLetivo).IsEqualTo(anoLetivo).
            ExecuteDataSet().Tables(0)

        If dtt.Rows.Count > 0 Then
            resultado = True
        End If

        Return resultado

    End Function

    ''' <summary>
    ''' Collects the distinct classes the teacher teaches in the year, then tests each class's
    ''' course with isArtistico. It returns True at the first artistic course and False when there
    ''' are no classes.
    ''' </summary>
    Public Shared Function VerificaSeProfessorTemArtistico(anoLetivo As Integer, pk_professor As Integer) As Boolean
        Dim resultado As Boolean = False

        Dim sqlCEF As String = DALENSINOBASICO.DB.Select("Distinct " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName).
              From(DALENSINOBASICO.Matricula.Schema).
                  InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).
                  InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
                  InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
                  InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                  InnerJoin(DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn).
                  InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).
                  BuildSqlStatement

        sqlCEF &= " where " & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @anoLetivo"
        sqlCEF &= " AND " & DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor & " = @pk_professor"


        Dim dtCEF As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlCEF, MilaLia.Core.SQL.Parameter("anoLetivo", anoLetivo), MilaLia.Core.SQL.Parameter("pk_professor", pk_professor))

        If dtCEF.Rows.Count > 0 Then
            For Each dr As DataRow In dtCEF.Rows

                ' Each class takes two lookups: the class through TurmaService, then the Curso
                ' whose pk_curso equals its FK_Curso. The course's Codigo_Interno is what
                ' isArtistico receives.
                Dim pk_curso As Integer = New DALENSINOBASICO.Curso("pk_curso", New EnsinoBasico.TurmaService().DaTurma(CInt(dr("fk_turma"))).FK_Curso).Codigo_Interno
                resultado = isArtistico(pk_curso)

                ' Leaving at the first match keeps True. Without it, a later non-artistic class
                ' would overwrite the result.
                If resultado Then
                    Exit For
                End If
            Next
        End If


        Return resultado
    End Function

    ''' <summary>
    ''' Returns the ids of all P_ProfessorSumario rows with the same date, start and end time,
    ''' teacher and discipline as the given summary, the given id included. An unknown id gives an
    ''' empty list.
    ''' </summary>
    Public Shared Function DaIdsSumarios(idSumario As Integer) As List(Of Integer)
        Dim lIds As New List(Of Integer)
        Dim sql As String = " select PK_ProfessorSumario "

        sql &= " from P_ProfessorSumario yy "
        ' The derived table xx holds only the given summary's row. Joining it on the five columns
        ' picks out its siblings in yy.
        sql &= " inner join (SELECT DataSumario, HoraInicio, HoraTermo, FK_Professor, FK_Disciplina "
        sql &= "                         FROM P_ProfessorSumario "
        sql &= "                         wHERE PK_ProfessorSumario = @idSumario) as xx on xx.DataSumario = yy.DataSumario "
        sql &= "                                                              and xx.FK_Disciplina = yy.FK_Disciplina "
        sql &= "                                                               and xx.FK_Professor = yy.FK_Professor "
        sql &= "                                                               and xx.HoraInicio = yy.HoraInicio "
        sql &= "                                                               and xx.HoraTermo = yy.HoraTermo "

        Dim dt As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sql, MilaLia.Core.SQL.Parameter("idSumario", idSumario))

        If dt.Rows.Count > 0 Then
            For Each r As DataRow In dt.Rows
                lIds.Add(r("PK_ProfessorSumario"))
            Next
        End If

        Return lIds
    End Function

End Class
