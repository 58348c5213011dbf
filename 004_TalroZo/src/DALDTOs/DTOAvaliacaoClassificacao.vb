' Holds one assessment grade record and derives values from it. The comma-separated Fantasia text
' is split into a trimmed list, and FK_TipoAvaliacao selects a one-letter kind. Several checks
' combine a fixed set of PK_Avaliacao values with the qualitative kind and the Oficial flag.
Namespace DALDTOs
Public Class DTOAvaliacaoClassificacao
    Public Property PK_Avaliacao As Integer
    Public Property Activo As Boolean
    Public Property Descricao As String
    Public Property FK_Escola As Integer
    Public Property FK_TipoAvaliacao As Integer
    Public Property Positiva As Boolean
    Public Property Oficial As Boolean
    Public Property Ordem As Integer
    Public Property Valor As String
    Public Property Fantasia As String
    Public Property NotaFantasia As String

    ''' <summary>
    ''' Nothing or whitespace-only Fantasia yields an empty list, so callers can iterate without a
    ''' null check. Example: " a, b ,c" gives a, b, c, and "a,,b" keeps an empty entry between a and
    ''' b.
    ''' </summary>
    Public Function NotasFantasia() As List(Of String)
        If Me.Fantasia Is Nothing Then Return New List(Of String)
        If Me.Fantasia.Trim() = String.Empty Then Return New List(Of String)
        Dim tmp = Me.Fantasia.Split(","c).ToList()
        tmp = tmp.Select(Function(x) x.Trim()).ToList()
        Return tmp
    End Function

    ''' <summary>
    ''' An FK_TipoAvaliacao of 1 gives "N", 5 gives "Q", and any other value gives an empty string.
    ''' </summary>
    Public Function Tipo() As String
        If Me.IsQuantitative Then Return "N"
        If Me.IsQualitative Then Return "Q"
        Return String.Empty
    End Function

    ''' <summary>
    ''' True only for PK_Avaliacao 10 to 13 that are also qualitative and Oficial.
    ''' AvaliacaoQuartoAnoQualitativa and I_S_B_MB apply this same test.
    ''' </summary>
    Function Despacho_24_A_2012_6_Dez() As Boolean

        Dim conds = New Integer() {10, 11, 12, 13}.Contains(Me.PK_Avaliacao)

        Return conds AndAlso Me.IsQualitative AndAlso Me.Oficial
    End Function

    ''' <summary>
    ''' Same test for PK_Avaliacao 14 to 17, and NS_S_SB_SMB returns the identical result.
    ''' </summary>
    Function PortariaNo9_2013_de_11_de_Fevereiro_de_2013_Artigo_11o() As Boolean

        Dim conds = New Integer() {14, 15, 16, 17}.Contains(Me.PK_Avaliacao)

        Return conds AndAlso Me.IsQualitative AndAlso Me.Oficial
    End Function

    Function AvaliacaoQuartoAnoQualitativa() As Boolean
        Dim conds = New Integer() {10, 11, 12, 13}.Contains(Me.PK_Avaliacao)
        Return conds AndAlso Me.IsQualitative AndAlso Me.Oficial
    End Function

    Function I_S_B_MB() As Boolean
        Dim conds As Boolean = New Integer() {10, 11, 12, 13}.Contains(Me.PK_Avaliacao)
        Return conds AndAlso Me.IsQualitative AndAlso Me.Oficial
    End Function

    Function NS_S_SB_SMB() As Boolean
        Dim conds As Boolean = New Integer() {14, 15, 16, 17}.Contains(Me.PK_Avaliacao)
        Return conds AndAlso Me.IsQualitative AndAlso Me.Oficial
    End Function

    Function IsQuantitative() As Boolean
        Return Me.FK_TipoAvaliacao = 1
    End Function

    Function IsQualitative() As Boolean
        Return Me.FK_TipoAvaliacao = 5
    End Function

End Class
End Namespace
