' Gathers the whole state of one student's process: the signalling, the measures with their
' proposed and decided flags, the questionnaire answers for three plans, the responsible people,
' the stages, free-text justification fields and the closing data. Each field sits behind a plain
' property, so callers read and replace the lists and answers directly. The functions at the end
' read only Medidas, Homologacao and RTPAprovadoPorEE to answer questions about that state:
' whether any decided measure lies outside the universal category, whether the process is closed,
' and whether the approval flag holds True or False.
Imports InovarDal.IdentOrmModel
Imports TalroZo.DALDTOs

Namespace DL54
    Public Class DL54_ProcessoCompleto
        Private _Id As Integer
        Private _Ativo As Boolean
        Private _Sinalizacao As DL54_Sinalizacao
        Private _EstadoMedidas As DL54_ProcessoCompletoEstadoMedidas
        ''' <summary>
        ''' The measure list starts empty rather than Nothing, so TemMedidasSeletivasOuAdicionais
        ''' can call Any on a fresh instance; it relies on Medidas not being set to Nothing.
        ''' </summary>
        Private _Medidas As New List(Of DL54_ProcessoMedidas)
        Private _RTP As DL54_QuestionarioRespostas
        Private _PEI As DL54_QuestionarioRespostas
        Private _PIT As DL54_QuestionarioRespostas
        ''' <summary>
        ''' Both responsible lists and the stage list also start empty, so a new process can be
        ''' filled by adding items without creating the lists first.
        ''' </summary>
        Private _ResponsaveisImplementacaoMedidas As New List(Of DTOElemento)
        Private _ResponsaveisPIT As New List(Of DTOElemento)
        Private _Estagios As New List(Of DL54_Estagio)

        Private _Fundamentacao As String
        Private _IneficienciaMedidas As String
        Private _EstrategiasDificuldades As String

        Private _TemNSE As Boolean
        Private _TemPEI As Boolean
        Private _TemPIT As Boolean
        Private _TemRTP As Boolean
        ''' <summary>
        ''' Only whether Homologacao has a value is tested by IsHomologadoPeloDiretor; the date
        ''' itself is not read anywhere in this class.
        ''' </summary>
        Private _Homologacao As Nullable(Of Date)
        ''' <summary>
        ''' Three-state flag: Nothing means no answer is recorded, while True and False are the two
        ''' recorded answers; IsProcessoEncerrado treats either answer as closing the process.
        ''' </summary>
        Private _RTPAprovadoPorEE As Nullable(Of Boolean)
        Private _RTPAprovadoPorEEData As Nullable(Of Date)

        Public Property Id As Integer
            Get
                Return _Id
            End Get
            Set(value As Integer)
                _Id = value
            End Set
        End Property

        Public Property Ativo As Boolean
            Get
                Return _Ativo
            End Get
            Set(value As Boolean)
                _Ativo = value
            End Set
        End Property

        ''' <summary>
        ''' Ajudará, futuramente, a determinar se a sinalização foi associada a outro ano
        ''' </summary>
        Public Property Sinalizacao As DL54_Sinalizacao
            Get
                Return _Sinalizacao
            End Get
            Set(value As DL54_Sinalizacao)
                _Sinalizacao = value
            End Set
        End Property

        Public Property EstadoMedidas As DL54_ProcessoCompletoEstadoMedidas
            Get
                Return _EstadoMedidas
            End Get
            Set(value As DL54_ProcessoCompletoEstadoMedidas)
                _EstadoMedidas = value
            End Set
        End Property

        Public Property Medidas As List(Of DL54_ProcessoMedidas)
            Get
                Return _Medidas
            End Get
            Set(value As List(Of DL54_ProcessoMedidas))
                _Medidas = value
            End Set
        End Property

        Public Property RTP As DL54_QuestionarioRespostas
            Get
                Return _RTP
            End Get
            Set(value As DL54_QuestionarioRespostas)
                _RTP = value
            End Set
        End Property

        Public Property PEI As DL54_QuestionarioRespostas
            Get
                Return _PEI
            End Get
            Set(value As DL54_QuestionarioRespostas)
                _PEI = value
            End Set
        End Property
        Public Property PIT As DL54_QuestionarioRespostas
            Get
                Return _PIT
            End Get
            Set(value As DL54_QuestionarioRespostas)
                _PIT = value
            End Set
        End Property

        Public Property ResponsaveisImplementacaoMedidas As List(Of DTOElemento)
            Get
                Return _ResponsaveisImplementacaoMedidas
            End Get
            Set(value As List(Of DTOElemento))
                _ResponsaveisImplementacaoMedidas = value
            End Set
        End Property

        Public Property ResponsaveisPIT As List(Of DTOElemento)
            Get
                Return _ResponsaveisPIT
            End Get
            Set(value As List(Of DTOElemento))
                _ResponsaveisPIT = value
            End Set
        End Property

        Public Property Estagios As List(Of DL54_Estagio)
            Get
                Return _Estagios
            End Get
            Set(value As List(Of DL54_Estagio))
                _Estagios = value
            End Set
        End Property

        Public Property Fundamentacao As String
            Get
                Return _Fundamentacao
            End Get
            Set(value As String)
                _Fundamentacao = value
            End Set
        End Property

        Public Property IneficienciaMedidas As String
            Get
                Return _IneficienciaMedidas
            End Get
            Set(value As String)
                _IneficienciaMedidas = value
            End Set
        End Property

        Public Property EstrategiasDificuldades As String
            Get
                Return _EstrategiasDificuldades
            End Get
            Set(value As String)
                _EstrategiasDificuldades = value
            End Set
        End Property

        Public Property TemNSE As Boolean
            Get
                Return _TemNSE
            End Get
            Set(value As Boolean)
                _TemNSE = value
            End Set
        End Property

        Public Property TemPEI As Boolean
            Get
                Return _TemPEI
            End Get
            Set(value As Boolean)
                _TemPEI = value
            End Set
        End Property

        Public Property TemPIT As Boolean
            Get
                Return _TemPIT
            End Get
            Set(value As Boolean)
                _TemPIT = value
            End Set
        End Property

        Public Property TemRTP As Boolean
            Get
                Return _TemRTP
            End Get
            Set(value As Boolean)
                _TemRTP = value
            End Set
        End Property

        Public Property Homologacao As Date?
            Get
                Return _Homologacao
            End Get
            Set(value As Date?)
                _Homologacao = value
            End Set
        End Property

        Public Property RTPAprovadoPorEE As Nullable(Of Boolean)
            Get
                Return _RTPAprovadoPorEE
            End Get
            Set(value As Nullable(Of Boolean))
                _RTPAprovadoPorEE = value
            End Set
        End Property

        Public Property RTPAprovadoPorEEData As Nullable(Of Date)
            Get
                Return _RTPAprovadoPorEEData
            End Get
            Set(value As Nullable(Of Date))
                _RTPAprovadoPorEEData = value
            End Set
        End Property

        Private _RTP_ReduzTurma As Boolean
        Public Property RTP_ReduzTurma As Boolean
            Get
                Return _RTP_ReduzTurma
            End Get
            Set(value As Boolean)
                _RTP_ReduzTurma = value
            End Set
        End Property

        ''' <summary>
        ''' True when at least one measure is decided and its category id differs from
        ''' Universais.Id, which is 1; a measure with IdCategoria 2 that is only proposed does not
        ''' count, and an empty list gives False.
        ''' </summary>
        Public Function TemMedidasSeletivasOuAdicionais() As Boolean
            Return Medidas.Any(Function(x) x.IdCategoria <> DL54_Medida_Categoria.Universais.Id AndAlso x.Decidida)
        End Function

        ''' <summary>
        ''' A process counts as closed once Homologacao has a date or the approval flag holds either
        ''' True or False; only with both unset does it stay open.
        ''' </summary>
        Public Function IsProcessoEncerrado() As Boolean
            Return (IsHomologadoPeloDiretor() OrElse RTPAprovadoPorEE.HasValue)
        End Function

        Public Function IsAprovadoEE() As Boolean
            ' Nothing fails the first test and False fails the second, so Nothing gives False,
            ' False gives False, and only a stored True reaches Return True.
            If RTPAprovadoPorEE Is Nothing OrElse (RTPAprovadoPorEE.HasValue AndAlso Not RTPAprovadoPorEE) Then Return False
            Return True
        End Function

        Public Function IsNaoAprovadoEE() As Boolean
            ' Mirror of IsAprovadoEE for the negative answer: Nothing gives False through the
            ' first test, True gives False through the second, and only a stored False returns
            ' True, so both functions return False while no answer is recorded.
            If RTPAprovadoPorEE Is Nothing OrElse RTPAprovadoPorEE Then Return False
            Return True
        End Function

        Public Function IsHomologadoPeloDiretor() As Boolean
            ' Homologation is judged by the presence of a date alone, whatever the date is.
            Return Homologacao.HasValue
        End Function
    End Class
End Namespace
