' Declares the flat schedule-entry shape of DTOHorarioDocenteConjuntoWebApi: identifiers, display
' texts, flags, UTC-tagged start and end, and two lists. The parameterless constructor sets every
' property to a known default and creates both lists empty. The copy constructors in the partial
' file depend on this, because they call it before filling fields and appending to GruposApoio.
Imports System.Xml.Serialization
Imports MilaLia.Core.Shared

Namespace DALDTOs
    Partial Public Class DTOHorarioDocenteConjuntoWebApi

        Public Property PK_Horario As Integer
        Public Property Dia As Date
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property NumeroTurno As Integer
        Public Property GrupoApoio As String
        Public Property FK_Professor As Integer
        Public Property FK_Turma As Integer
        Public Property FK_Disciplina As Integer
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property FK_ActividadeNaoLectiva As Integer
        Public Property FK_Sala As Integer
        Public Property Disciplina As String
        Public Property Sala As String
        Public Property FK_OfertaTurno As Integer
        Public Property FK_OfertaCurricular As Integer
        Public Property Cargo As String
        Public Property Turma As String
        Public Property Ano As String
        Public Property FK_TipoDisciplina As Integer
        Public Property Professor As String
        Public Property DisciplinaExtenso As String
        Public Property ModalidadeDeEnsino As ModalidadeDeEnsino
        Public Property IDTempoLetivo As Integer

        ''' <summary>
        ''' Holds one (turma, oferta turno) pair per grouped class; single-source constructors store
        ''' one pair, and the conjunto constructor stores one per source tuple.
        ''' </summary>
        Public Property TurmasAgrupadas As List(Of HorarioDocenteConjuntoTurmasAgrupadas)
        Public Property TemTurnos As Boolean
        Public Property ECargo As Boolean
        Public Property EApoio As Boolean
        Public Property ETurma As Boolean
        Public Property EConjunto As Boolean
        ''' <summary>
        ''' The copy constructors give these Kind Utc without converting the time.
        ''' </summary>
        Public Property Inicio As Date
        Public Property Termo As Date
        Public Property Descricao As String
        Public Property DescricaoExtenso As String
        ''' <summary>
        ''' The copy constructors leave these three at the defaults from New().
        ''' </summary>
        Public Property DatInicio As Date
        Public Property DatFim As Date
        Public Property TemSumario As Boolean

        Public Property FK_ProfessorActividadeNaoLectiva As Integer
        ''' <summary>
        ''' The initializer runs before the constructor body, which then assigns the same value
        ''' again.
        ''' </summary>
        Public Property AplicacaoOrigem As AppItem = AppItem.InovarEdu
        Public Property ActividadeAberta As Boolean = False

        ''' <summary>
        ''' Only filled when EApoio is True; otherwise it stays the empty list from New().
        ''' </summary>
        Public Property GruposApoio As List(Of String)
        Public Property IdAlunosDisciplinaProfessor As Integer

#Region "Constructors"

        ''' <summary>
        ''' Nothing on Integer gives 0, on Date gives Date.MinValue and on Boolean gives False.
        ''' Strings are set to "" rather than Nothing, so consumers get empty text instead of null.
        ''' </summary>
        Public Sub New()
            PK_Horario = Nothing
            Dia = Nothing
            HoraInicio = ""
            HoraTermo = ""
            NumeroTurno = Nothing
            GrupoApoio = ""
            FK_Professor = Nothing
            FK_Turma = Nothing
            FK_Disciplina = Nothing
            FK_GrupoOpcaoDisciplinar = Nothing
            FK_ActividadeNaoLectiva = Nothing
            FK_Sala = Nothing
            Disciplina = ""
            Sala = ""
            FK_OfertaTurno = Nothing
            FK_OfertaCurricular = Nothing
            Cargo = ""
            Turma = ""
            Ano = ""
            FK_TipoDisciplina = Nothing
            Professor = ""
            DisciplinaExtenso = ""
            ' Fully qualified through the TalroZo namespace because the property shares its name
            ' with the enum type.
            ModalidadeDeEnsino = TalroZo.ModalidadeDeEnsino.Regular
            IDTempoLetivo = Nothing
            TemTurnos = False
            ECargo = False
            EApoio = False
            ETurma = False
            EConjunto = False
            Inicio = Nothing
            Termo = Nothing
            Descricao = ""
            DescricaoExtenso = ""
            DatInicio = Nothing
            DatFim = Nothing
            TemSumario = Nothing
            FK_ProfessorActividadeNaoLectiva = Nothing
            AplicacaoOrigem = AppItem.InovarEdu
            ActividadeAberta = Nothing
            ' Both lists start empty, not Nothing, so Add in the copy constructors and Select in
            ' OfertaTurno() do not fail on a default-built instance.
            GruposApoio = New List(Of String)
            TurmasAgrupadas = New List(Of HorarioDocenteConjuntoTurmasAgrupadas)

            IdAlunosDisciplinaProfessor = Nothing
        End Sub
#End Region

    End Class

End Namespace
