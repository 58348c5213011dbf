' Holds one new student's record as a plain data carrier: the record key, process number, identity
' document and its type, name, previous year and the Transita flag, the LEI and LEII codes, the RM
' flag with its description, three location codes, birth date and the origin school. It has no
' behaviour of its own. The single constructor fills every value at once. Each property then only
' reads or writes its stored value without any check, so callers can change any value later and
' nothing keeps the fields consistent with each other.
Namespace DALDTOs

    ''' <summary>
    ''' No validation happens anywhere in the class: null strings, zero keys or a default Date are
    ''' stored exactly as given.
    ''' </summary>
    Public Class DTONovoAluno

        Private _PK_NovoAluno As Integer
        Public Property PK_NovoAluno() As Integer
            Get
                Return _PK_NovoAluno
            End Get
            Set(ByVal value As Integer)
                _PK_NovoAluno = value
            End Set
        End Property

        Private _NProcesso As Integer
        Public Property NProcesso() As Integer
            Get
                Return _NProcesso
            End Get
            Set(ByVal value As Integer)
                _NProcesso = value
            End Set
        End Property

        Private _DocID As String
        Public Property DocID() As String
            Get
                Return _DocID
            End Get
            Set(ByVal value As String)
                _DocID = value
            End Set
        End Property

        Private _Nome As String
        Public Property Nome() As String
            Get
                Return _Nome
            End Get
            Set(ByVal value As String)
                _Nome = value
            End Set
        End Property

        Private _AnoAnterior As Integer
        Public Property AnoAnterior() As Integer
            Get
                Return _AnoAnterior
            End Get
            Set(ByVal value As Integer)
                _AnoAnterior = value
            End Set
        End Property

        Private _Transita As Boolean
        Public Property Transita() As Boolean
            Get
                Return _Transita
            End Get
            Set(ByVal value As Boolean)
                _Transita = value
            End Set
        End Property

        Private _LEI As Integer
        Public Property LEI() As Integer
            Get
                Return _LEI
            End Get
            Set(ByVal value As Integer)
                _LEI = value
            End Set
        End Property

        Private _LEII As Integer
        Public Property LEII() As Integer
            Get
                Return _LEII
            End Get
            Set(ByVal value As Integer)
                _LEII = value
            End Set
        End Property

        Private _RM As Boolean
        Public Property RM() As Boolean
            Get
                Return _RM
            End Get
            Set(ByVal value As Boolean)
                _RM = value
            End Set
        End Property

        Private _RMDesc As String
        Public Property RMDesc() As String
            Get
                Return _RMDesc
            End Get
            Set(ByVal value As String)
                _RMDesc = value
            End Set
        End Property

        ''' <summary>
        ''' Distrito, Concelho and Freguesia are three independent integers. Nothing here checks
        ''' that the concelho belongs to the distrito or the freguesia to the concelho.
        ''' </summary>
        Private _Distrito As Integer
        Public Property Distrito() As Integer
            Get
                Return _Distrito
            End Get
            Set(ByVal value As Integer)
                _Distrito = value
            End Set
        End Property

        Private _Concelho As Integer
        Public Property Concelho() As Integer
            Get
                Return _Concelho
            End Get
            Set(ByVal value As Integer)
                _Concelho = value
            End Set
        End Property

        Private _Freguesia As Integer
        Public Property Freguesia() As Integer
            Get
                Return _Freguesia
            End Get
            Set(ByVal value As Integer)
                _Freguesia = value
            End Set
        End Property

        Private _DataNascimento As Date
        Public Property DataNascimento() As Date
            Get
                Return _DataNascimento
            End Get
            Set(ByVal value As Date)
                _DataNascimento = value
            End Set
        End Property

        Private _TipoDocID As Integer
        Public Property TipoDocID() As Integer
            Get
                Return _TipoDocID
            End Get
            Set(ByVal value As Integer)
                _TipoDocID = value
            End Set
        End Property

        ''' <summary>
        ''' These two are auto-implemented, unlike the fields above. They are still filled only by
        ''' the constructor, through Me.
        ''' </summary>
        Public Property CodMisiEscolaOrigem As Integer
        Public Property NomeEscolaOrigem As String

        ''' <summary>
        ''' This is the only constructor, so every caller must pass all seventeen values. Many of
        ''' them are consecutive Integers (for example Distrito, Concelho and Freguesia), so passing
        ''' them in the wrong order still compiles and silently stores swapped values.
        ''' </summary>
        Public Sub New(ByVal PK_NovoAluno As Integer, ByVal NProcesso As Integer, ByVal DocID As String, _
                       ByVal Nome As String, ByVal AnoAnterior As Integer, ByVal Transita As Boolean, _
                       ByVal LEI As Integer, ByVal LEII As Integer, ByVal RM As Boolean, ByVal RMDesc As String, _
                       ByVal Distrito As Integer, ByVal Concelho As Integer, ByVal Freguesia As Integer, _
                       ByVal DataNascimento As Date, ByVal TipoDocID As Integer, ByVal codmisiescolaorigem As Integer, _
                       ByVal nomeescolaorigem As String)

            ' Each parameter has the same name as its property, and VB resolves the bare name to
            ' the parameter. The assignments therefore go to the underscored backing fields to
            ' reach the object's state.
            _PK_NovoAluno = PK_NovoAluno
            _NProcesso = NProcesso
            _DocID = DocID
            _Nome = Nome
            _AnoAnterior = AnoAnterior
            _Transita = Transita
            _LEI = LEI
            _LEII = LEII
            _RM = RM
            _RMDesc = RMDesc
            _Distrito = Distrito
            _Concelho = Concelho
            _Freguesia = Freguesia
            _DataNascimento = DataNascimento
            _TipoDocID = TipoDocID
            ' Me. is required here. The lowercase parameter differs from the property only in
            ' case, and VB names ignore case, so without Me. the line would assign the parameter
            ' to itself and the property would stay 0.
            Me.CodMisiEscolaOrigem = codmisiescolaorigem
            Me.NomeEscolaOrigem = nomeescolaorigem

        End Sub

    End Class

End Namespace
