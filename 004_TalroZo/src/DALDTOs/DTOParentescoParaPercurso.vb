' Plain data holder for three groups of people fields (Mae, Pai and EE), each with a name, a
' profession and a Habilitacao text, plus one Observacao text. Only the Mae and Pai groups also
' carry an integer key beside their Habilitacao text. The constructor sets all twelve values at
' once.
Namespace DALDTOs
Public Class DTOParentescoParaPercurso

    Public Property Nome_Mae As String
    Public Property Profissao_Mae As String
    Public Property Habilitacao_Mae As String
    ''' <summary>
    ''' Integer key stored beside the Habilitacao_Mae text. The EE group has no matching key
    ''' property.
    ''' </summary>
    Public Property PK_HabilitacaoMae As Integer

    Public Property Nome_Pai As String
    Public Property Profissao_Pai As String
    Public Property Habilitacao_Pai As String
    Public Property PK_HabilitacaoPai As Integer

    Public Property Nome_EE As String
    Public Property Profissao_EE As String
    Public Property Habilitacao_EE As String

    Public Property Observacao As String

    ''' <summary>
    ''' The two integer keys come last here, not in property order, so callers passing arguments by
    ''' position must follow this parameter list.
    ''' </summary>
    Public Sub New(nomeMae As String, profissaoMae As String, habilitacaoMae As String, nomePai As String, profissaoPai As String, habilitacaoPai As String, nomeEE As String, profissaoEE As String, habilitacaoEE As String, observacao As String, pkHabilitacaoMae As Integer, pkHabilitacaoPai As Integer)
        Nome_Mae = nomeMae
        Profissao_Mae = profissaoMae
        Habilitacao_Mae = habilitacaoMae
        Nome_Pai = nomePai
        Profissao_Pai = profissaoPai
        Habilitacao_Pai = habilitacaoPai
        Nome_EE = nomeEE
        Profissao_EE = profissaoEE
        Habilitacao_EE = habilitacaoEE
        ' Me. is needed because VB names are case-insensitive, so the observacao parameter hides
        ' the property of the same name.
        Me.Observacao = observacao
        PK_HabilitacaoMae = pkHabilitacaoMae
        PK_HabilitacaoPai = pkHabilitacaoPai
    End Sub
End Class
End Namespace
