' Serves teacher-facing school data: the classes a teacher is actively assigned in a school year,
' the students that teacher sees in one class with their absence totals and percentages, and the
' assessment records of an enrolment, which it can also save or copy across a class. Queries are
' built with the SubSonic fluent builder by joining OfertaProfessor, OfertaTurno,
' OfertaCurricular, Turma, LinhaMatricula and Matricula. Each result table is then resolved
' through UtilService lookups keyed by the distinct ids it contains, so names come from one batch
' instead of a query per row. The methods keep no shared fields; each one creates the services it
' needs. All DaListaAlunosProfessor overloads end in the nine-parameter version.
Imports System.Data.OleDb
Imports Excel
Imports InovarDal
Imports InovarDal.model
Imports Ionic.Zip
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports BdItem = MilaLia.Core.Shared.BdItem
Imports InovarDal.DALMISI
Imports InovarDal.DALALUNO
Imports InovarDal.DALNEE
Imports TalroZo.DALDTOs


Namespace EnsinoBasico
Partial Public Class ProfessorService


    ''' <summary>
    ''' Returns the classes of one school year where the teacher has an offer whose Activo is not 0,
    ''' ordered by class designation. The teacher is reached through OfertaProfessor to OfertaTurno,
    ''' then OfertaCurricular, then Turma, so one class can match through several offers.
    ''' </summary>
    Public Function DaListaTurmasProfessorActivo(pkProfessor As Integer, anoLectivo As Integer) As List(Of DALDTOs.DTOTurmas)
        Dim dt As DataTable = GalmelioDal.DALENSINOBASICO.DB.Select(SubsonicExtensions.Group(Turma.Pk_TurmaColumn, "IDTurma"),
                                                  SubsonicExtensions.Group(Turma.DesignacaoColumn, "Turma"),
                                                  SubsonicExtensions.Group(Turma.Fk_AnoColumn, "IDAno"),
                                                  SubsonicExtensions.Group(OfertaProfessor.Fk_ProfessorColumn, ""),
                                                  SubsonicExtensions.Group(Turma.AnoLectivoColumn, ""),
                                                  SubsonicExtensions.Group(Turma.DesignacaoColumn, ""),
                                                  SubsonicExtensions.Group(Turma.Fk_ProfessorDirectorTurmaColumn, "IDDirectorTurma"),
                                                  SubsonicExtensions.Group(OfertaProfessor.ActivoColumn, ""),
                                                  SubsonicExtensions.Group(Turma.DTDiaSemanaAtendeColumn, "DiaSemanaAtendeDT"),
                                                  SubsonicExtensions.Group(Turma.Fk_GestorColumn, "Fk_Gestor"),
                                                  SubsonicExtensions.Group(Turma.Fk_EscolaColumn, "Fk_Escola"),
                                                  SubsonicExtensions.Group(Turma.HoraInicioDTAtendeColumn, "HoraInicio"),
                                                  SubsonicExtensions.Group(Turma.HoraTermoDTAtendeColumn, "HoraTermo")
                                             ).From(OfertaProfessor.Schema) _
                  .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
                  .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                  .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                  .Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                  .And(OfertaProfessor.Columns.Activo).IsNotEqualTo(0) _
                  .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                  .OrderAsc(Turma.Columns.Designacao).ExecuteDataSet().Tables(0)

        ' The aliased columns above (IDTurma, IDAno, Fk_Escola and the rest) are the names the
        ' loop reads back from each row.
        Dim util As GLOBAL_.UtilService = New GLOBAL_.UtilService
        ' Year-name and school lookups are built once from the distinct ids in the result, so
        ' every row is resolved from memory instead of loading its own record.
        Dim hashAnosEscolares = UtilService.HashNomeAnoEscolar(Data.DataTables.Distinct(dt, "IDAno"))
        Dim hashFkEscola = UtilService.HashEscolaAgrupamento(Data.DataTables.Distinct(dt, "Fk_Escola"))
        Dim listaTurmas As List(Of DTOTurmas) = New List(Of DTOTurmas)
        For Each linha As DataRow In dt.Rows

            ' Nullable columns are read through Data.DataRows.Try, so a missing director, weekday,
            ' manager or time becomes 0 or an empty string rather than an error.
            Dim idDirectorTurma As Integer = Data.DataRows.Try(linha, "IDDirectorTurma", 0)
            Dim diaSemanaAtende As Integer = Data.DataRows.Try(linha, "DiaSemanaAtendeDT", 0)


            Dim nomeAbreviadoAnoEscolar As String = hashAnosEscolares(Data.DataRows.Try(linha, "IDAno", 0)).NomeAbreviadoParaTurma
            Dim fkGestor As Integer = Data.DataRows.Try(linha, "Fk_Gestor", 0)
            Dim horaInicio As String = Data.DataRows.Try(linha, "HoraInicio", "")
            Dim horaTermo As String = Data.DataRows.Try(linha, "HoraTermo", "")
            ' Besides the values read from the row, the DTO receives fixed 0, empty string and
            ' False arguments in several positions, and the requested school year is copied onto
            ' every item.
            listaTurmas.Add(New DTOTurmas(linha("IDTurma"), linha("IDAno"), 0, linha("Turma"), nomeAbreviadoAnoEscolar, "", hashFkEscola(Data.DataRows.Try(linha, "Fk_Escola", 0)).NomeEscola, False, 0, "", idDirectorTurma, diaSemanaAtende, fkGestor, horaInicio, horaTermo, anoLectivo))
        Next
        ' A teacher with no active offer in that year gets an empty list.
        Return listaTurmas
    End Function

    ''' <summary>
    ''' Shortcut for a class-wide list: no discipline (0), no shift filter,
    ''' IgnorarDisciplinaSeProfessor True and excluirNF False, so a plain teacher sees their
    ''' students across every discipline they teach in the class.
    ''' </summary>
    Public Function DaListaAlunosProfessor(pkProfessor As Integer, pkTurma As Integer, preenchePercentagemFaltas As Boolean,
                                           vocacionalContagemPorHoras As Boolean, usaSemestres As Boolean) As List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)
        Return DaListaAlunosProfessor(pkProfessor, pkTurma, 0, New List(Of Integer), preenchePercentagemFaltas, True, vocacionalContagemPorHoras, usaSemestres, False)
    End Function

    ''' <summary>
    ''' Same as the full overload with IgnorarDisciplinaSeProfessor False, so for a plain teacher
    ''' the list is limited to pkDisciplina.
    ''' </summary>
    Public Function DaListaAlunosProfessor(pkProfessor As Integer, pkTurma As Integer, pkDisciplina As Integer, pksOfertaTurno As List(Of Integer), preenchePercentagemFaltas As Boolean,
                                           vocacionalContagemPorHoras As Boolean, usaSemestres As Boolean, excluirNF As Boolean) As List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)
        Return DaListaAlunosProfessor(pkProfessor, pkTurma, pkDisciplina, pksOfertaTurno, preenchePercentagemFaltas, False, vocacionalContagemPorHoras, usaSemestres, excluirNF)
    End Function
    ''' <summary>
    ''' Builds one DTO per enrolment in the class. A class director or sub-director sees every
    ''' enrolment; any other teacher sees only enrolments on offers they teach, narrowed by the
    ''' flags. Absence figures come from FaltasService, plus MatriculaService and
    ''' FaltasMTInicialController when enabled.
    ''' </summary>
    Public Function DaListaAlunosProfessor(pkProfessor As Integer, pkTurma As Integer, pkDisciplina As Integer, pksOfertaTurno As List(Of Integer), preenchePercentagemFaltas As Boolean,
                                           IgnorarDisciplinaSeProfessor As Boolean,vocacionalContagemPorHoras As Boolean, usaSemestres As Boolean, excluirNF As Boolean) As List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)
        'Remoção dos registos com valor 0 na lista
        pksOfertaTurno.RemoveAll(Function(x) x = 0)
        ' Zeros are removed from the caller's own list, not a copy, so the caller sees the change.
        ' A list of only zeros becomes empty and then adds no shift filter.
        Dim result As List(Of DTOAlunosDaDisciplinaDoProfessor) = New List(Of DTOAlunosDaDisciplinaDoProfessor)
        ' The class record is loaded once and used for the director check here and for its school
        ' year when semester absences are read.
        Dim turmaSelecionada As New Turma(pkTurma)

        ' Matching either the director or the sub-director key decides which query is built and
        ' whether the teacher filters below are applied.
        Dim professorSubdirectorDirectorTurma = turmaSelecionada.Fk_ProfessorDirectorTurma = pkProfessor OrElse turmaSelecionada.Fk_ProfessorSubDirectorTurma = pkProfessor

        Dim sqlSelectAlunos As SubSonic.SqlQuery

        If (professorSubdirectorDirectorTurma) Then
            ' Director path: starts from Matricula and walks its lines to the class, with no
            ' teacher column, so every enrolled student of pkTurma appears whatever discipline or
            ' teacher is involved.
            sqlSelectAlunos = GalmelioDal.DALENSINOBASICO.DB.Select(SubsonicExtensions.Group(Matricula.Fk_TurmaColumn, "TurmaNaMatricula"),
                                                  SubsonicExtensions.Group(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem"),
                                                  SubsonicExtensions.Group(Matricula.Fk_AlunoColumn, "IDAluno"),
                                                  SubsonicExtensions.Group(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao"),
                                                  SubsonicExtensions.Group(Matricula.Pk_MatriculaColumn, "IDMatricula"),
                                                  SubsonicExtensions.Group(LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula"),
                                                  SubsonicExtensions.Group(Turma.Fk_AnoColumn, "IDAnoEscolar"),
                                                  SubsonicExtensions.Group(Turma.Pk_TurmaColumn, ""),
                                                  SubsonicExtensions.Group(MatrizCurricular.Fk_DisciplinaColumn, ""),
                                                  SubsonicExtensions.Group(OfertaTurno.Pk_OfertaTurnoColumn, "")
                                                  ).From(Matricula.Schema) _
                    .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                    .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                    .Where(Turma.Columns.Pk_Turma).IsEqualTo(pkTurma)
        Else
            ' Teacher path: starts from OfertaProfessor, so only enrolment lines on shifts that
            ' have a teacher offer are reached. The joins bring in the discipline and shift
            ' columns that the optional filters below need.
            sqlSelectAlunos = GalmelioDal.DALENSINOBASICO.DB.Select(SubsonicExtensions.Group(Matricula.Fk_TurmaColumn, "TurmaNaMatricula"),
                                                  SubsonicExtensions.Group(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem"),
                                                  SubsonicExtensions.Group(Matricula.Fk_AlunoColumn, "IDAluno"),
                                                  SubsonicExtensions.Group(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao"),
                                                  SubsonicExtensions.Group(Matricula.Pk_MatriculaColumn, "IDMatricula"),
                                                  SubsonicExtensions.Group(LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula"),
                                                  SubsonicExtensions.Group(Turma.Fk_AnoColumn, "IDAnoEscolar"),
                                                  SubsonicExtensions.Group(OfertaProfessor.Fk_ProfessorColumn, ""),
                                                  SubsonicExtensions.Group(Turma.Pk_TurmaColumn, ""),
                                                  SubsonicExtensions.Group(MatrizCurricular.Fk_DisciplinaColumn, ""),
                                                  SubsonicExtensions.Group(OfertaTurno.Pk_OfertaTurnoColumn, "")
                                                  ).From(OfertaProfessor.Schema) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                    .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                    .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                    .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                    .Where(Turma.Columns.Pk_Turma).IsEqualTo(pkTurma)

        End If


        ' These filters are added only on the teacher path. On the director path pkDisciplina,
        ' excluirNF, IgnorarDisciplinaSeProfessor and pksOfertaTurno have no effect on the query.
        If (Not professorSubdirectorDirectorTurma) Then
            'Só incluimos o where do professor e de todas as disciplinas caso não seja diretor de turma ou subdiretor de turma

            sqlSelectAlunos _
                    .And(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor)

            ' Leaves out enrolment lines whose Fk_SituacaoMatricula equals 5.
            If excluirNF Then sqlSelectAlunos.And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5)

            ' With IgnorarDisciplinaSeProfessor False and pkDisciplina 0, the equality filter asks
            ' for discipline 0 rather than leaving the discipline open.
            If (Not IgnorarDisciplinaSeProfessor) Then sqlSelectAlunos.And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina)


            ' Example: a caller list {0, 12, 15} has become {12, 15}, so only lines on shifts 12
            ' and 15 are kept. An emptied list adds no IN clause at all.
            If pksOfertaTurno.Count > 0 Then sqlSelectAlunos.And(OfertaTurno.Columns.Pk_OfertaTurno).In(pksOfertaTurno)
        End If
        ' Ordering by student keeps every row of the same student together. Since each enrolment
        ' line is its own row, one enrolment can appear several times.
        sqlSelectAlunos.OrderAsc(Matricula.Columns.Fk_Aluno)

        Dim dttAlunos As DataTable = sqlSelectAlunos.ExecuteDataSet().Tables(0)
        Dim listaMatriculasProcessadas As List(Of Integer) = New List(Of Integer)

        ' Student identities and enrolment situations are loaded once for the distinct ids
        ' present. Rows whose id is missing from either lookup are skipped below.
        Dim hashIdentAlunos = UtilService.DaIdentAlunos(Data.DataTables.Distinct(dttAlunos, "IDAluno"))
        Dim hashSituacaoMatricula = UtilService.HashSituacao(Data.DataTables.Distinct(dttAlunos, "IDSituacao"))

        Dim utilServ = New GLOBAL_.UtilService

        ' The distinct enrolment keys are the input for every absence total computed below.
        Dim pkMatriculas As List(Of Integer) = Data.DataTables.Distinct(dttAlunos, "IDMatricula")

        ' Starts as an empty result so that Get_PercentagemFaltasMaxima always receives an object,
        ' even when semesters are not used and FaltasMTInicialController is never queried.
        Dim faltasInjusMT = New FaltasMTInicialController.FaltasMTAluno

        If (usaSemestres) Then
            ' Semester absences are read for the class's school year, taken from the loaded Turma
            ' rather than from a parameter.
            faltasInjusMT = New FaltasMTInicialController(pkMatriculas, turmaSelecionada.AnoLectivo).GetFaltasInjustificadasAlunos
        End If

        Dim hashPercentagemFaltas = New Dictionary(Of Integer, Integer)
        ' When percentages are not requested the dictionary stays empty, and every DTO gets 0
        ' through the ContainsKey check below.
        If (preenchePercentagemFaltas) Then
            hashPercentagemFaltas = (New MatriculaService).Get_PercentagemFaltasMaxima(pkTurma, vocacionalContagemPorHoras, faltasInjusMT)
        End If
        Dim faltasInjusService = New FaltasService
        ' Unjustified disciplinary absences are summed per enrolment key, limited to this one
        ' class, with vocacionalContagemPorHoras passed on to the count.
        Dim hashFaltasInjustificadas As Dictionary(Of Integer, Double) = faltasInjusService.DaSomaFaltasInjustificadaDisciplinarAlunos(pkMatriculas, {pkTurma}.ToList, vocacionalContagemPorHoras)


        Dim matriculaSrv = New EnsinoSecundario.MatriculasService
        ' Only the first row of each enrolment is used, so IDLinhaMatricula and IDAnoEscolar in
        ' the DTO come from whichever line sorted first for that student.
        For Each itemAlu As DataRow In dttAlunos.Rows
            Dim pkMatricula As Integer = CInt(itemAlu("IDMatricula"))
            If (listaMatriculasProcessadas.Contains(pkMatricula)) Then
                Continue For
            End If
            listaMatriculasProcessadas.Add(pkMatricula)
            Dim pkAluno As Integer = CInt(itemAlu("IDAluno"))
            ' A student without identity data is left out of the result silently rather than
            ' raising an error.
            If (Not hashIdentAlunos.ContainsKey(pkAluno)) Then
                Continue For
            End If
            Dim identAluno As IdentAluno = hashIdentAlunos(pkAluno)
            If (Not hashSituacaoMatricula.ContainsKey(CInt(itemAlu("IDSituacao")))) Then
                Continue For
            End If
            Dim sitMatricula = hashSituacaoMatricula(CInt(itemAlu("IDSituacao")))
            ' Age stays 0 when the birth date does not pass IsDate. Otherwise it is worked out
            ' from the date part of the birth date up to today.
            Dim idade As Integer = 0
            If (IsDate(identAluno.Nascimento)) Then
                idade = utilServ.CalculaIdade(identAluno.Nascimento.Date, Date.Now)
            End If
            ' The order number is asked of EnsinoSecundario.MatriculasService for each enrolment,
            ' one call per student, instead of using the NumeroOrdem column selected above.
            Dim numeroOrdem = matriculaSrv.GetNumeroOrdemTurma(pkMatricula, pkTurma)
            ' An enrolment with no entry in the disciplinary totals counts as 0.0.
            Dim faltasInjustificadas As Double = hashFaltasInjustificadas.Try(pkMatricula, 0.0)
            ' Example: 3.0 disciplinary absences plus 2 semester absences from GetTotalFaltas for
            ' that student gives 5.0 in the DTO.
            If usaSemestres Then
                faltasInjustificadas += faltasInjusMT.GetTotalFaltas(pkAluno)
            End If
            result.Add(New DTOAlunosDaDisciplinaDoProfessor(numeroOrdem, pkAluno, identAluno.Nome, idade,
                                                            sitMatricula.Abreviatura, identAluno.NumeroProcesso,
                                                            pkMatricula,
                                                            Data.DataRows.Try(itemAlu, "IDLinhaMatricula", 0),
                                                            pkTurma,
                                                            Data.DataRows.Try(itemAlu, "IDAnoEscolar", 0),
                                                            If(hashPercentagemFaltas.ContainsKey(pkMatricula), hashPercentagemFaltas(pkMatricula), 0),
                                                            sitMatricula.Pk_SituacaoMatricula,
                                                            faltasInjustificadas))
        Next

        Return result
    End Function
    ''' <summary>
    ''' Lists every assessment of one enrolment dated within the range, in whatever order the
    ''' database returns them.
    ''' </summary>
    Public Function DaListaAvaliacoesAluno(matriculaId As Integer, dataInicio As Date, dataTermo As Date) As List(Of BriteRix.DALDTOs.DTOAvaliacoesAlunoMatricula)
        Dim result As New List(Of DTOAvaliacoesAlunoMatricula)

        Dim utilServ As New GLOBAL_.UtilService

        ' SubSonic builds only the SELECT ... FROM part. The WHERE clause is appended as text with
        ' named parameters, and both bounds are reduced to their date part. BETWEEN includes both
        ' ends, so records on dataInicio and dataTermo are returned.
        Using dt As DataTable = Q(BdItem.BASEDADOS, GalmelioDal.DALENSINOBASICO.DB.Select().From(MatriculaRegistoAvaliacao.Schema).BuildSqlStatement &
                                                             " WHERE " & MatriculaRegistoAvaliacao.Columns.Fk_Matricula & " = @matriculaId" &
                                                             " AND (" & MatriculaRegistoAvaliacao.Columns.DataAvaliacao & " BETWEEN @dataInicio AND @dataTermo)",
                                                             Parameter("matriculaId", matriculaId),
                                                             Parameter("dataInicio", dataInicio.Date),
                                                             Parameter("dataTermo", dataTermo.Date))

            ' Discipline names come from one lookup over the distinct discipline keys in the
            ' result.
            Dim hashDisciplinas = UtilService.HashDisciplinas(Data.DataTables.Distinct(dt, MatriculaRegistoAvaliacao.Columns.Fk_Disciplina))

            For Each linha As DataRow In dt.Rows
                Dim fkDisciplina As Integer = Data.DataRows.Try(linha, MatriculaRegistoAvaliacao.Columns.Fk_Disciplina, 0)
                ' Null columns fall back to defaults: 0 for keys and a fixed fallback date for the
                ' assessment date. An unknown discipline yields the NomeExtenso of a new empty
                ' Disciplina instead of failing.
                result.Add(New DTOAvaliacoesAlunoMatricula(
                                Data.DataRows.Try(linha, MatriculaRegistoAvaliacao.Columns.Pk_MatriculaRegistoAvaliacao, 0),
                                matriculaId,
                                Data.DataRows.Try(of Date)(linha, MatriculaRegistoAvaliacao.Columns.DataAvaliacao, new Date(1900, 1, 1)),
                                Data.DataRows.Try(linha, MatriculaRegistoAvaliacao.Columns.TipoAvaliacao),
                                Data.DataRows.Try(linha, MatriculaRegistoAvaliacao.Columns.Nota),
                                Data.DataRows.Try(linha, MatriculaRegistoAvaliacao.Columns.Comentarios),
                                Data.DataRows.Try(linha, MatriculaRegistoAvaliacao.Columns.Fk_Professor, 0),
                                fkDisciplina,
                                hashDisciplinas.Try(fkDisciplina, new GalmelioDal.DALENSINOBASICO.Disciplina).NomeExtenso,
                                Data.DataRows.Try(linha, MatriculaRegistoAvaliacao.Columns.HoraInicio),
                                Data.DataRows.Try(linha, MatriculaRegistoAvaliacao.Columns.HoraTermo)))


            Next
        End Using

        Return result
    End Function
    ''' <summary>
    ''' With IDProfessor 0, every assessment of the enrolment is returned and IDDisciplina is
    ''' ignored. Otherwise only the records of that teacher and that discipline are returned. Both
    ''' paths order by assessment date.
    ''' </summary>
    Public Function DaListaAvaliacoesAlunoProfessor(IDMatricula As Integer,
                                                    IDProfessor As Integer,
                                                    IDDisciplina As Integer) As List(Of BriteRix.DALDTOs.DTOAvaliacoesAlunoMatricula)
        Dim result As List(Of DTOAvaliacoesAlunoMatricula) = New List(Of DTOAvaliacoesAlunoMatricula)()
        Dim dsAvaliacoesAluno As DataSet = New DataSet
        If IDProfessor = 0 Then

            dsAvaliacoesAluno = GalmelioDal.DALENSINOBASICO.DB.Select().From(MatriculaRegistoAvaliacao.Schema) _
                .Where(MatriculaRegistoAvaliacao.Columns.Fk_Matricula).IsEqualTo(IDMatricula) _
                .OrderAsc(MatriculaRegistoAvaliacao.Columns.DataAvaliacao) _
                .ExecuteDataSet()
        Else
            dsAvaliacoesAluno = GalmelioDal.DALENSINOBASICO.DB.Select().From(MatriculaRegistoAvaliacao.Schema) _
                .Where(MatriculaRegistoAvaliacao.Columns.Fk_Matricula).IsEqualTo(IDMatricula).And(MatriculaRegistoAvaliacao.Columns.Fk_Professor).IsEqualTo(IDProfessor).And(MatriculaRegistoAvaliacao.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
                .OrderAsc(MatriculaRegistoAvaliacao.Columns.DataAvaliacao) _
                .ExecuteDataSet()
        End If
        ' Unlike DaListaAvaliacoesAluno, columns here are read with direct CInt, CStr and CDate
        ' conversions, and only HoraInicio and HoraTermo go through Data.DataRows.Try.
        For Each linha As DataRow In dsAvaliacoesAluno.Tables(0).Rows
            Dim Nota As String = ""
            If CStr(linha("Nota")) <> "" Then
                Nota = CStr(linha("Nota"))
            End If
            Dim Comentarios As String = ""

            ' A Disciplina is built for each row to get its NomeExtenso, so N records mean N
            ' discipline loads.
            Dim fkDisciplina As Integer = CInt(linha("FK_Disciplina"))
            Dim tmpDisciplina As New GalmelioDal.DALENSINOBASICO.Disciplina(fkDisciplina)
            result.Add(New DTOAvaliacoesAlunoMatricula(CInt(linha("Pk_MatriculaRegistoAvaliacao")), CInt(linha("Fk_Matricula")), CDate(linha("DataAvaliacao")), CStr(linha("TipoAvaliacao")), Nota, CStr(linha("Comentarios")), CInt(linha("Fk_Professor")), CInt(linha("FK_Disciplina")), tmpDisciplina.NomeExtenso, Data.DataRows.Try(linha, MatriculaRegistoAvaliacao.Columns.HoraInicio), Data.DataRows.Try(linha, MatriculaRegistoAvaliacao.Columns.HoraTermo)))
        Next

        Return result
    End Function
    ''' <summary>
    ''' Writes each row of the first table back as a MatriculaRegistoAvaliacao loaded by the row's
    ''' primary key, overwriting its fields from the row. HoraInicio and HoraTermo are not touched.
    ''' </summary>
    Public Sub GravaMatriculaAvaliacaoAluno(ByVal DSAvaliacao As DataSet, ByVal IDDisciplina As Integer)
        For Each linha As DataRow In DSAvaliacao.Tables(0).Rows
            Dim tmpMatriculaRegistoAvaliacao As New MatriculaRegistoAvaliacao(linha(MatriculaRegistoAvaliacao.Columns.Pk_MatriculaRegistoAvaliacao))
            tmpMatriculaRegistoAvaliacao.Fk_Matricula = CInt(linha(MatriculaRegistoAvaliacao.Columns.Fk_Matricula))
            tmpMatriculaRegistoAvaliacao.DataAvaliacao = CDate(linha(MatriculaRegistoAvaliacao.Columns.DataAvaliacao))
            tmpMatriculaRegistoAvaliacao.TipoAvaliacao = CStr(linha(MatriculaRegistoAvaliacao.Columns.TipoAvaliacao))
            ' A null grade is stored as an empty string.
            If (linha(MatriculaRegistoAvaliacao.Columns.Nota) Is DBNull.Value) Then
                tmpMatriculaRegistoAvaliacao.Nota = ""
            Else
                tmpMatriculaRegistoAvaliacao.Nota = CStr(linha(MatriculaRegistoAvaliacao.Columns.Nota))
            End If
            tmpMatriculaRegistoAvaliacao.Comentarios = CStr(linha(MatriculaRegistoAvaliacao.Columns.Comentarios))
            tmpMatriculaRegistoAvaliacao.Fk_Professor = CInt(linha(MatriculaRegistoAvaliacao.Columns.Fk_Professor))
            ' The discipline always comes from the parameter, so every saved row gets IDDisciplina
            ' whatever the row holds.
            tmpMatriculaRegistoAvaliacao.Fk_Disciplina = IDDisciplina
            tmpMatriculaRegistoAvaliacao.Save()

        Next
    End Sub
    ''' <summary>
    ''' Copies one source assessment onto every other enrolment in the same class as the source
    ''' enrolment, each with the same date, type, grade, comments, teacher, discipline and times.
    ''' </summary>
    Public Sub GravaRegistoAvaliacaoAlunos(ByVal pkRegisto_fonte As Integer, user As String)

        Dim MRA_Fonte As New MatriculaRegistoAvaliacao(pkRegisto_fonte)
        Dim matriculaFonte As New Matricula(MRA_Fonte.Fk_Matricula)

        ' The key is selected with the alias Pk_Matricula, the name read back in the loop, and the
        ' source enrolment is left out so it does not get a second copy.
        Using dtt As DataTable = GalmelioDal.DALENSINOBASICO.DB.Select(Matricula.Columns.Pk_Matricula + " Pk_Matricula").From(Matricula.Schema).
            Where(Matricula.Columns.Fk_Turma).IsEqualTo(matriculaFonte.Fk_Turma).
            And(Matricula.Columns.Pk_Matricula).IsNotEqualTo(matriculaFonte.Pk_Matricula).ExecuteDataSet.Tables(0)

            For Each row As DataRow In dtt.Rows
                ' Each copy passes 0 as the first argument together with the target enrolment key
                ' and the user. A row whose key reads as null is passed as enrolment 0.
                GravaRegistoAvaliacaoAluno(0, Data.DataRows.Try(row, "Pk_Matricula", 0), MRA_Fonte.DataAvaliacao, MRA_Fonte.TipoAvaliacao, MRA_Fonte.Nota, MRA_Fonte.Comentarios,
                                MRA_Fonte.Fk_Professor, MRA_Fonte.Fk_Disciplina, user, MRA_Fonte.HoraInicio, MRA_Fonte.HoraTermo)
            Next

        End Using

    End Sub

End Class

End Namespace
