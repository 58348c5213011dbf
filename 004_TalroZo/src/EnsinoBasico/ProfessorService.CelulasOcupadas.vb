' Builds the schedule and teaching-offer queries that ProfessorService uses for classes, teachers,
' agendas and non-teaching activities. Each method is standalone and shares no state. A query
' either uses SubSonic's fluent Where and executes directly, or builds its SELECT and FROM with
' SubSonic and then appends a WHERE clause as text whose @names are bound as parameters through
' MPProvider.Q. Results arrive as DataTables and are turned into DTOs, booleans or keys. The
' schedule method runs a second query over the class's enrolment lines and matches it in memory
' against each occupied cell to count students.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports System.Web
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Shared
Imports System.Data.SqlClient
Imports MPProvider = MilaLia.Core.SQL

Namespace EnsinoBasico
    Partial Public Class ProfessorService

#Region "Métodos - Horário"


        ''' <summary>
        ''' Returns one DTO per distinct summary cell of class fkTurma whose date falls between de
        ''' and ate. Each DTO carries the teacher and disciplina names, the start as a DateTime, and
        ''' two student counts taken from the class's enrolment lines. With ignoraTurnos False,
        ''' disciplinas and shift offers that TurmaService reports as having shifts are left out.
        ''' </summary>
        Public Function Get_CelulasOcupadosDentroDoIntervalo(de As Date, ate As Date, fkTurma As Integer, ignoraTurnos As Boolean) As List(Of DALDTOs.DTOProfessorDisciplinaCelulaHorario)
            Dim lst As New List(Of DALDTOs.DTOProfessorDisciplinaCelulaHorario)
            Dim sonUtil As New GLOBAL_.UtilService
            Dim db As SubSonic.SqlQuery

            db = DALENSINOBASICO.DB.Select(
                "DISTINCT " & DALENSINOBASICO.ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & " FK_Disciplina",
                ProfessorSumario.Columns.Fk_OfertaTurno & " FK_OfertaTurno",
                ProfessorSumario.Columns.DataSumario & " Data",
                ProfessorSumario.Columns.HoraInicio & " HoraInicio",
                ProfessorSumario.Columns.Fk_Professor & " FK_Professor",
                "ISNULL(" & OfertaTurno.Columns.Numero & ", 0) Turno",
                "ISNULL(" & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", 0) FK_GrupoOpcaoDisciplinar",
                "ISNULL(" & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & ", 0) FK_TipoDisciplina"
            )
            db.From(ProfessorSumario.Schema) _
                .LeftOuterJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorSumario.Fk_OfertaTurnoColumn) _
                .LeftOuterJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .LeftOuterJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn)

            ' The WHERE clause is appended as text after the generated SELECT. The names "de",
            ' "ate" and @fkTurma must match the parameters passed to MPProvider.Q below.
            Dim sql As String = db.BuildSqlStatement _
                & " WHERE " & sonUtil.SQLIsBetweenParam(ProfessorSumario.Columns.DataSumario, "de", "ate") _
                & " AND " & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " = @fkTurma "

            ' One dictionary feeds both filters: its Values go into the disciplina NOT IN list and
            ' its Keys into the shift-offer NOT IN list.
            If Not ignoraTurnos Then
                Dim disciplinasComTurnos As Dictionary(Of Integer, Integer) = (New TurmaService).Get_DisciplinasDaTurmaComTurnos(fkTurma)
                sql = sql & " AND " & ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & " NOT IN " & GLOBAL_.UtilService.BuildIN(disciplinasComTurnos.Values, "") _
                    & " AND " & ProfessorSumario.Columns.Fk_OfertaTurno & " NOT IN " & GLOBAL_.UtilService.BuildIN(disciplinasComTurnos.Keys, "")
            End If

            ' de.Date and ate.Date drop the time part, so the range is bounded by whole days.
            Dim dt As DataTable = MPProvider.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sql, MPProvider.Parameter(Of DateTime)("de", de.Date), MPProvider.Parameter(Of DateTime)("ate", ate.Date), MPProvider.Parameter(Of Integer)("fkTurma", fkTurma))

            Dim dtLinhasMatriculas As DataTable = MPProvider.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                DALENSINOBASICO.DB.Select(
                    MatrizCurricular.Columns.Fk_Disciplina & " FK_Disciplina",
                    OfertaTurno.Columns.Pk_OfertaTurno & " FK_OfertaTurno",
                    Matricula.Columns.Fk_SituacaoDaMatricula & " FK_SituacaoMatricula",
                    LinhaMatricula.Columns.Fk_SituacaoMatricula & " FK_SituacaoDisciplina",
                    Matricula.Columns.DataMatricula & " DataMatricula",
                    LinhaMatricula.Columns.DataSituacao & " DataSituacaoDisciplina",
                    Matricula.Columns.DataSituacaoDaMatricula & " DataSituacaoMatricula",
                    Matricula.Columns.Fk_Aluno & " FK_Aluno",
                    "ISNULL(" & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & ", 0) FK_TipoDisciplina"
                ).From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                    .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                .BuildSqlStatement _
                & " WHERE " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @fkTurma ", MPProvider.Parameter(Of Integer)("fkTurma", fkTurma))


            ' Teacher and disciplina lookups are fetched once, for the distinct keys in dt,
            ' instead of once per row.
            Dim identProfsDaTurma As Dictionary(Of Integer, DALIDENT.Professor) = UtilService.DaIdentProfs(dt.Distinct("FK_Professor"))
            Dim hashDisciplinas As Dictionary(Of Integer, Disciplina) = UtilService.HashDisciplinas(dt.Distinct("FK_Disciplina"))
            Dim situacoesMatriculado = sonUtil.GetSituacoesMatriculado()

            Dim dict = (New TurmaServiceNovoLayout).VerificaAnoTurmaPelaTurma(fkTurma)

            For Each row As DataRow In dt.Rows
                Dim pkDisciplina As Integer = row.Try("FK_Disciplina", 0)
                Dim pkOfertaTurno As Integer = row.Try("FK_OfertaTurno", 0)
                Dim horaInicio As String = row.Try(Of String)("HoraInicio", "00:00")
                Dim pkProfessor As Integer = row.Try("FK_Professor", 0)
                Dim turno As Integer = CInt(row("Turno"))
                Dim pkGrupoOpcaoDisciplinar As Integer = row.Try("FK_GrupoOpcaoDisciplinar", 0)
                Dim pkTipoDisciplina As Integer = row.Try("FK_TipoDisciplina", 0)
                ' A missing Data falls back to DateTime's default. The yyyy-MM-dd text is parsed
                ' back below for the day comparisons.
                Dim strData = row.Try(Of DateTime)("Data", Nothing).ToString("yyyy-MM-dd")

                ' Example: pkDisciplina 12 and pkTipoDisciplina 0 give the filter "FK_Disciplina =
                ' 12 AND FK_TipoDisciplina = 0", which matches the lines of disciplina 12 that
                ' have no secondary type.
                Dim selectLinhasMatriculas = dtLinhasMatriculas.Select("FK_Disciplina = " & pkDisciplina & " AND FK_TipoDisciplina = " & pkTipoDisciplina)

                ' Keeps a line only when three things hold. Both the enrolment situation and the
                ' disciplina situation must be in situacoesMatriculado. The enrolment date must be
                ' on or before the cell's day. An enrolment marked Tranferido must not have its
                ' situation date on or before that day. So a transfer dated on the cell's day
                ' drops the student, while one dated the next day keeps them.
                Dim selectLinhasMatriculasComTipoTurmaRegime = (From item In selectLinhasMatriculas
                         Where situacoesMatriculado.Contains(item.Field(Of Integer)("FK_SituacaoMatricula")) _
                         AndAlso situacoesMatriculado.Contains(item.Field(Of Integer)("FK_SituacaoDisciplina")) _
                         AndAlso item.Field(Of DateTime)("DataMatricula") <= Date.Parse(strData) _
                         AndAlso (Not (item.Field(Of Integer)("FK_SituacaoMatricula") = GalmelioDal.DALENSINOBASICO.SituacaoMatricula.Tranferido AndAlso (item.Field(Of DateTime)("DataSituacaoMatricula") <= Date.Parse(strData))))
                         Select item)

                ' The first count ignores situations and dates; the second evaluates the deferred
                ' LINQ filter above.
                Dim numeroTotalAlunos As Integer = selectLinhasMatriculas.Count
                Dim numeroTotalAlunosComTurmaTipoRegime As Integer = selectLinhasMatriculasComTipoTurmaRegime.Count

                ' For Secundario classes, the total is replaced by the number of distinct students
                ' across all of the class's enrolment lines, ignoring the disciplina filter.
                If dict(NivelEnsino.Secundario) Then
                    numeroTotalAlunos = dtLinhasMatriculas.Distinct("FK_Aluno").Count
                End If

                Dim dataInicio As Date = row("Data")
                Dim horaIni As String = row.Try(Of String)("HoraInicio", "00:00")
                ' Combines the day with HoraInicio into a single DateTime. If the text does not
                ' parse, Date.TryParse sets dataInicio to DateTime.MinValue rather than keeping
                ' the plain date.
                Date.TryParse(dataInicio.To_ddmmyyyy_ZeroPadded() & " " & horaIni, dataInicio)

                ' Keys absent from the lookups fall back to new empty objects, so the names come
                ' from those instances instead of throwing.
                Dim professor As DALIDENT.Professor = identProfsDaTurma.Try(pkProfessor, New DALIDENT.Professor)
                Dim disciplina As Disciplina = hashDisciplinas.Try(pkDisciplina, New Disciplina)

                lst.Add(New DALDTOs.DTOProfessorDisciplinaCelulaHorario(pkProfessor, pkDisciplina, professor.Nome, disciplina.NomeExtenso, dataInicio, numeroTotalAlunos, numeroTotalAlunosComTurmaTipoRegime, pkOfertaTurno, turno, pkGrupoOpcaoDisciplinar, pkTipoDisciplina))
            Next

            ' The tables are not in Using blocks, so they are disposed here once the loop has
            ' finished.
            dt.Dispose()
            dtLinhasMatriculas.Dispose()
            Return lst
        End Function

