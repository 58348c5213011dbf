' Builds the list of students enrolled in one discipline across a set of classes for a lesson day,
' together with that day's absences. Both functions assemble a SELECT that starts at
' OfertaProfessor and inner-joins OfertaTurno, OfertaCurricular, LinhaMatricula, Turma, Matricula
' and MatrizCurricular, append WHERE clauses as text, and run it against the Basico connection.
' They then batch-load identity records, enrolment situations and the day's absences keyed by IDs
' from the result set before turning rows into DTOs. Each call creates its own service instances,
' so no state is shared between calls.
#Region "Namespaces"

Imports System.ServiceModel
Imports TalroZo.DALDTOs
Imports InovarDal
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions.Collections
Imports System.Data.Common
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports System.Data.SqlClient
Imports MilaLia.Core.Extensions
Imports MilaLia.Utilizadores

#End Region

Namespace EnsinoBasico
Partial Public Class ProfessorServiceNovoLayout
#Region "Public"

    ''' <summary>
    ''' Returns one DTOFaltasAlunoAula per student, carrying at most one absence for the day. In
    ''' joint lessons (aulasConjunta) offers come from the tuples' Item2 and the professor's own
    ''' offers; otherwise only idOfertaTurno is used. Turma IDs always come from the tuples' Item1.
    ''' </summary>
    Public Function DaListaAlunosTurmaDisciplina(ByVal DicsIDsTurmaEIdsOfertaTurno As List(Of Tuple(Of Int32, Int32)), ByVal IDDisciplina As Int32, ByVal DiaFalta As DateTime, horainicio As String, horatermo As String, idsOfertaTurnoProfessor As List(Of Integer), aulasConjunta As Boolean, idOfertaTurno As Integer) As List(Of DTOFaltasAlunoAula)
        Dim list_Res As New List(Of DTOFaltasAlunoAula)
        Dim bl_Faltas As New FaltasService
        Dim bl_Util As New GLOBAL_.UtilService
        Dim bl_Matriculas As New EnsinoSecundario.MatriculasService

        ' Fk_Professor is selected and OfertaProfessor is the base table, so DISTINCT still yields
        ' one row per professor assignment for the same enrolment line; the loop below removes
        ' those repeats.
        Dim query As String = DALENSINOBASICO.DB.Select(
            "DISTINCT " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " AS IDAluno",
            DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " AS IDSituacao",
            DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " AS IDSituacaoDaMatricula",
            DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " AS IDMatricula",
            DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & " AS IDLinhaMatricula",
            DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor,
            DALENSINOBASICO.Turma.Columns.Pk_Turma & " AS Pk_Turma",
            DALENSINOBASICO.Turma.Columns.AnoLectivo & " AS AnoLectivo",
            DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina,
            DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno,
            DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula & " DataSituacaoDaMatricula"
        ).From(DALENSINOBASICO.OfertaProfessor.Schema) _
         .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn) _
         .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
         .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn) _
         .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn) _
         .InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn) _
         .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement
        ' Turma IDs are taken from Item1 of every tuple and inlined into an IN list rather than
        ' bound as parameters.
        query &= " WHERE " & DALENSINOBASICO.Turma.Columns.Pk_Turma & " IN " & GLOBAL_.UtilService.BuildIN(DicsIDsTurmaEIdsOfertaTurno.Select(Function(x) x.Item1), "")

        query &= " AND " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = @IDDisciplina "

        '09-01-2017 - Quando uma disciplina está associada a mais de uma Oferta do turno, traz os alunos das várias
        query &= " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5"

        ' Without joint lessons the result is pinned to the single offer bound as @idOfertaTurno.
        If aulasConjunta = False Then
            query &= " AND " & DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " = @idOfertaTurno "
            '09-12-2021
        Else
            If Not DicsIDsTurmaEIdsOfertaTurno.Exists(Function(x) x.Item2 = 0) OrElse DicsIDsTurmaEIdsOfertaTurno.Count > 0 Then '13-06-2022 Para validação de pertença deve ver todas Ultimo teste
                ' In joint mode an offer qualifies if it is either in the tuples' Item2 list or in
                ' the professor's own offer list, so students of sibling offers taught together
                ' are included.
                query &= " AND (" & DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " IN " & GLOBAL_.UtilService.BuildIN(DicsIDsTurmaEIdsOfertaTurno.Select(Function(x) x.Item2), "") & " OR " & DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " IN " & GLOBAL_.UtilService.BuildIN(idsOfertaTurnoProfessor, "") & ")"
            End If
        End If


        ' Both named parameters are always supplied; @idOfertaTurno is simply unused by the text
        ' when the joint-lesson branch was taken.
        Dim dt_Alunos As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("IDDisciplina", IDDisciplina), SQL.Parameter("idOfertaTurno", idOfertaTurno))


        ' Identity, situation and absence data are fetched once for all distinct IDs, so the row
        ' loop does dictionary lookups instead of one query per student.
        Dim dic_Idents As Dictionary(Of Int32, DALIDENT.IdentAluno) = UtilService.DaIdentAlunos(dt_Alunos.Distinct("IDAluno"))
        ' Line-level and enrolment-level situation IDs are merged into one lookup because both are
        ' read per row below.
        Dim dic_Situacao As Dictionary(Of Int32, InovarDal.DALMISI.SituacaoMatricula) _
            = UtilService.HashSituacao(dt_Alunos.Distinct("IDSituacao").Concat(dt_Alunos.Distinct("IDSituacaoDaMatricula")).ToList)
        ' Absences are limited to the given day, discipline and the horainicio–horatermo window,
        ' keyed by enrolment ID.
        Dim dic_FaltasMatriculasDia As Dictionary(Of Int32, List(Of FaltasService.DTOTipoFalta)) = bl_Faltas.DaListaFaltasDia(dt_Alunos.Distinct("IDMatricula"), DiaFalta, IDDisciplina, horainicio, horatermo)


        ' The first row seen for a student wins; later rows for the same student from another
        ' offer, professor or enrolment are skipped.
        Dim alunosIncluidos As New List(Of Integer)
        For Each ln_Aluno As DataRow In dt_Alunos.Rows
            Dim ID_Aluno As Int32 = DataRows.Try(ln_Aluno, "IDAluno", 0)

            If alunosIncluidos.Contains(ID_Aluno) Then
                Continue For
            End If

            ' Dictionary indexers throw KeyNotFoundException if an identity or situation ID is
            ' missing from the batch lookups.
            Dim IdentAluno As DALIDENT.IdentAluno = dic_Idents(ID_Aluno)
            Dim sit As InovarDal.DALMISI.SituacaoMatricula = dic_Situacao(CInt(ln_Aluno("IDSituacao")))
            Dim situacaoDaMatricula As InovarDal.DALMISI.SituacaoMatricula = dic_Situacao(CInt(ln_Aluno("IDSituacaoDaMatricula")))

            Dim IdadeAluno As Integer = 0
            ' Age is measured at 1 September of the school year; for AnoLectivo 2023 the reference
            ' is CDate("01-09-2023"), whose day/month reading follows the current culture.
            If IsDate(IdentAluno.Nascimento) Then
                IdadeAluno = bl_Util.CalculaIdade(IdentAluno.Nascimento.Date, CDate("01-09-" & CInt(ln_Aluno("AnoLectivo"))))
            End If

            ' An enrolment with no absence that day gets a one-element list holding a blank
            ' DTOTipoFalta, so the IDs below take that DTO's defaults.
            Dim lst_FaltasMatDia As List(Of FaltasService.DTOTipoFalta) = dic_FaltasMatriculasDia.Try(CInt(ln_Aluno("IDMatricula")), {New FaltasService.DTOTipoFalta()}.ToList)

            Dim ID_TipoFalta As Integer = 0
            Dim ID_MatriculaFalta As Integer = 0
            Dim ID_ModuloVocacional As Int32 = 0
            ' Only the first absence of the day is reported even if several exist in the time
            ' window.
            If lst_FaltasMatDia.Count > 0 Then
                ID_TipoFalta = lst_FaltasMatDia.First.FK_TipoFalta
                ID_MatriculaFalta = lst_FaltasMatDia.First.PK_MatriculaFalta
                ID_ModuloVocacional = lst_FaltasMatDia.First.FK_MatrizModuloVocacional
            End If

            Dim ID_Matricula As Int32 = CInt(ln_Aluno("IDMatricula"))
            Dim numeroOrdem As Integer = bl_Matriculas.GetNumeroOrdemTurma(ID_Matricula, DataRows.Try(ln_Aluno, "Pk_Turma", 0))

            ' A missing DataSituacaoDaMatricula is passed as 1900-01-01, the default handed to
            ' DataRows.Try.
            list_Res.Add(New DTOFaltasAlunoAula(ID_MatriculaFalta,
                                           ID_Matricula,
                                           ID_TipoFalta,
                                           DiaFalta,
                                           IDDisciplina,
                                           CInt(ln_Aluno("IDLinhaMatricula")),
                                           numeroOrdem,
                                           CInt(ln_Aluno("IDAluno")),
                                           IdentAluno.Nome,
                                           IdadeAluno,
                                           sit.Abreviatura,
                                           IdentAluno.NumeroProcesso,
                                           CInt(ln_Aluno("Pk_Turma")),
                                           CInt(ln_Aluno("IDSituacaoDaMatricula")),
                                           situacaoDaMatricula.Abreviatura,
                                           DataRows.Try(Of DateTime)(ln_Aluno, "DataSituacaoDaMatricula", New DateTime(1900, 1, 1)),
                                           "", "", ID_ModuloVocacional))


            ' Recorded only after the DTO is added, so an exception above leaves the student
            ' unmarked.
            alunosIncluidos.Add(ID_Aluno)
        Next

        Return list_Res

    End Function
    ''' <summary>
    ''' Returns one DTOAlunoFaltas per enrolment, each carrying every absence found for the day.
    ''' Unlike DaListaAlunosTurmaDisciplina, it filters enrolment lines by an allowed-situation list
    ''' and also reads the line's own situation date.
    ''' </summary>
    Public Function GetAlunosDisciplinaComFaltas(ByVal pkTurma_pkOfertaTurno As List(Of Tuple(Of Int32, Int32)), ByVal pkDisciplina As Int32, data As DateTime, horainicio As String, horatermo As String, ByVal pksOfertaTurnoProfessor As List(Of Integer), ByVal aulasConjunta As Boolean, ByVal pkOfertaTurno As Integer) As List(Of DTOAlunoFaltas)

        ' Keyed by enrolment ID; the values become the returned list.
        Dim dic_AlunosFaltas As New Dictionary(Of Int32, DTOAlunoFaltas)
        Dim bl_Faltas As New FaltasService
        Dim bl_Util As New GLOBAL_.UtilService
        Dim bl_Matriculas As New EnsinoSecundario.MatriculasService


        Dim query As String = DALENSINOBASICO.DB.Select(
            "DISTINCT " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " IDAluno",
            DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " IDSituacao",
            DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " IDSituacaoDaMatricula",
            DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " AS IDMatricula",
            DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & " AS IDLinhaMatricula",
            DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor,
            DALENSINOBASICO.Turma.Columns.Pk_Turma & " AS Pk_Turma",
            DALENSINOBASICO.Turma.Columns.AnoLectivo & " AS AnoLectivo",
            DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina,
            DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno,
            DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula & " DataSituacaoDaMatricula",
            DALENSINOBASICO.LinhaMatricula.Columns.DataSituacao & " AS DataSituacaoLinhaMatricula"
        ).From(DALENSINOBASICO.OfertaProfessor.Schema) _
         .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn) _
         .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
         .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn) _
         .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn) _
         .InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn) _
         .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement

        ' The line situation must be in the set returned by
        ' GetSituacoesMatriculadoParaSumariosFaltas, an allow-list rather than a single excluded
        ' value.
        query &= " WHERE " & DALENSINOBASICO.Turma.Columns.Pk_Turma & " IN " & GLOBAL_.UtilService.BuildIN(pkTurma_pkOfertaTurno.Select(Function(x) x.Item1), "") & " AND " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina  AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN " & GLOBAL_.UtilService.BuildIN(bl_Util.GetSituacoesMatriculadoParaSumariosFaltas(), "")

        ' With an empty list no offer filter is appended, so every offer of the matching classes
        ' qualifies.
        If pkTurma_pkOfertaTurno.Count > 0 Then '13-06-2022 Para validação de pertença deve ver todas Ultimo teste
            query &= " AND " & DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " IN " & GLOBAL_.UtilService.BuildIN(pkTurma_pkOfertaTurno.Select(Function(x) x.Item2), "")
        End If

        ' The DataTable is disposed after the loop; the DTOs keep only values copied out of its
        ' rows.
        Using dt_Alunos As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("pkDisciplina", pkDisciplina))
            Dim dic_Idents As Dictionary(Of Int32, DALIDENT.IdentAluno) = UtilService.DaIdentAlunos(dt_Alunos.Distinct("IDAluno"))
            Dim dic_Situacao As Dictionary(Of Int32, InovarDal.DALMISI.SituacaoMatricula) _
                = UtilService.HashSituacao(dt_Alunos.Distinct("IDSituacao").Concat(dt_Alunos.Distinct("IDSituacaoDaMatricula")).ToList)
            Dim dic_FaltasDia As Dictionary(Of Int32, List(Of FaltasService.DTOTipoFalta)) = bl_Faltas.DaListaFaltasDia(dt_Alunos.Distinct("IDMatricula"), data, pkDisciplina, horainicio, horatermo)
            Dim processados As New List(Of Integer)
            For Each row As DataRow In dt_Alunos.Rows

                Dim IDMatricula As Int32 = DataRows.Try(row, "IDMatricula", 0)
                Dim IDAluno As Int32 = DataRows.Try(row, "IDAluno", 0)
                Dim ID_TurmaDoAluno As Int32 = DataRows.Try(row, "Pk_Turma", 0)
                ' Repeats are removed per enrolment, not per student, so a student with two
                ' enrolments yields two entries.
                If processados.Contains(IDMatricula) Then Continue For

                Dim ID_Situacao As Int32 = DataRows.Try(row, "IDSituacao", 0)
                Dim ID_SituacaoFinalMat As Int32 = DataRows.Try(row, "IDSituacaoDaMatricula", 0)

                Dim DataSituacaoDaMatricula As DateTime = DataRows.Try(Of DateTime)(row, "DataSituacaoDaMatricula", New DateTime(1900, 1, 1))

                Dim identAluno = dic_Idents(IDAluno)
                ' A missing absence list falls back to an empty list, so no AddFalta call is made
                ' for that enrolment.
                Dim Faltas As List(Of FaltasService.DTOTipoFalta) = dic_FaltasDia.Try(IDMatricula, New List(Of FaltasService.DTOTipoFalta))
                Dim Situacao As InovarDal.DALMISI.SituacaoMatricula = dic_Situacao.Try(ID_Situacao, New InovarDal.DALMISI.SituacaoMatricula)

                Dim sitFinal As InovarDal.DALMISI.SituacaoMatricula = dic_Situacao.Try(ID_SituacaoFinalMat, New InovarDal.DALMISI.SituacaoMatricula)

                Dim numeroOrdem As Integer = bl_Matriculas.GetNumeroOrdemTurma(IDMatricula, ID_TurmaDoAluno)
                ' The literal 0 and the two empty strings fill fields this method does not
                ' compute.
                Dim ah As New DTOAlunoFaltas(IDAluno, identAluno.NumeroProcesso, identAluno.Nome, IDMatricula, ID_SituacaoFinalMat, sitFinal.Abreviatura, DataSituacaoDaMatricula, ID_Situacao, Situacao.Abreviatura, numeroOrdem, pkDisciplina, DataRows.Try(row, "IDLinhaMatricula", 0), data, horainicio, horatermo, 0, ID_TurmaDoAluno, "", "")

                'Falta data dentro do período da disciplina
                ah.DataSituacaoDisciplina = DataRows.Try(Of DateTime)(row, "DataSituacaoLinhaMatricula", New DateTime(1900, 1, 1))

                ah.DataNascimento = identAluno.Nascimento
                ' The offer recorded is the one on the first row reached for this enrolment.
                ah.FK_OfertaTurno = DataRows.Try(row, "Pk_OfertaTurno", 0)

                If dic_AlunosFaltas.ContainsKey(IDMatricula) Then
                    ah.Faltas = dic_AlunosFaltas(IDMatricula).Faltas
                End If

                ' Every absence in the window is added, not just the first, unlike the per-student
                ' method.
                For Each t As FaltasService.DTOTipoFalta In Faltas
                    ah.AddFalta(t.PK_MatriculaFalta, t.FK_TipoFalta)
                Next
                ' Assignment through the indexer inserts the entry or replaces an existing one.
                dic_AlunosFaltas(IDMatricula) = ah

                processados.Add(IDMatricula)
            Next
        End Using

        ' Entries come out of the dictionary's Values with no explicit ordering.
        Return dic_AlunosFaltas.Values.ToList

    End Function

#End Region

End Class

End Namespace
