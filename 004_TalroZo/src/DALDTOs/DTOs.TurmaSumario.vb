' Defines plain data carriers with no logic of their own. Each is filled through a positional
' constructor, and its values stay writable through read-write properties afterwards. Nothing is
' validated, so nulls, empty text and out-of-range numbers are stored as given. Dates travel as
' strings in the first two carriers but as Date values in the summary carrier, so conversion
' happens wherever these objects are built or read.
Namespace DALDTOs
Public Class DTOSaveTurma

    Public Property Consulta As Boolean
    Public Property ExportaMisi As Boolean
    Public Property Nivel As Integer
    Public Property Fk_Escola As Integer
    Public Property Financiado As Boolean
    Public Property Pk_Turma As Integer
    Public Property Fk_Curso As Integer
    Public Property CodigoCursoUFCD As Integer
    Public Property LinguaEstrangeira As String
    Public Property Designacao As String
    ''' <summary>
    ''' Start and end dates are strings, so no parsing happens here and nothing checks that the end
    ''' follows the start.
    ''' </summary>
    Public Property DataInicio As String
    Public Property DataFim As String
    Public Property NomeTurma As String
    Public Property Termo As Boolean
    Public Property CodigoMISI As Integer
    Public Property AgrupamentoTurmas As Boolean
    Public Property IDTurmaExportar As Integer
    Public Property FCT As Boolean
    Public Property ValidarHorasSumario As Boolean

    ''' <summary>
    ''' Parameter order differs from declaration order, and many names change on the way in, for
    ''' example Cod_MISI to CodigoMISI, Financiamento to Financiado, idEscola to Fk_Escola and
    ''' disponivelConsulta to Consulta. With 19 positional arguments and runs of same-typed Booleans
    ''' and Integers, swapping two neighbours still compiles, so named arguments make calls safer.
    ''' </summary>
    Public Sub New(Pk_Turma As Integer, Fk_Curso As Integer, CodigoCursoUFCD As Integer, LinguaEstrangeira As String, Designacao As String, DataInicio As String, DataFim As String, NomeTurma As String, Termo As Boolean, Cod_MISI As Integer, Financiamento As Boolean, idEscola As Integer, nivelUFCD As Integer, expMISI As Boolean, agrupado As Boolean, idTurmaExp As Integer, disponivelConsulta As Boolean, temfct As Boolean, valHorasSumario As Boolean)
        Consulta = disponivelConsulta
        AgrupamentoTurmas = agrupado
        IDTurmaExportar = idTurmaExp
        ExportaMisi = expMISI
        Me.Pk_Turma = Pk_Turma
        Me.Fk_Curso = Fk_Curso
        Me.CodigoCursoUFCD = CodigoCursoUFCD
        Me.LinguaEstrangeira = LinguaEstrangeira
        Me.Designacao = Designacao
        Me.DataInicio = DataInicio
        Me.DataFim = DataFim
        Me.NomeTurma = NomeTurma
        Me.Termo = Termo
        CodigoMISI = Cod_MISI
        Me.Financiado = Financiamento
        Me.Fk_Escola = idEscola
        Me.Nivel = nivelUFCD
        FCT = temfct
        Me.ValidarHorasSumario = valHorasSumario
    End Sub

End Class

''' <summary>
''' Explicit backing fields behave like auto-properties here, because every accessor simply passes
''' the value through.
''' </summary>
Public Class DTOProfessorModulo

    Private _Pk_ProfessorModulo As Integer
    Private _Inicio As String
    Private _Fim As String
    Private _Activo As Boolean
    Private _Docente As String
    Private _Fk_Professor As Integer

    Public Property Fk_Professor() As Integer
        Get
            Return _Fk_Professor
        End Get
        Set(ByVal value As Integer)
            _Fk_Professor = value
        End Set
    End Property

    Public Property Pk_ProfessorModulo() As Integer
        Get
            Return _Pk_ProfessorModulo
        End Get
        Set(ByVal value As Integer)
            _Pk_ProfessorModulo = value
        End Set
    End Property

    Public Property Docente() As String
        Get
            Return _Docente
        End Get
        Set(ByVal value As String)
            _Docente = value
        End Set
    End Property

    ''' <summary>
    ''' Inicio and Fim are text, with no format or ordering enforced.
    ''' </summary>
    Public Property Inicio() As String
        Get
            Return _Inicio
        End Get
        Set(ByVal value As String)
            _Inicio = value
        End Set
    End Property

    Public Property Fim() As String
        Get
            Return _Fim
        End Get
        Set(ByVal value As String)
            _Fim = value
        End Set
    End Property

    Public Property Activo() As Boolean
        Get
            Return _Activo
        End Get
        Set(ByVal value As Boolean)
            _Activo = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the backing fields directly rather than going through the setters, so any logic later
    ''' added to a setter would not run during construction.
    ''' </summary>
    Public Sub New(Pk_ProfessorModulo As Integer, Docente As String, Inicio As String, Fim As String, Activo As Boolean, Fk_Professor As Integer)
        Me._Pk_ProfessorModulo = Pk_ProfessorModulo
        Me._Docente = Docente
        Me._Inicio = Inicio
        Me._Fim = Fim
        Me._Activo = Activo
        Me._Fk_Professor = Fk_Professor
    End Sub

End Class

Public Class DTOSumario

    Public Property NomeProfessor As String
    Public Property NumSumario As Integer
    Public Property Pk_Sumario As Integer
    Public Property Fk_Modulo As Integer
    Public Property Data As Date
    ''' <summary>
    ''' HoraInicio and HoraFim are full Date values, so a time of day carries a date part. Nothing
    ''' relates them to each other or to Tempos.
    ''' </summary>
    Public Property HoraInicio As Date
    Public Property HoraFim As Date
    Public Property Tempos As Integer
    Public Property Sumario As String
    Public Property fkProfessor As Integer

    ''' <summary>
    ''' Nome fills NomeProfessor and pkProfessor fills fkProfessor. Both come last in the argument
    ''' list, unlike the property order.
    ''' </summary>
    Public Sub New(Pk_Sumario As Integer, NumSumario As Integer, Fk_Modulo As Integer, Data As Date, HoraInicio As Date, HoraFim As Date, Tempos As Integer, Sumario As String, Nome As String, pkProfessor As Integer)
        Me.fkProfessor = pkProfessor
        Me.NomeProfessor = Nome
        Me.Pk_Sumario = Pk_Sumario
        Me.NumSumario = NumSumario
        Me.Fk_Modulo = Fk_Modulo
        Me.Data = Data
        Me.HoraInicio = HoraInicio
        Me.HoraFim = HoraFim
        Me.Tempos = Tempos
        Me.Sumario = Sumario
    End Sub

End Class
End Namespace
