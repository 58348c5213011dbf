Namespace IdentOrmModel

    ''' <summary>A measure of the inclusive-education decree (DL 54) offered in a school year.</summary>
    Public Class DL54_Medida
        Inherits OrmBaseWithStatus

        Public Property IdCategoria As Integer
        Public Property Descricao As String
        Public Property Oficial As Boolean
        Public Property Ativa As Boolean
        Public Property Ordem As Integer
        Public Property CodigoInterno As Integer
        Public Property AnoLetivo As Integer

        ''' <summary>
        ''' The parameterless constructor must be declared because a Visual Basic class with a
        ''' parameterised constructor gets no implicit one. Without it, code that creates an empty
        ''' DL54_Medida and then sets its properties stops compiling, and so does anything else that
        ''' needs a public parameterless constructor.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Copies each argument into the property of the same name, with id going into the Id that
        ''' the base class exposes. No argument is checked, so zero ids and a Nothing descricao are
        ''' stored as given.
        ''' </summary>
        Public Sub New(id As Integer, idCategoria As Integer, descricao As String, oficial As Boolean, ativa As Boolean, ordem As Integer, codigoInterno As Integer, anoLetivo As Integer)
            Me.Id = id
            Me.IdCategoria = idCategoria
            Me.Descricao = descricao
            Me.Oficial = oficial
            Me.Ativa = ativa
            Me.Ordem = ordem
            Me.CodigoInterno = codigoInterno
            Me.AnoLetivo = anoLetivo
        End Sub
    End Class

    ''' <summary>A category of curricular accommodations in a school year.</summary>
    Public Class DL54_AcomodacaoCategoria
        Inherits OrmBaseWithStatus

        Public Property Descricao As String
        Public Property Oficial As Boolean
        Public Property Ativa As Boolean
        Public Property Ordem As Integer
        Public Property AnoLetivo As Integer

        ''' <summary>
        ''' Declared for the same reason as in DL54_Medida: the parameterised constructor below
        ''' would otherwise remove the implicit parameterless one.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Follows the DL54_Medida constructor minus the category and internal code, and assigns
        ''' its arguments unchecked. Oficial and Ativa are independent flags, so nothing here
        ''' rejects any combination of the two.
        ''' </summary>
        Public Sub New(id As Integer, descricao As String, oficial As Boolean, ativa As Boolean, ordem As Integer, anoLetivo As Integer)
            Me.Id = id
            Me.Descricao = descricao
            Me.Oficial = oficial
            Me.Ativa = ativa
            Me.Ordem = ordem
            Me.AnoLetivo = anoLetivo
        End Sub
    End Class

    ''' <summary>A curricular accommodation of a category.</summary>
    Public Class DL54_Acomodacao
        Inherits OrmBaseWithStatus

        Public Property IdCategoria As Integer
        Public Property Descricao As String
        Public Property Oficial As Boolean
        Public Property Ativa As Boolean
        Public Property Ordem As Integer
        Public Property AnoLetivo As Integer

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Assigns each argument unchecked. idCategoria is kept as a plain Integer, so this
        ''' constructor does not verify that the category exists.
        ''' </summary>
        Public Sub New(id As Integer, idCategoria As Integer, descricao As String, oficial As Boolean, ativa As Boolean, ordem As Integer, anoLetivo As Integer)
            Me.Id = id
            Me.IdCategoria = idCategoria
            Me.Descricao = descricao
            Me.Oficial = oficial
            Me.Ativa = ativa
            Me.Ordem = ordem
            Me.AnoLetivo = anoLetivo
        End Sub
    End Class

    ''' <summary>An accommodation applied to a student in one discipline of a class.</summary>
    Public Class DL54_AcomodacaoAluno
        Inherits OrmBase

        Public Property IdAcomodacao As Integer
        Public Property IdAluno As Integer
        Public Property AnoLetivo As Integer
        Public Property IdMatricula As Integer
        Public Property AplicacaoOrigem As Integer
        Public Property IdTurma As Integer
        Public Property IdDisciplina As Integer
        Public Property IdGrupo As Integer
        Public Property IdTipoDisciplina As Integer
        Public Property IdProfessor As Integer
        ''' <summary>
        ''' Data is a non-nullable Date, so an object built with the parameterless constructor holds
        ''' Date.MinValue until Data is set.
        ''' </summary>
        Public Property Data As Date

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The parameters are not in property order. aplicacaoOrigem comes before idMatricula, and
        ''' idAcomodacao comes eleventh, after idProfessor, although IdAcomodacao is the first
        ''' property declared. Positional callers must follow this list, because swapping two
        ''' Integer arguments still compiles.
        ''' </summary>
        Public Sub New(id As Integer, idAluno As Integer, anoLetivo As Integer, idTurma As Integer, aplicacaoOrigem As Integer, idMatricula As Integer,
                       idDisciplina As Integer, idGrupo As Integer, idTipoDisciplina As Integer, idProfessor As Integer, idAcomodacao As Integer, data As Date)
            Me.Id = id
            Me.IdAluno = idAluno
            Me.AnoLetivo = anoLetivo
            Me.IdTurma = idTurma
            Me.AplicacaoOrigem = aplicacaoOrigem
            Me.IdMatricula = idMatricula
            Me.IdDisciplina = idDisciplina
            Me.IdGrupo = idGrupo
            Me.IdTipoDisciplina = idTipoDisciplina
            Me.IdProfessor = idProfessor
            Me.IdAcomodacao = idAcomodacao
            Me.Data = data
        End Sub
    End Class

    ''' <summary>A member of the multidisciplinary team (EMAEI) over a span of dates.</summary>
    Public Class DL54_EquipaEMAEI
        Inherits OrmBase

        Public Property IDUtilizador As Integer
        ''' <summary>
        ''' Inicio and Termo are non-nullable, so there is no empty end date, and an unset value
        ''' reads as Date.MinValue. Nothing here compares the two dates, so a Termo earlier than
        ''' Inicio is accepted.
        ''' </summary>
        Public Property Inicio As Date
        Public Property Termo As Date
        Public Property IsCoordenador As Boolean

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Stores the arguments as given. IsCoordenador is a plain flag, so this constructor does
        ''' not limit how many coordinators a span of dates can have.
        ''' </summary>
        Public Sub New(id As Integer, idUtilizador As Integer, inicio As Date, termo As Date, isCoordenador As Boolean)
            Me.Id = id
            Me.IDUtilizador = idUtilizador
            Me.Inicio = inicio
            Me.Termo = termo
            Me.IsCoordenador = isCoordenador
        End Sub
    End Class

    ''' <summary>A student flagged for support in a school year, by a teacher.</summary>
    Public Class DL54_Sinalizacao
        Inherits OrmBase

        Public Property IdAluno As Integer
        Public Property AnoLetivo As Integer
        Public Property Data As Date
        Public Property IdProfessor As Integer
        Public Property IdUtilizador As Integer

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Both idProfessor and idUtilizador are stored unchecked and independently, and neither is
        ''' derived from the other here.
        ''' </summary>
        Public Sub New(id As Integer, idAluno As Integer, anoLetivo As Integer, data As Date, idProfessor As Integer, idUtilizador As Integer)
            Me.Id = id
            Me.IdAluno = idAluno
            Me.AnoLetivo = anoLetivo
            Me.Data = data
            Me.IdProfessor = idProfessor
            Me.IdUtilizador = idUtilizador
        End Sub
    End Class

    ''' <summary>The support process opened on a flag, with the plans it has (RTP, PEI, PIT).</summary>
    Public Class DL54_Processo
        Inherits OrmBase

        Public Property IdSinalizacao As Integer
        Public Property IdAluno As Integer
        Public Property AnoLetivo As Integer
        Public Property Ativo As Boolean
        Public Property NSE As Boolean
        Public Property RTP As Boolean
        Public Property PEI As Boolean
        Public Property PIT As Boolean
        Public Property Homologacao As Date?
        ''' <summary>
        ''' Because this is nullable, Nothing is distinct from False and every read must handle
        ''' three states. RTPAprovadoPorEEData is nullable too, and nothing in this class keeps the
        ''' flag and its date in step.
        ''' </summary>
        Public Property RTPAprovadoPorEE As Boolean?
        Public Property RTPAprovadoPorEEData As Date?
        Public Property RTP_ReduzTurma As Boolean
        Public Property Fundamentacao As String
        Public Property IneficienciaMedidas As String
        Public Property EstrategiasDificuldades As String

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Sets only the process's identity and Ativo. NSE, RTP, PEI, PIT and RTP_ReduzTurma stay
        ''' False, Homologacao and both RTPAprovadoPorEE fields stay Nothing, and the three text
        ''' fields stay Nothing until set one by one.
        ''' </summary>
        Public Sub New(id As Integer, idSinalizacao As Integer, idAluno As Integer, anoLetivo As Integer, ativo As Boolean)
            Me.Id = id
            Me.IdSinalizacao = idSinalizacao
            Me.IdAluno = idAluno
            Me.AnoLetivo = anoLetivo
            Me.Ativo = ativo
        End Sub
    End Class

    ''' <summary>A measure proposed or decided in a process.</summary>
    Public Class DL54_ProcessoMedidas
        Inherits OrmBase

        ''' <summary>
        ''' DL54_ProcessoMedidas declares no constructor, so only the implicit parameterless one
        ''' exists. Proposta and Decidida are independent flags, and nothing here stops Decidida
        ''' from being True while Proposta is False.
        ''' </summary>
        Public Property IdProcesso As Integer
        Public Property IdMedida As Integer
        Public Property Proposta As Boolean
        Public Property Decidida As Boolean
        Public Property Fundamentacao As String
    End Class

    ''' <summary>A person responsible in a process, by kind (IdTipo).</summary>
    Public Class DL54_Responsavel
        Inherits OrmBase

        Public Property IdTipo As Integer
        Public Property IdProcesso As Integer
        Public Property Nome As String
        Public Property Funcao As String
        Public Property IdUtilizador As Integer

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Stores the arguments as given. Nome and Funcao are free text kept beside IdUtilizador,
        ''' and this constructor does not fill them from it.
        ''' </summary>
        Public Sub New(id As Integer, idTipo As Integer, idProcesso As Integer, nome As String, funcao As String, idUtilizador As Integer)
            Me.Id = id
            Me.IdTipo = idTipo
            Me.IdProcesso = idProcesso
            Me.Nome = nome
            Me.Funcao = funcao
            Me.IdUtilizador = idUtilizador
        End Sub
    End Class

    ''' <summary>A work placement planned in a process.</summary>
    Public Class DL54_Estagio
        Inherits OrmBase

        Public Property IdProcesso As Integer
        Public Property Local As String
        Public Property Atividades As String
        Public Property Competencias As String
        Public Property Calendarizacao As String
        Public Property Responsavel As String

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Each of the five text arguments is stored as given, Nothing included. The constructor
        ''' does not check idProcesso against any process.
        ''' </summary>
        Public Sub New(id As Integer, idProcesso As Integer, local As String, atividades As String, competencias As String, calendarizacao As String, responsavel As String)
            Me.Id = id
            Me.IdProcesso = idProcesso
            Me.Local = local
            Me.Atividades = atividades
            Me.Competencias = competencias
            Me.Calendarizacao = calendarizacao
            Me.Responsavel = responsavel
        End Sub
    End Class

End Namespace
