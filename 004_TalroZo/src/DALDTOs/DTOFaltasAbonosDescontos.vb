' Describes one absence, allowance or deduction type: an id, a foreign key to an absence record, a
' name, a letter code and three flags for meal allowance, fixed pay and working days. Each public
' property is named with a leading underscore and backed by a double-underscore field, and it
' reads and writes that field directly. The single constructor takes all seven values, so there is
' no way to create an empty instance and fill it later.
Namespace DALDTOs
    Public Class DTOFaltasAbonosDescontos

        Public Property _Id() As Integer
            Get
                Return __Id
            End Get
            Set(ByVal value As Integer)
                __Id = value
            End Set
        End Property
        Private __Id As Integer

        ''' <summary>
        ''' Foreign key to an absence record; it is passed as the last constructor argument even
        ''' though it is the second property.
        ''' </summary>
        Public Property _FkFalta() As Integer
            Get
                Return __FkFalta
            End Get
            Set(ByVal value As Integer)
                __FkFalta = value
            End Set
        End Property
        Private __FkFalta As Integer

        Public Property _Designacao() As String
            Get
                Return __Designacao
            End Get
            Set(ByVal value As String)
                __Designacao = value
            End Set
        End Property
        Private __Designacao As String

        Public Property _SubRefeicao() As Boolean
            Get
                Return __SubRefeicao
            End Get
            Set(ByVal value As Boolean)
                __SubRefeicao = value
            End Set
        End Property
        Private __SubRefeicao As Boolean

        Public Property _RemunFixas() As Boolean
            Get
                Return __RemunFixas
            End Get
            Set(ByVal value As Boolean)
                __RemunFixas = value
            End Set
        End Property
        Private __RemunFixas As Boolean

        ''' <summary>
        ''' Letter code kept as a String, so a multi-character or empty value is accepted.
        ''' </summary>
        Public Property _Letra() As String
            Get
                Return __Letra
            End Get
            Set(ByVal value As String)
                __Letra = value
            End Set
        End Property
        Private __Letra As String

        ''' <summary>
        ''' The three Boolean flags are independent of each other; nothing here enforces any
        ''' combination.
        ''' </summary>
        Public Property _DiasUteis() As Boolean
            Get
                Return __DiasUteis
            End Get
            Set(ByVal value As Boolean)
                __DiasUteis = value
            End Set
        End Property
        Private __DiasUteis As Boolean

        ''' <summary>
        ''' Parameters arrive in the order ID, Designacao, Letra, SubRef, RemunFixas, DiasUteis,
        ''' FKFalta, which differs from the property order; positional callers must follow this
        ''' list, for example passing the foreign key last.
        ''' </summary>
        Public Sub New(ID As Integer, Designacao As String, Letra As String, SubRef As Boolean, RemunFixas As Boolean,
                       DiasUteis As Boolean, FKFalta As Integer)
            _Id = ID
            _FkFalta = FKFalta
            _Designacao = Designacao
            _SubRefeicao = SubRef
            _RemunFixas = RemunFixas
            _Letra = Letra
            _DiasUteis = DiasUteis


        End Sub
    End Class
End Namespace
