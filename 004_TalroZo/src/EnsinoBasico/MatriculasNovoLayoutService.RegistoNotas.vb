' Loads and saves students' term grades for one class and subject. The read function runs a single
' SQL query over enrolments, enrolment lines and their intercalar-grade rows. It fills in each
' student's name, process number and situation description from two batched lookups, builds one
' DTO per row and sorts the list. The five save methods share one pattern: for each input item
' they load the grade row keyed by the enrolment-line foreign key, or start a new one. They then
' copy fields onto it, collect it and persist the whole collection with one BatchSave at the end.
' All but the last save method hand the row to LogService before overwriting it.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Text
Imports MilaLia.Core.SubSonicHelper
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico.DTOs

Namespace EnsinoBasico
Partial Class MatriculasNovoLayoutService

#Region "Módulo de Trabalho do Professor"

    ''' <summary>
    ''' Método que obtem as notas e a foto dos alunos de uma turma/disciplina. Se os campos disciplina ou turma estiverem vazios devolve o array vazio.
    ''' </summary>
    ''' <param name="pkTurma"></param>
    ''' <param name="pkDisciplina"></param>
    ''' <param name="pkOfertaTurno"></param>
    Public Function DaListaAlunosTurmaDisciplinaComNotasIntercalares(
        pkTurma As Integer,
        pkDisciplina As Integer,
        pkOfertaTurno As Integer,
        ordemProcesso As Boolean,
        ordemAlfabetica As Boolean,
        soMatriculado As Boolean) As List(Of DTOAlunosComNotas)

        ' Gets one DTO per row of the query result. It stays empty when no enrolment matches the
        ' filters.
        Dim resultado As New List(Of DTOAlunosComNotas)

        ' Each selected column goes through Group, and the filters are appended as text after the
        ' built statement as a HAVING clause. That is why the turma, disciplina, offer-turn and
        ' situation columns are selected with empty aliases: it puts them in the grouped set the
        ' HAVING clause can test. The left outer join keeps enrolment lines with no
        ' intercalar-grade row, so their grade columns come back as NULL. The inner joins drop
        ' lines lacking a turn, curricular offer or matrix.
        Dim sql = DB.Select(
            SubsonicExtensions.Group(Matricula.Fk_AlunoColumn, "Fk_Aluno"),
            SubsonicExtensions.Group(LinhaMatriculaNotasIntercalare.Nota1PColumn, "Avaliacao1P"),
            SubsonicExtensions.Group(LinhaMatriculaNotasIntercalare.Nota1PDescricaoColumn, "Avaliacao1PDescricao"),
            SubsonicExtensions.Group(LinhaMatriculaNotasIntercalare.Nota1PPositivaColumn, "Avaliacao1PPositiva"),
            SubsonicExtensions.Group(LinhaMatriculaNotasIntercalare.Fk_Alinea1PeriodoColumn, "Fk_Alinea1P"),
            SubsonicExtensions.Group(LinhaMatriculaNotasIntercalare.Nota2PColumn, "Avaliacao2P"),
            SubsonicExtensions.Group(LinhaMatriculaNotasIntercalare.Nota2PDescricaoColumn, "Avaliacao2PDescricao"),
            SubsonicExtensions.Group(LinhaMatriculaNotasIntercalare.Nota2PPositivaColumn, "Avaliacao2PPositiva"),
            SubsonicExtensions.Group(LinhaMatriculaNotasIntercalare.Fk_Alinea2PeriodoColumn, "Fk_Alinea2P"),
            SubsonicExtensions.Group(LinhaMatriculaNotasIntercalare.Nota3PColumn, "Avaliacao3P"),
            SubsonicExtensions.Group(LinhaMatriculaNotasIntercalare.Nota3PDescricaoColumn, "Avaliacao3PDescricao"),
            SubsonicExtensions.Group(LinhaMatriculaNotasIntercalare.Nota3PPositivaColumn, "Avaliacao3PPositiva"),
            SubsonicExtensions.Group(LinhaMatriculaNotasIntercalare.Fk_Alinea3PeriodoColumn, "Fk_Alinea3P"),
            SubsonicExtensions.Group(LinhaMatriculaNotasIntercalare.Pk_LinhaMatriculaNotasIntercalaresColumn, "Pk_LinhaMatriculaNota"),
            SubsonicExtensions.Group(LinhaMatricula.Pk_LinhaMatriculaColumn, "Pk_LinhaMatricula"),
            SubsonicExtensions.Group(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdemTurma"),
            SubsonicExtensions.Group(Matricula.AlunoComNEEColumn, "NEE"),
            SubsonicExtensions.Group(LinhaMatricula.Fk_SituacaoMatriculaColumn, "Fk_SituacaoMatricula"),
            SubsonicExtensions.Group(OfertaCurricular.Fk_TurmaColumn, ""),
            SubsonicExtensions.Group(MatrizCurricular.Fk_DisciplinaColumn, ""),
            SubsonicExtensions.Group(OfertaTurno.Pk_OfertaTurnoColumn, ""),
            SubsonicExtensions.Group(Matricula.Fk_SituacaoDaMatriculaColumn, ""),
            SubsonicExtensions.Group(Matricula.Fk_NivelColumn, "FK_Nivel"),
            SubsonicExtensions.Group(Matricula.AlunoPIEFColumn, "PIEF"),
            SubsonicExtensions.Group(Matricula.CurriculoAlternativoColumn, "CurriculoAlternativo"),
            SubsonicExtensions.Group(Matricula.CeiColumn, "CEI"),
            SubsonicExtensions.Group(LinhaMatriculaNotasIntercalare.Nota1PFantasiaColumn, "Fantasia1P"),
            SubsonicExtensions.Group(LinhaMatriculaNotasIntercalare.Nota2PFantasiaColumn, "Fantasia2P"),
            SubsonicExtensions.Group(LinhaMatriculaNotasIntercalare.Nota3PFantasiaColumn, "Fantasia3P")
            ).From(
                Matricula.Schema
                ).InnerJoin(
                    Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn
                ).InnerJoin(
                    LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn
                ).LeftOuterJoin(
                    LinhaMatriculaNotasIntercalare.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn
                ).InnerJoin(
                    OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn
                ).InnerJoin(
                    OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn
                ).InnerJoin(
                    MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn
                ).BuildSqlStatement() & " HAVING " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma AND " & MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina"

        ' A pkOfertaTurno of zero or less adds no turn filter, so lines from every turn of the
        ' subject are returned.
        If pkOfertaTurno > 0 Then
            sql += " AND " & OfertaTurno.Columns.Pk_OfertaTurno & " = @pkOfertaTurno"
        End If

        ' The situation filter uses literal values in the SQL text rather than parameters. Line
        ' situation must be 1 or 8, and enrolment situation 1, 6 or 8.
        If soMatriculado Then
            sql += " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN (1, 8)" & " AND " & Matricula.Columns.Fk_SituacaoDaMatricula & " IN (1, 6, 8)"
        End If

        ' Used only for its TryGetValue conversions of the raw column values below.
        Dim Stab As New GLOBAL_.UtilService
        ' All three parameters are always bound, even when the turn clause was not appended and
        ' @pkOfertaTurno never appears in the SQL.
        Dim TabelaAlunos As DataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sql, _
                                                     MilaLia.Core.SQL.Parameter(Of Integer)("pkTurma", pkTurma),
                                                     MilaLia.Core.SQL.Parameter(Of Integer)("pkDisciplina", pkDisciplina),
                                                     MilaLia.Core.SQL.Parameter(Of Integer)("pkOfertaTurno", pkOfertaTurno))

        ' Distinct student ids are resolved in one call, so identity data is fetched once per
        ' query rather than once per row.
        Dim aux1 = DataTables.Distinct(TabelaAlunos, "Fk_Aluno")
        Dim Id As Dictionary(Of Integer, DALIDENT.IdentAluno) = UtilService.DaIdentAlunos(aux1)

        ' Situation descriptions are resolved the same way, keyed by the distinct line situation
        ' codes present in the result.
        Dim aux2 = DataTables.Distinct(TabelaAlunos, "Fk_SituacaoMatricula")
        Dim SituacaoMatricula As Dictionary(Of Integer, DALMISI.SituacaoMatricula) = UtilService.HashSituacao(aux2)

        ' A student with several enrolment lines in the subject, for example in two turns when no
        ' turn filter applies, gets one DTO per line.
        For Each linha As DataRow In TabelaAlunos.Rows
            Dim NumeroProcesso As Integer = 0
            Dim nome As String = ""
            ' A missing or unconvertible Fk_Aluno becomes 0. A student absent from the identity
            ' dictionary keeps process number 0 and an empty name.
            Dim IDAluno As Integer = Stab.TryGetValue(Of Integer)(linha("Fk_Aluno"), 0)
            If Id.ContainsKey(IDAluno) Then
                With Id(IDAluno)
                    NumeroProcesso = .NumeroProcesso
                    nome = .Nome
                End With
            End If

            ' A NULL situation falls back to 1. The description for 1 is then looked up like any
            ' other code, and it stays empty if the dictionary lacks it.
            Dim FK_SituacaoMatricula As Integer = Stab.TryGetValue(Of Integer)(linha("Fk_SituacaoMatricula"), 1)
            Dim DESC_SituacaoMatricula As String = ""
            If SituacaoMatricula.ContainsKey(FK_SituacaoMatricula) Then
                DESC_SituacaoMatricula = SituacaoMatricula(FK_SituacaoMatricula).Descricao
            End If

            ' Fk_Aluno and NumeroOrdemTurma are read with CInt directly, so a NULL in either
            ' throws here. The linha.Try columns instead fall back to their given default, 0 or
            ' False, or to Try's own result when no default is passed.
            Dim cv As New DTOAlunosComNotas(CInt(linha("Fk_Aluno")), nome, 5, _
                                            linha.Try("Avaliacao1P"),
                                            linha.Try("Fk_Alinea1P", 0),
                                            linha.Try("Avaliacao2P"),
                                            linha.Try("Fk_Alinea2P", 0),
                                            linha.Try("Avaliacao3P"),
                                            linha.Try("Fk_Alinea3P", 0),
                                            linha.Try("Pk_LinhaMatriculaNota", 0),
                                            linha.Try("Pk_LinhaMatricula", 0),
                                            CInt(linha("NumeroOrdemTurma")),
                                            NumeroProcesso,
                                            FK_SituacaoMatricula,
                                            DESC_SituacaoMatricula,
                                            linha.Try("NEE", False),
                                            linha.Try("FK_Nivel", 0),
                                            linha.Try("PIEF", False),
                                            linha.Try("CurriculoAlternativo", False),
                                            linha.Try("CEI", False),
                                            linha.Try("Avaliacao1PDescricao"),
                                              linha.Try("Avaliacao2PDescricao"),
                                              linha.Try("Avaliacao3PDescricao"),
                                              linha.Try("Avaliacao1PPositiva", False),
                                              linha.Try("Avaliacao2PPositiva", False),
                                              linha.Try("Avaliacao3PPositiva", False), 0)
            ' The three fantasia grades are assigned as properties after construction, each read
            ' with Try and no explicit default.
            cv.Nota1PFantasia = linha.Try("Fantasia1P")
            cv.Nota2PFantasia = linha.Try("Fantasia2P")
            cv.Nota3PFantasia = linha.Try("Fantasia3P")
            resultado.Add(cv)
        Next

        ' With ordemProcesso the list is sorted by ComparadorDTOAlunosComNotas, otherwise by
        ' ComparadorDTOAlunosComNotas_Ordem.
        If ordemProcesso Then
            resultado.Sort(New ComparadorDTOAlunosComNotas)
        Else
            resultado.Sort(New ComparadorDTOAlunosComNotas_Ordem)
        End If

        Return resultado
    End Function


    ''' <summary>
    ''' Método que grava o registo das Notas e criterios no Log
    ''' </summary>
    ''' <param name="notas"></param>
    ''' <param name="user"></param>
    Public Sub GravaRegistoNotaAlunoLinhaMatricula(ByVal notas As List(Of DTOAlunosComNotas), ByVal user As String, ip As String)
        ' One LogService per call, built from the same user and ip that later stamp the batch
        ' save.
        Dim LogServ As New LogService(user, ip)
        ' Rows are only collected here. Nothing reaches the database until BatchSave after the
        ' loop, so an exception inside the loop persists none of the list.
        Dim LinhaMatriculaNotaTabela As New LinhaMatriculaNotaCollection
        For Each nota In notas
            ' The SubSonic column/value constructor loads the LinhaMatriculaNota whose
            ' Fk_LinhaMatricula matches. When none exists the object comes back with IsNew set,
            ' and the assignments below then create a new row.
            Dim linhaMatriNote As New LinhaMatriculaNota(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, nota.PK_LinhaMatricula)
            If Not linhaMatriNote.IsNew Then
                ' The log call comes before any field is overwritten, so at that point the object
                ' still holds the stored values. New rows have nothing stored, so they are not
                ' logged.
                LogServ.SetLog(Of LinhaMatriculaNota)("EB7CCD46-D2B0-4F11-B40F-8399ABA3A198", linhaMatriNote)
            End If
            ' Set on every pass: it is a no-op for a loaded row and it links a new row to its
            ' enrolment line.
            linhaMatriNote.Fk_LinhaMatricula = nota.PK_LinhaMatricula
            linhaMatriNote.Nota1P = nota.Nota1P
            linhaMatriNote.Nota1PDescricao = nota.Nota1PDescricao
            linhaMatriNote.Nota1PPositiva = nota.Nota1PPositiva
            linhaMatriNote.Nota2P = nota.Nota2P
            linhaMatriNote.Nota2PDescricao = nota.Nota2PDescricao
            linhaMatriNote.Nota2PPositiva = nota.Nota2PPositiva
            linhaMatriNote.Nota3P = nota.Nota3P
            linhaMatriNote.Nota3PDescricao = nota.Nota3PDescricao
            linhaMatriNote.Nota3PPositiva = nota.Nota3PPositiva
            linhaMatriNote.Fk_Alinea1Periodo = nota.FK_Alinea1P
            linhaMatriNote.Fk_Alinea2Periodo = nota.FK_Alinea2P
            linhaMatriNote.Fk_Alinea3Periodo = nota.FK_Alinea3P
            linhaMatriNote.Nota1PFantasia = nota.Nota1PFantasia
            linhaMatriNote.Nota2PFantasia = nota.Nota2PFantasia
            linhaMatriNote.Nota3PFantasia = nota.Nota3PFantasia
            LinhaMatriculaNotaTabela.Add(linhaMatriNote)
        Next
        ' Everything collected is saved in one batch, with the audit name built from user and ip.
        LinhaMatriculaNotaTabela.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    ''' <summary>
    ''' Método que grava o registo das Notas intercalares no Log
    ''' </summary>
    ''' <param name="notas"></param>
    ''' <param name="user"></param>
    Public Sub GravaRegistoNotaAlunoLinhaMatriculaIntercalar(ByVal notas As List(Of DTOAlunosComNotas), pkProfessor As Integer, pkTurma As Integer, ByVal user As String, ip As String)
        ' Same flow as the previous method, but against the intercalar-grade table, which is also
        ' the table the read function joins.
        Dim LogServ As New LogService(user, ip)
        Dim LinhaMatriculaNotaTabela As New LinhaMatriculaNotasIntercalareCollection
        For Each nota In notas
            Dim linhaMatriNote As New LinhaMatriculaNotasIntercalare(LinhaMatriculaNotasIntercalare.Columns.Fk_LinhaMatricula, nota.PK_LinhaMatricula)
            ' Unlike the sibling methods, the snapshot is logged for every item, including rows
            ' that IsNew shows are not yet stored.
            Call LogServ.SetLog(Of LinhaMatriculaNotasIntercalare)("EF0634D1-C0BB-4E15-8643-87C85CD750C4", linhaMatriNote)
            linhaMatriNote.Fk_LinhaMatricula = nota.PK_LinhaMatricula
            linhaMatriNote.Nota1P = nota.Nota1P
            linhaMatriNote.Nota1PDescricao = nota.Nota1PDescricao
            linhaMatriNote.Nota1PPositiva = nota.Nota1PPositiva
            linhaMatriNote.Nota2P = nota.Nota2P
            linhaMatriNote.Nota2PDescricao = nota.Nota2PDescricao
            linhaMatriNote.Nota2PPositiva = nota.Nota2PPositiva
            linhaMatriNote.Nota3P = nota.Nota3P
            linhaMatriNote.Nota3PDescricao = nota.Nota3PDescricao
            linhaMatriNote.Nota3PPositiva = nota.Nota3PPositiva
            linhaMatriNote.Fk_Alinea1Periodo = nota.FK_Alinea1P
            linhaMatriNote.Fk_Alinea2Periodo = nota.FK_Alinea2P
            linhaMatriNote.Fk_Alinea3Periodo = nota.FK_Alinea3P
            linhaMatriNote.Nota1PFantasia = nota.Nota1PFantasia
            linhaMatriNote.Nota2PFantasia = nota.Nota2PFantasia
            linhaMatriNote.Nota3PFantasia = nota.Nota3PFantasia
            LinhaMatriculaNotaTabela.Add(linhaMatriNote)
        Next
        ' As in the other save methods, nothing is written until this single batch save.
        LinhaMatriculaNotaTabela.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    ''' <summary>
    ''' Método que grava apenas a proposta do professor e obviamente a alteração da bd gera uma entrada no log
    ''' </summary>
    ''' <param name="notas"></param>
    ''' <param name="user"></param>
    Public Sub GravaRegistoPropostaAlunoLinhaMatricula(ByVal notas As List(Of DTOAlunoPropostaAvaliacao), ByVal user As String, ip As String)
        ' Writes only the teacher's proposal fields, so an existing row keeps its final grades,
        ' alíneas and syntheses.
        Dim LogServ As New LogService(user, ip)
        Dim LinhaMatriculaNotaTabela As New LinhaMatriculaNotaCollection
        For Each nota In notas
            ' Keyed by the DTO's FK_LinhaMatricula, so each input item maps to at most one loaded
            ' row or one new row.
            Dim linhaMatriNote As New LinhaMatriculaNota(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, nota.FK_LinhaMatricula)
            If Not linhaMatriNote.IsNew Then
                ' Logged only for stored rows, and before the proposal fields below change them.
                LogServ.SetLog(Of LinhaMatriculaNota)("5EEE6141-B057-4700-B8AA-6B6C78299230", linhaMatriNote)
            End If
            linhaMatriNote.NotaProposta1P = nota.NotaProposta1Periodo
            linhaMatriNote.NotaProposta1PDescricao = nota.NotaPropostaDescricao1Periodo
            linhaMatriNote.NotaProposta1PPositiva = nota.NotaPropostaPositiva1Periodo
            linhaMatriNote.NotaProposta2P = nota.NotaProposta2Periodo
            linhaMatriNote.NotaProposta2PDescricao = nota.NotaPropostaDescricao2Periodo
            linhaMatriNote.NotaProposta2PPositiva = nota.NotaPropostaPositiva2Periodo
            linhaMatriNote.NotaProposta3P = nota.NotaProposta3Periodo
            linhaMatriNote.NotaProposta3PDescricao = nota.NotaPropostaDescricao3Periodo
            linhaMatriNote.NotaProposta3PPositiva = nota.NotaPropostaPositiva3Periodo
            ' Saving a proposal empties NotaCriterios1P only on new rows; existing rows keep it.
            ' The criteria grades for periods 2 and 3 are left untouched.
            If linhaMatriNote.IsNew Then linhaMatriNote.NotaCriterios1P = ""
            linhaMatriNote.NotaProposta1PFantasia = nota.Nota1PPropostaFantasia
            linhaMatriNote.NotaProposta2PFantasia = nota.Nota2PPropostaFantasia
            linhaMatriNote.NotaProposta3PFantasia = nota.Nota3PPropostaFantasia
            ' IsNew is still true for rows created in this pass, because nothing has been saved
            ' yet. Only brand-new rows get the explicit zero alíneas and empty grades and
            ' syntheses, which never overwrite data on an existing row.
            If linhaMatriNote.IsNew Then
                linhaMatriNote.Fk_LinhaMatricula = nota.FK_LinhaMatricula
                linhaMatriNote.Fk_Alinea1Periodo = 0
                linhaMatriNote.Fk_Alinea2Periodo = 0
                linhaMatriNote.Fk_Alinea3Periodo = 0
                linhaMatriNote.Nota1P = ""
                linhaMatriNote.Nota2P = ""
                linhaMatriNote.Nota3P = ""
                linhaMatriNote.Sintese1Periodo = ""
                linhaMatriNote.Sintese2Periodo = ""
                linhaMatriNote.Sintese3Periodo = ""
            End If
            LinhaMatriculaNotaTabela.Add(linhaMatriNote)
        Next
        ' One batch save for all proposals, stamped with the name built from user and ip.
        LinhaMatriculaNotaTabela.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    ''' <summary>
    ''' Método que grava apenas a proposta do professor e obviamente a alteração da bd gera uma entrada no log
    ''' </summary>
    ''' <param name="notas"></param>
    ''' <param name="user"></param>
    Public Sub GravaRegistoPropostaCriteriosAvaliacaoAlunoLinhaMatricula(ByVal notas As List(Of MatriculasNovoLayoutService.NotaCriterios), ByVal user As String, ip As String)
        ' Saves one criteria grade and its draft per item, for the period named in the item.
        Dim LogServ As New LogService(user, ip)
        Dim LinhaMatriculaNotaTabela As New LinhaMatriculaNotaCollection

        For Each nota In notas
            ' Items are looked up by IDLinhaMatricula. Two items for the same line but different
            ' periods load and save separate objects, and each batch-saved object carries only the
            ' period it changed.
            Dim linhaMatriNote As New LinhaMatriculaNota(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, nota.IDLinhaMatricula)
            If Not linhaMatriNote.IsNew Then
                ' Logged before the period branch modifies the row, and only when the row already
                ' exists.
                LogServ.SetLog(Of LinhaMatriculaNota)("5FBC7971-ECCB-4E46-8740-7B0EC07934DE", linhaMatriNote)
            End If

            ' Example: Periodo = 2 writes NotaCriterios2P and NotaCriterios2PRaschunho and leaves
            ' the period 1 and 3 columns as loaded. Any value other than 1, 2 or 3 changes no
            ' criteria column. The row is still added below, and a new one is created with only
            ' the defaults.
            If nota.Periodo = 1 Then
                linhaMatriNote.NotaCriterios1P = nota.Nota
                linhaMatriNote.NotaCriterios1PRaschunho = nota.Rascunho
            ElseIf nota.Periodo = 2 Then
                linhaMatriNote.NotaCriterios2P = nota.Nota
                linhaMatriNote.NotaCriterios2PRaschunho = nota.Rascunho
            ElseIf nota.Periodo = 3 Then
                linhaMatriNote.NotaCriterios3P = nota.Nota
                linhaMatriNote.NotaCriterios3PRaschunho = nota.Rascunho
            End If

            ' New rows get the same zero alíneas and empty grades and syntheses as in the proposal
            ' save, so a criteria-only row starts with blank grades.
            If linhaMatriNote.IsNew Then
                linhaMatriNote.Fk_LinhaMatricula = nota.IDLinhaMatricula
                linhaMatriNote.Fk_Alinea1Periodo = 0
                linhaMatriNote.Fk_Alinea2Periodo = 0
                linhaMatriNote.Fk_Alinea3Periodo = 0
                linhaMatriNote.Nota1P = ""
                linhaMatriNote.Nota2P = ""
                linhaMatriNote.Nota3P = ""
                linhaMatriNote.Sintese1Periodo = ""
                linhaMatriNote.Sintese2Periodo = ""
                linhaMatriNote.Sintese3Periodo = ""
            End If
            LinhaMatriculaNotaTabela.Add(linhaMatriNote)
        Next
        ' All criteria changes are persisted together in this single batch save.
        LinhaMatriculaNotaTabela.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    ''' <summary>
    ''' Método que grava apenas a proposta do professor e obviamente a alteração da bd gera uma entrada no log
    ''' </summary>
    ''' <param name="notas"></param>
    ''' <param name="user"></param>
    Public Sub GravaRegistoPropostaAlunoLinhaMatriculaIntercalar(ByVal notas As List(Of DTOAlunoPropostaAvaliacao), ByVal user As String)
        ' Intercalar variant of the proposal save. No LogService is created, so no snapshot is
        ' logged before overwriting.
        Dim LinhaMatriculaNotaTabela As New LinhaMatriculaNotasIntercalareCollection
        For Each nota In notas
            ' Loads the intercalar-grade row for the line, or starts a new one, exactly as the
            ' other save methods do.
            Dim linhaMatriNote As New LinhaMatriculaNotasIntercalare(LinhaMatriculaNotasIntercalare.Columns.Fk_LinhaMatricula, nota.FK_LinhaMatricula)
            linhaMatriNote.NotaProposta1P = nota.NotaProposta1Periodo
            linhaMatriNote.NotaProposta1PDescricao = nota.NotaPropostaDescricao1Periodo
            linhaMatriNote.NotaProposta1PPositiva = nota.NotaPropostaPositiva1Periodo
            linhaMatriNote.NotaProposta2P = nota.NotaProposta2Periodo
            linhaMatriNote.NotaProposta2PDescricao = nota.NotaPropostaDescricao2Periodo
            linhaMatriNote.NotaProposta2PPositiva = nota.NotaPropostaPositiva2Periodo
            linhaMatriNote.NotaProposta3P = nota.NotaProposta3Periodo
            linhaMatriNote.NotaProposta3PDescricao = nota.NotaPropostaDescricao3Periodo
            linhaMatriNote.NotaProposta3PPositiva = nota.NotaPropostaPositiva3Periodo
            linhaMatriNote.NotaProposta1PFantasia = nota.Nota1PPropostaFantasia
            linhaMatriNote.NotaProposta2PFantasia = nota.Nota2PPropostaFantasia
            linhaMatriNote.NotaProposta3PFantasia = nota.Nota3PPropostaFantasia
            ' New intercalar rows get the same blank defaults as new rows in the regular grade
            ' table.
            If linhaMatriNote.IsNew Then
                linhaMatriNote.Fk_LinhaMatricula = nota.FK_LinhaMatricula
                linhaMatriNote.Fk_Alinea1Periodo = 0
                linhaMatriNote.Fk_Alinea2Periodo = 0
                linhaMatriNote.Fk_Alinea3Periodo = 0
                linhaMatriNote.Nota1P = ""
                linhaMatriNote.Nota2P = ""
                linhaMatriNote.Nota3P = ""
                linhaMatriNote.Sintese1Periodo = ""
                linhaMatriNote.Sintese2Periodo = ""
                linhaMatriNote.Sintese3Periodo = ""
            End If
            LinhaMatriculaNotaTabela.Add(linhaMatriNote)
        Next
        ' Only the user goes into the audit stamp, cut to its first 50 characters by Left. A
        ' 60-character name keeps characters 1 to 50, and a shorter one is passed unchanged.
        LinhaMatriculaNotaTabela.BatchSave(Left(user, 50))
    End Sub

#End Region

End Class

End Namespace
