' Groups three DTOItemBalancoMercadoria entries, one each for Refeitorio, Bufete and Papelaria,
' into a single object. The constructor stores the three references as given, with no null checks
' or copying, so changes made through the caller's references show up here too.
Imports InovarDAL.II_ItemsDicionarioReceita

Namespace DALDTOsSASE
Public Class DTOBalancoMercadorias

    Private _Refeitorio As DTOItemBalancoMercadoria
    Private _Bufete As DTOItemBalancoMercadoria
    Private _Papelaria As DTOItemBalancoMercadoria

    Public Property Refeitorio() As DTOItemBalancoMercadoria
        Get
            Return _Refeitorio
        End Get

        Set(ByVal value As DTOItemBalancoMercadoria)
            _Refeitorio = value
        End Set
    End Property

    Public Property Bufete() As DTOItemBalancoMercadoria
        Get
            Return _Bufete
        End Get

        Set(ByVal value As DTOItemBalancoMercadoria)
            _Bufete = value
        End Set
    End Property

    Public Property Papelaria() As DTOItemBalancoMercadoria
        Get
            Return _Papelaria
        End Get

        Set(ByVal value As DTOItemBalancoMercadoria)
            _Papelaria = value
        End Set
    End Property


    ''' <summary>
    ''' Argument order is refeitorio, bufete, papelaria; all three share one type, so a swap is not
    ''' caught by the compiler.
    ''' </summary>
    Public Sub New(ByVal refeitorio As DTOItemBalancoMercadoria, ByVal bufete As DTOItemBalancoMercadoria, ByVal papelaria As DTOItemBalancoMercadoria)
        _Refeitorio = refeitorio
        _Bufete = bufete
        _Papelaria = papelaria
    End Sub

End Class
End Namespace
