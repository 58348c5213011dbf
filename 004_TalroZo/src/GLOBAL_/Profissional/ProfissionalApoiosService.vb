' Reads and writes records for individual support sessions: the session summaries, the absences
' students get in them, and the support files that link a student to a supporting teacher, subject
' and group. Most methods build queries with the fluent DB.Select builder and turn the result rows
' into DTOs. Large id lists are split by GetSplittedList with size 2000, and one query is run per
' piece. Changing the start or end date of support files first saves the files and writes a log
' entry, then calls ApagaFaltasEntreDatas. That method deletes the absences now outside the file's
' active range and logs each deleted row. The write methods take user and ip only so they can be
' passed on to the save and log calls.
Imports System.Text
Imports TalroZo.DALDTOs
Imports BriteRix.DAL
Imports MilaLia.Core.SQL
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace GLOBAL_.Profissional
Partial Public Class ProfissionalApoiosService

    ''' <summary>
    ''' Returns one DTO per distinct absence row (student, subject, absence type, time slot, date)
    ''' from the summaries written by pkProfessor between dataInicio and dataTermo. Each DTO gets
    ''' the start and end hours of its time slot. A pkAluno or pkDisciplina of zero or less means
    ''' that filter is not applied.
    ''' </summary>
    Shared Function GetFaltasApoio(pkProfessor As Integer, pkAluno As Integer, pkDisciplina As Integer, dataInicio As Date, dataTermo As Date) As List(Of DTOFaltaApoio)
        Dim lDtos As New List(Of DTOFaltaApoio)
        ' DISTINCT applies to all five aliased columns together, so two absences differing only in
        ' type both come back. The aliases are the names the loop below reads the row values by.
        Dim queryFaltasApoio = DB.Select(
             "DISTINCT " & SumarioFaltaApoioIndividual.Fk_AlunoColumn.QualifiedName & " FK_Aluno",
            SumarioFaltaApoioIndividual.Fk_DisciplinaColumn.QualifiedName & " FK_Disciplina",
            SumarioFaltaApoioIndividual.Fk_TipoFaltaColumn.QualifiedName & " FK_TipoFalta",
            SumarioFaltaApoioIndividual.Fk_TempoLectivoColumn.QualifiedName & " Fk_TempoLectivo",
            SumarioFaltaApoioIndividual.DataFaltaColumn.QualifiedName & " Data"
            ).From(SumarioFaltaApoioIndividual.Schema).InnerJoin(
            SumarioApoioIndividual.Pk_SumarioApoioIndividualColumn,
            SumarioFaltaApoioIndividual.Fk_SumarioApoioColumn
            ).Where(SumarioFaltaApoioIndividual.DataFaltaColumn.QualifiedName).IsBetweenAnd(dataInicio, dataTermo).And(SumarioApoioIndividual.Columns.Fk_Professor).IsEqualTo(pkProfessor)
        ' The extra conditions are chained onto the same query object, so they are added to its
        ' WHERE before it runs on the next line.
        If pkAluno > 0 Then
            queryFaltasApoio.And(SumarioFaltaApoioIndividual.Fk_AlunoColumn.QualifiedName).IsEqualTo(pkAluno)
        End If
        If pkDisciplina > 0 Then
            queryFaltasApoio.And(SumarioFaltaApoioIndividual.Fk_DisciplinaColumn.QualifiedName).IsEqualTo(pkDisciplina)
        End If
        Dim dtFaltasApoios As DataTable = queryFaltasApoio.ExecuteDataSet.Tables(0)
        ' An empty result returns here, so the time slot query is never built with an empty IN
        ' list.
        If dtFaltasApoios.Rows.Count = 0 Then Return lDtos
        ' Collects each time slot id used by the absences, so their hours can be fetched in a
        ' single query instead of one query per absence.
        Dim idTemposLetivos As List(Of Integer) = dtFaltasApoios.Distinct(Of Integer)(SumarioApoioIndividual.Columns.Fk_TempoLectivo)
        Dim dtTemposLectivos As DataTable = DB.Select(
            AnoLectivoTempoLectivoTurma.Columns.Pk_AnoLectivoTempoLectivo,
            AnoLectivoTempoLectivoTurma.Columns.HoraInicio,
            AnoLectivoTempoLectivoTurma.Columns.HoraTermo
            ).From(AnoLectivoTempoLectivoTurma.Schema).Where(
            AnoLectivoTempoLectivoTurma.Columns.Pk_AnoLectivoTempoLectivo
            ).In(idTemposLetivos).ExecuteDataSet.Tables(0)
        ' Maps each time slot id to its hours. Keys come from Pk_AnoLectivoTempoLectivo, one per
        ' row, and a row without a value is keyed 0.
        Dim dict_TempoLectivo = dtTemposLectivos.Rows.Cast(Of DataRow).Select(Function(r) New With {.IdTempoLetivo = r.Try("Pk_AnoLectivoTempoLectivo", 0), .HoraInicio = r.Try("HoraInicio"), .HoraTermo = r.Try("HoraTermo")}).ToDictionary(Function(x) x.IdTempoLetivo)

        For Each r As DataRow In dtFaltasApoios.Rows
            Dim FKTempoLetivo As Integer = r.Try("Fk_TempoLectivo", 0)
            ' An absence whose time slot was not returned by the lookup query is left out of the
            ' result rather than given empty hours.
            If Not dict_TempoLectivo.ContainsKey(FKTempoLetivo) Then
                Continue For
            End If

            Dim dto As New DTOFaltaApoio

            dto.FK_Aluno = r.Try("FK_Aluno", 0)
            dto.FK_Disciplina = r.Try("FK_Disciplina", 0)
            dto.FK_TipoFalta = r.Try("FK_TipoFalta", 0)
            ' A missing or unreadable date becomes Date.MinValue, not an error.
            dto.Data = r.Try(Of Date)("Data", Date.MinValue)

            Dim tempoLetivo = dict_TempoLectivo.Item(FKTempoLetivo)
            dto.HoraInicio = tempoLetivo.HoraInicio
            dto.HoraTermo = tempoLetivo.HoraTermo
            lDtos.Add(dto)
        Next
        Return lDtos
    End Function

    ''' <summary>
    ''' Builds the absence sheet for one support summary. It lists each student with a support file
    ''' for this teacher, group, school year and subject, along with the absences already recorded
    ''' for that summary. Students are found through their class enrolments in the same school year.
    ''' With SoAlunosEmApoio set, students whose support starts after DataSumario are left out.
    ''' </summary>
    Function DaListaAlunosEmApoioIndividuaisParaFalta_MultiplasFaltas(IDDisciplina As Integer, IDProfessor As Integer, Grupo As String, AnoLectivo As Integer, IDSumarioApoio As Integer, DataSumario As Date, idTempoLectivo As Integer, SoAlunosEmApoio As Boolean) As List(Of DTOAlunoFaltasApoio)
        ' The join chain runs from class to curricular offer, to shift offer, to enrolment line,
        ' to enrolment, and then to the support file by student. The school year is checked on
        ' both the class and the file, so only enrolments from that year come back. A student may
        ' appear on several rows, one per matching enrolment.
        Dim dtInfo As DataTable = DB.Select("DISTINCT" & Matricula.Fk_AlunoColumn.QualifiedName & " IDAluno ", Matricula.Pk_MatriculaColumn.QualifiedName & "pkMatricula", _
                    FichaAlunoApoio.Columns.AceiteEm & " DataInicio ",
                    FichaAlunoApoio.Columns.TerminadoEm & " DataTermo ").
                 From(Turma.Schema).
                 InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                 InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                 InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                 InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                 InnerJoin(FichaAlunoApoio.Fk_AlunoColumn, Matricula.Fk_AlunoColumn).
                 Where(FichaAlunoApoio.Columns.Fk_ProfessorApoio).IsEqualTo(IDProfessor).
                 And(FichaAlunoApoio.Columns.Grupo).IsEqualTo(Grupo).
                 And(FichaAlunoApoio.AnoLectivoColumn).IsEqualTo(AnoLectivo).
                 And(Turma.AnoLectivoColumn).IsEqualTo(AnoLectivo).
                 And(FichaAlunoApoio.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina).ExecuteDataSet.Tables(0)
        ' Returning when there are no rows also keeps the IN(idAlunos) absence query below from
        ' running with an empty list.
        If (dtInfo.Rows.Count = 0) Then Return New List(Of DTOAlunoFaltasApoio)
        Dim idAlunos As IList(Of Integer) = dtInfo.Distinct(Of Integer)("IDAluno")


        ' Loads only the absences that belong to the given summary, for any of the students found.
        Dim colFaltas As SumarioFaltaApoioIndividualCollection = DB.Select.From(SumarioFaltaApoioIndividual.Schema).Where(SumarioFaltaApoioIndividual.Columns.Fk_Aluno).In(idAlunos).And(SumarioFaltaApoioIndividual.Columns.Fk_SumarioApoio).IsEqualTo(IDSumarioApoio).ExecuteAsCollection(Of SumarioFaltaApoioIndividualCollection)

        ' Groups the loaded absences by student, so each student's list can be found in the row
        ' loop without scanning the collection again.
        Dim dFaltas As New Dictionary(Of Integer, List(Of SumarioFaltaApoioIndividual))
        For Each f As SumarioFaltaApoioIndividual In colFaltas
            If (dFaltas.ContainsKey(f.Fk_Aluno)) Then
                dFaltas(f.Fk_Aluno).Add(f)
            Else
                dFaltas(f.Fk_Aluno) = (New SumarioFaltaApoioIndividual() {f}).ToList
            End If
        Next

        Dim dtoResult As New Dictionary(Of Integer, DTOAlunoFaltasApoio)
        ' Names are looked up once for all students. A student missing from the result gets an
        ' empty name at the DTO step.
        Dim dNomes As Dictionary(Of Integer, String) = TalroZo.EnsinoBasico.UtilService.HashNomesAlunos(idAlunos)

        Dim mservice As New BriteRix.DAL.MatriculaService
        ' Enrolment situation per enrolment pk, fetched for every distinct enrolment in dtInfo. A
        ' row whose enrolment is missing from this map defaults to situation 1 further down.
        Dim dSituacaoMatriculaAlunos As Dictionary(Of Integer, Integer) = mservice.GetSituacaoMatriculaAlunos(dtInfo.Distinct("pkMatricula"))
        Dim dtSituacoesMatriculas As DataTable = mservice.DaListaValoresSituacaoMatricula(2)

        For Each r As DataRow In dtInfo.Rows
            Dim idAluno As Integer = r.Try("IDAluno", 0)

            Dim FkMatricula As Integer = 0

            'Ficheiro Pessoal Apoio
            Dim fkTurma As Integer = 0
            ' Time slot, date, summary and subject are the same for every student and come
            ' straight from the arguments. The hours stay empty in this method.
            Dim fkTempoLetivo As Integer = idTempoLectivo
            Dim dataFalta As Date = DataSumario
            Dim horaInicio As String = ""
            Dim horaTermo As String = ""
            Dim fkFichAlunoApoio As Integer = IDSumarioApoio
            Dim fkDisciplina As Integer = IDDisciplina
            Dim dataInicioApoio As Nullable(Of Date) = r.Try(Of Nullable(Of Date))("DataInicio", Nothing)
            Dim dataTermoApoio As Nullable(Of Date) = r.Try(Of Nullable(Of Date))("DataTermo", Nothing)
            ' A support counts as finished when its end date is on or before the summary day. For
            ' example, an end date equal to DataSumario gives True, and an end date one day later
            ' gives False. A null end date never counts as finished.
            Dim terminado As Boolean = dataTermoApoio.HasValue AndAlso dataTermoApoio.Value.Date <= DataSumario.Date
            If (SoAlunosEmApoio) Then
                ' Only the start date is checked here. A student whose support ended before
                ' DataSumario is still listed and only flagged Terminado.
                If (dataInicioApoio.HasValue AndAlso dataInicioApoio.Value.Date > DataSumario.Date) Then Continue For
            End If

            'Fim Apenas preenchidos para apoio individual
            Dim dtoFalta As New DTOAlunoFaltasApoio
            dtoFalta.FK_Aluno = idAluno
            dtoFalta.Nome = dNomes.Try(idAluno, "")
            dtoFalta.FK_Disciplina = fkDisciplina
            dtoFalta.FK_TempoLetivo = fkTempoLetivo
            dtoFalta.FK_Sumario = fkFichAlunoApoio
            dtoFalta.Data = dataFalta
            dtoFalta.Terminado = terminado
            dtoFalta.HoraInicio = horaInicio
            dtoFalta.HoraTermo = horaTermo
            dtoFalta.FK_SituacaoMatricula = dSituacaoMatriculaAlunos.Try(r.Try("pkMatricula", 0), 1)
            ' DataTable.Select with the filter "ID = n" finds the situation row. When no row
            ' matches, AbreviaturaSituacaoMatricula keeps its default.
            Dim dRowsSituacaoMat As DataRow() = dtSituacoesMatriculas.Select("ID = " & dtoFalta.FK_SituacaoMatricula)
            If dRowsSituacaoMat.HasItems Then
                dtoFalta.AbreviaturaSituacaoMatricula = dRowsSituacaoMat(0).Try("Situacao")
            End If

            ' Falls back to an empty list when the student has no absence in this summary, so the
            ' loop below adds nothing.
            Dim lFaltasAluno As List(Of SumarioFaltaApoioIndividual) = dFaltas.Try(idAluno, New List(Of SumarioFaltaApoioIndividual))
            ' The same student can come from several enrolment rows. The later row replaces the
            ' earlier DTO but takes over its absence list, which already holds the student's absences.
            If dtoResult.ContainsKey(idAluno) Then
                'Aqui assumimos que o tipo de falta, não é modificado atraves de apoios, logo para fazermos update para UI ter presente.
                dtoFalta.Faltas = dtoResult(idAluno).Faltas
            Else
                For Each f As SumarioFaltaApoioIndividual In lFaltasAluno
                    dtoFalta.AddFalta(f.Pk_SumarioFaltaApoioIndividual, f.Fk_TipoFalta)
                Next
            End If
            ' Keyed by student, so the last enrolment row for a student wins. The returned list
            ' has one entry per student.
            dtoResult(idAluno) = dtoFalta
        Next
        Return dtoResult.Values.ToList
    End Function


    ''' <summary>
    ''' Saves the absence sheet built by the method above. Each absence flagged ParaApagar, or set
    ''' to absence type 0, is deleted at once by its key. All other absences are collected and saved
    ''' together at the end.
    ''' </summary>
    Sub GravaListaAlunosEmApoioIndividualParaFalta_MultiplasFaltas(Faltas As List(Of DTOAlunoFaltasApoio))
        Dim bList As New SumarioFaltaApoioIndividualCollection
        For Each Falta As DTOAlunoFaltasApoio In Faltas
            For Each DTOFalta As DTOAlunoFaltasBase.DTOFalta In Falta.Faltas
                If DTOFalta.ParaApagar OrElse DTOFalta.FK_TipoFalta = 0 Then
                    SumarioFaltaApoioIndividual.Delete(DTOFalta.PK_MatriculaFalta)
                Else
                    ' Built from PK_MatriculaFalta, then student, type, subject, date, summary and
                    ' time slot are all overwritten from the DTO and its parent. The saved record
                    ' therefore matches the sheet, whatever it held before.
                    Dim ent As New SumarioFaltaApoioIndividual(DTOFalta.PK_MatriculaFalta)
                    ent.Fk_Aluno = Falta.FK_Aluno
                    ent.Fk_TipoFalta = DTOFalta.FK_TipoFalta
                    ent.Fk_Disciplina = Falta.FK_Disciplina
                    ent.DataFalta = Falta.Data
                    ent.Fk_SumarioApoio = Falta.FK_Sumario
                    ent.Fk_TempoLectivo = Falta.FK_TempoLetivo
                    bList.Add(ent)
                End If
            Next
        Next
        ' Deletes have already run by this point, so a failed batch save still leaves them
        ' applied.
        If (bList.Count > 0) Then bList.BatchSave()
    End Sub

    ''' <summary>
    ''' Gets the support lessons from the BriteRix ApoiosService and copies each item into this
    ''' project's DTOAlunoEmApoio. Every copy is tagged ModalidadeDeEnsino.Profissional and gets 0
    ''' for the argument placed between NumMatricula and DataDeTermo.
    ''' </summary>
    Function DaListaAulasApoio(pkProfessor As Integer, AnoLectivo As Integer, AnoCurricular123 As Boolean) As List(Of DTOAlunoEmApoio)
        Dim service As New BriteRix.DAL.ApoiosService
        Dim result As New List(Of DTOAlunoEmApoio)
        For Each o As BriteRix.DALDTOs.DTOAlunoEmApoio In service.DaListaAulasApoio(pkProfessor, AnoLectivo, AnoCurricular123)
            result.Add(New DTOAlunoEmApoio(o.PK_Aluno_Em_Apoio, o.Processo, o.FK_Aluno, o.Nome_Aluno, o.FK_Professor, o.FK_Disciplina, o.Disciplina, o.Grupo, o.Frequenta, o.Escola, o.FK_Turma, o.Turma, o.FK_Matricula, o.FK_LinhaMatricula, o.DataEntrada, o.NumMatricula, 0, o.DataDeTermo, ModalidadeDeEnsino.Profissional))
        Next
        Return result
    End Function

    ''' <summary>
    ''' Lists every support file of the teacher in the given school year, one entry per file, with
    ''' the subject's full name, group, dates and the student's name and process number.
    ''' </summary>
    Function GetApoiosDoProfessorComAlunos(pkProfessor As Integer, AnoLectivo As Integer) As List(Of TalroZo.EnsinoBasico.AlunosApoioPorGrupo)
        Dim lResult As New List(Of TalroZo.EnsinoBasico.AlunosApoioPorGrupo)

        Dim dtData As DataTable = DB.Select(
            FichaAlunoApoio.Columns.Fk_Aluno,
            FichaAlunoApoio.Columns.Fk_Disciplina,
            Disciplina.Columns.NomeExtenso,
            FichaAlunoApoio.Columns.Grupo,
            FichaAlunoApoio.Columns.AceiteEm,
            FichaAlunoApoio.Columns.TerminadoEm
        ).From(FichaAlunoApoio.Schema
        ).InnerJoin(Disciplina.Pk_DisciplinaColumn, FichaAlunoApoio.Fk_DisciplinaColumn
        ).Where(FichaAlunoApoio.Columns.Fk_ProfessorApoio
        ).IsEqualTo(pkProfessor
        ).And(FichaAlunoApoio.Columns.AnoLectivo
        ).IsEqualTo(AnoLectivo
        ).ExecuteDataSet.Tables(0)

        ' Student identities are fetched once for all distinct students in the result. A student
        ' with no identity gets an empty name and process number 0.
        Dim dIdents As Dictionary(Of Integer, InovarDal.DALIDENT.IdentAluno) = TalroZo.EnsinoBasico.UtilService.DaIdentAlunos(dtData.Distinct(FichaAlunoApoio.Columns.Fk_Aluno))

        For Each r As DataRow In dtData.Rows
            Dim ident As InovarDal.DALIDENT.IdentAluno = dIdents.Try(r.Try(FichaAlunoApoio.Columns.Fk_Aluno, 0), New InovarDal.DALIDENT.IdentAluno() With {.Nome = "", .NumeroProcesso = 0})
            lResult.Add(New TalroZo.EnsinoBasico.AlunosApoioPorGrupo() With {
                .Disciplina = r.Try(Of String)(Disciplina.Columns.NomeExtenso, ""),
                .Grupo = r.Try(Of String)(FichaAlunoApoio.Columns.Grupo, ""),
                .NomeAluno = ident.Nome,
                .Processo = ident.NumeroProcesso,
                .TipoApoio = "",
                .IDDisciplina = r.Try(FichaAlunoApoio.Columns.Fk_Disciplina, 0),
                .Inicio = r.Try(Of Nullable(Of Date))(FichaAlunoApoio.Columns.AceiteEm, Nothing),
                .Termo = r.Try(Of Nullable(Of Date))(FichaAlunoApoio.Columns.TerminadoEm, Nothing),
                .ModalidadeEnsino = ModalidadeDeEnsino.Profissional
            })
        Next
        Return lResult
    End Function

    ''' <summary>
    ''' Resolves the time slot from its start hour text through DaPKAnoLectivoTempoLectivo, then
    ''' hands off to the overload that takes the time slot pk. A negative pk from the lookup makes
    ''' this return Nothing instead of a summary.
    ''' </summary>
    Function Get_SumarioApoioIndividual(pkProfessor As Integer, pkDisciplina As Integer, grupo As String, Dia As Date, horaInicio As String, anoLectivo As Integer, carregaFaltas As Boolean) As BriteRix.DALDTOs.DTOSumarioApoioIndividual
        Dim idTempoLectivo As Integer = ProfissionalAnoLectivoService.DaPKAnoLectivoTempoLectivo(1, anoLectivo, 0, horaInicio, "")
        If idTempoLectivo < 0 Then
            Return Nothing
        End If
        Return Get_SumarioApoioIndividual(pkProfessor, pkDisciplina, grupo, Dia, idTempoLectivo, anoLectivo, carregaFaltas)
    End Function

    ''' <summary>
    ''' Finds the summary written by this teacher for the subject, group, day and time slot, and
    ''' returns it as a DTO with the slot's hours. When carregaFaltas is set, the DTO also carries
    ''' the absence list from the BriteRix ApoiosService.
    ''' </summary>
    Function Get_SumarioApoioIndividual(pkProfessor As Integer, pkDisciplina As Integer, grupo As String, Dia As Date, pkTempoLectivo As Integer, anoLectivo As Integer, carregaFaltas As Boolean) As BriteRix.DALDTOs.DTOSumarioApoioIndividual
        Dim lalunos As New List(Of BriteRix.DALDTOs.DTOSumarioFaltaApoio)

        ' The time slot is loaded first because both return paths need its HoraInicio and
        ' HoraTermo.
        Dim at As New AnoLectivoTempoLectivoTurma(pkTempoLectivo)

        Dim dt = DB.Select.From(SumarioApoioIndividual.Schema).Where(SumarioApoioIndividual.Fk_ProfessorColumn).IsEqualTo(pkProfessor).And(SumarioApoioIndividual.Fk_DisciplinaColumn).IsEqualTo(pkDisciplina).And(SumarioApoioIndividual.GrupoColumn).IsEqualTo(grupo).And(
            SumarioApoioIndividual.DataSumarioColumn).IsEqualTo(Dia).And(SumarioApoioIndividual.Fk_TempoLectivoColumn).IsEqualTo(pkTempoLectivo).ExecuteDataSet().Tables(0)

        If (dt.Rows.Count = 0) Then
            ' No summary yet returns a new one: pk 0, number 0, empty description, Now as save
            ' time, both flags False and an empty student list. Callers can tell it is unsaved by
            ' the pk of 0.
            Return New BriteRix.DALDTOs.DTOSumarioApoioIndividual(0, Dia, "", pkTempoLectivo, 0, "", Now, grupo, pkProfessor, pkDisciplina, lalunos, False, False, at.HoraInicio, at.HoraTermo)
        End If

        If carregaFaltas Then
            Dim service As New BriteRix.DAL.ApoiosService
            ' Only the first matching row is used, both here and when building the DTO below, even
            ' if more than one summary matches.
            lalunos = service.DaListaAlunosEmApoioIndividuaisParaFalta(pkDisciplina, pkProfessor, grupo, anoLectivo, dt.Rows(0).Try(SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual, 0))
        End If
        Dim res As New BriteRix.DALDTOs.DTOSumarioApoioIndividual(dt.Rows(0).Try(SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual, 0), dt.Rows(0).Try(Of Date)(SumarioApoioIndividual.Columns.DataSumario, Date.MinValue), "", pkTempoLectivo, dt.Rows(0).Try(SumarioApoioIndividual.Columns.NumeroSumario, 0), dt.Rows(0).Try(Of String)(SumarioApoioIndividual.Columns.DescricaoSumario, ""), dt.Rows(0).Try(Of Date)(SumarioApoioIndividual.Columns.DataGravacao, Date.MinValue), grupo, pkProfessor, pkDisciplina, lalunos, dt.Rows(0).Try(Of Boolean)(SumarioApoioIndividual.Columns.SemNumeracao, False), dt.Rows(0).Try(Of Boolean)(SumarioApoioIndividual.Columns.NumeracaoCanceladaPelaGestao, False), at.HoraInicio, at.HoraTermo)
        Return res
    End Function

    ''' <summary>
    ''' Returns a two-item sequence holding the earliest and latest summary dates for the teacher,
    ''' subject and group within the given range. Both items are Nothing when an argument is invalid
    ''' or there are no rows.
    ''' </summary>
    Function GetMinMaxDatasSumariosApoioIndividualProfessor(pkProfessor As Integer, pkDisciplina As Integer, grupo As String, inicio1p As Date, termo3p As Date) As IEnumerable(Of Nullable(Of Date))

        ' A zero teacher or subject, or an end before the start, skips the query entirely. For
        ' example, termo3p one day before inicio1p returns {Nothing, Nothing}.
        If pkProfessor = 0 OrElse pkDisciplina = 0 OrElse termo3p < inicio1p Then
            Return {Nothing, Nothing}
        End If

        Dim dt As DataTable =
            DB.Select(
            New SubSonic.Aggregate(SumarioApoioIndividual.Columns.DataSumario, "DataInicio", SubSonic.AggregateFunction.Min),
            New SubSonic.Aggregate(SumarioApoioIndividual.Columns.DataSumario, "DataTermo", SubSonic.AggregateFunction.Max)
            ).From(SumarioApoioIndividual.Schema
            ).Where(
            SumarioApoioIndividual.Columns.Fk_Professor
            ).IsEqualTo(pkProfessor
            ).And(
            SumarioApoioIndividual.Columns.Fk_Disciplina
            ).IsEqualTo(pkDisciplina
            ).And(
            SumarioApoioIndividual.Columns.Grupo
            ).IsEqualTo(grupo
            ).And(
            SumarioApoioIndividual.Columns.DataSumario
            ).IsBetweenAnd(
            inicio1p,
            termo3p
            ).ExecuteDataSet().Tables(0)

        If IsNothing(dt) OrElse dt.Rows.Count = 0 Then
            Return {Nothing, Nothing}
        Else
            ' With no matching summaries the aggregate row usually holds nulls, and these reads
            ' then give Nothing for both values.
            Dim inicio As Nullable(Of Date) = dt.Rows(0).Try(Of Nullable(Of Date))("DataInicio", Nothing)
            Dim Termo As Nullable(Of Date) = dt.Rows(0).Try(Of Nullable(Of Date))("DataTermo", Nothing)
            Return {inicio, Termo}
        End If

    End Function


    ''' <summary>
    ''' For each student and subject pair, returns the first and last absence date between the two
    ''' days. Times are dropped from both bounds. An empty student or subject list, or an end before
    ''' the start, returns an empty list.
    ''' </summary>
    Shared Function DaDatasMinMaxFaltasAlunos(pksAlunos As IEnumerable(Of Integer), pksDisciplinas As IEnumerable(Of Integer), dataInicio As Date, dataTermo As Date) As IEnumerable(Of DTOPrimeiraUltimaFaltaApoio)
        Dim util As New UtilService

        Dim result As New List(Of DTOPrimeiraUltimaFaltaApoio)

        If Not (pksAlunos.HasItems AndAlso pksDisciplinas.HasItems) OrElse dataTermo < dataInicio Then
            Return result
        End If

        pksDisciplinas = pksDisciplinas.Distinct

        ' With more than 2000 subjects the subject filter is left out of the SQL and applied in
        ' memory afterwards. That keeps every IN list in a query to at most 2000 items. Below that
        ' limit the subjects go into the query as an IN list.
        If pksDisciplinas.Count > 2000 Then
            For Each listaPksAlunos As List(Of Integer) In util.GetSplittedList(pksAlunos.Distinct, 2000)
                result.AddRange(
                    DB.Select(
                    New SubSonic.Aggregate(SumarioFaltaApoioIndividual.Fk_AlunoColumn, SumarioFaltaApoioIndividual.Columns.Fk_Aluno, SubSonic.AggregateFunction.GroupBy),
                    New SubSonic.Aggregate(SumarioFaltaApoioIndividual.Fk_DisciplinaColumn, SumarioFaltaApoioIndividual.Columns.Fk_Disciplina, SubSonic.AggregateFunction.GroupBy),
                    New SubSonic.Aggregate(SumarioFaltaApoioIndividual.DataFaltaColumn, "PrimeiraFalta", SubSonic.AggregateFunction.Min),
                    New SubSonic.Aggregate(SumarioFaltaApoioIndividual.DataFaltaColumn, "UltimaFalta", SubSonic.AggregateFunction.Max)
                    ).From(SumarioFaltaApoioIndividual.Schema
                    ).Where(SumarioFaltaApoioIndividual.Fk_AlunoColumn
                    ).In(listaPksAlunos
                    ).And(
                    SumarioFaltaApoioIndividual.DataFaltaColumn
                    ).IsBetweenAnd(dataInicio.Date, dataTermo.Date
                    ).ExecuteTypedList(Of DTOPrimeiraUltimaFaltaApoio)()
                )
            Next
            ' Drops the groups for subjects the caller did not ask for. These can be present
            ' because the query in this branch had no subject filter.
            result.RemoveAll(Function(x) Not pksDisciplinas.Contains(x.FK_Disciplina))
        Else
            For Each listaPksAlunos As List(Of Integer) In util.GetSplittedList(pksAlunos.Distinct, 2000)
                result.AddRange(
                    DB.Select(
                    New SubSonic.Aggregate(SumarioFaltaApoioIndividual.Fk_AlunoColumn, SumarioFaltaApoioIndividual.Columns.Fk_Aluno, SubSonic.AggregateFunction.GroupBy),
                    New SubSonic.Aggregate(SumarioFaltaApoioIndividual.Fk_DisciplinaColumn, SumarioFaltaApoioIndividual.Columns.Fk_Disciplina, SubSonic.AggregateFunction.GroupBy),
                    New SubSonic.Aggregate(SumarioFaltaApoioIndividual.DataFaltaColumn, "PrimeiraFalta", SubSonic.AggregateFunction.Min),
                    New SubSonic.Aggregate(SumarioFaltaApoioIndividual.DataFaltaColumn, "UltimaFalta", SubSonic.AggregateFunction.Max)
                    ).From(SumarioFaltaApoioIndividual.Schema
                    ).Where(SumarioFaltaApoioIndividual.Fk_AlunoColumn
                    ).In(listaPksAlunos
                    ).And(
                    SumarioFaltaApoioIndividual.Fk_DisciplinaColumn
                    ).In(pksDisciplinas
                    ).And(
                    SumarioFaltaApoioIndividual.DataFaltaColumn
                    ).IsBetweenAnd(dataInicio.Date, dataTermo.Date
                    ).ExecuteTypedList(Of DTOPrimeiraUltimaFaltaApoio)()
                )
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Moves the start date of the given support files to novaDataInicio. Files from another school
    ''' year are ignored, and so are files that ended before the new start. After saving, it logs
    ''' the change and deletes the changed files' absences from the school year's start up to the
    ''' day before the new start.
    ''' </summary>
    Sub AlteraDataInicioApoiosProfessor(novaDataInicio As Date, pksFichas As IEnumerable(Of Integer), anoLectivo As Integer, user As String, ip As String)
        If Not pksFichas.HasItems Then Return
        Dim idTipoObjetoLog As String = "2ECAC7A6-2D83-4B56-A2DD-8CD9F0DC308A"
        Dim util As New UtilService
        Dim profService As New TalroZo.EnsinoBasico.ProfessorServiceNovoLayout
        Dim logBuilder As New StringBuilder
        Dim logFormat As String = "PkProfessor:{0},PkApoio:{1},Inicio:{2},NovoInicio:{3}."
        Dim alComLimites As TalroZo.EnsinoBasico.AnoLectivoService.AnoLectivoComLimites = ProfissionalAnoLectivoService.GetDatasLimitesDoAnoLectivoInteiro(anoLectivo)
        ' The school year limits are read before anything is saved, because the absence deletion
        ' afterwards needs alComLimites.Inicio.
        If alComLimites.AnoLectivo = 0 Then Return 'anoLectivo nao definido nas configurações dos anos letivos


        Dim fichasSave As New FichaAlunoApoioCollection
        Dim fichasResult As New FichaAlunoApoioCollection
        ' The school year filter means pks of files from other years are dropped without error.
        For Each listaPksFichas As List(Of Integer) In util.GetSplittedList(pksFichas.Distinct, 2000)
            fichasSave.AddRange(
                DB.SelectAllColumnsFrom(Of FichaAlunoApoio)().Where(
                FichaAlunoApoio.Columns.Pk_FichaAlunoApoio
                ).In(listaPksFichas
                ).And(
                FichaAlunoApoio.Columns.AnoLectivo
                ).IsEqualTo(anoLectivo
                ).ExecuteAsCollection(Of FichaAlunoApoioCollection)()
                )
        Next
        For Each fich As FichaAlunoApoio In fichasSave
            ' The log line holds the old start, read before it is overwritten below. It is only
            ' appended if the file is actually changed.
            Dim log As String = String.Format(logFormat, fich.Fk_ProfessorApoio, fich.Pk_FichaAlunoApoio, fich.AceiteEm.To_ddmmyyyy_ZeroPadded, novaDataInicio.To_ddmmyyyy_ZeroPadded)
            If (fich.TerminadoEmHasValue AndAlso fich.TerminadoEm.Date < novaDataInicio.Date.Date) Then Continue For 'Terminado antes do novo inicio nao esta ativo logo nao pode ficar com data de inico depois do termo
            ' Proposal, evaluation and acceptance dates are all set to the same day, and the time
            ' part is dropped.
            fich.PropostoEm = novaDataInicio.Date
            fich.AvaliadoEm = novaDataInicio.Date
            fich.AceiteEm = novaDataInicio.Date
            fichasResult.Add(fich)
            logBuilder.AppendLine(log)
        Next
        If fichasResult.Any Then
            fichasResult.SaveAll(TalroZo.EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
            Dim logService As New LogService
            logService.SaveLog(idTipoObjetoLog, ip, logBuilder.ToString, "", Nothing, user, 0)
            ' Runs only after the files are saved. It removes absences recorded from the start of
            ' the school year up to the day before the new start date for the changed files.
            ApagaFaltasEntreDatas(fichasResult.Select(Function(x) x.Pk_FichaAlunoApoio), alComLimites.AnoLectivo, alComLimites.Inicio, novaDataInicio.Date.AddDays(-1), user, ip)
        End If
    End Sub

    ''' <summary>
    ''' Sets or clears the end date of the given support files for the school year. Nothing clears
    ''' the end date. A file that starts after the new end is skipped. When a date is given,
    ''' absences from the new end date to the end of the school year are deleted once the files are
    ''' saved.
    ''' </summary>
    Sub AlteraDataTermoApoiosProfessor(novaDataTermo As Nullable(Of Date), pksFichas As IEnumerable(Of Integer), anoLectivo As Integer, user As String, ip As String)
        If Not pksFichas.HasItems Then Return
        Dim idTipoObjetoLog As String = "24FE625A-F22F-4026-8707-4F274A3A765A"
        Dim util As New UtilService
        Dim profService As New TalroZo.EnsinoBasico.ProfessorServiceNovoLayout
        Dim logBuilder As New StringBuilder
        Dim logFormat As String = "PkProfessor:{0},PkApoio:{1},Termo:{2},NovoTermo:{3}."
        ' Replaced on the next line by the value read from ProfissionalAnoLectivoService.
        Dim alComLimites As New TalroZo.EnsinoBasico.AnoLectivoService.AnoLectivoComLimites
        alComLimites = ProfissionalAnoLectivoService.GetDatasLimitesDoAnoLectivoInteiro(anoLectivo)
        If alComLimites.AnoLectivo = 0 Then Return 'anoLectivo nao definido nas configurações dos anos letivos


        Dim fichasSave As New FichaAlunoApoioCollection
        Dim fichasResult As New FichaAlunoApoioCollection
        For Each listaPksFichas As List(Of Integer) In util.GetSplittedList(pksFichas.Distinct, 2000)
            fichasSave.AddRange(
                DB.SelectAllColumnsFrom(Of FichaAlunoApoio)().Where(
                FichaAlunoApoio.Columns.Pk_FichaAlunoApoio
                ).In(listaPksFichas
                ).And(
                FichaAlunoApoio.Columns.AnoLectivo
                ).IsEqualTo(anoLectivo
                ).ExecuteAsCollection(Of FichaAlunoApoioCollection)()
                )
        Next
        For Each fich As FichaAlunoApoio In fichasSave
            ' The empty string passed to To_ddmmyyyy_ZeroPadded is the text used in the log when
            ' the new end date is Nothing.
            Dim log As String = String.Format(logFormat, fich.Fk_ProfessorApoio, fich.Pk_FichaAlunoApoio, fich.TerminadoEm.To_ddmmyyyy_ZeroPadded, novaDataTermo.To_ddmmyyyy_ZeroPadded(""))
            If (novaDataTermo.HasValue AndAlso fich.AceiteEm.Date > novaDataTermo.Value.Date) Then Continue For 'Se inicio depois do novo termo, vai ficar ativo, nao pode ficar com termo antes do inicio
            ' TerminadoEm is only written when a date is given. Clearing rests on
            ' TerminadoEmHasValue becoming False on the next line.
            If novaDataTermo.HasValue Then
                fich.TerminadoEm = novaDataTermo.Value.Date
            End If
            fich.TerminadoEmHasValue = novaDataTermo.HasValue
            fichasResult.Add(fich)
            logBuilder.AppendLine(log)
        Next
        If fichasResult.Any Then
            fichasResult.SaveAll(TalroZo.EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
            Dim logService As New LogService
            logService.SaveLog(idTipoObjetoLog, ip, logBuilder.ToString, "", Nothing, user, 0)

            'Se alterou fim do apoio, temos de apagar as faltas entre o novo fim e o fim do ano letivo
            If novaDataTermo.HasValue Then
                ' The deleted range starts on the new end day itself and runs through the school
                ' year's last day. For example, a new end on day D removes the absences of D and
                ' of every day after it up to the year's end.
                ApagaFaltasEntreDatas(fichasResult.Select(Function(x) x.Pk_FichaAlunoApoio), alComLimites.AnoLectivo, novaDataTermo.Value, alComLimites.Termo, user, ip)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Deletes every absence recorded in support summaries for the given files whose summary date
    ''' lies between dataInicio and dataTermo, inclusive. Absences are matched to a file by teacher,
    ''' subject, group and student. One log entry lists each deleted row.
    ''' </summary>
    Private Sub ApagaFaltasEntreDatas(pksFichas As IEnumerable(Of Integer), anoLectivo As Integer, dataInicio As Date, dataTermo As Date, user As String, ip As String)
        ' Returns without doing anything when there are no files, the year is 0, either date is
        ' Date.MinValue or Date.MaxValue, or the end is before the start. Limits that were never
        ' set therefore cannot widen the deletion to a whole range.
        If Not (pksFichas.HasItems AndAlso anoLectivo <> 0 AndAlso Not {dataInicio, dataTermo}.Contains(Date.MinValue) AndAlso Not {dataInicio, dataTermo}.Contains(Date.MaxValue)) OrElse dataTermo.Date < dataInicio.Date Then
            Return
        End If
        Dim util As New UtilService
        Dim idTipoObjetoLogApagarFaltas As String = "B3AE00F1-80DB-424B-9161-9E926BABD6A6"
        Dim logBuilder As New StringBuilder
        Dim logModelApagarFalta As String = "PK_SumarioFaltaApoioIndividual:{0},PK_FichaAlunoApoio:{1},PK_SumarioApoio:{2},FK_TipoFalta:{3},FK_MotivoJustificacaoFalta:{4}"
        ' A file links to summaries by teacher, subject and group. It links to absences by summary
        ' and by the file's student, so another student's absence in the same summary is not
        ' matched. The pk IN list is appended per piece in the loop below.
        Dim sqlApagarFaltas As String = "SELECT " & String.Join(",", {SumarioFaltaApoioIndividual.Columns.Pk_SumarioFaltaApoioIndividual, FichaAlunoApoio.Columns.Pk_FichaAlunoApoio, SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual, SumarioFaltaApoioIndividual.Columns.Fk_TipoFalta, SumarioFaltaApoioIndividual.Columns.Fk_MotivoJustificacaoFalta}) & " FROM " & Tables.FichaAlunoApoio & " INNER JOIN " & Tables.SumarioApoioIndividual & " ON " & String.Join(" AND ", {SumarioApoioIndividual.Fk_ProfessorColumn.QualifiedName & " = " & FichaAlunoApoio.Fk_ProfessorApoioColumn.QualifiedName, SumarioApoioIndividual.Fk_DisciplinaColumn.QualifiedName & " = " & FichaAlunoApoio.Fk_DisciplinaColumn.QualifiedName, SumarioApoioIndividual.GrupoColumn.QualifiedName & " = " & FichaAlunoApoio.GrupoColumn.QualifiedName}) & " INNER JOIN " & Tables.SumarioFaltaApoioIndividual & " ON " & String.Join(" AND ", {SumarioFaltaApoioIndividual.Fk_SumarioApoioColumn.QualifiedName & " = " & SumarioApoioIndividual.Pk_SumarioApoioIndividualColumn.QualifiedName, SumarioFaltaApoioIndividual.Fk_AlunoColumn.QualifiedName & " = " & FichaAlunoApoio.Fk_AlunoColumn.QualifiedName}) & " WHERE " & String.Join(" AND ", {FichaAlunoApoio.AnoLectivoColumn.QualifiedName & " = @anoLectivo", util.SQLIsBetweenParam(SumarioApoioIndividual.DataSumarioColumn.QualifiedName, "dataInicio", "dataTermo")})
        logBuilder.AppendLine("Apagou faltas de apoios entre " & dataInicio.To_ddmmyyyy_ZeroPadded & " e " & dataTermo.To_ddmmyyyy_ZeroPadded)
        Dim pksFaltasApagar As New List(Of Integer)
        For Each listaPksFichas As List(Of Integer) In util.GetSplittedList(pksFichas.Distinct, 2000)
            ' Each piece of at most 2000 file pks runs the same SQL with the same parameters. Only
            ' the appended IN list differs between pieces.
            Dim dtFaltas As DataTable = Q(BdItem.SigaAJ_Profissional, sqlApagarFaltas & " AND " & FichaAlunoApoio.Pk_FichaAlunoApoioColumn.QualifiedName & " IN " & UtilService.BuildIN(listaPksFichas, ""), Parameter(Of Integer)("anoLectivo", anoLectivo), Parameter(Of Date)("dataInicio", dataInicio.Date), Parameter(Of Date)("dataTermo", dataTermo.Date))
            For Each r As DataRow In dtFaltas.Rows
                Dim pkFalta As Integer = r.Try(SumarioFaltaApoioIndividual.Columns.Pk_SumarioFaltaApoioIndividual, 0)
                ' The pks collected here are deleted only after all pieces have been read. An
                ' absence found through two files is deleted once, because of the Distinct below.
                pksFaltasApagar.Add(pkFalta)
                logBuilder.AppendLine(String.Format(logModelApagarFalta, pkFalta, r.Try(FichaAlunoApoio.Columns.Pk_FichaAlunoApoio, 0), r.Try(SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual, 0), r.Try(SumarioFaltaApoioIndividual.Columns.Fk_TipoFalta, 0), r.Try(SumarioFaltaApoioIndividual.Columns.Fk_MotivoJustificacaoFalta, 0)))
            Next
        Next
        ' The log is saved only when something was deleted, so an empty range leaves no log entry.
        If pksFaltasApagar.HasItems Then
            For Each sublistPksFaltasApagar As List(Of Integer) In util.GetSplittedList(pksFaltasApagar.Distinct, 2000)
                DB.Delete.From(SumarioFaltaApoioIndividual.Schema).Where(SumarioFaltaApoioIndividual.Columns.Pk_SumarioFaltaApoioIndividual).In(sublistPksFaltasApagar).Execute()
            Next
            Dim logService As New LogService
            logService.SaveLog(idTipoObjetoLogApagarFaltas, ip, logBuilder.ToString, "", Nothing, user, 0)
        End If
    End Sub

    ''' <summary>
    ''' Maps each requested group to the pk of its summary for the teacher, subject, day and time
    ''' slot, or to 0 when no summary exists. The grupos must not contain duplicates, because
    ''' ToDictionary throws ArgumentException on a repeated key.
    ''' </summary>
    Shared Function Get_PksSumariosGruposApoios(pkProfessor As Integer, pkDisciplina As Integer, grupos As IEnumerable(Of String), data As Date, pkTempoLectivo As Integer) As Dictionary(Of String, Integer)
        Dim util As New UtilService
        Dim dt As New DataTable
        If Not grupos.HasItems Then Return New Dictionary(Of String, Integer)
        Dim dictRes As Dictionary(Of String, Integer) = grupos.ToDictionary(Function(k) k, Function(v) 0)
        ' Invalid criteria still return every group mapped to 0, not an empty dictionary.
        If pkProfessor = 0 OrElse pkDisciplina = 0 OrElse data = Date.MinValue OrElse pkTempoLectivo = 0 Then
            Return dictRes
        End If

        ' Results from each piece of at most 2000 groups are merged into one table before the map
        ' is filled.
        For Each sublistGrupos As List(Of String) In util.GetSplittedList(grupos.Distinct, 2000)
            dt.Merge(
                DB.Select(
                SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual,
                SumarioApoioIndividual.Columns.Grupo
                ).From(SumarioApoioIndividual.Schema
                ).Where(SumarioApoioIndividual.Columns.DataSumario
                ).IsEqualTo(data.Date
                ).And(SumarioApoioIndividual.Columns.Fk_TempoLectivo
                ).IsEqualTo(pkTempoLectivo
                ).And(SumarioApoioIndividual.Columns.Fk_Disciplina
                ).IsEqualTo(pkDisciplina
                ).And(SumarioApoioIndividual.Columns.Fk_Professor
                ).IsEqualTo(pkProfessor
                ).And(SumarioApoioIndividual.Columns.Grupo
                ).In(sublistGrupos
                ).ExecuteDataSet().Tables(0))
        Next
        If dt.Rows.Count = 0 Then Return dictRes
        For Each r As DataRow In dt.Rows
            ' When a group has more than one matching summary, the last row read decides the pk.
            dictRes(r.Try(Of String)(SumarioApoioIndividual.Columns.Grupo, "")) = r.Try(SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual, 0)
        Next
        Return dictRes
    End Function

    Sub ApagaFaltaApoio(idFalta As Integer)
        SumarioFaltaApoioIndividual.Delete(idFalta)
    End Sub

    ''' <summary>
    ''' Resolves an enrolment to its student, class and school year, then returns that student's
    ''' support absences within the school year's date limits. Enrolment 0, an enrolment that is not
    ''' found, or one without a class returns an empty list.
    ''' </summary>
    Function DaFaltasSumariosApoiosAluno(fkMatricula As Integer) As IEnumerable(Of TalroZo.EnsinoBasico.ApoiosService.SumarioComFaltas)
        Dim turmaService As New TurmaService
        Dim turmaWebService As New TurmaWebService

        If fkMatricula = 0 Then
            Return New List(Of TalroZo.EnsinoBasico.ApoiosService.SumarioComFaltas)
        End If
        Dim matriculaAluno As New Matricula(fkMatricula)
        If matriculaAluno.IsNew Then
            Return New List(Of TalroZo.EnsinoBasico.ApoiosService.SumarioComFaltas)
        End If
        Dim idTurma As Integer = turmaService.DaIDTurmaPelaMatricula(fkMatricula)
        If idTurma = 0 Then
            Return New List(Of TalroZo.EnsinoBasico.ApoiosService.SumarioComFaltas)
        End If
        Dim anoLectivo As Integer = turmaWebService.GetAnoLetivoTurma(idTurma)
        Dim datas As TalroZo.EnsinoBasico.AnoLectivoService.AnoLectivoComLimites = ProfissionalAnoLectivoService.GetDatasLimitesDoAnoLectivoInteiro(anoLectivo)

        Return DaFaltasSumariosApoiosAluno(matriculaAluno.Fk_Aluno, datas.AnoLectivo, datas.Inicio, datas.Termo)
    End Function

    ''' <summary>
    ''' Returns the student's support summaries in the school year between the two days, each with
    ''' its absences, time slot hours and subject name. Absences with a type outside 1 to 5 are
    ''' dropped.
    ''' </summary>
    Function DaFaltasSumariosApoiosAluno(fkAluno As Integer, anoLectivo As Integer, dataInicio As Date, dataTermo As Date) As IEnumerable(Of TalroZo.EnsinoBasico.ApoiosService.SumarioComFaltas)
        Dim util As New UtilService
        If fkAluno = 0 OrElse anoLectivo = 0 OrElse dataInicio = Date.MinValue OrElse dataTermo = Date.MinValue Then
            Return New List(Of TalroZo.EnsinoBasico.ApoiosService.SumarioComFaltas)
        End If
        ' Only the FROM and INNER JOIN part comes from the builder. The condition that matches the
        ' support file's subject and group to the summary's, and its student to the absence's, is
        ' appended below as plain SQL.
        Dim sqlFaltas As String = DB.Select(
            SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual,
            FichaAlunoApoio.Fk_AlunoColumn.QualifiedName & " " & FichaAlunoApoio.Columns.Fk_Aluno,
            Disciplina.Columns.NomeExtenso,
            FichaAlunoApoio.GrupoColumn.QualifiedName & " " & FichaAlunoApoio.Columns.Grupo,
            SumarioApoioIndividual.Columns.DataSumario,
            AnoLectivoTempoLectivoTurma.HoraInicioColumn.QualifiedName & " " & AnoLectivoTempoLectivoTurma.Columns.HoraInicio,
            AnoLectivoTempoLectivoTurma.HoraTermoColumn.QualifiedName & " " & AnoLectivoTempoLectivoTurma.Columns.HoraTermo,
            SumarioFaltaApoioIndividual.Columns.Pk_SumarioFaltaApoioIndividual,
            SumarioFaltaApoioIndividual.Columns.Fk_TipoFalta,
            SumarioFaltaApoioIndividual.Columns.Fk_MotivoJustificacaoFalta
        ).From(FichaAlunoApoio.Schema
        ).InnerJoin(Disciplina.Pk_DisciplinaColumn, FichaAlunoApoio.Fk_DisciplinaColumn
        ).InnerJoin(SumarioApoioIndividual.Fk_ProfessorColumn, FichaAlunoApoio.Fk_ProfessorApoioColumn
        ).InnerJoin(SumarioFaltaApoioIndividual.Fk_SumarioApoioColumn, SumarioApoioIndividual.Pk_SumarioApoioIndividualColumn
        ).InnerJoin(AnoLectivoTempoLectivoTurma.Pk_AnoLectivoTempoLectivoColumn, SumarioApoioIndividual.Fk_TempoLectivoColumn
        ).BuildSqlStatement

        sqlFaltas &= " WHERE " & String.Join(vbCrLf & " AND ", {
            String.Format("{0} = {1}", SumarioApoioIndividual.Fk_DisciplinaColumn.QualifiedName, FichaAlunoApoio.Fk_DisciplinaColumn.QualifiedName),
            String.Format("{0} = {1}", SumarioApoioIndividual.GrupoColumn.QualifiedName, FichaAlunoApoio.GrupoColumn.QualifiedName),
            String.Format("{0} = {1}", SumarioFaltaApoioIndividual.Fk_AlunoColumn.QualifiedName, FichaAlunoApoio.Fk_AlunoColumn.QualifiedName),
            String.Format("{0} = @anoLectivo", FichaAlunoApoio.AnoLectivoColumn.QualifiedName),
            util.SQLIsBetweenParam(SumarioApoioIndividual.DataSumarioColumn.QualifiedName, "dataInicio", "dataTermo"),
            String.Format("{0} = @fkAluno", FichaAlunoApoio.Fk_AlunoColumn.QualifiedName)
        })

        ' Values are passed as named parameters. Only the column names, which come from the
        ' schema, are put into the SQL text.
        Dim dtFaltas As DataTable = Q(BdItem.SigaAJ_Profissional, sqlFaltas, Parameter(Of Integer)("anoLectivo", anoLectivo), Parameter(Of Date)("dataInicio", dataInicio.Date), Parameter(Of Date)("dataTermo", dataTermo.Date), Parameter(Of Integer)("fkAluno", fkAluno))
        If dtFaltas.Rows.Count = 0 Then
            Return New List(Of TalroZo.EnsinoBasico.ApoiosService.SumarioComFaltas)
        Else
            Dim result As New Dictionary(Of Integer, TalroZo.EnsinoBasico.ApoiosService.SumarioComFaltas)
            For Each r As DataRow In dtFaltas.Rows
                Dim pksumario As Integer = r.Try(SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual, 0)
                ' The query returns one row per absence. Rows are grouped by summary pk, and the
                ' first row of each summary supplies its date, hours, student and subject.
                If Not result.ContainsKey(pksumario) Then
                    result(pksumario) = New TalroZo.EnsinoBasico.ApoiosService.SumarioComFaltas With {
                        .idSumario = pksumario,
                        .Data = r.Try(Of Date)(SumarioApoioIndividual.Columns.DataSumario, Date.MinValue),
                        .HoraInicio = r.Try(Of String)(AnoLectivoTempoLectivoTurma.Columns.HoraInicio, "00:00"),
                        .HoraTermo = r.Try(Of String)(AnoLectivoTempoLectivoTurma.Columns.HoraTermo, "00:00"),
                        .Hora = .HoraInicio & " - " & .HoraTermo,
                        .idAluno = r.Try(FichaAlunoApoio.Columns.Fk_Aluno, 0),
                        .NomeDisciplina = r.Try(Of String)(Disciplina.Columns.NomeExtenso, ""),
                        .GrupoApoio = r.Try(Of String)(FichaAlunoApoio.Columns.Grupo, ""),
                        .lFaltas = New List(Of AtividadesNaoLetivas.Falta)
                    }
                End If
                Dim sumario As TalroZo.EnsinoBasico.ApoiosService.SumarioComFaltas = result(pksumario)
                Dim f As New AtividadesNaoLetivas.Falta

                f.PK_Falta = r.Try(SumarioFaltaApoioIndividual.Columns.Pk_SumarioFaltaApoioIndividual, 0)
                f.IdTipo = r.Try(SumarioFaltaApoioIndividual.Columns.Fk_TipoFalta, 0)
                ' Maps the type id to a one-letter code and a description: 1 I, 2 M, 3 D, 4 J and
                ' 5 P. Only type 4, justified, also takes the justification reason.
                Select Case f.IdTipo
                    Case 1
                        f.Tipo = "I"
                        f.DescricaoFalta = "Injustificada"
                    Case 2
                        f.Tipo = "M"
                        f.DescricaoFalta = "Material"
                    Case 3
                        f.Tipo = "D"
                        f.DescricaoFalta = "Disciplinar"
                    Case 4
                        f.Tipo = "J"
                        f.DescricaoFalta = "Justificada"
                        If Not IsNothing(r(SumarioFaltaApoioIndividual.Columns.Fk_MotivoJustificacaoFalta)) Then
                            f.Id_MotivoJustificacaoFalta = r.Try(SumarioFaltaApoioIndividual.Columns.Fk_MotivoJustificacaoFalta, 0)
                        End If
                    Case 5
                        f.Tipo = "P"
                        f.DescricaoFalta = "Pontualidade"
                    Case Else
                        ' Continue For skips to the next row before the absence is added, while
                        ' the summary created for that row stays in the result.
                        Continue For 'apesar de não possivel devemos ignorar este tipo de falta
                End Select
                f.Data = sumario.Data
                f.Hora = sumario.Hora
                f.idAluno = sumario.idAluno
                ' Absences read from the database are marked neither new nor for deletion, so
                ' saving them back unchanged through GravaFaltasSumariosApoiosAluno updates them
                ' in place.
                f.MarkAsNew = False
                f.MarkToDelete = False
                sumario.lFaltas.Add(f)
            Next
            Return result.Values.ToList
        End If
    End Function

    ''' <summary>
    ''' Saves one student's absences for one support summary as edited from the list above. It
    ''' returns False without writing anything when the summary or student is 0, the date is unset
    ''' or the start hour is blank. Otherwise it returns True after saving.
    ''' </summary>
    Function GravaFaltasSumariosApoiosAluno(faltas As TalroZo.EnsinoBasico.ApoiosService.SumarioComFaltas, user As String, ip As String) As Boolean
        If IsNothing(faltas) OrElse
            faltas.idSumario = 0 OrElse
            faltas.idAluno = 0 OrElse
            faltas.Data = Nothing OrElse
            String.IsNullOrWhiteSpace(faltas.HoraInicio) Then
            Return False
        End If

        ' Absences marked for deletion are only deleted when they have a pk. A new absence that
        ' was marked for deletion is simply skipped.
        For Each fAApagar In faltas.lFaltas.Where(Function(x) x.MarkToDelete AndAlso Not x.PK_Falta = 0)
            ApagaFaltaApoio(fAApagar.PK_Falta)
        Next

        ' The student's existing absences in this summary are loaded once, so the loop below can
        ' match edited absences to their records by pk.
        Dim fichasToSave As SumarioFaltaApoioIndividualCollection = DB.SelectAllColumnsFrom(Of SumarioFaltaApoioIndividual)().Where(
            SumarioFaltaApoioIndividual.Columns.Fk_Aluno
            ).IsEqualTo(faltas.idAluno
            ).And(SumarioFaltaApoioIndividual.Columns.Fk_SumarioApoio
            ).IsEqualTo(faltas.idSumario
            ).ExecuteAsCollection(Of SumarioFaltaApoioIndividualCollection)
        Dim result As New SumarioFaltaApoioIndividualCollection
        Dim sumario As New SumarioApoioIndividual(faltas.idSumario)
        For Each f In faltas.lFaltas.Where(Function(x) Not x.MarkToDelete)
            Dim pkFalta As Integer = f.PK_Falta
            ' An absence with pk 0, or with a pk not found among this student's absences in this
            ' summary, becomes a new record. Its subject, time slot, date and summary come from
            ' the summary.
            Dim entity As SumarioFaltaApoioIndividual = fichasToSave.FirstOrDefault(Function(x) pkFalta <> 0 AndAlso x.Pk_SumarioFaltaApoioIndividual = pkFalta)
            If pkFalta = 0 OrElse IsNothing(entity) Then
                entity = New SumarioFaltaApoioIndividual
                entity.Fk_Aluno = faltas.idAluno
                entity.Fk_Disciplina = sumario.Fk_Disciplina
                entity.Fk_TempoLectivo = sumario.Fk_TempoLectivo
                entity.DataFalta = sumario.DataSumario
                entity.Fk_SumarioApoio = sumario.Pk_SumarioApoioIndividual
            End If
            entity.Fk_TipoFalta = f.IdTipo
            ' The reason is set only for justified absences (type 4). It comes from the parent
            ' object, so every justified absence saved in one call gets the same reason.
            If f.IdTipo = 4 AndAlso faltas.HasMotive Then
                entity.Fk_MotivoJustificacaoFalta = faltas.GetMotiveId
            End If
            result.Add(entity)
        Next
        result.SaveAll(TalroZo.EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))

        Return True
    End Function

    ''' <summary>
    ''' Decides whether a support summary may be edited or deleted. An administrator is always
    ''' allowed. Anyone else must be the summary's author, must use an IP in the school's range when
    ''' the school checks IPs, and must be within the configured day or minute limit.
    ''' </summary>
    Shared Function VerificaPodeEliminarOuEditarSumarioApoio(idSumario As Integer, pkProfessor As Integer, anoLectivo As Integer, FK_Escola As Integer, IP As String, ConfigLimiteMaximoDiasSumarios As Integer, ConfigLimiteMaximoMinutosSumarios As Integer, E_Administrador As Boolean, EscolaUsaGamaIPS As Boolean) As ValidationResult
        If E_Administrador Then Return ValidationResult.ValidResult

        Dim apoio As New SumarioApoioIndividual(idSumario)
        ' The summary is loaded by id, and its author must equal pkProfessor. Otherwise validation
        ' fails with a message.
        If apoio.Fk_Professor <> pkProfessor Then Return ValidationResult.NotValidResult("Este sumário foi escrito por outro docente, não é possível editar.")

        If EscolaUsaGamaIPS Then
            Dim IPService As New GamaIPService
            If Not IPService.VerificaIPDentroDaGamaPrevista(FK_Escola, IP) Then
                Return ValidationResult.NotValidResult("Este computador (IP) não tem permissão para alterar sumários.")
            End If
        End If

        ' The date check only runs when at least one limit is above 0. Two limits of 0 mean any
        ' date is accepted.
        If (ConfigLimiteMaximoDiasSumarios > 0 OrElse ConfigLimiteMaximoMinutosSumarios > 0) Then

            ' The school year runs from September 1 of anoLectivo to August 31 of the following
            ' year.
            Dim inicioAno = New Date(anoLectivo, 9, 1)
            Dim fimAno = New Date(anoLectivo + 1, 8, 31)
            Dim v As ValidationResult = TalroZo.Profissional.SumariosService.VerificaDataValidadeSumario(apoio.DataSumario, apoio.Fk_TempoLectivo, inicioAno, fimAno, 0, apoio.Fk_Disciplina, True, anoLectivo, ConfigLimiteMaximoMinutosSumarios, ConfigLimiteMaximoDiasSumarios)
            If Not v.IsValid Then Return v

        End If

        Return ValidationResult.ValidResult
    End Function

    ''' <summary>
    ''' True when at least one support file of the teacher and subject, in one of the groups, is
    ''' active on the given date. Active means it started on or before that date and either has no
    ''' end or ends on or after it.
    ''' </summary>
    Shared Function VerificaApoioDentroData(data As Date, grupos As IEnumerable(Of String), pkProfessor As Integer, pkDisciplina As Integer) As Boolean
        Dim dt As DataTable = DB.Select(FichaAlunoApoio.Columns.Fk_Aluno
            ).From(FichaAlunoApoio.Schema
            ).Where(FichaAlunoApoio.Columns.Fk_Disciplina
            ).IsEqualTo(pkDisciplina
            ).And(FichaAlunoApoio.Columns.Fk_ProfessorApoio
            ).IsEqualTo(pkProfessor
            ).And(FichaAlunoApoio.Columns.Grupo
            ).In(grupos
            ).And(FichaAlunoApoio.Columns.AceiteEm
            ).IsLessThanOrEqualTo(data
            ).AndExpression(FichaAlunoApoio.Columns.TerminadoEm
            ).IsNull(
            ).Or(FichaAlunoApoio.Columns.TerminadoEm
            ).IsGreaterThanOrEqualTo(data
            ).CloseExpression(
            ).ExecuteDataSet().Tables(0)
        Return dt.Rows.Count > 0
    End Function

    ''' <summary>
    ''' Lists the student's support files for the school year. The start date is aliased as
    ''' IniciadoEm, the name it is read under when the typed list is filled.
    ''' </summary>
    Friend Shared Function GetFichasApoioAluno(alunoId As Integer, anoLectivo As Integer) As List(Of DTOApoioSimples)
        Return DB.Select(
            FichaAlunoApoio.Columns.Fk_ProfessorApoio,
            FichaAlunoApoio.Columns.Fk_Disciplina,
            FichaAlunoApoio.Columns.Grupo,
            FichaAlunoApoio.Columns.AceiteEm & " IniciadoEm",
            FichaAlunoApoio.Columns.TerminadoEm
        ).From(FichaAlunoApoio.Schema
        ).Where(
            FichaAlunoApoio.Columns.Fk_Aluno
        ).IsEqualTo(alunoId
        ).And(
            FichaAlunoApoio.Columns.AnoLectivo
        ).IsEqualTo(anoLectivo
        ).ExecuteTypedList(Of DTOApoioSimples)()
    End Function

End Class
End Namespace
