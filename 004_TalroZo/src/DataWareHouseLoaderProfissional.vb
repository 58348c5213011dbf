' Loads grades, absences and behaviour records for vocational-course enrolments into in-memory
' lookups, then copies them onto data-warehouse entities one enrolment and discipline at a time.
' The constructor reads the configuration and runs each enabled query over every batch of
' enrolment ids; the Load methods run the queries; SetDados is the entry point that hands the
' cached rows to a MatriculaDisciplina. Lookups are keyed by "#"-joined id strings, so the Get/Set
' methods must build their keys with the same GetKey functions the Load methods used. Grade dates
' are placed into periods using each class's evaluation moments, or the school year's three terms
' when the class does not use semesters.
Imports DW
Imports DW.Entities
Imports BriteRix.DAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs
Imports TalroZo.Semestres

Public Class DataWareHouseLoaderProfissional


    ''' <summary>
    ''' Final discipline grades keyed by enrolment only; SetNotasFinaisDisciplina filters them by
    ''' discipline. It stays Nothing unless the constructor ran LoadNotasFinaisDisciplina.
    ''' </summary>
    Private _notasDisciplinaLookUp As ILookup(Of Integer, LoaderHelperDataStructs.Notas)
    ''' <summary>
    ''' Module grades keyed by GetKeyNotas (enrolment#discipline#class). It stays Nothing unless
    ''' module grades were loaded.
    ''' </summary>
    Private _notasLookUp As ILookup(Of String, LoaderHelperDataStructs.NotaDW)

    ''' <summary>
    ''' Absences keyed by GetKeyFaltas with three ids. It stays Nothing unless absences were loaded.
    ''' </summary>
    Private _faltasLookUp As ILookup(Of String, LoaderHelperDataStructs.Faltas)
    ''' <summary>
    ''' Behaviour records keyed by GetKeyComportamentos (enrolment#discipline). The class is not
    ''' part of this key.
    ''' </summary>
    Private _comportamentosLookUp As ILookup(Of String, DTOFinalPeriodoComportamentoDWH)

    ''' <summary>
    ''' For each class id, the behaviour grades that count as positive. SetComportamentos compares
    ''' each record's Grau against this list.
    ''' </summary>
    Private _grausPositivosTurma As New Dictionary(Of Integer, List(Of Integer))
    ''' <summary>
    ''' Maps absence type ids to warehouse absence types. Its keys also filter the absence query,
    ''' and any type missing from it is skipped in SetFaltas.
    ''' </summary>
    Private _dicTiposFalta As New Dictionary(Of Integer, DW.AbsenceTypeEnum)
    Private _anoLetivo As Integer
    Private _idEscola As Integer
    Private _comFaltas As Boolean = False
    Private _comComportamentos As Boolean = False
    ''' <summary>
    ''' True selects per-module grades and false selects one final grade per discipline. SetNotas
    ''' branches on the same flag the constructor used when loading, so the two always agree.
    ''' </summary>
    Private _notasModulos As Boolean = True
    Private _formulaParaMinutosTempoLectivo As Double
    Private _sumariosPorHoraInicioFim As Boolean

    ''' <summary>
    ''' cache dos dados
    ''' </summary>
    Public Sub New(anoLetivo As Integer, idsMatriculas As List(Of List(Of Integer)), comFaltas As Boolean, comComportamentos As Boolean, notasModulos As Boolean, idsTiposFalta As Dictionary(Of Integer, DW.AbsenceTypeEnum))
        ' The year is stored before the early exits, so GetAulasPrevistasDadas can still use it
        ' when nothing else was loaded.
        Me._anoLetivo = anoLetivo

        ' When either check fails, every lookup stays Nothing and every Set method returns without
        ' doing anything.
        If Not SubSistema.TemProfissional(False) Then Exit Sub
        If idsMatriculas Is Nothing Then Exit Sub

        Me._notasModulos = notasModulos

        Me._comFaltas = comFaltas
        Me._comComportamentos = comComportamentos

        Me._dicTiposFalta = idsTiposFalta


        Dim config = GLOBAL_.Profissional.ProfisionalService.GetConfig(1)
        Me._sumariosPorHoraInicioFim = config.SumariosPorHoraInicioFim


        Dim codigoEscolaMISI = New EscolaService().GetCodigoEscolaMISI(1)
        ' Holds one value per school year. When the year has no entry, 2012 and later years use 50
        ' and earlier years use 45; for example, 2015 with no entry gives 50.
        Dim dicFormulaParaMinutos = New BriteRix.DAL.UtilService().ConstroiValorFormulaParaMinutosTempoLectivo(1, codigoEscolaMISI)
        If dicFormulaParaMinutos.ContainsKey(anoLetivo) Then
            Me._formulaParaMinutosTempoLectivo = dicFormulaParaMinutos(anoLetivo)
        Else
            Me._formulaParaMinutosTempoLectivo = If(anoLetivo >= 2012, 50, 45)
        End If

        ' Only one of the two grade lookups is ever filled, and which one depends on this flag.
        If notasModulos Then
            LoadNotasModulos(idsMatriculas, anoLetivo)
        Else
            LoadNotasFinaisDisciplina(idsMatriculas)
        End If

        If comFaltas Then

            ' Absences are limited to the span from the first term's start to the third term's end
            ' of the stored year. idsTiposFalta must be non-null here, because its keys are read.
            Dim anoLectivoBd = New AnoLectivo(AnoLectivo.Columns.Ano, anoLetivo)
            LoadFaltas(anoLectivoBd.P1DataInicio, anoLectivoBd.P3DataFim, idsMatriculas, idsTiposFalta.Keys.ToList)
        End If

        If comComportamentos Then
            Dim finais = DataWareHouseLoaderCommon.GetComportamentos(True, MilaLia.Core.Shared.AppItem.Profissional, idsMatriculas)
            ' Records are grouped by enrolment and discipline, so a discipline taught in two
            ' classes shares one group.
            Me._comportamentosLookUp = finais.ToLookup(Function(x) GetKeyComportamentos(x.PK_Matricula, x.PK_Disciplina))

            Me._grausPositivosTurma = DataWareHouseLoaderCommon.GetGrausComportamentoPositivosPorTurma(MilaLia.Core.Shared.AppItem.Profissional, finais)
        End If
    End Sub


    ''' <summary>The module grades LoadNotasModulos read, by enrolment (none before it ran).</summary>
    Friend Function GetNotasModulosPorMatricula() As Dictionary(Of Integer, List(Of LoaderHelperDataStructs.NotaDW))
        If _notasLookUp Is Nothing Then Return New Dictionary(Of Integer, List(Of LoaderHelperDataStructs.NotaDW))
        Return _notasLookUp.SelectMany(Function(x) x).GroupBy(Function(x) x.PK_Matricula).ToDictionary(Function(x) x.Key, Function(x) x.ToList())
    End Function

    ''' <summary>
    ''' Copies the cached data for one enrolment, discipline and class onto the warehouse entity.
    ''' Grades are always copied, while absences and behaviour are copied only when they were
    ''' requested at construction.
    ''' </summary>
    Friend Sub SetDados(idMatricula As Integer, idDisciplina As Integer, idTurma As Integer, aluno As Student, disciplina As DW.Entities.MatriculaDisciplina)
        SetNotas(idTurma, idMatricula, aluno, idDisciplina, disciplina)
        If _comFaltas Then
            SetFaltas(idMatricula, idDisciplina, idTurma, disciplina)
        End If

        If _comComportamentos Then
            SetComportamentos(idMatricula, idDisciplina, idTurma, aluno, disciplina)
        End If
    End Sub


    Private Sub SetComportamentos(pkMatricula As Integer, idDisciplina As Integer, idTurma As Integer, aluno As Student, disciplina As DW.Entities.MatriculaDisciplina)
        If _comportamentosLookUp Is Nothing Then Exit Sub

        ' Indexing an ILookup with an unknown key gives an empty sequence rather than an error, so
        ' the Any check below is the only guard needed.
        Dim l As List(Of DTOFinalPeriodoComportamentoDWH) = _comportamentosLookUp(GetKeyComportamentos(pkMatricula, idDisciplina)).ToList
        If l.Any = False Then Exit Sub

        ' A class with no entry gets an empty list, so every record for that class is added as not
        ' positive.
        Dim grausPostivos = _grausPositivosTurma.Try(idTurma, New List(Of Integer))
        For Each comportamento In l
            Dim isPositivo = grausPostivos.Contains(comportamento.Grau)
            disciplina.AddComportamento(comportamento.Data, isPositivo)
        Next
    End Sub

    Private Sub SetNotas(idTurma As Integer, pkMatricula As Integer, aluno As Student, idDisciplina As Integer, disciplina As DW.Entities.MatriculaDisciplina)
        If _notasModulos Then
            SetNotasModulos(idTurma, pkMatricula, aluno, idDisciplina, disciplina)
        Else
            SetNotasFinaisDisciplina(pkMatricula, aluno, idDisciplina, disciplina)
        End If

    End Sub

    Private Sub SetNotasModulos(idTurma As Integer, pkMatricula As Integer, aluno As Student, idDisciplina As Integer, disciplina As DW.Entities.MatriculaDisciplina)

        If Me._notasLookUp Is Nothing Then Exit Sub
        ' Grades are matched on the class as well as the enrolment and discipline, so a grade is
        ' only added for the class whose period dates were used to classify it.
        Dim l As List(Of LoaderHelperDataStructs.NotaDW) = Me._notasLookUp(GetKeyNotas(pkMatricula, idDisciplina, idTurma)).ToList
        If l.Any = False Then Exit Sub

        For Each nota In l
            ' Each stored grade becomes one rate on the entity, carrying the period and module
            ' data worked out in LoadNotasModulos.
            disciplina.SetRate(nota.Periodo, nota.PeriodoOrg, nota.Nota, nota.NotaPositiva, nota.Alinea, nota.Modulo, nota.ModuloCodigo, nota.Ordem)
        Next
    End Sub


    Private Sub SetNotasFinaisDisciplina(pkMatricula As Integer, aluno As Student, idDisciplina As Integer, disciplina As DW.Entities.MatriculaDisciplina)
        If Me._notasDisciplinaLookUp Is Nothing Then Exit Sub
        ' Rows are fetched by enrolment and then narrowed to the requested discipline in the loop.
        Dim l As List(Of LoaderHelperDataStructs.Notas) = Me._notasDisciplinaLookUp(pkMatricula).ToList
        If l.Any = False Then Exit Sub
        Dim NotaPositivaMinimo As Double
        ' A grade counts as positive only when it is strictly above 9.4. For example, "10" is
        ' positive, "9.4" is not and "9.5" is.
        NotaPositivaMinimo = 9.4


        For Each nota In l.Where(Function(x) x.PK_Disciplina = idDisciplina)
            ' A non-numeric grade is replaced with the marker "empty", and the next line then
            ' marks it as not positive.
            nota.Cif = If(IsNumeric(nota.Cif), nota.Cif, "empty")
            Dim positivaouNegativa = If(IsNumeric(nota.Cif), CDbl(nota.Cif) > NotaPositivaMinimo, False)

            ' SetRate is called only when ISEmptyRate rejects the trimmed grade, and the rate is
            ' always filed as the annual period.
            If DW.Utils.ISEmptyRate(Trim(nota.Cif)) = False Then
                disciplina.SetRate(DW.PeriodsEnum.PeriodoAnual, DW.PeriodsOrgEnum.PeriodoAnual, nota.Cif, positivaouNegativa, "")
            End If
        Next
    End Sub

    Private Sub SetFaltas(idMatricula As Integer, idDisciplina As Integer, idTurma As Integer, disciplina As DW.Entities.MatriculaDisciplina)

        ' The absence lookup uses the same three-part key as the module grades.
        Dim faltas = GetFaltas(idMatricula, idDisciplina, idTurma)
        For Each falta In faltas
            ' The absence query is already filtered by these type ids, but this check also
            ' protects the dictionary read on the next line.
            If Me._dicTiposFalta.ContainsKey(falta.PK_TipoFalta) Then
                disciplina.AddAbsence(falta.Pk_LinhaMatriculaFalta, falta.DataFalta, falta.HoraInicio, falta.HoraTermo, _dicTiposFalta.Item(falta.PK_TipoFalta), falta.ModuloCod, falta.ModuloDescr)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Returns the cached absences for one enrolment, discipline and class. The result is an empty
    ''' list when absences were not loaded or none match, and never Nothing.
    ''' </summary>
    Friend Function GetFaltas(idMatricula As Integer, idDisciplina As Integer, idTurma As Integer) As List(Of LoaderHelperDataStructs.Faltas)

        If Me._faltasLookUp Is Nothing Then Return New List(Of LoaderHelperDataStructs.Faltas)
        Return Me._faltasLookUp(GetKeyFaltas(idMatricula, idDisciplina, idTurma)).ToList


    End Function

    Private Sub LoadNotasFinaisDisciplina(idsMatriculas As List(Of List(Of Integer)))

        Dim bd = New GLOBAL_.UtilService
        Dim lista As New List(Of LoaderHelperDataStructs.Notas)
        If idsMatriculas Is Nothing Then Exit Sub

        If Not SubSistema.TemProfissional(False) Then
            Exit Sub
        End If

        ' Each inner list is one batch of enrolment ids, queried on its own; all batches are
        ' merged into one list before the lookup is built.
        For Each listaIds In idsMatriculas
            Dim sql = DB.Select(LinhaMatricula.Fk_MatriculaColumn.QualifiedName & "   PK_Matricula ", _
                       MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & "   PK_Disciplina ", _
                       MatrizCurricular.OrdemColumn.QualifiedName & " Ordem ", _
                       MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & "   Fk_GrupoOpcaoDisciplinar , " & _
                       LinhaMatricula.ClassificacaoFinalColumn.QualifiedName & "   Nota ").From(Matricula.Schema).BuildSqlStatement
            ' The joins run from the enrolment line through shift and curricular offer to the
            ' curricular matrix, which gives the discipline, order and option group for each final
            ' grade.
            sql += " inner join " & Tables.LinhaMatricula & " on " & Matricula.Pk_MatriculaColumn.QualifiedName & " = " & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & _
                    " inner join " & Tables.OfertaTurno & " on " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " = " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & _
                    " inner join " & Tables.OfertaCurricular & " on " & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & "  = " & OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & _
                    " inner join " & Tables.DistribuicaoCurricular & " on " & OfertaCurricular.Fk_DistribuicaoCurricularColumn.QualifiedName & "  = " & DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn.QualifiedName & _
                    " inner join " & Tables.MatrizCurricular & " on " & DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & _
                     " where " & Matricula.Columns.Pk_Matricula & " in " & GLOBAL_.UtilService.BuildIN(listaIds, "")


            Dim dt = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.Profissional, sql)

            For Each r As DataRow In dt.Rows
                Dim idMatricula As Integer = r.Try("PK_Matricula", 0)
                ' Only enrolment, discipline, the final grade (passed in two argument positions),
                ' option group and order come from the row. The other arguments are fixed values.
                Dim nota As New LoaderHelperDataStructs.Notas(r.Try("PK_Matricula", 0), r.Try("PK_Disciplina", 0), "", False, "", False, r.Try(Of String)("Nota", ""), False, "", "", "", "", r.Try(Of String)("Nota", ""), "", r.Try("Fk_GrupoOpcaoDisciplinar", 0), r.Try("Ordem", 0), 0, 0)
                lista.Add(nota)
            Next
        Next

        ' Built once after all batches, so the lookup holds rows from every batch.
        Me._notasDisciplinaLookUp = lista.ToLookup(Function(x) x.PK_Matricula)

    End Sub

    Private Sub LoadNotasModulos(idsMatriculas As List(Of List(Of Integer)), anoLetivo As Integer)


        If idsMatriculas Is Nothing Then Exit Sub
        If Not SubSistema.TemProfissional(False) Then Exit Sub

        Dim bd = New GLOBAL_.UtilService
        Dim lista As New List(Of LoaderHelperDataStructs.NotaDW)

        For Each listaIds In idsMatriculas
            ' Selects one row per graded module, along with its discipline, class and the date the
            ' grade was given. The date is later used to choose the period.
            Dim sql = DB.Select(LinhaMatricula.Fk_MatriculaColumn.QualifiedName & "   PK_Matricula ",
                       MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & "   PK_Disciplina ",
                       MatrizCurricular.OrdemColumn.QualifiedName & " Ordem ",
                       MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & "   Fk_GrupoOpcaoDisciplinar , " & LinhaMatricula.ClassificacaoFinalColumn.QualifiedName & "   NotaDisciplina ",
                       LinhaMatriculaModulo.NotaColumn.QualifiedName & " Nota ",
                       LinhaMatriculaModulo.DataNotaColumn.QualifiedName & " DataNota ",
                       ModuloCurricular.CodigoColumn.QualifiedName & " CodigoModulo ",
                       ModuloCurricular.DesignacaoColumn.QualifiedName & " DesignacaoModulo ",
                       OfertaCurricular.Fk_TurmaColumn.QualifiedName & " PK_Turma ").From(Matricula.Schema) _
               .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
               .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
               .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
               .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
               .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
               .InnerJoin(LinhaMatriculaModulo.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
               .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn) _
               .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
                .BuildSqlStatement

            ' Keeps only modules with a workload above zero, whose situation is 1 or null (IsNull
            ' treats null as 1), and which have a grade date.
            sql += " where " & Matricula.Columns.Pk_Matricula & " in " & GLOBAL_.UtilService.BuildIN(listaIds, "") &
           " AND " & DistribuicaoModulo.CargaHorariaColumn.QualifiedName & " > 0 " &
           " AND IsNull(" & LinhaMatriculaModulo.Fk_SituacaoModuloColumn.QualifiedName & ",1) = 1 " &
           " AND DataNota is not null "

            Dim dtModulos = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.Profissional, sql)

            ' The class ids are taken per batch, so period dates are worked out only for the
            ' classes that appear in this batch.
            Dim idsTurmas = dtModulos.Distinct(Of Integer)("PK_Turma")
            Dim periodosDatas = GetMomentosComDatasDic(anoLetivo, idsTurmas)

            For Each r As DataRow In dtModulos.Rows
                Dim pkMatricula As Integer = r.Try("PK_Matricula", 0)
                Dim idTurma As Integer = r.Try("PK_Turma", 0)

                Dim pkDisciplina As Integer = r.Try("PK_Disciplina", 0)
                Dim Fk_GrupoOpcaoDisciplinar = r.Try("Fk_GrupoOpcaoDisciplinar", 0)
                Dim Ordem = r.Try("Ordem", 0)
                Dim ModuloCodigo As String = r.Try("CodigoModulo")
                Dim ModuloDesignacao As String = r.Try("DesignacaoModulo")

                Dim Nota As Double = r.Try(Of Double)("Nota", 0D)
                Dim DataNota As Date = r.Try(Of Date)("DataNota", Date.MinValue)

                ' A missing date falls back to Date.MinValue, which equals Nothing for Date, so
                ' rows with no date are skipped.
                If DataNota <> Nothing Then

                    If periodosDatas.ContainsKey(idTurma) = False Then Continue For
                    ' Takes the first period of the class whose Inicio..Fim range contains the
                    ' grade date, as IsBetween tests it. A grade outside every range is dropped.
                    Dim dados As MomentoComDatas = periodosDatas.Item(idTurma).Find(Function(x) DataNota.IsBetween(x.Inicio, x.Fim))

                    If dados Is Nothing Then Continue For

                    Dim momento As New LoaderHelperDataStructs.NotaDW
                    momento.Fk_GrupoOpcaoDisciplinar = Fk_GrupoOpcaoDisciplinar
                    momento.Modulo = ModuloDesignacao
                    momento.ModuloCodigo = ModuloCodigo
                    momento.Nota = CStr(Nota)
                    ' The module threshold is above 9, unlike the 9.4 used for final grades. For
                    ' example, 9.5 is positive and 9 is not.
                    momento.NotaPositiva = Nota > 9
                    momento.Ordem = Ordem
                    momento.Periodo = dados.PeriodoDW
                    momento.PeriodoOrg = dados.PeriodoOrg
                    momento.PK_Disciplina = pkDisciplina
                    momento.PK_Matricula = pkMatricula
                    momento.PK_Turma = idTurma

                    lista.Add(momento)

                End If
            Next

        Next

        ' The key must match GetKeyNotas as called in SetNotasModulos.
        Me._notasLookUp = lista.ToLookup(Function(x) GetKeyNotas(x.PK_Matricula, x.PK_Disciplina, x.PK_Turma))

    End Sub


    Private Sub LoadFaltas(inicio As Date, fim As Date, idsMatriculas As List(Of List(Of Integer)), tiposFalta As List(Of Integer))
        If idsMatriculas Is Nothing Then Exit Sub
        If Not SubSistema.TemProfissional(False) Then Exit Sub

        Dim lista As New List(Of LoaderHelperDataStructs.Faltas)
        For Each listaIds In idsMatriculas
            ' Absences are linked through the teacher summary to its module distribution, so each
            ' absence carries a module code and description. Distinct removes rows that the joins
            ' would otherwise repeat.
            Dim faltas = DB.Select("Distinct " & LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta, LinhaMatriculaFaltum.Columns.DataFalta, TempoTipoFaltum.HoraInicioColumn.QualifiedName,
                                   TempoTipoFaltum.HoraTermoColumn.QualifiedName,
                                   OfertaCurricular.Fk_TurmaColumn.QualifiedName & " PK_Turma",
                                   LinhaMatricula.Columns.Fk_Matricula & " PK_Matricula",
                                   MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " PK_Disciplina",
                                   TempoTipoFaltum.Columns.Fk_TipoFalta & " PK_TipoFalta",
                                   ModuloCurricular.Columns.Codigo & " ModuloCod",
                                   ModuloCurricular.DesignacaoColumn.QualifiedName & " ModuloDescr"
            ).From(Turma.Schema).
                    InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                    InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).
                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).
                    InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                    InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                    InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                    InnerJoin(LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn).
                    InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn).
                    InnerJoin(ProfessorSumario.Pk_ProfessorSumarioColumn, TempoTipoFaltum.Fk_ProfessorSumarioColumn).
                    InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, ProfessorSumario.Fk_DistribuicaoModuloColumn).
                    InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn).
                    Where(Matricula.Columns.Pk_Matricula).In(listaIds).And(TempoTipoFaltum.Columns.Fk_TipoFalta).In(tiposFalta).And(LinhaMatriculaFaltum.Columns.DataFalta).IsBetweenAnd(inicio.Date.ToSqlDate, fim.Date.ToSqlDate).
                    ExecuteTypedList(Of LoaderHelperDataStructs.Faltas)()

            lista.AddRange(faltas)
        Next

        ' The key leaves out the module, so absences from every module of a discipline in a class
        ' fall under one key.
        Me._faltasLookUp = lista.ToLookup(Function(x) GetKeyFaltas(x.PK_Matricula, x.PK_Disciplina, x.PK_Turma))
    End Sub

    ''' <summary>
    ''' Lists planned and taught lesson counts per module for the given classes. The result is empty
    ''' when the list is Nothing or contains no vocational class.
    ''' </summary>
    Friend Function GetAulasPrevistasDadas(turmas As List(Of Classe)) As List(Of DW.WareHouse.AulasPrevistasDadas)
        Dim NaoExistemTurmasProfissional As Boolean = If(turmas IsNot Nothing, Not turmas.Any(Function(x) x.TipoEnsino = DW.TipoEnsino.Profissional), True)
        If NaoExistemTurmasProfissional Then
            Return New List(Of WareHouse.AulasPrevistasDadas)
        End If

        If Not SubSistema.TemProfissional(False) Then
            Return New List(Of WareHouse.AulasPrevistasDadas)
        Else
            Dim lista As New List(Of WareHouse.AulasPrevistasDadas)
            Dim anoLetivo = New AnoLectivo(AnoLectivo.Columns.Ano, _anoLetivo)
            Dim strDatafiltro As String
            If anoLetivo.P1DataInicioHasValue = False Then
                strDatafiltro = ""
            Else
                ' The date filter is the first term's start date as text, or an empty string when
                ' the year has none set.
                strDatafiltro = anoLetivo.P1DataInicio.Date.ToString
            End If
            Dim serv = New ModuloService()
            ' Once any class in the list is vocational, every class in the list is passed to
            ' DaCronogramaDisciplinas.
            For Each turma In turmas
                Dim idTurma As Integer = EnsinoBasico.UtilService.CInteger(turma.ID)
                Dim cronogramaDisciplinas = serv.DaCronogramaDisciplinas(idTurma, _idEscola, _anoLetivo, _formulaParaMinutosTempoLectivo, strDatafiltro, _sumariosPorHoraInicioFim, False)

                For Each cronogramaDisciplina In cronogramaDisciplinas
                    For Each cronogramaModulo In cronogramaDisciplina.Lista_Modulos


                        ' Each module of each discipline becomes one row, always filed under
                        ' Periodo1. The curricular and taught counts are converted with CInt, so
                        ' fractional values are rounded.
                        Dim aulaPrevistaDadaClasse = New WareHouse.AulasPrevistasDadas(idTurma, cronogramaDisciplina.Nome_Disciplina, DW.PeriodsEnum.Periodo1, CInt(cronogramaModulo.Tempos_Curriculares), CInt(cronogramaModulo.Tempos_Leccionados), 0, cronogramaModulo.Nome_Modulo, cronogramaModulo.Codigo_Modulo)
                        lista.Add(aulaPrevistaDadaClasse)

                    Next
                Next
            Next
            Return lista
        End If
    End Function