#End Region

#Region "Métodos - Oferta Docente"

        Public Function Get_ProfessoresDaTurmaDisciplina(pkOfertaTurno As Integer) As List(Of DALDTOs.DTOProfessorDisciplina)
            Dim lst As New List(Of DALDTOs.DTOProfessorDisciplina)

            Using dt As DataTable = DALENSINOBASICO.DB.Select(
                    OfertaProfessor.Columns.Fk_Professor & " Fk_Professor",
                    OfertaProfessor.Columns.Pk_OfertaProfessor & " Pk_OfertaProfessor",
                    OfertaProfessor.Columns.Inicio & " Inicio",
                    OfertaProfessor.Columns.Fim & " Termo",
                    OfertaProfessor.Columns.Activo & " Activo"
                ).From(OfertaProfessor.Schema) _
                .Where(OfertaProfessor.Columns.Fk_OfertaTurno).IsEqualTo(pkOfertaTurno) _
                .ExecuteDataSet().Tables(0)

                Dim identProfsDaTurma As Dictionary(Of Integer, DALIDENT.Professor) = UtilService.DaIdentProfs(dt.Distinct("Fk_Professor"))

                For Each row As DataRow In dt.Rows
                    Dim pkProfessor As Integer = row.Try("Fk_Professor", 0)
                    Dim professor As DALIDENT.Professor = identProfsDaTurma(pkProfessor)

                    ' Inicio and Termo are passed straight from the row with no default, unlike
                    ' the key and Activo, which go through row.Try.
                    lst.Add(New DALDTOs.DTOProfessorDisciplina(professor.Pk_Professor, row.Try("Pk_OfertaProfessor", 0), professor.Nome, row("Inicio"), row("Termo"), row.Try("Activo", False)))
                Next

            End Using

            Return lst.OrderBy(Function(x) x.Professor).ToList
        End Function
