' Defines the data records for lessons: the public Aula, AulaDocente and AulaSumario types, plus
' Friend records visible only inside this assembly. DadosAulas bundles one period's inputs: a list
' of LinhaHorario timetable rows, a list of AulaSumario records, integer-keyed lookup dictionaries
' and three delegates that each take a LinhaHorario. No methods are defined here, so any order of
' filling and reading these objects is set by the code that uses them.
Imports MilaLia.Core.Shared

Namespace GLOBAL_.Aulas

#Region " ENTIDADES PUBLICAS "
    Public Class Aula
        Public Property App As AppItem
        Public Property Dia As Date
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property TurmaId As Integer
        Public Property DisciplinaId As Integer
        Public Property GrupoOpcaoId As Integer
        Public Property TipoDisciplinaId As Integer
        Public Property Turno As Integer
        Public Property AnoId As Integer
        Public Property Ano As String
        Public Property Turma As String
        Public Property EscolaId As Integer
        Public Property Escola As String
        Public Property CodigoEscolaMISI As String
        Public Property Disciplina As String
        ''' <summary>
        ''' NoHorario starts as True on every new Aula, so code that builds one must set False
        ''' explicitly where that applies.
        ''' </summary>
        Public Property NoHorario As Boolean = True
        ''' <summary>
        ''' Docentes and Sumarios are created with each instance, so items can be added without a
        ''' Nothing check unless a setter later replaces the list.
        ''' </summary>
        Public Property Docentes As New List(Of AulaDocente)
        Public Property Sumarios As New List(Of AulaSumario)
    End Class

    Public Class AulaDocente
        Public Property ProfessorId As Integer
        Public Property Professor As String
        Public Property ProfessorNIF As String
        Public Property MatrizCurricularId As Integer
        Public Property Estado As SumariosService.EstadoEventoEmFalta
        Public Property FaltaPessoal As FaltaDocente
        ''' <summary>
        ''' Ordem is Friend, so consumers outside this assembly can neither read nor set it.
        ''' </summary>
        Friend Property Ordem As Integer
    End Class

    Public Class AulaSumario
        Public Property Id As Integer
        Public Property App As AppItem
        Public Property ProfessorId As Integer
        ''' <summary>
        ''' Assinaturas starts as an empty list of integers rather than Nothing.
        ''' </summary>
        Public Property Assinaturas As New List(Of Integer)
        Public Property Exportavel As Boolean
        Public Property EscolaId As Integer
        Public Property MatrizCurricularId As Integer
        Public Property TurmaId As Integer
        Public Property AnoId As Integer
        Public Property DisciplinaId As Integer
        Public Property GrupoOpcaoId As Integer
        Public Property TipoDisciplinaId As Integer
        Public Property TipoDisciplinaSecundario As String
        Public Property Turno As Integer
        Public Property OfertaTurnoId As Integer
        Public Property DataSumario As Date
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property Descricao As String
        Public Property SemNumeracao As Boolean
        Public Property NumeracaoCanceladaPelaGestao As Boolean
        Public Property ProfessorQueFoiSubstituidoId As Integer
        Public Property OfertaTurnoDiscSubstituidaId As Integer
        ''' <summary>
        ''' DataEscrita is nullable, so Nothing marks an unset value; the non-nullable DataSumario
        ''' instead defaults to Date.MinValue.
        ''' </summary>
        Public Property DataEscrita As Date?
        ''' <summary>
        ''' The Chave fields are separate Friend storage from the public TurmaId, DisciplinaId,
        ''' Turno, GrupoOpcaoId and TipoDisciplinaId, so changing one set does not update the other.
        ''' </summary>
        Friend Property ChaveTurmaId As Integer
        Friend Property ChaveDisciplinaId As Integer
        Friend Property ChaveTurno As Integer
        Friend Property ChaveGrupoOpcaoId As Integer
        Friend Property ChaveTipoDisciplinaId As Integer
    End Class
#End Region

#Region " ENTIDADES INTERNAS "
    ''' <summary>
    ''' HoraInicio and HoraTermo are text, so any string comparison is by characters, e.g. "9:00"
    ''' compares greater than "10:00" because '9' follows '1'.
    ''' </summary>
    Friend Class LinhaHorario
        Public App As AppItem
        Public Dia As Date
        Public HoraInicio As String
        Public HoraTermo As String
        Public TurmaId As Integer
        Public DisciplinaId As Integer
        Public GrupoOpcaoId As Integer
        Public TipoDisciplinaId As Integer
        Public Turno As Integer
        Public ProfessorId As Integer
        Public MatrizCurricularId As Integer
    End Class

    Friend Class DistribuicaoProfissional
        Public ProfessorId As Integer
        Public TurmaId As Integer
        Public DisciplinaId As Integer
        Public GrupoOpcaoId As Integer
        Public Turno As Integer
        Public Inicio As Date
        Public Fim As Date
    End Class

    Friend Class TurmaAula
        Public AnoLectivo As Integer
        Public AnoId As Integer
        Public EscolaId As Integer
        Public Designacao As String
    End Class

    Friend Class EscolaAula
        Public Nome As String
        Public CodigoMISI As String
    End Class

    Friend Class ProfessorAula
        Public Nome As String
        Public Nif As String
    End Class

    Friend Class DadosAulas
        Public App As AppItem
        Public AnoLetivo As Integer
        Public Inicio As Date
        Public Fim As Date
        Public Horario As New List(Of LinhaHorario)
        Public Sumarios As New List(Of AulaSumario)
        ''' <summary>
        ''' These delegate fields are Nothing until assigned, and invoking an unassigned one throws
        ''' NullReferenceException, so all three must be set before being called.
        ''' </summary>
        Public TemFalta As Func(Of LinhaHorario, Boolean)
        Public SemDistribuicao As Func(Of LinhaHorario, Boolean)
        Public IdMatriz As Func(Of LinhaHorario, Integer)
        ''' <summary>
        ''' The lookup dictionaries start empty; reading a missing key through the indexer throws
        ''' KeyNotFoundException, while TryGetValue returns False instead.
        ''' </summary>
        Public Turmas As New Dictionary(Of Integer, TurmaAula)
        Public Anos As New Dictionary(Of Integer, String)
        Public Escolas As New Dictionary(Of Integer, EscolaAula)
        Public Disciplinas As New Dictionary(Of Integer, String)
        Public Professores As New Dictionary(Of Integer, ProfessorAula)
    End Class
#End Region

End Namespace