#Region "Key"
    Private Function GetKeyNotas(idMatricula As Integer,
                                 idDisciplina As Integer, idTurma As Integer) As String
        ' Joins the ids with "#"; for example, enrolment 120, discipline 7 and class 33 give
        ' "120#7#33".
        Return String.Join("#", idMatricula, idDisciplina, idTurma)
    End Function

    Private Function GetKeyFaltas(idMatricula As Integer, idDisciplina As Integer, idTurma As Integer, codModulo As String) As String
        Return String.Join("#", idMatricula, idDisciplina, idTurma, codModulo)
    End Function
    Private Function GetKeyFaltas(idMatricula As Integer, idDisciplina As Integer, idTurma As Integer) As String
        Return String.Join("#", idMatricula, idDisciplina, idTurma)
    End Function
    Private Function GetKeyComportamentos(idMatricula As Integer, idDisciplina As Integer) As String
        Return String.Join("#", idMatricula, idDisciplina)
    End Function

#End Region

    ''' <summary>
    ''' One date range mapped to a warehouse period, used to place a grade date in a period.
    ''' </summary>
    Private Class MomentoComDatas

        Public Property Inicio As Date
        Public Property Fim As Date
        Public Property PeriodoDW As PeriodsEnum
        Public Property PeriodoOrg As PeriodsOrgEnum
    End Class

    ''' <summary>
    ''' Builds the three terms of a school year, where each term ends the day before the next one
    ''' starts. The third term ends on 30 August of the following year; for example, 2020 gives 30
    ''' August 2021.
    ''' </summary>
    Private Shared Function GetMomentosComDatas(anoLetivo As Integer) As List(Of MomentoComDatas)
        Dim lista As New List(Of MomentoComDatas)
        Dim anoLectivoBd = New AnoLectivo(AnoLectivo.Columns.Ano, anoLetivo)
        lista.Add(New MomentoComDatas With {.Inicio = anoLectivoBd.P1DataInicio, .Fim = anoLectivoBd.P2DataInicio.AddDays(-1), .PeriodoDW = DW.PeriodsEnum.Periodo1, .PeriodoOrg = DW.PeriodsOrgEnum.P1})
        lista.Add(New MomentoComDatas With {.Inicio = anoLectivoBd.P2DataInicio, .Fim = anoLectivoBd.P3DataInicio.AddDays(-1), .PeriodoDW = DW.PeriodsEnum.Periodo2, .PeriodoOrg = DW.PeriodsOrgEnum.P2})
        lista.Add(New MomentoComDatas With {.Inicio = anoLectivoBd.P3DataInicio, .Fim = New Date(anoLetivo + 1, 8, 30), .PeriodoDW = DW.PeriodsEnum.Periodo3, .PeriodoOrg = DW.PeriodsOrgEnum.P3})
        Return lista
    End Function


    ''' <summary>
    ''' Works out the period ranges once per class; the per-class overload below decides whether
    ''' semesters or terms are used.
    ''' </summary>
    Private Shared Function GetMomentosComDatasDic(anoLetivo As Integer, idsTurmas As List(Of Integer)) As Dictionary(Of Integer, List(Of MomentoComDatas))
        Dim dic As New Dictionary(Of Integer, List(Of MomentoComDatas))

        For Each idTurma In idsTurmas
            dic.Item(idTurma) = GetMomentosComDatas(anoLetivo, idTurma)
        Next

        Return dic
    End Function

    Private Shared Function GetMomentosComDatas(anoLetivo As Integer, idTurma As Integer) As List(Of MomentoComDatas)
        Dim lista As New List(Of MomentoComDatas)

        If MomentosAvaliacaoHelper.VerificaTurmaUsaSemestres(idTurma, MilaLia.Core.Shared.AppItem.Profissional) Then
            ' Sorting by start date lets each moment end the day before the next one starts.
            Dim momentos = MomentosAvaliacaoHelper.GetAllMomentosPrincipais(idTurma, MilaLia.Core.Shared.AppItem.Profissional)

            Dim momentosOrd = momentos.OrderBy(Function(x) x.Inicio).ToList
            If momentosOrd.Any Then


                For Each momento In momentosOrd

                    ' Any moment whose classic period is not 1, 2 or 3 is mapped to ExameFinal.
                    Dim periodo As DW.PeriodsEnum = DW.PeriodsEnum.ExameFinal

                    Select Case momento.PeriodoClassico
                        Case 1
                            periodo = DW.PeriodsEnum.Periodo1
                        Case 2
                            periodo = DW.PeriodsEnum.Periodo2
                        Case 3
                            periodo = DW.PeriodsEnum.Periodo3
                    End Select

                    ' Finds the next moment with a strictly later start, skipping moments that
                    ' share a start date. For example, starts of 15 Sep and 1 Feb make the first
                    ' range end on 31 Jan.
                    Dim proximo = momentosOrd.Find(Function(x) x.Inicio > momento.Inicio)

                    If proximo IsNot Nothing Then
                        ' PeriodoOrg is not set on this path, so it keeps its default value.
                        lista.Add(New MomentoComDatas With {.Inicio = momento.Inicio, .Fim = proximo.Inicio.AddDays(-1), .PeriodoDW = periodo})
                    Else
                        ' The last moment keeps its own end date.
                        lista.Add(New MomentoComDatas With {.Inicio = momento.Inicio, .Fim = momento.Fim, .PeriodoDW = periodo})
                    End If

                Next
            End If
            ' A class that uses semesters but has no moments gets an empty list, so none of its
            ' module grades are loaded.
            Return lista
        Else
            Return GetMomentosComDatas(anoLetivo)
        End If

    End Function


End Class
