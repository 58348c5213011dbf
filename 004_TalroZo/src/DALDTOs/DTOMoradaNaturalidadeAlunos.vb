' Pairs a student's birthplace with their residence. Both are built on a shared base class holding
' parish, municipality and district, each as a key, a code and a name. The outer object only
' exposes the two parts read-only, but their inherited and own properties stay settable. The
' birthplace part adds country data and a computed foreign flag.
Namespace DALDTOs
''' <summary>
''' The constructor fixes both references, and no setter exists to replace them. Changes made
''' through the inner objects' setters still show through these getters, because the same instances
''' are returned.
''' </summary>
Public Class DTOMoradaNaturalidadeAluno
    Private _Naturalidade As DTOMoradaNaturalidadeAluno_Naturalidade
    Private _Residencia As DTOMoradaNaturalidadeAluno_Residencia

    Public ReadOnly Property Naturalidade As DTOMoradaNaturalidadeAluno_Naturalidade
        Get
            Return _Naturalidade
        End Get
    End Property

    Public ReadOnly Property Residencia As DTOMoradaNaturalidadeAluno_Residencia
        Get
            Return _Residencia
        End Get
    End Property

    ''' <summary>
    ''' The arguments are stored as passed, with no Nothing check, so a missing part simply reads
    ''' back as Nothing.
    ''' </summary>
    Public Sub New(naturalidade As DTOMoradaNaturalidadeAluno_Naturalidade, residencia As DTOMoradaNaturalidadeAluno_Residencia)
        Me._Naturalidade = naturalidade
        Me._Residencia = residencia
    End Sub

End Class

''' <summary>
''' The base for both location parts. It keeps a primary key, a numeric code and a name for each of
''' the three administrative levels: parish, municipality and district.
''' </summary>
Public Class DTOMoradaNaturalidadeAluno_Comum
    Private _PK_Freguesia As Integer
    Private _Cod_Freguesia As Integer
    Private _Freguesia As String
    Private _PK_Concelho As Integer
    Private _Cod_Concelho As Integer
    Private _Concelho As String
    Private _PK_Distrito As Integer
    Private _Cod_Distrito As Integer
    Private _Distrito As String

    Public Property PK_Freguesia As Integer
        Get
            Return _PK_Freguesia
        End Get
        Set(value As Integer)
            _PK_Freguesia = value
        End Set
    End Property

    Public Property Cod_Freguesia As Integer
        Get
            Return _Cod_Freguesia
        End Get
        Set(value As Integer)
            _Cod_Freguesia = value
        End Set
    End Property

    Public Property Freguesia As String
        Get
            Return _Freguesia
        End Get
        Set(value As String)
            _Freguesia = value
        End Set
    End Property

    Public Property PK_Concelho As Integer
        Get
            Return _PK_Concelho
        End Get
        Set(value As Integer)
            _PK_Concelho = value
        End Set
    End Property

    Public Property Cod_Concelho As Integer
        Get
            Return _Cod_Concelho
        End Get
        Set(value As Integer)
            _Cod_Concelho = value
        End Set
    End Property

    Public Property Concelho As String
        Get
            Return _Concelho
        End Get
        Set(value As String)
            _Concelho = value
        End Set
    End Property

    Public Property PK_Distrito As Integer
        Get
            Return _PK_Distrito
        End Get
        Set(value As Integer)
            _PK_Distrito = value
        End Set
    End Property

    Public Property Cod_Distrito As Integer
        Get
            Return _Cod_Distrito
        End Get
        Set(value As Integer)
            _Cod_Distrito = value
        End Set
    End Property

    Public Property Distrito As String
        Get
            Return _Distrito
        End Get
        Set(value As String)
            _Distrito = value
        End Set
    End Property

    ''' <summary>
    ''' The parameters run from parish to district, each level as key, code, name. The assignments
    ''' below follow a different order, but each parameter lands only in its own field.
    ''' </summary>
    Public Sub New(pkFreguesia As Integer, codFreguesia As Integer, freguesia As String, pkConcelho As Integer, codConcelho As Integer, _
                   concelho As String, pkDistrito As Integer, codDistrito As Integer, distrito As String)
        Me._Cod_Concelho = codConcelho
        Me._Cod_Distrito = codDistrito
        Me._Cod_Freguesia = codFreguesia
        Me._Concelho = concelho
        Me._Distrito = distrito
        Me._Freguesia = freguesia
        Me._PK_Concelho = pkConcelho
        Me._PK_Distrito = pkDistrito
        Me._PK_Freguesia = pkFreguesia
    End Sub
End Class

''' <summary>
''' Adds birthplace identifiers and a country id and name on top of the shared location fields.
''' </summary>
Public Class DTOMoradaNaturalidadeAluno_Naturalidade
    Inherits DTOMoradaNaturalidadeAluno_Comum

    Private _ID_Naturalidade As Integer
    Private _ID_NaturalidadePais As Integer
    Private _NaturalidadePais As String

    Public Property ID_Naturalidade As Integer
        Get
            Return _ID_Naturalidade
        End Get
        Set(value As Integer)
            _ID_Naturalidade = value
        End Set
    End Property

    Public Property ID_NaturalidadePais As Integer
        Get
            Return _ID_NaturalidadePais
        End Get
        Set(value As Integer)
            _ID_NaturalidadePais = value
        End Set
    End Property
    Public Property NaturalidadePais As String
        Get
            Return _NaturalidadePais
        End Get
        Set(value As String)
            _NaturalidadePais = value
        End Set
    End Property

    ''' <summary>
    ''' By De Morgan, the first part is true when Cod_Distrito = 99 or Cod_Concelho = 9901; the
    ''' OrElse adds Cod_Freguesia = 990101. So any one of the three matching makes the result true.
    ''' For example, codes 11/1106/110601 give False, while 13/9901/x gives True. The value is
    ''' recomputed on every read from the current codes.
    ''' </summary>
    Public ReadOnly Property Estrangeiro As Boolean
        Get
            Return Not (Me.Cod_Distrito <> 99 AndAlso Me.Cod_Concelho <> 9901) OrElse Me.Cod_Freguesia = 990101
        End Get
    End Property

    ''' <summary>
    ''' The three birthplace-specific values come first, followed by the nine shared location values
    ''' in base-constructor order. MyBase.New must be the first statement, so the shared fields are
    ''' set before the birthplace fields.
    ''' </summary>
    Public Sub New(idNaturalidade As Integer, idNaturalidadePais As Integer, naturalidadePais As String, pkFreguesia As Integer, codFreguesia As Integer, freguesia As String, pkConcelho As Integer, codConcelho As Integer, _
                   concelho As String, pkDistrito As Integer, codDistrito As Integer, distrito As String)
        MyBase.New(pkFreguesia, codFreguesia, freguesia, pkConcelho, codConcelho, _
                   concelho, pkDistrito, codDistrito, distrito)
        _ID_Naturalidade = idNaturalidade
        _ID_NaturalidadePais = idNaturalidadePais
        _NaturalidadePais = naturalidadePais
    End Sub

End Class

''' <summary>
''' The residence counterpart adds only ID_Freguesia_Residencia. Nothing here ties it to the
''' inherited PK_Freguesia, so the two can hold different numbers.
''' </summary>
Public Class DTOMoradaNaturalidadeAluno_Residencia
    Inherits DTOMoradaNaturalidadeAluno_Comum

    Private _ID_Freguesia_Residencia As Integer

    Public Property ID_Freguesia_Residencia As Integer
        Get
            Return _ID_Freguesia_Residencia
        End Get
        Set(value As Integer)
            _ID_Freguesia_Residencia = value
        End Set
    End Property

    ''' <summary>
    ''' The residence-specific id comes first, and the remaining nine arguments are forwarded
    ''' unchanged to the base constructor.
    ''' </summary>
    Public Sub New(idFreguesiaResidencia As Integer, pkFreguesia As Integer, codFreguesia As Integer, freguesia As String, pkConcelho As Integer, codConcelho As Integer, _
                   concelho As String, pkDistrito As Integer, codDistrito As Integer, distrito As String)
        MyBase.New(pkFreguesia, codFreguesia, freguesia, pkConcelho, codConcelho, _
                   concelho, pkDistrito, codDistrito, distrito)
        Me._ID_Freguesia_Residencia = idFreguesiaResidencia
    End Sub

End Class
End Namespace
