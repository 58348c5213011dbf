' Carries the details of one office holder: the kind of post, the post itself, the holder's name
' and sex, address, phone, fax and email contacts, and the start and end dates of the term. The
' class only stores values. Every field is set in the constructor and can be replaced later
' through its property, with no check on format or on how the two dates relate.
Namespace DALDTOsSASE
Public Class DTOCargo


#Region "Variable Declarations"
    Private _TipoCargo As String
    Private _Cargo As String
    Private _NomeResponsavel As String
    Private _Sexo As String
    Private _Morada As String
    Private _CP1 As String
    Private _CP2 As String
    Private _Localidade As String
    ''' <summary>
    ''' Exposed through the property named Telefone, not Telefone1, while the second number keeps
    ''' the matching name Telefone2.
    ''' </summary>
    Private _Telefone1 As String
    Private _Telefone2 As String
    Private _Fax As String
    Private _Email As String
    ''' <summary>
    ''' Date is a value type, so these two fields can never be Nothing. Because the constructor
    ''' demands both, a term with no end date still needs some date value from the caller.
    ''' </summary>
    Private _InicioCargo As Date
    Private _TermoCargo As Date

#End Region

    Public Property TipoCargo() As String
        Get
            Return _TipoCargo
        End Get
        Set(ByVal value As String)
            _TipoCargo = value
        End Set
    End Property
    Public Property Cargo() As String
        Get
            Return _Cargo
        End Get
        Set(ByVal value As String)
            _Cargo = value
        End Set
    End Property

    Public Property NomeResponsavel() As String
        Get
            Return _NomeResponsavel
        End Get
        Set(ByVal value As String)
            _NomeResponsavel = value
        End Set
    End Property

    Public Property Sexo() As String
        Get
            Return _Sexo
        End Get
        Set(ByVal value As String)
            _Sexo = value
        End Set
    End Property

    Public Property Morada() As String
        Get
            Return _Morada
        End Get
        Set(ByVal value As String)
            _Morada = value
        End Set
    End Property

    Public Property CP1() As String
        Get
            Return _CP1
        End Get
        Set(ByVal value As String)
            _CP1 = value
        End Set
    End Property

    Public Property CP2() As String
        Get
            Return _CP2
        End Get
        Set(ByVal value As String)
            _CP2 = value
        End Set
    End Property

    Public Property Localidade() As String
        Get
            Return _Localidade
        End Get
        Set(ByVal value As String)
            _Localidade = value
        End Set
    End Property

    Public Property Telefone() As String
        Get
            Return _Telefone1
        End Get
        Set(ByVal value As String)
            _Telefone1 = value
        End Set
    End Property

    Public Property Telefone2() As String
        Get
            Return _Telefone2
        End Get
        Set(ByVal value As String)
            _Telefone2 = value
        End Set
    End Property

    Public Property Fax() As String
        Get
            Return _Fax
        End Get
        Set(ByVal value As String)
            _Fax = value
        End Set
    End Property

    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal value As String)
            _Email = value
        End Set
    End Property
    Public Property InicioCargo() As Date
        Get
            Return _InicioCargo
        End Get
        Set(ByVal value As Date)
            _InicioCargo = value
        End Set
    End Property

    Public Property TermoCargo() As Date
        Get
            Return _TermoCargo
        End Get
        Set(ByVal value As Date)
            _TermoCargo = value
        End Set
    End Property

    ''' <summary>
    ''' Fourteen positional arguments, the first twelve all String. Swapping two neighbours, for
    ''' example telefone1 and fax, still compiles and silently stores each value in the wrong field.
    ''' telefone2 has no ByVal keyword but is still passed by value, since that is the Visual Basic
    ''' default.
    ''' </summary>
    Public Sub New(ByVal tipocargo As String, ByVal cargo As String, ByVal nomeresponsavel As String, ByVal sexo As String, ByVal morada As String, ByVal cp1 As String, ByVal cp2 As String, ByVal localidade As String, _
                   ByVal telefone1 As String, telefone2 As String, ByVal fax As String, ByVal email As String, ByVal inicioc As Date, ByVal termoc As Date)
        _TipoCargo = tipocargo
        _Cargo = cargo
        _NomeResponsavel = nomeresponsavel
        _Sexo = sexo
        _Morada = morada
        _CP1 = cp1
        _CP2 = cp2
        _Localidade = localidade
        ' telefone1 lands in the field that the Telefone property reads.
        _Telefone1 = telefone1
        _Telefone2 = telefone2
        _Fax = fax
        _Email = email
        _InicioCargo = inicioc
        _TermoCargo = termoc
    End Sub

End Class
End Namespace
