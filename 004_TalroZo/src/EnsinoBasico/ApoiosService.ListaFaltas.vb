' Builds a list of support-session absence summaries for one student in one school year, with one
' entry per support sheet. It loads the student's support sheets for the year. It loads absence
' rows from individual support summaries dated between the year's first-period start and
' third-period end. It loads the student's enrolment lines in situation 1, optionally limited to
' one class. Enrolment ids are indexed by discipline. Each sheet whose discipline has an enrolment
' line gets absence counts from rows matching its group, support teacher and discipline.
' Discipline and teacher names are fetched in bulk before the loop.
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Linq
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections.Dictionaries
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports SubSonic

Namespace EnsinoBasico
    Partial Public Class ApoiosService

#Region "Faltas Apoio Sobre aluno no horario"

        ''' <summary>
        ''' Devolve a lista de faltas em apoios dos alunos(DirectorTurma)
        ''' </summary>
        ''' <param name="idAluno"></param>
        ''' <param name="anoLectivo"></param>
        ''' <param name="pkTurma">O ID de uma turma (Campo PK)</param>
        ''' <returns></returns>
        Public Function GetListaFaltasApoio(idAluno As Integer, anoLectivo As Integer, Optional pkTurma As Integer = 0) As List(Of DTOFaltasAlunoDirectorTurma)
            Dim utilsrv = New UtilService
            Dim lstFaltas As New List(Of DTOFaltasAlunoDirectorTurma)

            Dim utilServico As New UtilService
            Dim anoLectivoSrv As New AnoLectivoService
            ' The returned year supplies the absence date window; .Date drops the time part of
            ' both bounds, so the BETWEEN compares from midnight to midnight.
            Dim anoInfo = anoLectivoSrv.Get_AnoLectivo(anoLectivo)
            ' Only discipline, support teacher and group are needed per sheet, because those three
            ' values are the key used to match absence rows later.
            Dim fichas = DB.Select(FichaApoio.Columns.Fk_Aluno,
                                   FichaApoio.Columns.Fk_Disciplina,
                                   FichaApoio.Columns.Fk_ProfessorApoio,
                                   FichaApoio.Columns.Grupo) _
                .From(FichaApoio.Schema) _
                .Where(FichaApoio.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                .And(FichaApoio.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                .ExecuteAsCollection(Of FichaApoioCollection)()

            ' The join brings in the summary's teacher and group for each absence row. The WHERE
            ' clause is appended to the built statement text, and the student and dates are passed
            ' as parameters. The aliases HoraInicio, Fk_Professor, Grupo and TipoFalta are the
            ' column names used by the in-memory filter and counts below.
            Dim dtFaltas = SQL.Q(MilaLia.Core.[Shared].BdItem.BD_1,
                DB.Select(SumarioFaltaApoioIndividual.HoraInicioColumn.QualifiedName + " HoraInicio",
                          SumarioFaltaApoioIndividual.HoraTermoColumn.QualifiedName + " HoraTermo",
                          SumarioFaltaApoioIndividual.DataFaltaColumn.QualifiedName + " AS Data",
                          SumarioFaltaApoioIndividual.Fk_DisciplinaColumn.QualifiedName + " AS Fk_Disciplina",
                          SumarioFaltaApoioIndividual.Fk_TipoFaltaColumn.QualifiedName + " AS TipoFalta",
                          SumarioApoioIndividual.Fk_ProfessorColumn.QualifiedName + " AS Fk_Professor",
                          SumarioApoioIndividual.Columns.Grupo + " AS Grupo",
                          SumarioFaltaApoioIndividual.Columns.Fk_Aluno + " AS Fk_Aluno") _
                .From(SumarioFaltaApoioIndividual.Schema) _
                .InnerJoin(SumarioApoioIndividual.Pk_SumarioApoioIndividualColumn, SumarioFaltaApoioIndividual.Fk_SumarioApoioColumn) _
                .BuildSqlStatement() + " WHERE " +
                                     SumarioFaltaApoioIndividual.Fk_AlunoColumn.QualifiedName + " = @idAluno " +
                                     " AND " + SumarioFaltaApoioIndividual.DataFaltaColumn.QualifiedName +
                                     " BETWEEN @P1DataInicio AND @P3DataFim ",
                    SQL.Parameter("idAluno", idAluno),
                    SQL.Parameter("P1DataInicio", anoInfo.P1DataInicio.Date),
                    SQL.Parameter("P3DataFim", anoInfo.P3DataFim.Date))


            ' Prefixing DISTINCT to the first column makes the whole select distinct. Only
            ' enrolments whose Fk_SituacaoDaMatricula is 1 are kept.
            Dim frmQry As SqlQuery = DB.Select("DISTINCT " & Matricula.Columns.Pk_Matricula,
                          LinhaMatricula.Columns.Pk_LinhaMatricula,
                          LinhaMatricula.Columns.Fk_SituacaoMatricula,
                          MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                          OfertaTurno.Columns.Pk_OfertaTurno,
                          MatrizCurricular.Columns.Fk_Disciplina,
                          MatrizCurricular.Columns.Pk_MatrizCurricular) _
            .From(Matricula.Schema) _
            .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
            .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
            .And(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(1)
            ' A pkTurma of zero or less leaves the query over every class of the year.
            If pkTurma > 0 Then
                frmQry = frmQry.And(Turma.Columns.Pk_Turma).IsEqualTo(pkTurma)
            End If

            Dim dtMatriculas = frmQry.ExecuteDataSet.Tables(0)
            ' Without an enrolment the result is empty, even if support sheets and absences exist.
            If (dtMatriculas.Rows.Count() = 0) Then Return New List(Of DTOFaltasAlunoDirectorTurma)

            ' The map is keyed by discipline id. If two enrolment rows share a discipline, the
            ' later row overwrites the earlier one. Missing ids become 0 through Try.
            Dim transportIDs As New Dictionary(Of Integer, TransportIDsHelper)
            For Each row As DataRow In dtMatriculas.Rows
                Dim dt As New TransportIDsHelper(row.Try(Matricula.Columns.Pk_Matricula, 0), row.Try(LinhaMatricula.Columns.Pk_LinhaMatricula, 0), row.Try(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0), row.Try(OfertaTurno.Columns.Pk_OfertaTurno, 0))
                transportIDs(row.Try(MatrizCurricular.Columns.Fk_Disciplina, 0)) = dt
            Next

            ' Names are looked up once for the distinct ids instead of once per sheet.
            Dim Disciplinas = UtilService.HashDisciplinas(fichas.Select(Function(x) x.Fk_Disciplina).Distinct())
            Dim IDsProfessores As List(Of Integer) = fichas.Select(Function(x) x.Fk_ProfessorApoio).Distinct.ToList
            Dim nomeProf = UtilService.HashNomesProfessores(IDsProfessores)

            For Each fic As FichaApoio In fichas

                With fic

                    ' Sheets for disciplines the student has no enrolment line in are left out of
                    ' the result.
                    If Not transportIDs.ContainsKey(fic.Fk_Disciplina) Then
                        Continue For
                    End If
                    Dim idHelper = transportIDs(fic.Fk_Disciplina)

                    ' The filter is built as text against the absence table. For example, group A,
                    ' teacher 12 and discipline 5 give "Grupo = 'A' AND FK_Professor = 12 AND
                    ' FK_Disciplina = 5".
                    Dim faltasADisciplina = dtFaltas.Select("Grupo = '" & .Grupo & "' AND FK_Professor = " & .Fk_ProfessorApoio & " AND  FK_Disciplina = " & .Fk_Disciplina)

                    Dim FaltasInjustificadas = 0
                    Dim FaltasInjustificadasP = 0
                    Dim FaltasJustificadas = 0
                    Dim FaltasJustificadasP = 0
                    Dim ExtraCurriculares = 0
                    Dim DetencaoTempos = 0

                    ' Each counter counts the rows with one TipoFalta code, from 1 to 6. For
                    ' example, rows with types 1, 1, 2 and 4 give FaltasInjustificadas 2,
                    ' FaltasJustificadas 1 and FaltasInjustificadasP 1. A row with no type reads
                    ' as 0 and is counted nowhere.
                    If faltasADisciplina.Length > 0 Then

                        FaltasInjustificadas = (From rowf As DataRow In faltasADisciplina Where rowf.Try("TipoFalta", 0) = 1).Count
                        FaltasJustificadas = (From rowf As DataRow In faltasADisciplina Where rowf.Try("TipoFalta", 0) = 2).Count
                        DetencaoTempos = (From rowf As DataRow In faltasADisciplina Where rowf.Try("TipoFalta", 0) = 3).Count
                        FaltasInjustificadasP = (From rowf As DataRow In faltasADisciplina Where rowf.Try("TipoFalta", 0) = 4).Count
                        FaltasJustificadasP = (From rowf As DataRow In faltasADisciplina Where rowf.Try("TipoFalta", 0) = 5).Count
                        ExtraCurriculares = (From rowf As DataRow In faltasADisciplina Where rowf.Try("TipoFalta", 0) = 6).Count
                    End If
                    Dim idLinhaMatricula = idHelper.idLinhaMatricula
                    Dim IDGrupoOpcaoDisciplinas As Integer = idHelper.idGrupoOpcaoDiciplinas
                    Dim idOfertaTurno As Integer = idHelper.idOfertaTurno
                    ' An unknown teacher id yields an empty name rather than an error.
                    Dim nomeProfessor = nomeProf.Try(fic.Fk_ProfessorApoio, "")
                    ' The constructor takes its arguments by position. The computed counters go in
                    ' the order injustificadas, injustificadasP, detention, justificadas, then
                    ' justificadasP and extracurricular further on. The literal zeros and the
                    ' empty string fill values this method does not compute. The discipline name
                    ' is read by direct index on the hash.
                    Dim dto As DTOFaltasAlunoDirectorTurma = New DTOFaltasAlunoDirectorTurma(Disciplinas(fic.Fk_Disciplina).NomeExtenso, "", FaltasInjustificadas, FaltasInjustificadasP, DetencaoTempos, FaltasJustificadas, 0, 0, fic.Fk_Disciplina, idLinhaMatricula, IDGrupoOpcaoDisciplinas, idOfertaTurno, 0, 0, FaltasJustificadasP, ExtraCurriculares, 0, nomeProfessor, 0)
                    ' Teacher and group are kept on the entry, so several sheets for the same
                    ' discipline stay distinguishable to the caller.
                    dto.InformacaoApoio = New DTOFaltasAlunoDirectorTurma.InfomacaoApoio(fic.Fk_ProfessorApoio, fic.Grupo)
                    lstFaltas.Add(dto)


                End With


            Next
            ' The list holds one entry per kept sheet, in the order the sheets were returned.
            Return lstFaltas


        End Function

#End Region

    End Class
End Namespace
