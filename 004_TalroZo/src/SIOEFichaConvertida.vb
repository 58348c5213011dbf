''' <summary>
''' Holds one record's conversion result: the source data, the produced FichaTrabalhador, and lists
''' of errors, warnings and field conversions. The identity properties read through Origem, so it
''' must be set before they are used.
''' </summary>
Public Class SIOEFichaConvertida

    Public Property Origem As DadosSIOE

    Public Property Ficha As SIOEPrivateWebService.FichaTrabalhador

    Public Property Erros As List(Of String) = New List(Of String)()

    Public Property Avisos As List(Of String) = New List(Of String)()

    Public Property Conversoes As List(Of SIOEConversaoCampo) = New List(Of SIOEConversaoCampo)()

    ''' <summary>
    ''' Computed on each read, so adding any error blocks the record; warnings never do.
    ''' </summary>
    Public ReadOnly Property Bloqueada() As Boolean
        Get
            Return Erros.Any
        End Get
    End Property

    Public ReadOnly Property IdPessoal As Integer
        Get
            Return Origem.IdPessoal
        End Get
    End Property

    Public ReadOnly Property NIF As String
        Get
            Return Origem.Trabalhador.Dados.GetNIF()
        End Get
    End Property

    Public ReadOnly Property Nome As String
        Get
            Return Origem.Trabalhador.Dados.Nome
        End Get
    End Property

End Class
