' SumarioModel gives one common shape to lesson summaries that arrive as several different DTOs:
' class lessons, non-teaching activities, individual support sessions, timetable slots,
' professional-course summaries, generic summaries and validated summaries. Every constructor
' first runs the parameterless one to fill defaults, then copies its source fields and builds
' Inicio and Termo from the date and the start and end times. Some constructors then call
' PreencheListaModulos, which reads ModalidadeDeEnsino, the E flags and the foreign keys, so those
' must already be set when it runs. ToDTOSumariosComValidacao and ToDTOSumarios map the model back
' into DTOs, and GetOfertaTurnoAsTuple flattens the grouped classes.
Imports TalroZo.AppServices.Models
Imports TalroZo.DALDTOs
Imports System.Collections.Generic
Imports TalroZo.EnsinoBasico
Imports TalroZo.EnsinoBasico.Vocacional
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.GalmelioBaseService
Imports TalroZo.GLOBAL_.Profissional
Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace AppServices.Models
Public Class SumarioModel
    ''' <summary>
    ''' Defaults give every string and list a non-Nothing value, so later Select calls on
    ''' TurmasAgrupadas and reads of Erros or GruposApoio work on any instance. DescricaoTurma,
    ''' DescricaoDisciplinaModulo and IdRascunho are not set here, so they keep the language
    ''' defaults of Nothing and 0.
    ''' </summary>
    Sub New()

        Descricao = ""
        DescricaoExtenso = ""
        PodeForcarGravacao = False
        ForcarGravacao = False
        Me.Id = 0
        Me.Numero = 0
        Me.Sumario = ""
        ' Assigning Nothing to a DateTime gives DateTime.MinValue, not a null; the same holds for
        ' DataGravacao, Inicio and Termo.
        Me.DataSumario = Nothing
        Me.FK_Professor = 0
        Me.FK_Turma = 0
        Me.FK_Disciplina = 0
        Me.FK_OfertaTurno = 0
        Me.FK_GrupoOpcaoDisciplinar = 0
        Me.FK_TipoDisciplina = 0
        Me.IdModulo = 0
        Me.NumeroTurno = 0
        Me.NumeroModulo = 0
        Me.DataGravacao = Nothing
        Me.SumarioAulasConjuntas = ""
        Me.HoraInicio = ""
        Me.HoraTermo = ""
        Me.FK_TempoLectivo = 0
        Me.TipoSumario = 0
        Me.Inicio = Nothing
        Me.Termo = Nothing
        Me.PodeAbrir = False
        Me.PodeGravar = False
        Me.EConjunto = False
        Me.ETurma = False
        Me.ECargo = False
        Me.EApoio = False
        Me.IdAlunosDisciplinaProfessor = 0
        Me.FK_ActividadeNaoLectiva = 0
        Me.AlunosInscritos = ""
        Me.Grupo = ""
        Me.Fk_ProfessorAulasApoio = 0
        ' Regular is the modality that PreencheListaModulos uses whenever a constructor does not
        ' set one itself.
        ModalidadeDeEnsino = TalroZo.ModalidadeDeEnsino.Regular
        ListaModulosDisponiveis = New List(Of ModuloSimples)
        AtividadeAberta = False
        Aplicacao = MilaLia.Core.Shared.AppItem.EstagiosExternos
        FK_ProfessorActividadeNaoLectiva = 0
        Me.TurmasAgrupadas = New List(Of HorarioDocenteConjuntoTurmasAgrupadas)
        Me.Erros = New List(Of String)
        Me.IdsPlanificacao = New List(Of Integer)
        UsaPlanificacoes = False
        Me.GruposApoio = New List(Of String)
    End Sub

    ''' <summary>
    ''' Builds a class-lesson summary, so ETurma is set to True. The module id comes from
    ''' FK_MatrizModuloVocacional. ModalidadeDeEnsino is left at its Regular default, so
    ''' PreencheListaModulos always takes the Regular branch for this source.
    ''' </summary>
    Public Sub New(sumario As DTOSumarios)
        MyClass.New()
        Me.Id = sumario.PK_ProfessorSumario
        Me.Numero = sumario.NumeroSumario
        Me.Sumario = sumario.DescricaoSumario
        Me.DataSumario = sumario.DataSumario
        Me.FK_Professor = sumario.FK_Professor
        Me.FK_Turma = sumario.FK_Turma
        Me.FK_Disciplina = sumario.FK_Disciplina
        Me.FK_OfertaTurno = sumario.FK_OfertaTurno
        Me.FK_GrupoOpcaoDisciplinar = sumario.FK_GrupoOpcaoDisciplinar
        Me.FK_TipoDisciplina = sumario.FK_TipoDisciplina
        Me.IdModulo = sumario.FK_MatrizModuloVocacional
        Me.NumeroTurno = sumario.NumeroTurno
        Me.NumeroModulo = sumario.NumeroModulo
        Me.DataGravacao = sumario.DataGravacao
        Me.SumarioAulasConjuntas = sumario.SumarioAulasConjuntas
        Me.HoraInicio = sumario.HoraInicio
        Me.HoraTermo = sumario.HoraTermo
        ' The date and the time text are joined with a space and parsed with the current culture,
        ' so "09:30" gives that day at 09:30. SpecifyKind only relabels the kind as Utc and does
        ' not shift the hour. Time text that cannot be parsed makes DateTime.Parse throw
        ' FormatException.
        Me.Inicio = DateTime.SpecifyKind(DateTime.Parse(sumario.DataSumario & " " & sumario.HoraInicio), DateTimeKind.Utc)
        Me.Termo = DateTime.SpecifyKind(DateTime.Parse(sumario.DataSumario & " " & sumario.HoraTermo), DateTimeKind.Utc)
        Me.EConjunto = sumario.AulaConjunta
        Me.ETurma = True
        Me.IdAlunosDisciplinaProfessor = sumario.FK_HorarioAlunosDisciplinaProfessor
        PreencheListaModulos()
    End Sub

    ''' <summary>
    ''' Builds a non-teaching activity summary marked with ECargo. No module list is built, so
    ''' ListaModulosDisponiveis stays the empty list from the default constructor. The module, shift
    ''' and discipline keys stay 0.
    ''' </summary>
    Public Sub New(sumario As DTOSumariosActividadesNaoLectivas)
        MyClass.New()
        Me.Id = sumario.PK_SumarioActividadeNaoLectiva
        Me.Numero = sumario.NumeroSumario
        Me.Sumario = sumario.DescricaoSumario
        Me.DataSumario = sumario.DataSumario
        Me.FK_Professor = sumario.FK_Professor
        Me.FK_Turma = sumario.FK_Turma
        Me.DataGravacao = sumario.DataGravacao
        Me.FK_ActividadeNaoLectiva = sumario.FK_ActividadeNaoLectiva
        Me.AlunosInscritos = sumario.AlunosInscritos
        Me.HoraInicio = sumario.HoraInicio
        Me.HoraTermo = sumario.HoraTermo
        Me.Inicio = DateTime.SpecifyKind(DateTime.Parse(sumario.DataSumario & " " & sumario.HoraInicio), DateTimeKind.Utc)
        Me.Termo = DateTime.SpecifyKind(DateTime.Parse(sumario.DataSumario & " " & sumario.HoraTermo), DateTimeKind.Utc)
        Me.AtividadeAberta = sumario.AtividadeAberta
        Me.Aplicacao = sumario.Aplicacao
        Me.FK_ProfessorActividadeNaoLectiva = sumario.FK_ProfessorActividadeNaoLectiva
        ECargo = True
        IdAlunosDisciplinaProfessor = 0
    End Sub


    ''' <summary>
    ''' Builds an individual support summary marked with EApoio. The module list is not filled, and
    ''' PreencheListaModulos would also return empty for EApoio.
    ''' </summary>
    Public Sub New(sumario As DtoSumarioApoioIndividual)
        MyClass.New()
        Me.Id = sumario.Pk_SumarioApoio
        Me.Numero = sumario.NumeroSumario
        Me.Sumario = sumario.DescricaoSumario
        Me.DataSumario = sumario.DataSumario
        Me.FK_Professor = sumario.Fk_Professor
        Me.FK_Disciplina = sumario.Fk_Disciplina
        Me.DataGravacao = sumario.DataGravacao
        Me.Grupo = sumario.Grupo
        Me.Fk_ProfessorAulasApoio = sumario.Fk_ProfessorAulasApoio
        Me.HoraInicio = sumario.HoraInicio
        Me.HoraTermo = sumario.HoraTermo
        Me.Inicio = DateTime.SpecifyKind(DateTime.Parse(sumario.DataSumario & " " & sumario.HoraInicio), DateTimeKind.Utc)
        Me.Termo = DateTime.SpecifyKind(DateTime.Parse(sumario.DataSumario & " " & sumario.HoraTermo), DateTimeKind.Utc)
        Me.EApoio = True
        IdAlunosDisciplinaProfessor = 0
    End Sub

    ''' <summary>
    ''' Takes the start and end times from the caller instead of from the DTO. Inicio and Termo
    ''' below are therefore built from Me.HoraInicio and Me.HoraTermo, which hold those arguments.
    ''' </summary>
    Public Sub New(sumario As BriteRix.DALDTOs.DTOSumarioApoioIndividual, horaInicio As String, horaTermo As String)
        MyClass.New()
        Me.Id = sumario.Pk_SumarioApoio
        Me.Numero = sumario.NumeroSumario
        Me.Sumario = sumario.DescricaoSumario
        Me.DataSumario = sumario.DataSumario
        Me.FK_Professor = sumario.Fk_Professor
        Me.FK_Disciplina = sumario.Fk_Disciplina
        Me.DataGravacao = sumario.DataGravacao
        Me.Grupo = sumario.Grupo
        Me.FK_Professor = sumario.Fk_Professor
        Me.FK_TempoLectivo = sumario.Fk_TempoLectivo
        Me.HoraInicio = horaInicio
        Me.HoraTermo = horaTermo
        Me.Inicio = DateTime.SpecifyKind(DateTime.Parse(sumario.DataSumario & " " & Me.HoraInicio), DateTimeKind.Utc)
        Me.Termo = DateTime.SpecifyKind(DateTime.Parse(sumario.DataSumario & " " & Me.HoraTermo), DateTimeKind.Utc)
        Aplicacao = MilaLia.Core.Shared.AppItem.EstagiosUniversidade
        Me.EApoio = True
        IdAlunosDisciplinaProfessor = 0
    End Sub

    ''' <summary>
    ''' Builds an unsaved summary from a timetable slot: Id and Numero stay 0 and PodeGravar is
    ''' False. Inicio and Termo come from the slot's DateTime values rather than from parsed text.
    ''' The module list is built under the Regular default, before TurmasAgrupadas is replaced by
    ''' the slot's own list.
    ''' </summary>
    Public Sub New(horario As DTOHorarioDocenteConjuntoWebApi)
        MyClass.New()
        Me.DataSumario = horario.Dia
        Me.FK_Professor = horario.FK_Professor
        Me.FK_Turma = horario.FK_Turma
        Me.FK_Disciplina = horario.FK_Disciplina
        Me.FK_OfertaTurno = horario.FK_OfertaTurno
        Me.FK_GrupoOpcaoDisciplinar = horario.FK_GrupoOpcaoDisciplinar
        Me.FK_TipoDisciplina = horario.FK_TipoDisciplina
        Me.NumeroTurno = horario.NumeroTurno
        Me.HoraInicio = horario.HoraInicio
        Me.HoraTermo = horario.HoraTermo
        Me.Inicio = DateTime.SpecifyKind(horario.Inicio, DateTimeKind.Utc)
        Me.Termo = DateTime.SpecifyKind(horario.Termo, DateTimeKind.Utc)
        PodeGravar = False
        EConjunto = horario.EConjunto
        ETurma = horario.ETurma
        ECargo = horario.ECargo
        EApoio = horario.EApoio
        IdAlunosDisciplinaProfessor = horario.IdAlunosDisciplinaProfessor
        PreencheListaModulos()
        TurmasAgrupadas = horario.TurmasAgrupadas
    End Sub

    ''' <summary>
    ''' Builds a professional-course summary. IdModulo is read from FK_DistribuicaoModulo.
    ''' ModalidadeDeEnsino is set to Profissional before PreencheListaModulos runs, so the
    ''' professional branch loads the modules.
    ''' </summary>
    Public Sub New(sumario As TalroZo.GLOBAL_.DALDTOsProfissional.DTOSumarios)
        MyClass.New()
        Me.Id = sumario.PK_ProfessorSumario
        Me.Numero = sumario.NumeroSumario
        Me.Sumario = sumario.DescricaoSumario
        Me.DataSumario = sumario.DataSumario
        Me.FK_Professor = sumario.FK_Professor
        Me.FK_Turma = sumario.FK_Turma
        Me.FK_Disciplina = sumario.FK_Disciplina
        Me.FK_OfertaTurno = sumario.FK_OfertaTurno
        Me.IdModulo = sumario.FK_DistribuicaoModulo
        Me.NumeroTurno = sumario.NumeroTurno
        Me.NumeroModulo = sumario.NumeroModulo
        Me.DataGravacao = sumario.DataGravacao
        Me.SumarioAulasConjuntas = sumario.SumarioAulasConjuntas
        Me.HoraInicio = sumario.HoraInicio
        Me.HoraTermo = sumario.HoraTermo
        Me.FK_TempoLectivo = sumario.FK_TempoLectivo
        TipoSumario = sumario.TipoSumario
        Me.Inicio = DateTime.SpecifyKind(DateTime.Parse(sumario.DataSumario & " " & sumario.HoraInicio), DateTimeKind.Utc)
        Me.Termo = DateTime.SpecifyKind(DateTime.Parse(sumario.DataSumario & " " & sumario.HoraTermo), DateTimeKind.Utc)
        Me.EConjunto = sumario.AulaConjunta
        Me.ETurma = True
        IdAlunosDisciplinaProfessor = 0
        ModalidadeDeEnsino = TalroZo.ModalidadeDeEnsino.Profissional
        Aplicacao = MilaLia.Core.Shared.AppItem.EstagiosUniversidade

        PreencheListaModulos()
    End Sub

    ''' <summary>
    ''' Builds a summary from a generic DTO, with class, discipline, application and modality given
    ''' by the caller. Passing preencheModulos as False skips the service calls of
    ''' PreencheListaModulos and leaves an empty list.
    ''' </summary>
    Public Sub New(sumario As DTOSumario, idTurma As Integer, idDisciplina As Integer, aplicacao As MilaLia.Core.Shared.AppItem, modalidade As ModalidadeDeEnsino, preencheModulos As Boolean)
        MyClass.New()
        Me.Id = sumario.Pk_Sumario
        Me.Numero = sumario.NumSumario
        Me.Sumario = sumario.Sumario
        Me.DataSumario = sumario.Data
        Me.FK_Professor = sumario.fkProfessor
        Me.FK_Turma = idTurma
        Me.FK_Disciplina = idDisciplina
        Me.FK_OfertaTurno = 0
        Me.FK_GrupoOpcaoDisciplinar = 0
        Me.FK_TipoDisciplina = 0
        Me.IdModulo = sumario.Fk_Modulo
        Me.NumeroTurno = 0
        Me.NumeroModulo = 0
        ' Times stored as DateTime are turned into 24-hour text, so an HoraInicio at 14:05 gives
        ' "14:05".
        Me.HoraInicio = sumario.HoraInicio.ToString("HH:mm")
        Me.HoraTermo = sumario.HoraFim.ToString("HH:mm")
        ' Only the time of day of HoraInicio is added to the date part of Data. A Data at midnight
        ' plus a time of day of 14:05 gives that day at 14:05, whatever calendar date HoraInicio
        ' itself carries.
        Me.Inicio =DateTime.SpecifyKind( sumario.Data.Date + sumario.HoraInicio.TimeOfDay, DateTimeKind.Utc)
        Me.Termo = DateTime.SpecifyKind(sumario.Data.Date + sumario.HoraFim.TimeOfDay, DateTimeKind.Utc)
        Me.EConjunto = False
        Me.ETurma = True
        IdAlunosDisciplinaProfessor = 0
        ModalidadeDeEnsino = modalidade
        Me.Aplicacao = aplicacao
        If preencheModulos Then
            PreencheListaModulos()
        End If
    End Sub

    ''' <summary>
    ''' Builds the richest form, the one that ToDTOSumariosComValidacao writes back out, including
    ''' permissions, errors, plans and grouped classes. ModalidadeDeEnsino is assigned before the
    ''' module list is built, and the list is built only when the source is a class lesson.
    ''' </summary>
    Public Sub New(sumario As DTOSumariosComValidacao)
        MyClass.New()
        Me.Id = sumario.PK_Sumario
        Me.Numero = sumario.NumeroSumario
        Me.Sumario = sumario.DescricaoSumario
        Me.DataSumario = sumario.DataSumario
        Me.FK_Professor = sumario.FK_Professor
        Me.FK_Turma = sumario.FK_Turma
        Me.FK_Disciplina = sumario.FK_Disciplina
        Me.FK_OfertaTurno = sumario.FK_OfertaTurno
        Me.FK_GrupoOpcaoDisciplinar = sumario.FK_GrupoOpcaoDisciplinar
        Me.FK_TipoDisciplina = sumario.FK_TipoDisciplina
        Me.IdModulo = sumario.FK_Modulo
        Me.NumeroTurno = sumario.NumeroTurno
        Me.NumeroModulo = sumario.NumeroModulo
        Me.DataGravacao = sumario.DataGravacao
        Me.SumarioAulasConjuntas = sumario.SumarioAulasConjuntas
        Me.HoraInicio = sumario.HoraInicio
        Me.HoraTermo = sumario.HoraTermo
        Me.FK_TempoLectivo = sumario.FK_TempoLectivo
        TipoSumario = sumario.TipoSumario
        Me.Inicio = DateTime.SpecifyKind(sumario.DataSumario.Date.AddTime(sumario.HoraInicio), DateTimeKind.Utc)
        Me.Termo = DateTime.SpecifyKind(sumario.DataSumario.Date.AddTime(sumario.HoraTermo), DateTimeKind.Utc)
        ' PodeGravar is set from PodeEditar here and again further down, and PodeEditar is the
        ' source both times.
        Me.PodeGravar = sumario.PodeEditar
        Me.EConjunto = sumario.AulaConjunta
        Me.ETurma = sumario.ETurma
        Me.ECargo = sumario.ECargo
        Me.EApoio = sumario.EApoio
        Me.FK_ActividadeNaoLectiva = sumario.FK_ActividadeNaoLectiva
        Me.AlunosInscritos = sumario.AlunosInscritos
        Me.Grupo = sumario.Grupo
        Me.Fk_ProfessorAulasApoio = sumario.Fk_ProfessorAulasApoio
        Me.GruposApoio = sumario.Grupos
        Me.AtividadeAberta = sumario.AtividadeAberta
        Me.Aplicacao = sumario.Aplicacao
        Me.FK_ProfessorActividadeNaoLectiva = sumario.FK_ProfessorActividadeNaoLectiva
        ModalidadeDeEnsino = sumario.TipoDeEnsino
        If ETurma Then PreencheListaModulos()
        IdAlunosDisciplinaProfessor = sumario.IdAlunosDisciplinaProfessor
        Me.IdsPlanificacao = sumario.Fks_PlanificacaoConteudosEscolhidos
        Me.UsaPlanificacoes = sumario.UsaPlanificacao
        ' Each (class, shift offer) tuple becomes a HorarioDocenteConjuntoTurmasAgrupadas. This is
        ' the inverse of the OfertasTurno mapping in ToDTOSumariosComValidacao.
        Me.TurmasAgrupadas = sumario.OfertasTurno.Select(Function(ot) New HorarioDocenteConjuntoTurmasAgrupadas With {.FK_Turma = ot.Item1, .FK_OfertaTurno = ot.Item2}).ToList()
        Me.Erros = sumario.Erros
        PodeAbrir = sumario.PodeAbrir
        Me.PodeGravar = sumario.PodeEditar
        Me.PodeForcarGravacao = sumario.PodeForcarGravacao
        ForcarGravacao = sumario.ForcarGravacao
    End Sub

    Public Property Descricao As String
    Public Property DescricaoExtenso As String
    Public Property Id As Integer
    Public Property Sumario As String
    Public Property Numero As Integer
    ''' <summary>
    ''' Holds the date that the HoraInicio and HoraTermo texts are combined with to build Inicio and
    ''' Termo.
    ''' </summary>
    Public Property DataSumario As DateTime
    Public Property FK_Professor As Integer
    Public Property FK_Turma As Integer
    Public Property FK_Disciplina As Integer
    Public Property FK_OfertaTurno As Integer
    Public Property FK_GrupoOpcaoDisciplinar As Integer
    Public Property FK_TipoDisciplina As Integer
    Public Property IdModulo As Integer
    Public Property NumeroTurno As Integer
    Public Property NumeroModulo As Integer
    Public Property PodeAbrir As Boolean
    Public Property PodeGravar As Boolean
    Public Property DataGravacao As DateTime
    Public Property SumarioAulasConjuntas As String
    Public Property HoraInicio As String
    Public Property HoraTermo As String
    Public Property FK_ActividadeNaoLectiva As Integer
    Public Property AlunosInscritos As String
    Public Property Grupo As String
    Public Property Fk_ProfessorAulasApoio As Integer
    ''' <summary>
    ''' Pairs of class and shift offer for a joint lesson; filled only by the timetable and
    ''' validated-summary constructors.
    ''' </summary>
    Public Property TurmasAgrupadas As List(Of HorarioDocenteConjuntoTurmasAgrupadas)


    ''' <summary>
    ''' Always starts from a new empty list, so a second call replaces the earlier modules instead
    ''' of adding to them. Which data source is used depends on ModalidadeDeEnsino; a modality other
    ''' than Profissional, Regular or EFA leaves the list empty.
    ''' </summary>
    Private Sub PreencheListaModulos()
        ListaModulosDisponiveis = New List(Of ModuloSimples)
        ' Support sessions, and non-teaching activities with no class (FK_Turma = 0), have no
        ' modules, so the list stays empty.
        If EApoio OrElse (ECargo AndAlso FK_Turma = 0) Then Return
        If Me.ModalidadeDeEnsino = TalroZo.ModalidadeDeEnsino.Profissional Then
            ' When the professional subsystem check fails, the list is left empty and no service
            ' call is made.
            If Not SubSistema.TemProfissional(False) Then Return
            ' The module order follows the ConfigOrdemNAturalModulos setting read from
            ' GetConfigsProfissional(1). Shift offer, teacher and shift number narrow the modules
            ' to this summary's context.
            Dim tTable As DataTable = ProfissionalModulosService.DaModulosDaDisciplinaDaTurma(FK_Turma, FK_Disciplina, TalroZo.AppServices.GalmelioApp.GalmelioAppHelper.GetConfigsProfissional(1).ConfigOrdemNAturalModulos, 1, FK_OfertaTurno, FK_Professor, NumeroTurno)
            For Each tRow As DataRow In tTable.Rows
                ' Each row becomes a ModuloSimples with id, description and order read by column
                ' name through Try, with 0 or empty text given as the fallback values.
                Dim moduloSimples = New DALDTOs.ModuloSimples(tRow.Try("PK_DistribuicaoModulo", 0), tRow.Try("Descricao", ""), tRow.Try("Ordem", 0), "")
                ListaModulosDisponiveis.Add(moduloSimples)
            Next
        ElseIf Me.ModalidadeDeEnsino = TalroZo.ModalidadeDeEnsino.Regular Then
            Dim turmaService As New TurmaServiceNovoLayout
            ' The dictionary is read by key, so if VerificaAnoTurmaPelaTurma leaves out the
            ' Vocacional or CEF key, the Dictionary indexer throws KeyNotFoundException.
            Dim anos As Dictionary(Of EnsinoBasico.NivelEnsino, Boolean) = turmaService.VerificaAnoTurmaPelaTurma(FK_Turma)
            Dim turmaDisciplinaUsaModulos As Boolean = anos(EnsinoBasico.NivelEnsino.Vocacional)
            ' For CEF classes the UFCD answer replaces the vocational flag entirely. A class
            ' flagged both Vocacional and CEF whose discipline does not use UFCDs therefore gets
            ' no modules.
            If anos(EnsinoBasico.NivelEnsino.CEF) Then turmaDisciplinaUsaModulos = ServiceCEF.GetTurmaDisciplinaUsaUFCDs(FK_Turma, FK_Disciplina)  'Se tem cef, carrega a segunda linha
            If Not turmaDisciplinaUsaModulos Then Return     'Se nao tem professional nem vocacional sai

            Dim service As New CursoService
            Dim lista As List(Of DTOModulo) = service.ListarModulosDaMatriz(FK_Disciplina, FK_Turma, FK_GrupoOpcaoDisciplinar, True)
            ' Modules whose id is in the blocked list returned by ModuloNaoLecionadoService are
            ' left out of the list below.
            Dim idsBloqueados As List(Of Integer) = (New ModuloNaoLecionadoService).GetListaModulosBloqueados(FK_Turma, FK_Disciplina, FK_GrupoOpcaoDisciplinar, FK_Professor, NumeroTurno)
            For Each mod_ As DTOModulo In lista.Where(Function(x) Not idsBloqueados.Contains(x.Pk_MatrizModuloVocacional))
                Dim semLE As String = mod_.NumeroParaMostrar
                ' The display text joins the shown number and the description, so
                ' NumeroParaMostrar "3" and Descricao "Funções" give "3 » Funções".
                Dim descricao As String = semLE & " » " & mod_.Descricao
                Dim moduloSimples = New DALDTOs.ModuloSimples(mod_.Pk_MatrizModuloVocacional, descricao, mod_.Numero, mod_.Cod)
                ListaModulosDisponiveis.Add(moduloSimples)
            Next
        ElseIf Me.ModalidadeDeEnsino = TalroZo.ModalidadeDeEnsino.EFA Then
            ' When EFA summaries are kept per discipline there is no module choice, so the list
            ' stays empty.
            If EducacaoFormacaoAdultos.DiversosService.IsSumariosPorDisciplina() Then Return
            Dim turma As EFAOrmModel.Turma = DataAcessFactorys.EFAFactory.GetTurmaById(FK_Turma)
            ' In each tuple, Item1 is the id stored in the list, Item2 is compared with the
            ' discipline, Item3 is the text shown and Item4 is appended in parentheses.
            Dim modulosList As List(Of Tuple(Of Integer, Integer, String, Int32)) = DataAcessFactorys.EFASumariosFactory.GetModulosTurmaProfessorParaSumario(FK_Turma, FK_Professor)
            For Each tt In modulosList
                If tt.Item2 <> FK_Disciplina Then Continue For
                Dim desc = tt.Item3
                ' For these four codes the class's LE value is added before the Item4 suffix. Code
                ' "LC_B2_LE_A" with LE "X" and Item4 25 gives "LC_B2_LE_A (X) (25)".
                If Lists.IsIn(tt.Item3, "LC_B2_LE_A", "LC_B2_LE_B", "LC_B3_LE_A", "LC_B3_LE_B") Then
                    desc += " (" & turma.LE & ")"
                End If
                desc += " (" & tt.Item4 & ")"
                ListaModulosDisponiveis.Add(New DALDTOs.ModuloSimples(tt.Item1, desc, 0, ""))
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns a new list of (FK_Turma, FK_OfertaTurno) tuples, in the same order as
    ''' TurmasAgrupadas; an empty TurmasAgrupadas gives an empty list.
    ''' </summary>
    Public Function GetOfertaTurnoAsTuple() As List(Of Tuple(Of Integer, Integer))
        Dim resp = New List(Of Tuple(Of Integer, Integer))
        resp.AddRange(Me.TurmasAgrupadas.Select(Function(turmaTurno) Tuple.Create(turmaTurno.FK_Turma, turmaTurno.FK_OfertaTurno)))
        Return resp
    End Function

    ''' <summary>
    ''' Maps the model back to the validated DTO, with PodeGravar written as PodeEditar and
    ''' TurmasAgrupadas turned back into OfertasTurno tuples. Planificacao always starts as a new
    ''' empty dictionary. Inicio, Termo, the ETurma, ECargo, EApoio and EConjunto flags, the
    ''' description fields and the module list are not carried over.
    ''' </summary>
    Public Function ToDTOSumariosComValidacao() As DTOSumariosComValidacao
        Return New DTOSumariosComValidacao With {
            .Planificacao = New Dictionary(Of Integer, Boolean),
            .PK_Sumario = Me.Id,
            .NumeroSumario = Me.Numero,
            .DescricaoSumario = Me.Sumario,
            .DataSumario = Me.DataSumario,
            .FK_Professor = Me.FK_Professor,
            .FK_Turma = Me.FK_Turma,
            .FK_Disciplina = Me.FK_Disciplina,
            .FK_OfertaTurno = Me.FK_OfertaTurno,
            .FK_GrupoOpcaoDisciplinar = Me.FK_GrupoOpcaoDisciplinar,
            .FK_TipoDisciplina = Me.FK_TipoDisciplina,
            .FK_Modulo = Me.IdModulo,
            .NumeroTurno = Me.NumeroTurno,
            .NumeroModulo = Me.NumeroModulo,
            .DataGravacao = Me.DataGravacao,
            .SumarioAulasConjuntas = Me.SumarioAulasConjuntas,
            .HoraInicio = Me.HoraInicio,
            .HoraTermo = Me.HoraTermo,
            .FK_TempoLectivo = Me.FK_TempoLectivo,
            .TipoSumario = Me.TipoSumario,
            .PodeEditar = Me.PodeGravar,
            .PodeAbrir = Me.PodeAbrir,
            .FK_ActividadeNaoLectiva = Me.FK_ActividadeNaoLectiva,
            .AlunosInscritos = Me.AlunosInscritos,
            .Grupo = Me.Grupo,
            .Fk_ProfessorAulasApoio = Me.Fk_ProfessorAulasApoio,
            .Grupos = Me.GruposApoio,
            .AtividadeAberta = Me.AtividadeAberta,
            .Aplicacao = Me.Aplicacao,
            .FK_ProfessorActividadeNaoLectiva = Me.FK_ProfessorActividadeNaoLectiva,
            .TipoDeEnsino = Me.ModalidadeDeEnsino,
            .Fks_PlanificacaoConteudosEscolhidos = Me.IdsPlanificacao,
            .UsaPlanificacao = Me.UsaPlanificacoes,
            .OfertasTurno = Me.TurmasAgrupadas.Select(Function(ot) Tuple.Create(ot.FK_Turma, ot.FK_OfertaTurno)).ToList(),
            .Erros = Me.Erros,
            .ForcarGravacao = Me.ForcarGravacao,
            .PodeForcarGravacao = Me.PodeForcarGravacao,
            .IdAlunosDisciplinaProfessor = IdAlunosDisciplinaProfessor
        }
    End Function

    ''' <summary>
    ''' Maps only the class-lesson fields, writing IdModulo to FK_MatrizModuloVocacional as the
    ''' reverse of the DTOSumarios constructor. EConjunto, Inicio, Termo and the activity or support
    ''' fields are not written.
    ''' </summary>
    Public Function ToDTOSumarios() As DTOSumarios
        Return New DTOSumarios With {
            .PK_ProfessorSumario = Me.Id,
            .NumeroSumario = Me.Numero,
            .DescricaoSumario = Me.Sumario,
            .DataSumario = Me.DataSumario,
            .FK_Professor = Me.FK_Professor,
            .FK_Turma = Me.FK_Turma,
            .FK_Disciplina = Me.FK_Disciplina,
            .FK_OfertaTurno = Me.FK_OfertaTurno,
            .FK_GrupoOpcaoDisciplinar = Me.FK_GrupoOpcaoDisciplinar,
            .FK_TipoDisciplina = Me.FK_TipoDisciplina,
            .FK_MatrizModuloVocacional = Me.IdModulo,
            .NumeroTurno = Me.NumeroTurno,
            .NumeroModulo = Me.NumeroModulo,
            .DataGravacao = Me.DataGravacao,
            .SumarioAulasConjuntas = Me.SumarioAulasConjuntas,
            .HoraInicio = Me.HoraInicio,
            .HoraTermo = Me.HoraTermo,
            .FK_HorarioAlunosDisciplinaProfessor = Me.IdAlunosDisciplinaProfessor
        }
    End Function

    Public Property FK_TempoLectivo As Integer
    Public Property TipoSumario As Integer
    ''' <summary>
    ''' Date plus start time labelled as Utc; the clock value is the one given by the source, not a
    ''' conversion.
    ''' </summary>
    Public Property Inicio As DateTime
    Public Property Termo As DateTime
    ''' <summary>
    ''' Tells which kind of summary this is. The class-lesson, activity and support constructors
    ''' each set exactly one of ETurma, ECargo or EApoio, while the timetable and validated
    ''' constructors copy all four flags from the source.
    ''' </summary>
    Public Property ECargo As Boolean
    Public Property EApoio As Boolean
    Public Property ETurma As Boolean
    Public Property EConjunto As Boolean
    Public Property ModalidadeDeEnsino As ModalidadeDeEnsino
    ''' <summary>
    ''' Filled only by PreencheListaModulos; every constructor starts it as an empty list.
    ''' </summary>
    Public Property ListaModulosDisponiveis As List(Of ModuloSimples)

    Public Property Erros As List(Of String)
    Public Property DescricaoTurma As String
    Public Property DescricaoDisciplinaModulo As String
    Public Property AtividadeAberta As Boolean
    Public Property Aplicacao As MilaLia.Core.Shared.AppItem
    Public Property FK_ProfessorActividadeNaoLectiva As Integer
    Public Property IdsPlanificacao As List(Of Integer)
    Public Property UsaPlanificacoes As Boolean
    Public Property GruposApoio As List(Of String)
    ''' <summary>
    ''' Copied from the validated DTO and written back by ToDTOSumariosComValidacao; the
    ''' parameterless constructor sets both to False.
    ''' </summary>
    Public Property PodeForcarGravacao As Boolean
    Public Property ForcarGravacao As Boolean
    ''' <summary>
    ''' Not assigned by any constructor or converter here, so it stays 0 unless set from outside.
    ''' </summary>
    Public Property IdRascunho As Integer
    ''' <summary>
    ''' Taken from FK_HorarioAlunosDisciplinaProfessor for class lessons, and forced to 0 by the
    ''' activity, support, professional and generic constructors.
    ''' </summary>
    Public Property IdAlunosDisciplinaProfessor As Integer

End Class

End Namespace
