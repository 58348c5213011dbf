' Teacher-side services for a school's basic-education module. They save and delete student
' assessment records, check and number the class lesson summaries, and save summaries for joint
' classes and for classes split into shifts. They also list a teacher's subjects in a class, save
' the per-period evaluation syntheses in final and interim variants, and count the numbered
' lessons given in a date range. Records go through the generated active-record classes and query
' builders of the data layer. The two summary checks instead append their WHERE clauses to
' generated SQL text and bind values through named @ parameters.
Imports InovarDal
Imports InovarDal.SubSonicHelper.ConnString
Imports System.Data
Imports System.Data.SqlClient
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Utilizadores.IdentityExtensions
Imports Newtonsoft.Json
Imports System.Net.Mail
Imports MilaLia.Core
Imports MilaLia.Core.Users.Membership

Namespace EnsinoBasico
Partial Public Class ProfessorService


    ''' <summary>
    ''' Loading by pkRegisto means a key that matches an existing row is updated, while a key with
    ''' no row, such as 0, is saved as new. The returned key is read after Save, so a new record's
    ''' caller receives the key the save produced.
    ''' </summary>
    Public Function GravaRegistoAvaliacaoAluno(pkRegisto As Integer, pkMatricula As Integer, dataAvaliacao As Date, tipoAvaliacao As String, notaAvaliacao As String, comentarios As String, pkProfessor As Integer, pkDisciplina As Integer, user As String, horaInicio As String, horaTermo As String) As Integer
        Dim registo As New DALENSINOBASICO.MatriculaRegistoAvaliacao(pkRegisto)
        registo.Fk_Matricula = pkMatricula
        registo.DataAvaliacao = dataAvaliacao.Date
        registo.TipoAvaliacao = tipoAvaliacao
        registo.Nota = notaAvaliacao
        registo.Comentarios = comentarios
        registo.Fk_Professor = pkProfessor
        registo.Fk_Disciplina = pkDisciplina
        registo.HoraInicio = horaInicio
        registo.HoraTermo = horaTermo

        ' The audit user is cut to its first 50 characters by VB Left, so a longer login is stored
        ' truncated rather than failing the save.
        registo.Save(Left(user, 50))
        Return registo.Pk_MatriculaRegistoAvaliacao
    End Function

    Public Sub ApagaRegistoAvaliacaoAluno(IDRegisto As Integer)
        DALENSINOBASICO.MatriculaRegistoAvaliacao.Delete(IDRegisto)
    End Sub

    ''' <summary>
    ''' Reads only the teacher column of a single assessment record, found by its key, and returns
    ''' it as an Integer.
    ''' </summary>
    Public Function GetIdProfessorRegistoAvaliacaoAluno(idRegisto As Integer) As Integer
        Return DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatriculaRegistoAvaliacao.Columns.Fk_Professor).From(DALENSINOBASICO.MatriculaRegistoAvaliacao.Schema).Where(DALENSINOBASICO.MatriculaRegistoAvaliacao.Columns.Pk_MatriculaRegistoAvaliacao).IsEqualTo(idRegisto).ExecuteScalar(Of Integer)()
    End Function

    ''' <summary>
    ''' Deletes through the DALIDENT data layer, not the DALENSINOBASICO layer the rest of this
    ''' class uses.
    ''' </summary>
    Public Sub ApagaComportamentoAluno(IDComportamento As Integer)

        DALIDENT.MatriculaComportamentoAluno.Delete(IDComportamento)

    End Sub


    ''' <summary>
    ''' Returns True when at least one summary already exists for the class, subject and day in the
    ''' requested subject-material category. A False result means no row matched all four
    ''' conditions.
    ''' </summary>
    Public Function VerificaJaExisteSumarioDiaTurma(IDTurma As Integer, Dia As Date, IDDisciplina As Integer, MateriaDaDisciplina As Boolean) As Boolean

        Dim util As New TalroZo.GLOBAL_.UtilService

        ' Only the SELECT/FROM part comes from the builder; the WHERE clause is added as text so
        ' each value can be bound as a named parameter.
        Dim query As String = DALENSINOBASICO.DB.Select(DALENSINOBASICO.ProfessorSumario.Columns.Pk_ProfessorSumario).From(DALENSINOBASICO.ProfessorSumario.Schema).BuildSqlStatement


        ' The day is compared through SQL Server CONVERT with style 105, the dd-mm-yyyy form,
        ' applied to the @Dia parameter.
        query = query + "WHERE (" & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Turma & " = @IDTurma) AND (" & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Disciplina & " = @IDDisciplina) AND (" & DALENSINOBASICO.ProfessorSumario.Columns.DataSumario & " = CONVERT(DATETIME,@Dia,105)) "
        ' The flag picks between two disjoint sets: any non-zero stored value counts as subject
        ' material, and only 0 counts as not. A row holding NULL matches neither branch.
        If MateriaDaDisciplina Then
            query = query + " AND (" & DALENSINOBASICO.ProfessorSumario.Columns.MateriaDaDisciplina & " <> 0) "
        Else
            query = query + " AND (" & DALENSINOBASICO.ProfessorSumario.Columns.MateriaDaDisciplina & " = 0) "
        End If

        ' The names IDTurma, IDDisciplina and Dia must match the @ placeholders written into the
        ' query text above.
        Dim dt As DataTable = MilaLia.Core.SQL.Q(SubsonicProviderHelpers.Basico, query, MilaLia.Core.SQL.Parameter(Of Integer)("IDTurma", IDTurma), {MilaLia.Core.SQL.Parameter(Of Integer)("IDDisciplina", IDDisciplina), MilaLia.Core.SQL.Parameter(Of Date)("Dia", Dia)})
        If dt.Rows.Count = 0 Then Return False Else Return True
    End Function

    ''' <summary>
    ''' The next summary number is the count of existing summaries for the same teacher, class,
    ''' subject and material flag, plus one. With no earlier summaries it returns 1; with 3 it
    ''' returns 4.
    ''' </summary>
    Public Function DaNumeracaoSumario(IDProfessor As Integer, IDTurma As Integer, IDDisciplina As Integer, MateriaDaDisciplina As Boolean) As Integer

        Using dtSumarios As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.ProfessorSumario.Columns.Pk_ProfessorSumario).From(DALENSINOBASICO.ProfessorSumario.Schema).Where(DALENSINOBASICO.ProfessorSumario.Columns.Fk_Turma).IsEqualTo(IDTurma).And(DALENSINOBASICO.ProfessorSumario.Columns.Fk_Professor).IsEqualTo(IDProfessor).And(DALENSINOBASICO.ProfessorSumario.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina).And(DALENSINOBASICO.ProfessorSumario.Columns.MateriaDaDisciplina).IsEqualTo(MateriaDaDisciplina).OrderAsc(DALENSINOBASICO.ProfessorSumario.Columns.Pk_ProfessorSumario).ExecuteDataSet().Tables(0)
            Return dtSumarios.Rows.Count + 1
        End Using

    End Function


    ''' <summary>
    ''' Returns a two-element list: index 0 is the earliest start date and index 1 the latest end
    ''' date over the teacher's active assignments for the subject in the given school year. When
    ''' nothing matches, both entries are the current time.
    ''' </summary>
    Public Function DaDatasLimiteProfessorActivo(pkProfessor As Integer, pkDisciplina As Integer, anolectivo As Integer) As List(Of DateTime)

        ' The start and end columns are grouped, so each distinct start/end pair becomes one row.
        ' The joins walk from the assignment through shift offer, curricular offer and curriculum
        ' matrix to the class, so the subject and school-year filters can apply.
        Using dtOfertaProfessor As DataTable = DALENSINOBASICO.DB.Select(SubsonicExtensions.Group(DALENSINOBASICO.OfertaProfessor.InicioColumn, "DataInicio"), SubsonicExtensions.Group(DALENSINOBASICO.OfertaProfessor.FimColumn, "DataTermo")).From(DALENSINOBASICO.OfertaProfessor.Schema).InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn).InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).Where(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor).And(DALENSINOBASICO.OfertaProfessor.Columns.Activo).IsNotEqualTo(0).And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anolectivo).ExecuteDataSet.Tables(0)

            Dim listaDatasMinMax As List(Of DateTime) = {Now, Now}.ToList
            ' The early return guarantees both date lists below have at least one row to take Min
            ' and Max from.
            If dtOfertaProfessor.Rows.Count = 0 Then Return listaDatasMinMax
            Dim lstDates1 As List(Of DateTime) = dtOfertaProfessor.Distinct(Of DateTime)("DataInicio")
            Dim lstDates2 As List(Of DateTime) = dtOfertaProfessor.Distinct(Of DateTime)("DataTermo")
            Dim util As New TalroZo.GLOBAL_.UtilService
            ' Now is passed as the fallback to TryGetValue for each bound. For example, starts of
            ' 15-09 and 03-01 with ends of 20-12 and 30-06 give (15-09, 30-06).
            listaDatasMinMax(0) = util.TryGetValue(lstDates1.Min, Now)
            listaDatasMinMax(1) = util.TryGetValue(lstDates2.Max, Now)
            Return listaDatasMinMax
        End Using

    End Function

    ''' <summary>
    ''' sprk is the same object as dto, so the changes made here, such as zeroing the key, are
    ''' visible to the caller. The result is the list of summary keys returned by the save calls.
    ''' </summary>
    Public Function GravaSumarioSubstituicao(dto As TalroZo.DALDTOs.DTOSumarios, integrado As Boolean, anoLetivo As Integer, user As String, ip As String) As List(Of Integer)
        Dim sprk = dto
        Dim _TurmasService As New TalroZo.EnsinoBasico.TurmaService
        Dim ps As New ProfessorServiceNovoLayout


        If sprk.AulaConjunta Then

            ' A joint-class summary is always saved as new records, whatever key the caller sent.
            sprk.PK_ProfessorSumario = 0


            ' Each tuple pairs a class key with a shift-offer key; one summary is saved per pair.
            Dim listaTurmaDisciplinaOferta As New List(Of Tuple(Of Integer, Integer))

            ' With no shift offer given, the single class is paired with every shift offer of its
            ' subject and option group. For example, class 12 with offers 40 and 41 gives (12,40)
            ' and (12,41). With a shift offer given, the pairs come from that offer's joint group
            ' for the school year.
            If sprk.FK_OfertaTurno = 0 Then
                Dim lOfertaTurno As List(Of Integer) = _TurmasService.DaListaOfertaTurnoDisciplinaTurma(sprk.FK_Turma, sprk.FK_Disciplina, sprk.FK_GrupoOpcaoDisciplinar)
                listaTurmaDisciplinaOferta = lOfertaTurno.Select(Function(x) New Tuple(Of Integer, Integer)(sprk.FK_Turma, x)).ToList
            Else
                listaTurmaDisciplinaOferta = _TurmasService.DaListaConjuntoTurmasEOfertaTurnosDois(sprk.FK_OfertaTurno, anoLetivo)
            End If

            ' The integrado flag only chooses which save routine runs; both receive the same
            ' pairs.
            If integrado Then
                Return ps.GravaSumarioProfessorAulasConjuntas(sprk, listaTurmaDisciplinaOferta, user, ip, 0, Nothing)
            Else
                Return ps.GravaSumarioProfessorAulasConjuntasNaoIntegrado(sprk, listaTurmaDisciplinaOferta, user, ip)
            End If
        Else
            Dim listaPKsProfessorSumario As New List(Of Integer)
            If integrado Then
                ' Without a shift offer, the integrated path writes one summary per shift offer of
                ' the subject in the class.
                If sprk.FK_OfertaTurno = 0 Then
                    Dim lOfertaTurno As List(Of Integer) = _TurmasService.DaListaOfertaTurnoDisciplinaTurma(sprk.FK_Turma, sprk.FK_Disciplina, sprk.FK_GrupoOpcaoDisciplinar)
                    For Each c In lOfertaTurno
                        ' Each save gets its own deep copy with its own FK_OfertaTurno, so setting
                        ' the shift on one copy changes neither the caller's dto nor the copies
                        ' already saved.
                        Dim sprkcopia = sprk.DeepClone
                        sprkcopia.FK_OfertaTurno = c
                        listaPKsProfessorSumario.Add(ps.GravaSumarioProfessor(sprkcopia, user, ip, 0, Nothing))
                    Next
                Else
                    listaPKsProfessorSumario.Add(ps.GravaSumarioProfessor(sprk, user, ip, 0, Nothing))
                End If
            Else
                ' The non-integrated path always saves exactly one summary, even when no shift
                ' offer is set.
                listaPKsProfessorSumario.Add(ps.GravaSumarioProfessorNaoIntegrado(sprk, user, ip))
            End If
            Return listaPKsProfessorSumario
        End If
    End Function


    ''' <summary>
    ''' Builds the subject list for a teacher in a class, limited to active assignments and ordered
    ''' by the curriculum-matrix order. Names can carry a shift suffix and an option-group suffix.
    ''' </summary>
    Public Function DaListaDisciplinasProfessor(pkProfessor As Integer, pkTurma As Integer, nomeDisciplinaComTurno As Boolean) As List(Of DALDTOs.DTODisciplina)
        Dim tserv As New TurmaServiceNovoLayout
        ' Every column is read through a Max aggregate. The aliases given here, such as
        ' IDOfertaTurno, NumeroTurno and Ordem, are the names the row loop reads back.
        Dim dt As DataTable = DALENSINOBASICO.DB.Select(
                                          New SubSonic.Aggregate(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, "IDDisciplina", SubSonic.AggregateFunction.Max),
                                          New SubSonic.Aggregate(DALENSINOBASICO.OfertaTurno.NumeroColumn, "NumeroTurno", SubSonic.AggregateFunction.Max),
                                          New SubSonic.Aggregate(DALENSINOBASICO.Disciplina.NomeExtensoColumn, "Disciplina", SubSonic.AggregateFunction.Max),
                                          New SubSonic.Aggregate(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", SubSonic.AggregateFunction.Max),
                                          New SubSonic.Aggregate(DALENSINOBASICO.OfertaProfessor.Fk_ProfessorColumn, SubSonic.AggregateFunction.Max),
                                          New SubSonic.Aggregate(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, SubSonic.AggregateFunction.Max),
                                          New SubSonic.Aggregate(DALENSINOBASICO.Disciplina.SiglaColumn, "Abreviatura", SubSonic.AggregateFunction.Max),
                                          New SubSonic.Aggregate(DALENSINOBASICO.MatrizCurricular.OrdemColumn, SubSonic.AggregateFunction.Max),
                                          New SubSonic.Aggregate(DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "Fk_GrupoOpcaoDisciplinar", SubSonic.AggregateFunction.Max),
                                          New SubSonic.Aggregate(DALENSINOBASICO.OfertaProfessor.ActivoColumn, "Activo", SubSonic.AggregateFunction.Max),
                                          New SubSonic.Aggregate(DALENSINOBASICO.MatrizCurricular.OrdemColumn, "Ordem", SubSonic.AggregateFunction.Max)
                                         ).From(DALENSINOBASICO.OfertaProfessor.Schema).InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn).InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).Where(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor).And(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).And(DALENSINOBASICO.OfertaProfessor.Columns.Activo).IsNotEqualTo(0).OrderAsc(DALENSINOBASICO.MatrizCurricular.Columns.Ordem).ExecuteDataSet().Tables(0)

        ' The shift-offer keys in the result are sent in one call. The answer is then looked up
        ' per row by shift-offer key to decide whether a subject shows its shift number.
        Dim dicTemTurno = tserv.VerificaListaDisciplinasTeemTurno(dt.Distinct("IDOfertaTurno"))
        'preencher a lista com as disciplinas
        'tem de preencher ordenado segundo a ordem das disciplinas
        Dim lDisciplinas As New List(Of DALDTOs.DTODisciplina)

        ' Rows are added in the order the query returned them, which is ascending matrix order, so
        ' no extra sort is needed.
        For Each dr As DataRow In dt.Rows
            ' The shift read casts directly, so a NULL there throws. The option-group read and the
            ' Try reads below fall back to 0 instead.
            Dim pkOfertaTurno As Integer = dr("IDOfertaTurno")
            Dim fk_GrupoOpcaoDisciplinar As Integer = dr.Try("Fk_GrupoOpcaoDisciplinar", 0)

            Dim d As New DALDTOs.DTODisciplina

            d.Pk_Disciplina = dr.Try("IDDisciplina", 0)
            d.Fk_GrupoOpcaoDisciplinar = dr.Try("Fk_GrupoOpcaoDisciplinar", 0)
            d.FK_OfertaTurno = dr.Try("IDOfertaTurno", 0)
            d.Turno = dr.Try("NumeroTurno", 0)

            Dim nomeExtenso = dr.Try("Disciplina")
            ' AndAlso means the shift lookup happens only when the caller asked for shift names.
            ' For example, "Matemática" on shift 2 becomes "Matemática (T2)" before the
            ' option-group text is appended.
            If nomeDisciplinaComTurno AndAlso dicTemTurno(pkOfertaTurno) Then
                nomeExtenso = nomeExtenso & " (T" & dr("NumeroTurno") & ")"
            End If
            ' The option-group text is built from the key read with a 0 fallback, so a row without
            ' an option group still gets a name.
            d.NomeExtenso = nomeExtenso & UtilService.ConstroiGrupoOpcaoDisciplinar(fk_GrupoOpcaoDisciplinar, False)
            d.Ordem = dr.Try("Ordem", 0)

            lDisciplinas.Add(d)
        Next
        Return lDisciplinas
    End Function

    ''' <summary>
    ''' A class that does not exist never blocks the removal. Otherwise removal is allowed only when
    ''' the teacher is not the class's director.
    ''' </summary>
    Public Function VerificaPodeApagarProfessorDTurma(IDTurma As Integer, IDProfessor As Integer) As Boolean
        Dim turma As New DALENSINOBASICO.Turma(IDTurma)
        If turma.IsNew Then Return True
        Return turma.Fk_ProfessorDirectorTurma <> IDProfessor
    End Function

    ''' <summary>
    ''' Convenience overload that fixes the application item to the default enum value shown and
    ''' delegates to the full version.
    ''' </summary>
    Public Function GravaSintesesParametrosAvaliacao(lista As List(Of DALDTOs.DTOSintesesParametrosAvaliacao), periodo As Integer, user As String, ip As String) As DALENSINOBASICO.ProfessorSintesesAvaliacaoCollection
        Return GravaSintesesParametrosAvaliacao(lista, periodo, user, ip, MilaLia.Core.Shared.AppItem.Software_Inovar)
    End Function
    ''' <summary>
    ''' Each DTO either updates the final synthesis with its key or creates a new one when the key
    ''' finds no row. Every entity goes into one collection that is saved in a single batch and
    ''' returned.
    ''' </summary>
    Public Function GravaSintesesParametrosAvaliacao(lista As List(Of DALDTOs.DTOSintesesParametrosAvaliacao), periodo As Integer, user As String, ip As String, app As MilaLia.Core.Shared.AppItem) As DALENSINOBASICO.ProfessorSintesesAvaliacaoCollection

        Dim log As New LogService(user, ip)

        Dim colRes As New DALENSINOBASICO.ProfessorSintesesAvaliacaoCollection

        For Each par As DALDTOs.DTOSintesesParametrosAvaliacao In lista
            Dim sintese As New DALENSINOBASICO.ProfessorSintesesAvaliacao(par.PK_ProfessorSinteseAvaliacao)
            ' The log call comes before any field is assigned, so it receives the record as
            ' loaded. New records are not logged.
            If Not sintese.IsNew Then
                log.SetLog("E4B594BC-7063-4D15-9D21-024ED96C6287", sintese)
            End If
            sintese.Fk_LinhaMatriculaNota = par.FK_LinhaMatriculaNota
            sintese.Fk_ParametroCurriculoDisciplina = par.FK_ParametroCurriculoDisciplina
            sintese.Nota = par.Valor_Avaliacao
            sintese.NotaDescricao = par.Descricao_Avaliacao
            sintese.NotaPositiva = par.Positiva_Avaliacao
            sintese.Periodo = periodo
            sintese.AppItem = app
            ' The explicit Nothing check keeps a missing synthesis as a null value; VB Left would
            ' turn Nothing into an empty string. Longer texts are cut to their first 2000
            ' characters.
            sintese.Sintese = If(par.Sintese Is Nothing, Nothing, Left(par.Sintese, 2000))

            colRes.Add(sintese)
        Next
        ' BatchSave writes the whole collection at once, while the other three synthesis writers
        ' use SaveAll.
        colRes.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))
        Return colRes
    End Function
    ''' <summary>
    ''' Interim counterpart of the synthesis writer. The DTO's FK_LinhaMatriculaNota is written into
    ''' the interim grade-line column, and there is no overload taking the application item.
    ''' </summary>
    Public Function GravaSintesesParametrosAvaliacaoIntercalar(lista As List(Of DALDTOs.DTOSintesesParametrosAvaliacao), periodo As Integer, user As String, ip As String) As DALENSINOBASICO.ProfessorSintesesAvaliacaoIntercalarCollection

        Dim log As New LogService(user, ip)

        Dim colRes As New DALENSINOBASICO.ProfessorSintesesAvaliacaoIntercalarCollection

        For Each par As DALDTOs.DTOSintesesParametrosAvaliacao In lista
            Dim sintese As New DALENSINOBASICO.ProfessorSintesesAvaliacaoIntercalar(par.PK_ProfessorSinteseAvaliacao)
            If Not sintese.IsNew Then
                log.SetLog("6AA4E431-7ABD-4904-9DAA-CB7FD52236DB", sintese)
            End If
            sintese.Fk_LinhaMatriculaNotasIntercalares = par.FK_LinhaMatriculaNota
            sintese.Fk_ParametroCurriculoDisciplina = par.FK_ParametroCurriculoDisciplina
            sintese.Nota = par.Valor_Avaliacao
            sintese.NotaDescricao = par.Descricao_Avaliacao
            sintese.NotaPositiva = par.Positiva_Avaliacao
            sintese.Periodo = periodo
            ' The application item is fixed at 2 here rather than taken from a parameter.
            sintese.AppItem = 2
            sintese.Sintese = If(par.Sintese Is Nothing, Nothing, Left(par.Sintese, 2000))

            colRes.Add(sintese)
        Next
        colRes.SaveAll(UtilService.BuildBySubSonic(user, ip, 50))
        Return colRes
    End Function


    ''' <summary>
    ''' Convenience overload for the domain syntheses, again defaulting the application item to the
    ''' enum value shown.
    ''' </summary>
    Public Function GravaSintesesParametrosDominiosAvaliacao(lista As List(Of DALDTOs.DTOSintesesParametrosDominiosAvaliacao), periodo As Integer, user As String, ip As String) As DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoCollection
        Return GravaSintesesParametrosDominiosAvaliacao(lista, periodo, user, ip, MilaLia.Core.Shared.AppItem.Software_Inovar)
    End Function
    ''' <summary>
    ''' Same load, log, overwrite and save flow as the parameter syntheses. The target is a
    ''' curriculum-area parameter key instead of a curriculum parameter key, and the existing key
    ''' comes from PK_ProfessorSinteseDominioAvaliacao.
    ''' </summary>
    Public Function GravaSintesesParametrosDominiosAvaliacao(lista As List(Of DALDTOs.DTOSintesesParametrosDominiosAvaliacao), periodo As Integer, user As String, ip As String, app As MilaLia.Core.Shared.AppItem) As DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoCollection

        Dim log As New LogService(user, ip)

        Dim colRes As New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoCollection

        For Each par As DALDTOs.DTOSintesesParametrosDominiosAvaliacao In lista
            Dim sintese As New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao(par.PK_ProfessorSinteseDominioAvaliacao)
            If Not sintese.IsNew Then
                log.SetLog("6E84B23A-5383-4A23-9272-067C3919E286", sintese)
            End If
            sintese.Fk_LinhaMatriculaNota = par.FK_LinhaMatriculaNota
            sintese.Fk_AreaParametroCurriculoDisciplina = par.FK_AreaParametroCurriculoDisciplina
            sintese.Nota = par.Valor_Avaliacao
            sintese.NotaDescricao = par.Descricao_Avaliacao
            sintese.NotaPositiva = par.Positiva_Avaliacao
            sintese.Periodo = periodo
            sintese.AppItem = app
            ' Same rule as the other writers: Nothing stays null and text over 2000 characters is
            ' truncated.
            sintese.Sintese = If(par.Sintese Is Nothing, Nothing, Left(par.Sintese, 2000))

            colRes.Add(sintese)
        Next
        colRes.SaveAll(UtilService.BuildBySubSonic(user, ip, 50))
        Return colRes
    End Function
    ''' <summary>
    ''' Interim version of the domain syntheses. It maps the grade-line key onto the interim column
    ''' and always stores application item 2.
    ''' </summary>
    Public Function GravaSintesesParametrosDominiosAvaliacaoIntercalar(lista As List(Of DALDTOs.DTOSintesesParametrosDominiosAvaliacao), periodo As Integer, user As String, ip As String) As DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoIntercalarCollection

        Dim log As New LogService(user, ip)

        Dim colRes As New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoIntercalarCollection

        For Each par As DALDTOs.DTOSintesesParametrosDominiosAvaliacao In lista
            Dim sintese As New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoIntercalar(par.PK_ProfessorSinteseDominioAvaliacao)
            If Not sintese.IsNew Then
                log.SetLog("9668AEEC-A41F-4FC5-A523-5FAF2D680E65", sintese)
            End If
            sintese.Fk_LinhaMatriculaNotasIntercalares = par.FK_LinhaMatriculaNota
            sintese.Fk_AreaParametroCurriculoDisciplina = par.FK_AreaParametroCurriculoDisciplina
            sintese.Nota = par.Valor_Avaliacao
            sintese.NotaDescricao = par.Descricao_Avaliacao
            sintese.NotaPositiva = par.Positiva_Avaliacao
            sintese.Periodo = periodo
            sintese.AppItem = 2
            sintese.Sintese = If(par.Sintese Is Nothing, Nothing, Left(par.Sintese, 2000))

            colRes.Add(sintese)
        Next
        colRes.SaveAll(UtilService.BuildBySubSonic(user, ip, 50))
        Return colRes
    End Function

    ''' <summary>
    ''' Counts the numbered summaries for one subject, shift offer and class whose date falls in the
    ''' range. Summaries flagged as unnumbered are left out, and a NULL flag counts as numbered
    ''' through isnull(...,0).
    ''' </summary>
    Public Function DaTotalAulasDadasDisciplinaTurma(pkDisciplina As Integer, pkOfertaTurno As Integer, pkTurma As Integer, dataInicio As DateTime, dataFim As DateTime) As Integer

        Dim util As New TalroZo.GLOBAL_.UtilService

        Dim query As String = DALENSINOBASICO.DB.Select(SubsonicExtensions.Count(DALENSINOBASICO.ProfessorSumario.Pk_ProfessorSumarioColumn, "NSumarios")).From(DALENSINOBASICO.ProfessorSumario.Schema).BuildSqlStatement & " WHERE " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Disciplina & " = @disciplinaId "
        query = query & " AND isnull(" & DALENSINOBASICO.ProfessorSumario.Columns.SemNumeracao & ",0) = 0 "
        query = query & " AND " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_OfertaTurno & " = @ofertaTurnoId "
        query = query & " AND " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Turma & " = @turmaId "
        ' BETWEEN includes both ends, so a summary dated exactly on dataInicio or dataFim is
        ' counted.
        query = query & " AND (" & DALENSINOBASICO.ProfessorSumario.Columns.DataSumario & " BETWEEN @dataInicio AND @dataFim) "

        ' Both bounds are reduced to midnight with .Date. A start of 10:30 on 05-03 therefore
        ' becomes 00:00 on 05-03, and the end bound is also 00:00 of its day.
        Dim dtSumarios As DataTable = MilaLia.Core.SQL.Q(SubsonicProviderHelpers.Basico, query, MilaLia.Core.SQL.Parameter(Of Integer)("disciplinaId", pkDisciplina), {MilaLia.Core.SQL.Parameter(Of Integer)("ofertaTurnoId", pkOfertaTurno), MilaLia.Core.SQL.Parameter(Of Integer)("turmaId", pkTurma), MilaLia.Core.SQL.Parameter(Of Date)("dataInicio", dataInicio.Date), MilaLia.Core.SQL.Parameter(Of Date)("dataFim", dataFim.Date)})

        ' The COUNT query always yields one row with one cell, and that cell is returned as the
        ' total.
        Return dtSumarios.FirstCell(Of Integer)()


    End Function

End Class
End Namespace
