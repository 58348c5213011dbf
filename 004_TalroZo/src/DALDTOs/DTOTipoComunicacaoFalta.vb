' Holds an id, a description and an active flag, and offers only a three-argument constructor, so
' every instance is created with all three values supplied.
Namespace DALDTOs
Public Class DTOTipoComunicacaoFalta

    Private __PkTipoComunicacaoFalta As Integer
    Private __Descricao As String
    Private __Ativo  As Boolean

    Public Property _PkTipoComunicacaoFalta As Integer
        Get
            Return __PkTipoComunicacaoFalta
        End Get
        Set(value As Integer)
            __PkTipoComunicacaoFalta = value
        End Set
    End Property

    Public Property _Descricao As String
        Get
            Return __Descricao
        End Get
        Set(value As String)
            __Descricao = value
        End Set
    End Property

    Public Property _Ativo As Boolean
        Get
            Return __Ativo
        End Get
        Set(value As Boolean)
            __Ativo = value
        End Set
    End Property

    ''' <summary>
    ''' Assigns through the properties rather than the fields, so any logic later added to the
    ''' setters also runs at construction.
    ''' </summary>
    Public Sub New(PkTipoComunicacaoFalta As Integer, Descricao As String, Ativo As Boolean)
        _PkTipoComunicacaoFalta = PkTipoComunicacaoFalta
        _Descricao = Descricao
        _Ativo = Ativo
    End Sub
End Class
End Namespace
