' Builds per-student summaries of absences recorded in individual support sessions, for two
' callers: a start-menu list with per-type counts, and a per-discipline list of individual
' absences over a date range. Both methods first load the student's support records (FichaApoio)
' and return an empty list when there are none. They then fetch the student's support-session
' absence rows and match them back to each record in memory. The first method also loads the
' student's active enrolments, so that each counted support can carry enrolment, option-group and
' shift ids. The second method groups absences by discipline only.
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.StringExt
Imports MilaLia.Core
Imports System.Runtime.CompilerServices
Imports MilaLia.Reporting
Imports Telerik.Reporting
Imports i9.relatorios.consulta
Imports MilaLia.Core.Extensions
Imports System.Web
Imports MilaLia.Core.ParallelExtensions
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Namespace EnsinoBasico
Partial Public Class ApoiosService

    ''' <summary>
    ''' Returns at most one DTO per support record, and only for disciplines in which the student
    ''' has a matching enrolment; isDT chooses between all of the student's supports and only those
    ''' tied to idProfessor.
    ''' </summary>
    Public Function GetListaFaltasApoioMenuInicial(idAluno As Integer, anoLectivo As Integer, pkTurma As Integer, isDT As Boolean, idProfessor As Integer, idDisciplinaDoProfessor As Integer) As List(Of DALDTOs.DTOFaltasAlunoDirectorTurma)

        Dim util As New GLOBAL_.UtilService
        Dim retorno As New List(Of DALDTOs.DTOFaltasAlunoDirectorTurma)
        Dim util_DA As New GLOBAL_.UtilService
        Dim anoService As New AnoLectivoService
        ' The school year's P1DataInicio and P3DataFim bound the absence query below, so absences
        ' outside the year are never counted.
        Dim datasAno = anoService.Get_AnoLectivo(anoLectivo)

        Dim queryApoios = DB.Select(DALENSINOBASICO.FichaApoio.Columns.Fk_Aluno, DALENSINOBASICO.FichaApoio.Columns.Fk_Disciplina, DALENSINOBASICO.FichaApoio.Columns.Fk_ProfessorApoio, DALENSINOBASICO.FichaApoio.Columns.Grupo).
            From(DALENSINOBASICO.FichaApoio.Schema).
            Where(DALENSINOBASICO.FichaApoio.Columns.Fk_Aluno).IsEqualTo(idAluno).
            And(DALENSINOBASICO.FichaApoio.Columns.AnoLectivo).IsEqualTo(anoLectivo)


        ' For someone other than the DT, keep supports the professor gives or supports in the
        ' professor's discipline; the bracketed expression keeps the OR from bypassing the student
        ' and year filters.
        If Not isDT Then
            queryApoios.AndExpression(DALENSINOBASICO.FichaApoio.Columns.Fk_ProfessorApoio).IsEqualTo(idProfessor).
                Or(DALENSINOBASICO.FichaApoio.Columns.Fk_Disciplina).IsEqualTo(idDisciplinaDoProfessor).CloseExpression()
        End If

        Dim dtFichasApoio As DataTable = queryApoios.ExecuteDataSet.Tables(0)

        If dtFichasApoio.Rows.Count = 0 Then
            Return retorno
        End If

        Dim listaApoios = (From r In dtFichasApoio.AsEnumerable()
                           Select New With {.Fk_Aluno = r.Try(DALENSINOBASICO.FichaApoio.Columns.Fk_Aluno, 0), .Fk_Disciplina = r.Try(DALENSINOBASICO.FichaApoio.Columns.Fk_Disciplina, 0), .Fk_ProfessorApoio = r.Try(DALENSINOBASICO.FichaApoio.Columns.Fk_ProfessorApoio, 0), .Grupo = r.Try(DALENSINOBASICO.FichaApoio.Columns.Grupo)}).ToList

        ' Joins each absence to its session for professor and group and aliases the columns, so
        ' the in-memory filter below can match them by Grupo, FK_Professor and FK_Disciplina; only
        ' the student and date limits run in SQL.
        Dim dtSumariosApoios = SQL.Q(SQL.Connection.bd_movimentos, DB.Select(DALENSINOBASICO.SumarioFaltaApoioIndividual.HoraInicioColumn.QualifiedName & " HoraInicio", DALENSINOBASICO.SumarioFaltaApoioIndividual.HoraTermoColumn.QualifiedName & " HoraTermo", DALENSINOBASICO.SumarioFaltaApoioIndividual.DataFaltaColumn.QualifiedName & " AS Data",
                                DALENSINOBASICO.SumarioFaltaApoioIndividual.Fk_DisciplinaColumn.QualifiedName & " AS Fk_Disciplina", DALENSINOBASICO.SumarioFaltaApoioIndividual.Fk_TipoFaltaColumn.QualifiedName & " AS TipoFalta", DALENSINOBASICO.SumarioApoioIndividual.Fk_ProfessorColumn.QualifiedName & " AS Fk_Professor",
                                DALENSINOBASICO.SumarioApoioIndividual.Columns.Grupo & " AS Grupo", DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_Aluno & " AS Fk_Aluno").
                            From(DALENSINOBASICO.SumarioFaltaApoioIndividual.Schema).InnerJoin(DALENSINOBASICO.SumarioApoioIndividual.Pk_SumarioApoioIndividualColumn, DALENSINOBASICO.SumarioFaltaApoioIndividual.Fk_SumarioApoioColumn).BuildSqlStatement() & " WHERE " & DALENSINOBASICO.SumarioFaltaApoioIndividual.Fk_AlunoColumn.QualifiedName & " = @idAluno " &
                            " AND " & DALENSINOBASICO.SumarioFaltaApoioIndividual.DataFaltaColumn.QualifiedName & " BETWEEN @P1DataInicio AND @P3DataFim ", SQL.Parameter(Of Integer)("idAluno", idAluno), SQL.Parameter(Of Date)("P1DataInicio", datasAno.P1DataInicio.Date), SQL.Parameter(Of Date)("P3DataFim", datasAno.P3DataFim.Date))

        ' Collects the student's enrolment lines for the year where the enrolment situation is 1,
        ' together with the discipline each line's curriculum entry belongs to.
        Dim queryMatriculadoNaTurma = DB.Select("DISTINCT " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula, DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula, DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno, DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina,
                                                DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular).
            From(DALENSINOBASICO.Matricula.Schema).InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).InnerJoin(
            DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(
            DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(
            DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(
            DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).
            Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno).
            And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(1)
        ' A pkTurma of zero or less leaves every class of that year in scope.
        If pkTurma > 0 Then
            queryMatriculadoNaTurma = queryMatriculadoNaTurma.And(DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(pkTurma)
        End If


        Dim dtDisciplinasDoAluno = queryMatriculadoNaTurma.ExecuteDataSet().Tables(0)


        ' Without an enrolment no support can be matched, so the result is empty even when
        ' supports and absences exist.
        If dtDisciplinasDoAluno.Rows.Count = 0 Then
            Return retorno
        End If

        ' Keyed by discipline: when several enrolment rows share a discipline, the last row read
        ' overwrites the others.
        Dim matriculas As New Dictionary(Of Integer, TransportIDsHelper)
        For Each r As DataRow In dtDisciplinasDoAluno.Rows
            Dim helper = New TransportIDsHelper(r.Try(DALENSINOBASICO.Matricula.Columns.Pk_Matricula, 0), r.Try(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, 0),
                                                r.Try(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0), r.Try(DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno, 0))
            matriculas(r.Try(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, 0)) = helper
        Next

        ' Discipline and professor ids are deduplicated so each name lookup runs once per distinct
        ' id.
        Dim listaDisicplinas = From r In listaApoios Select r.Fk_Disciplina

        Dim hashDisciplinas = UtilService.HashDisciplinas(listaDisicplinas.Distinct())

        Dim listaProfesores = (From r In listaApoios Select r.Fk_ProfessorApoio).Distinct.ToList
        Dim hash_professores As Dictionary(Of Integer, String) = UtilService.HashNomesProfessores(listaProfesores)

        For Each apoio In listaApoios

            Dim idDisciplina = apoio.Fk_Disciplina

            ' Supports for disciplines the student isn't enrolled in (in this class, if one was
            ' given) are silently dropped.
            If Not matriculas.ContainsKey(idDisciplina) Then
                Continue For
            End If

            Dim helperMatricula = matriculas(idDisciplina)

            ' Selects the absences for this exact group, professor and discipline; single quotes
            ' in the group are doubled so the filter string stays valid, e.g. group A'1 becomes
            ' 'A''1'.
            Dim sumariosDoAluno = dtSumariosApoios.Select("Grupo = '" & Replace(apoio.Grupo, "'", "''") & "' " &
                                                          "AND FK_Professor = " & apoio.Fk_ProfessorApoio & " " &
                                                          "AND  FK_Disciplina = " & apoio.Fk_Disciplina)

            Dim qtd_faltas As Integer = 0
            Dim qtd_faltas_just As Integer = 0
            Dim qtd_faltas_injust As Integer = 0
            Dim qtdAtrasos As Integer = 0
            Dim qtdAtrasos_Just As Integer = 0
            Dim qtdAtrasos_Injust As Integer = 0

            ' Each row is counted under its TipoFalta value 1 to 6; a missing value reads as 0
            ' and, like any other value, is not counted.
            If sumariosDoAluno.Length > 0 Then
                qtd_faltas = sumariosDoAluno.Count(Function(x) x.Try("TipoFalta", 0) = 1)
                qtd_faltas_just = sumariosDoAluno.Count(Function(x) x.Try("TipoFalta", 0) = 2)
                qtd_faltas_injust = sumariosDoAluno.Count(Function(x) x.Try("TipoFalta", 0) = 3)
                qtdAtrasos = sumariosDoAluno.Count(Function(x) x.Try("TipoFalta", 0) = 4)
                qtdAtrasos_Just = sumariosDoAluno.Count(Function(x) x.Try("TipoFalta", 0) = 5)
                qtdAtrasos_Injust = sumariosDoAluno.Count(Function(x) x.Try("TipoFalta", 0) = 6)

            End If

            Dim IDLinhaMatricula = helperMatricula.idLinhaMatricula
            Dim idGrupoOpcao = helperMatricula.idGrupoOpcaoDiciplinas
            Dim idOfertaTurno = helperMatricula.idOfertaTurno
            ' A professor with no name found gets an empty string rather than an error.
            Dim nomeProfessor = hash_professores.Try(apoio.Fk_ProfessorApoio, "")

            ' The constructor is positional and here receives unjustified before justified
            ' absences, so any change must follow its parameter order, not the order of the local
            ' variables.
            Dim dto As New DALDTOs.DTOFaltasAlunoDirectorTurma(hashDisciplinas(idDisciplina).NomeExtenso, "", qtd_faltas, qtdAtrasos, qtd_faltas_injust, qtd_faltas_just, 0, 0, idDisciplina, _
                                                               IDLinhaMatricula, idGrupoOpcao, idOfertaTurno, 0, 0, qtdAtrasos_Just, qtdAtrasos_Injust, 0, nomeProfessor, 0)

            ' Carries the professor and group so callers can tell apart several supports in the
            ' same discipline.
            dto.InformacaoApoio = New DALDTOs.DTOFaltasAlunoDirectorTurma.InfomacaoApoio(apoio.Fk_ProfessorApoio, apoio.Grupo)

            retorno.Add(dto)
        Next

        Return retorno
    End Function

    'Retorna a lista das faltas de apoio do aluno
    Public Function GetFaltasApoioAlunoAnoLetivo(ByVal IDAluno As Integer, dataInicio As Date, dataTermo As Date) As List(Of FaltasApoio)
        Dim retorno As New List(Of FaltasApoio)
        Dim anoService As New AnoLectivoService
        ' The school year is derived from the date range and then used to filter support records
        ' by year.
        Dim anoLectivo = anoService.DaAnoLectivoEntreDatas(dataInicio, dataTermo)

        Dim cod_falta As New Dictionary(Of Integer, String)
        cod_falta(1) = "I"
        cod_falta(2) = "M"
        cod_falta(3) = "D"
        cod_falta(4) = "J"
        cod_falta(5) = "P"
        cod_falta(6) = "TPC"

        ' Keeps support records whose active period overlaps the range: NOT(start after dataTermo
        ' OR end before dataInicio), with a null TerminadoEm treated as dataTermo, i.e. still
        ' open. E.g. start 10 Jan, no end, range 1–31 Jan: neither test holds, so it is kept.
        Dim faltasApoio = SQL.Q(SQL.Connection.bd_movimentos, DB.Select(DALENSINOBASICO.FichaApoio.Columns.Pk_FichaApoio, DALENSINOBASICO.FichaApoio.Columns.Grupo, DALENSINOBASICO.FichaApoio.Columns.Fk_Disciplina, DALENSINOBASICO.Disciplina.Columns.NomeExtenso).
            From(DALENSINOBASICO.FichaApoio.Schema).InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.FichaApoio.Fk_DisciplinaColumn).BuildSqlStatement & " Where " & DALENSINOBASICO.FichaApoio.Columns.Fk_Aluno & " = @IDAluno  and " & DALENSINOBASICO.FichaApoio.Columns.AnoLectivo & " = @anolectivo " & " and NOT(" & DALENSINOBASICO.FichaApoio.Columns.IniciadoEm & " > @dataTermo " & " or isnull(" & DALENSINOBASICO.FichaApoio.Columns.TerminadoEm & " , @dataTermo) " & " < @dataInicio)",
            SQL.Parameter(Of Int32)("IDAluno", IDAluno), SQL.Parameter(Of Int32)("anolectivo", anoLectivo), SQL.Parameter(Of Date)("dataTermo", dataTermo.Date), SQL.Parameter(Of Date)("dataInicio", dataInicio.Date))

        ' No overlapping support record means no absences are loaded at all.
        If faltasApoio.Rows.Count = 0 Then
            Return retorno
        End If

        Dim faltasApoioPorDisciplina As New Dictionary(Of Integer, List(Of FaltasApoio.Falta))
        ' Absences are fetched for these disciplines only, so one query serves every record.
        Dim idsDisciplinas = faltasApoio.Distinct(DALENSINOBASICO.FichaApoio.Columns.Fk_Disciplina)

        If idsDisciplinas.Any Then
            ' Absences are filtered by student, discipline and date alone, not by support record,
            ' group or professor.
            Dim faltasDaTurma = DB.Select(DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_TipoFalta & " IDTipoFalta ",
                          DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.DataFalta & " DataFalta ",
                          DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_Disciplina & " IdDiscip").
                          From(DALENSINOBASICO.SumarioFaltaApoioIndividual.Schema).Where(
                          DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_Aluno).IsEqualTo(IDAluno).
                          And(DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_Disciplina).In(idsDisciplinas).
                          And(DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.DataFalta).IsBetweenAnd(dataInicio.Date, dataTermo.Date).ExecuteDataSet.Tables(0)

            ' Groups the absence rows into one list per discipline, replacing the empty dictionary
            ' created above.
            Dim faltasa = (From f In faltasDaTurma.AsEnumerable() Select DB_Falta.Create(f)).GroupBy(Function(x) x.IdDisc).ToDictionary(Function(x) x.Key, Function(z) (From i In z Select i.Falta).ToList)
            faltasApoioPorDisciplina = faltasa
        End If

        ' One entry per support record row; two records in the same discipline receive the same
        ' absence list.
        For Each faltas As DataRow In faltasApoio.Rows
            Dim idDisc = faltas.Try(DALENSINOBASICO.FichaApoio.Columns.Fk_Disciplina, 0)
            Dim disciplinaName = faltas.Try(DALENSINOBASICO.Disciplina.Columns.NomeExtenso)
            ' The label wraps the discipline name as " Apoio (name) ", spaces included.
            Dim apoio = " Apoio ({0}) ".FormatWith(disciplinaName)
            'INovar-6526 Faltas nao devem depender de linha de matricula, turma ou oferta
            Dim faltasApoioListaVazia = New List(Of FaltasApoio.Falta)
            ' A discipline with no absences gets a new empty list, so Faltas is never Nothing
            ' here.
            Dim faltasApoioDisciplina = faltasApoioPorDisciplina.Try(idDisc, faltasApoioListaVazia)

            retorno.Add(New FaltasApoio() With {.Apoio = apoio, .IDDisciplina = idDisc, .NomeDisciplina = disciplinaName, .Faltas = faltasApoioDisciplina})
        Next

        Return retorno

    End Function

End Class

End Namespace