#End Region

#Region "Métodos - Agenda"

        ''' <summary>
        ''' Loads the agenda record and its disciplina by primary key through the SubSonic record
        ''' constructors. The disciplina's NomeExtenso is the only value in the DTO that is not read
        ''' from the agenda record itself.
        ''' </summary>
        Public Function Get_DadosAgenda(pkProfessorAgenda As Integer) As DALDTOs.DTOAgenda
            Dim dbTable As New DALENSINOBASICO.ProfessorAgenda(pkProfessorAgenda)
            Dim dbDisc As New DALENSINOBASICO.Disciplina(dbTable.Fk_Disciplina)

            Return New DALDTOs.DTOAgenda(dbTable.Pk_ProfessorAgenda, dbTable.Fk_Turma, dbTable.Fk_Professor, dbTable.Fk_Disciplina, dbTable.Descricao, dbTable.Data, dbTable.HoraInicio, dbTable.HoraTermo, dbDisc.NomeExtenso, dbTable.CreatedOn)
        End Function

#End Region

#Region "Métodos de Auxilio"
        ''' <summary>
        ''' True when at least one teacher offer links pkProfessor to a shift offer for disciplina
        ''' pkDisciplina in class pkTurma with Activo different from 0.
        ''' </summary>
        Public Function VerificaProfTemDisciplina(pkProfessor As Integer, pkTurma As Integer, pkDisciplina As Integer) As Boolean
            Dim db As SubSonic.SqlQuery

            db = DALENSINOBASICO.DB.Select(
                OfertaProfessor.Columns.Fk_Professor
            )

            db.From(MatrizCurricular.Schema) _
                  .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                  .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
              .Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
              .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
              .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
              .And(OfertaProfessor.Columns.Activo).IsNotEqualTo(0)
            Using dt As DataTable = db.ExecuteDataSet().Tables(0)
                Return dt.Rows.Count > 0
            End Using
        End Function

        ''' <summary>
        ''' The inner join returns only shifts of the curricular offer that already have at least
        ''' one teacher offer. No such shifts gives False, and a single shift number gives True.
        ''' Otherwise the result is True only when some teacher's count of distinct shift numbers
        ''' equals the highest shift number found.
        ''' </summary>
        Public Function ListarSeHaProfessoresADarAulasAosTurnosDisponiveis(pkOfertaCurricular As Integer) As Boolean
            Dim db As SubSonic.SqlQuery

            db = DALENSINOBASICO.DB.Select(
               "DISTINCT " & OfertaProfessor.Columns.Fk_Professor & " FK_Professor",
               OfertaTurno.Columns.Numero & " Numero"
            )

            db.From(OfertaTurno.Schema) _
                  .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
              .Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(pkOfertaCurricular)

            Using dt As DataTable = db.ExecuteDataSet().Tables(0)

                Dim turnosDaTurma As List(Of Integer) = dt.Distinct("Numero")

                If turnosDaTurma.Count = 0 Then
                    Return False 'NÃO DEVE SER POSSIVEL CONTINUAR SEM HAVER LINHAS DA OFERTA CURRICULAR CRIADAS
                ElseIf turnosDaTurma.Count < 2 Then
                    Return True 'SE SÓ FOR POSSIVEL ADICIONAR PARA UM DADO TURNO, SÓ PODEMOS TER ENTÃO UM PROFESSOR POR LINHA DE TODAS AS LINHAS CRIADAS,
                    'PARA TODOS OS PROFESSORES QUE PODE SER ESCOLHIDOS PARA ADICIONAR A LINHA
                End If

                ' Example: shifts 1 and 2, with teacher A on both, gives A a count of 2, which
                ' equals Max 2, so the result is True. If A is only on 1 and B only on 2, both
                ' counts are 1 and the method returns False.
                For Each pkProfessor As Integer In dt.Distinct("FK_Professor")
                    Dim turnosDoProfessor As List(Of Integer) = dt.Select("FK_Professor = " & pkProfessor).Distinct("Numero")
                    If turnosDoProfessor.Count = turnosDaTurma.Max Then
                        Return True
                    End If
                Next

                Return False

            End Using
        End Function

        ''' <summary>
        ''' Checks whether another non-teaching activity record exists with the same activity,
        ''' teacher, class, start and end day, open flag and enrolled-students text. The record
        ''' whose key is pkProfessorActividadeNaoLectiva is excluded, so an update can check its own
        ''' data without matching itself.
        ''' </summary>
        Public Function ListarSeExisteActividadeNaoLectivaComDadosIguais(pkActividadeNaoLectiva As Integer, pkProfessor As Integer, pkTurma As Integer, dataInicio As Date, dataTermo As Date, alunosInscritos As String, Optional pkProfessorActividadeNaoLectiva As Integer = 0, Optional actividadeAberta As Boolean = False) As Boolean
            Dim sonUtil As New GLOBAL_.UtilService

            ' Unset dates are sent as 1900-01-01 instead of DateTime's default, so both the
            ' parameter and the comparison use that fixed day.
            Dim dataInicioAux As Date = If(dataInicio <> Nothing, dataInicio.Date, New Date(1900, 1, 1).Date)
            Dim dataTermoAux As Date = If(dataTermo <> Nothing, dataTermo.Date, New Date(1900, 1, 1).Date)

            Dim db As SubSonic.SqlQuery
            db = DALENSINOBASICO.DB.Select()
            db.From(ProfessorActividadesNaoLectiva.Schema)
            ' Dates are compared through SQLDateEqual on the columns. The trailing space inside
            ' "@dataInicio " and "@dataTermo " is part of the text given to that helper.
            Dim sql As String = db.BuildSqlStatement _
               & " WHERE " & ProfessorActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva & " = @pkActividadeNaoLectiva " _
               & " AND " & ProfessorActividadesNaoLectiva.Columns.Fk_Professor & " = @pkProfessor " _
               & " AND " & ProfessorActividadesNaoLectiva.Columns.Fk_Turma & " = @pkTurma " _
               & " AND " & sonUtil.SQLDateEqual(ProfessorActividadesNaoLectiva.Columns.Inicio, "@dataInicio ") _
               & " AND " & sonUtil.SQLDateEqual(ProfessorActividadesNaoLectiva.Columns.Termo, "@dataTermo ") _
               & " AND " & ProfessorActividadesNaoLectiva.Columns.Pk_ProfessorActividadeNaoLectiva & " <> @pkProfessorActividadeNaoLectiva " _
               & " AND " & ProfessorActividadesNaoLectiva.Columns.AtividadeAberta & "= @actividadeAberta " _
               & " AND ISNULL(" & ProfessorActividadesNaoLectiva.Columns.AlunosInscritos & ", '') = @alunosInscritos "

            Using dt As DataTable = MPProvider.Q(BdItem.Basico, sql, MPProvider.Parameter(Of Integer)("pkActividadeNaoLectiva", pkActividadeNaoLectiva), MPProvider.Parameter(Of Integer)("pkProfessor", pkProfessor), MPProvider.Parameter(Of Integer)("pkTurma", pkTurma), MPProvider.Parameter(Of Integer)("pkProfessorActividadeNaoLectiva", pkProfessorActividadeNaoLectiva), MPProvider.Parameter(Of Boolean)("actividadeAberta", actividadeAberta), MPProvider.Parameter(Of String)("alunosInscritos", alunosInscritos), MPProvider.Parameter(Of Date)("dataInicio", dataInicioAux), MPProvider.Parameter(Of Date)("dataTermo", dataTermoAux))
                Return dt.Rows.Count > 0
            End Using

        End Function

        ''' <summary>
        ''' Checks only the activity, teacher and class keys, with no dates, flag or record
        ''' exclusion.
        ''' </summary>
        Public Function ListarSeExisteActividadeNaoLectivaComDadosIguais(pkActividadeNaoLectiva As Integer, pkProfessor As Integer, pkTurma As Integer) As Boolean

            Dim db As SubSonic.SqlQuery
            db = DALENSINOBASICO.DB.Select()
            db.From(ProfessorActividadesNaoLectiva.Schema)
            Dim sql As String = db.BuildSqlStatement _
             & " WHERE " & ProfessorActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva & " = @pkActividadeNaoLectiva " _
             & " AND " & ProfessorActividadesNaoLectiva.Columns.Fk_Professor & " = @pkProfessor " _
             & " AND " & ProfessorActividadesNaoLectiva.Columns.Fk_Turma & " = @pkTurma "

            Using dt As DataTable = MPProvider.Q(BdItem.Basico, sql, MPProvider.Parameter(Of Integer)("pkActividadeNaoLectiva", pkActividadeNaoLectiva), MPProvider.Parameter(Of Integer)("pkProfessor", pkProfessor), MPProvider.Parameter(Of Integer)("pkTurma", pkTurma))
                Return dt.Rows.Count > 0
            End Using

        End Function

        ''' <summary>
        ''' Returns the key from the first matching activity record, read from the single selected
        ''' column through FirstCell.
        ''' </summary>
        Public Function GetIdActividadeNaoLectivaDirecaoTurma(pkActividadeNaoLectiva As Integer, pkProfessor As Integer, pkTurma As Integer) As Integer

            Dim db As SubSonic.SqlQuery
            db = DALENSINOBASICO.DB.Select({ProfessorActividadesNaoLectiva.Columns.Pk_ProfessorActividadeNaoLectiva})
            db.From(ProfessorActividadesNaoLectiva.Schema)
            Dim sql As String = db.BuildSqlStatement _
             & " WHERE " & ProfessorActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva & " = @pkActividadeNaoLectiva " _
             & " AND " & ProfessorActividadesNaoLectiva.Columns.Fk_Professor & " = @pkProfessor " _
             & " AND " & ProfessorActividadesNaoLectiva.Columns.Fk_Turma & " = @pkTurma "

            Using dt As DataTable = MPProvider.Q(BdItem.Basico, sql, MPProvider.Parameter(Of Integer)("pkActividadeNaoLectiva", pkActividadeNaoLectiva), MPProvider.Parameter(Of Integer)("pkProfessor", pkProfessor), MPProvider.Parameter(Of Integer)("pkTurma", pkTurma))
                Return dt.FirstCell(Of Integer)(0)
            End Using

        End Function

        ''' <summary>
        ''' Returns the teacher offers of pkProfessor whose period overlaps inicio to termo: each
        ''' offer starts on or before termo and ends on or after inicio. Example: an offer from day
        ''' 10 to day 20 against a range from day 15 to day 25 passes, since 10 ≤ 25 and 20 ≥ 15. A
        ''' NULL Fim never satisfies the &gt;= test, so such offers are left out.
        ''' </summary>
        Public Function ListarAlcanceActividadesLectivasDocente(pkProfessor As Integer, inicio As Date, termo As Date) As List(Of AlcanceActividadeLectivaDocente)

            Dim db As SubSonic.SqlQuery
            db = DALENSINOBASICO.DB.Select(MatrizCurricular.Columns.Fk_Disciplina & " PK_Disciplina",
                                           MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " PK_GrupoOpcaoDisciplinar",
                                           OfertaTurno.Columns.Pk_OfertaTurno & " PK_OfertaTurno",
                                           OfertaProfessor.Columns.Pk_OfertaProfessor & " PK_OfertaProfessor",
                                           OfertaProfessor.Columns.Inicio & " Inicio",
                                           OfertaProfessor.Columns.Fim & " Termo",
                                           OfertaProfessor.Columns.Activo & " Activo")
            db.From(OfertaProfessor.Schema).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn)

            Dim sql As String = db.BuildSqlStatement _
             & " WHERE " & OfertaProfessor.Columns.Fk_Professor & " = @pkProfessor " _
               & " AND " & OfertaProfessor.Columns.Inicio & " <= @termo " _
               & " AND " & OfertaProfessor.Columns.Fim & " >= @inicio "

            Using dt As DataTable = MPProvider.Q(BdItem.Basico, sql, MPProvider.Parameter(Of Integer)("pkProfessor", pkProfessor), MPProvider.Parameter(Of Date)("termo", termo.Date), MPProvider.Parameter(Of Date)("inicio", inicio.Date))
                ' The column aliases set in the SELECT are the names ToTypedList receives when it
                ' builds each AlcanceActividadeLectivaDocente.
                Return GLOBAL_.UtilService.ToTypedList(Of AlcanceActividadeLectivaDocente)(dt)
            End Using

        End Function


        ''' <summary>
        ''' Performs the same lookup as GetIdActividadeNaoLectivaDirecaoTurma through SubSonic's
        ''' ExecuteSingle and returns 0 when no record matches. Note the different parameter order:
        ''' the class key comes before the teacher key here.
        ''' </summary>
        Public Function DaPKProfessorActividadeNaoLectiva(pkActividadeNaoLectiva As Integer, pkTurma As Integer, pkProfessor As Integer) As Integer
            Dim registo As GalmelioDal.DALENSINOBASICO.ProfessorActividadesNaoLectiva

            registo = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.ProfessorActividadesNaoLectiva.Schema) _
                 .Where(GalmelioDal.DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva).IsEqualTo(pkActividadeNaoLectiva) _
                 .And(DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                 .And(DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                 .ExecuteSingle(Of DALENSINOBASICO.ProfessorActividadesNaoLectiva)

            If registo Is Nothing Then
                Return 0
            Else
                Return registo.Pk_ProfessorActividadeNaoLectiva
            End If
        End Function
#End Region

    End Class
End Namespace
