' Models for finding and editing lesson summaries. SumarioPesquisaDadosParaEdicao holds the data
' that identifies a timetable slot, which may be a lesson, a non-teaching activity or a support
' session. It is built through shared factory functions that fix the application and teaching
' modality for each kind of lesson, and ToDTOHorario turns it into a
' DTOHorarioDocenteConjuntoWebApi. SumarioPesquisaResult pairs one of these objects with a
' summary's text, number, module, attendance and EFA values.
Imports TalroZo.DALDTOs
Imports MilaLia

Namespace AppServices.Models

    ''' <summary>
    ''' Holds the key values of one teaching slot. Each factory fills only the fields its kind of
    ''' slot uses, and every other numeric field stays at 0.
    ''' </summary>
    Public Class SumarioPesquisaDadosParaEdicao

        ''' <summary>
        ''' No constructor or factory sets this, so it stays 0 unless the caller assigns it before
        ''' ToDTOHorario is called.
        ''' </summary>
        Public Property IdProfessor As Integer = 0
        Public Property Data As Date
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property NumeroTurno As Integer
        Public Property IdTurma As Integer
        Public Property IdDisciplina As Integer
        Public Property IdGrupoOpcao As Integer
        Public Property IdTipoDisciplina As Integer
        Public Property IdOfertaTurno As Integer
        ''' <summary>
        ''' Starts as an empty list. FromAula replaces it with whatever list it is given, which may
        ''' be Nothing, while FromCargo and FromApoio leave it empty.
        ''' </summary>
        Public Property TurmasOfertasTurno As New List(Of HorarioDocenteConjuntoTurmasAgrupadas)
        Public Property IdAtividadeNaoLetiva As Integer
        Public Property IdProfessorAtividadeNaoLetiva As Integer
        Public Property AtividadeAberta As Boolean
        ''' <summary>
        ''' Only FromApoio replaces this empty default, and it stores the caller's list as given.
        ''' </summary>
        Public Property GruposApoio As New List(Of String)
        Public Property Disciplina As String

        Public Property IdTempoLetivo As Integer
        Public Property ModalidadeDeEnsino As ModalidadeDeEnsino
        Public Property AplicacaoOrigem As Core.Shared.AppItem

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Sets the five fields common to every slot kind. All the factories build through this
        ''' constructor.
        ''' </summary>
        Public Sub New(app As Core.Shared.AppItem, modalidade As ModalidadeDeEnsino, data As Date, hInicio As String, hTermo As String)
            Me.AplicacaoOrigem = app
            Me.ModalidadeDeEnsino = modalidade
            Me.Data = data
            Me.HoraInicio = hInicio
            Me.HoraTermo = hTermo
        End Sub

        ''' <summary>
        ''' Base builder for lessons. The ofertasTurno list is stored by reference, so later changes
        ''' the caller makes to it also show in TurmasOfertasTurno and in the DTO's TurmasAgrupadas.
        ''' </summary>
        Public Shared Function FromAula(app As Core.Shared.AppItem, modalidade As ModalidadeDeEnsino, data As Date, hInicio As String, hTermo As String, idTurma As Integer, idDiscip As Integer, idGrupoOpcao As Integer, idTipoDiscip As Integer, idOfertaTurno As Integer, numeroTurno As Integer, ofertasTurno As List(Of HorarioDocenteConjuntoTurmasAgrupadas)) As SumarioPesquisaDadosParaEdicao
            Dim res As New SumarioPesquisaDadosParaEdicao(app, modalidade, data, hInicio, hTermo)

            res.IdTurma = idTurma
            res.IdDisciplina = idDiscip
            res.IdGrupoOpcao = idGrupoOpcao
            res.IdTipoDisciplina = idTipoDiscip
            res.IdOfertaTurno = idOfertaTurno
            res.NumeroTurno = numeroTurno
            res.TurmasOfertasTurno = ofertasTurno

            Return res
        End Function

        Public Shared Function FromAulaRegular(data As Date, hInicio As String, hTermo As String, idTurma As Integer, idDiscip As Integer, idGrupoOpcao As Integer, idTipoDiscip As Integer, idOfertaTurno As Integer, numeroTurno As Integer, ofertasTurno As List(Of HorarioDocenteConjuntoTurmasAgrupadas)) As SumarioPesquisaDadosParaEdicao
            ' This is the only lesson factory that passes through the option group and discipline
            ' type; the others force them to 0.
            Return FromAula(Core.Shared.AppItem.MilaLia, ModalidadeDeEnsino.Regular, data, hInicio, hTermo, idTurma, idDiscip, idGrupoOpcao, idTipoDiscip, idOfertaTurno, numeroTurno, ofertasTurno)
        End Function

        Public Shared Function FromAulaProfissional(data As Date, hInicio As String, hTermo As String, idTurma As Integer, idDiscip As Integer, idOfertaTurno As Integer, numeroTurno As Integer, ofertasTurno As List(Of HorarioDocenteConjuntoTurmasAgrupadas), idTempoLetivo As Integer) As SumarioPesquisaDadosParaEdicao
            ' In VB, Nothing passed for an Integer parameter becomes 0, so IdGrupoOpcao and
            ' IdTipoDisciplina end up 0. IdTempoLetivo is set afterwards because FromAula has no
            ' parameter for it.
            Dim d = FromAula(Core.Shared.AppItem.InovarProfissional, ModalidadeDeEnsino.Profissional, data, hInicio, hTermo, idTurma, idDiscip, Nothing, Nothing, idOfertaTurno, numeroTurno, ofertasTurno)
            d.IdTempoLetivo = idTempoLetivo
            Return d
        End Function

        Public Shared Function FromAulaRecorrente(data As Date, hInicio As String, hTermo As String, idTurma As Integer, idDiscip As Integer, idOfertaTurno As Integer, numeroTurno As Integer, ofertasTurno As List(Of HorarioDocenteConjuntoTurmasAgrupadas), idTempoLetivo As Integer) As SumarioPesquisaDadosParaEdicao
            ' Same construction as FromAulaProfissional, except for the Recorrente application and
            ' modality.
            Dim d = FromAula(Core.Shared.AppItem.InovarRecorrente, ModalidadeDeEnsino.Recorrente, data, hInicio, hTermo, idTurma, idDiscip, Nothing, Nothing, idOfertaTurno, numeroTurno, ofertasTurno)
            d.IdTempoLetivo = idTempoLetivo
            Return d
        End Function

        Public Shared Function FromAulaEFA(data As Date, hInicio As String, hTermo As String, idTurma As Integer, idDiscip As Integer) As SumarioPesquisaDadosParaEdicao
            ' EFA lessons carry only the class and discipline. The option group, discipline type,
            ' shift offer and shift number become 0, the grouped classes become a fresh empty
            ' list, and IdTempoLetivo stays 0.
            Return FromAula(Core.Shared.AppItem.InovarEFA, ModalidadeDeEnsino.EFA, data, hInicio, hTermo, idTurma, idDiscip, Nothing, Nothing, Nothing, Nothing, New List(Of HorarioDocenteConjuntoTurmasAgrupadas))
        End Function

        ''' <summary>
        ''' Builds a non-teaching activity slot. No discipline fields are set, so IdDisciplina,
        ''' IdGrupoOpcao and IdTipoDisciplina stay 0.
        ''' </summary>
        Public Shared Function FromCargo(app As Core.Shared.AppItem, modalidade As ModalidadeDeEnsino, data As Date, hInicio As String, hTermo As String, idAtividade As Integer, idProfessorAtividade As Integer, idTurma As Integer, atividadeAberta As Boolean) As SumarioPesquisaDadosParaEdicao

            Dim res As New SumarioPesquisaDadosParaEdicao(app, modalidade, data, hInicio, hTermo)

            res.IdTurma = idTurma
            res.IdAtividadeNaoLetiva = idAtividade
            res.IdProfessorAtividadeNaoLetiva = idProfessorAtividade
            res.AtividadeAberta = atividadeAberta

            Return res

        End Function

        ''' <summary>
        ''' Builds a support slot. It is the only factory that sets the Disciplina name.
        ''' </summary>
        Public Shared Function FromApoio(app As Core.Shared.AppItem, modalidade As ModalidadeDeEnsino, data As Date, hInicio As String, hTermo As String, idDisciplina As Integer, nomeDisciplina As String, grupos As List(Of String)) As SumarioPesquisaDadosParaEdicao

            Dim res As New SumarioPesquisaDadosParaEdicao(app, modalidade, data, hInicio, hTermo)

            res.IdDisciplina = idDisciplina
            res.Disciplina = nomeDisciplina
            res.GruposApoio = grupos

            Return res

        End Function

        ''' <summary>
        ''' Copies each property one-to-one into the web API DTO, and the two lists are shared
        ''' rather than copied. For example, an object from FromAulaEFA gives FK_OfertaTurno 0,
        ''' NumeroTurno 0 and an empty TurmasAgrupadas.
        ''' </summary>
        Public Function ToDTOHorario() As DTOHorarioDocenteConjuntoWebApi

            Dim d As New DTOHorarioDocenteConjuntoWebApi
            d.ActividadeAberta = Me.AtividadeAberta
            d.AplicacaoOrigem = Me.AplicacaoOrigem
            d.Dia = Me.Data
            d.Disciplina = Me.Disciplina
            d.FK_ActividadeNaoLectiva = Me.IdAtividadeNaoLetiva
            d.FK_Disciplina = Me.IdDisciplina
            d.FK_GrupoOpcaoDisciplinar = Me.IdGrupoOpcao
            d.FK_OfertaTurno = Me.IdOfertaTurno
            d.FK_Professor = Me.IdProfessor
            d.FK_ProfessorActividadeNaoLectiva = Me.IdProfessorAtividadeNaoLetiva
            d.FK_TipoDisciplina = Me.IdTipoDisciplina
            d.FK_Turma = Me.IdTurma
            d.GruposApoio = Me.GruposApoio
            d.HoraInicio = Me.HoraInicio
            d.HoraTermo = Me.HoraTermo
            d.IDTempoLetivo = Me.IdTempoLetivo
            d.ModalidadeDeEnsino = Me.ModalidadeDeEnsino
            d.NumeroTurno = Me.NumeroTurno
            d.TurmasAgrupadas = Me.TurmasOfertasTurno

            Return d

        End Function

    End Class

    ''' <summary>
    ''' One summary found by a search. DadosParaEdicao holds the slot key needed to open that
    ''' summary for editing.
    ''' </summary>
    Public Class SumarioPesquisaResult

        Public Property DadosParaEdicao As SumarioPesquisaDadosParaEdicao
        Public Property TipoSumario As TipoSumario
        Public Property Id As Integer
        Public Property Texto As String
        Public Property Numero As Integer
        Public Property DataGravacao As Date

        Public Property DescricaoAtividade As String
        ''' <summary>
        ''' Starts empty, and neither constructor fills it.
        ''' </summary>
        Public Property Professores As New List(Of KeyValueItem)
        Public Property AssinaturasTexto As String

        'Para o tipo de sumario Modular
        Public Property NumeroModulo As String
        Public Property DescricaoModulo As String
        ''' <summary>
        ''' TemposTotal is a Double while TemposDados is an Integer, so fractional totals can be
        ''' held but the count given cannot.
        ''' </summary>
        Public Property TemposTotal As Double
        Public Property TemposDados As Integer

        ''' <summary>
        ''' Defaults to True, and neither constructor changes it.
        ''' </summary>
        Public Property IsNumerado As Boolean = True

        ''' <summary>
        ''' Faltas, TemAnexos, KeyAulasConjuntas and the two EFA fields are not set by the
        ''' parameterised constructor, so the caller must assign them afterwards.
        ''' </summary>
        Public Property Faltas As String
        Public Property AlunosInscritos As String

        Public Property TemAnexos As Boolean

        Public Property KeyAulasConjuntas As String

        Public Property EfaDuracao As String
        Public Property EfaAcumulado As String

        Public Sub New()

        End Sub

        ''' <summary>
        ''' The TemposTotal and TemposDados parameters share names with properties, and VB names are
        ''' case-insensitive. The Me. prefix is therefore what makes these lines write the
        ''' properties rather than the parameters.
        ''' </summary>
        Public Sub New(dadosPrincipais As SumarioPesquisaDadosParaEdicao, tipo As TipoSumario, id As Integer, texto As String, numero As Integer, dataGravacao As Date, descricaoAtividade As String, numeroModulo As String, descricaoModulo As String, TemposTotal As Double, TemposDados As Integer, alunosInscritos As String)
            Me.DadosParaEdicao = dadosPrincipais
            Me.TipoSumario = tipo
            Me.Id = id
            Me.Texto = texto
            Me.Numero = numero
            Me.DataGravacao = dataGravacao
            Me.DescricaoAtividade = descricaoAtividade
            Me.NumeroModulo = numeroModulo
            Me.DescricaoModulo = descricaoModulo
            Me.TemposTotal = TemposTotal
            Me.TemposDados = TemposDados
            Me.AlunosInscritos = alunosInscritos
        End Sub

    End Class

End Namespace
