' Carries one row of a table keyed by category: pairs of integer counts, one pair per column
' heading, plus row totals and the staff list behind the figures. Every value arrives through the
' single constructor, which stores its arguments as given without computing or checking anything,
' so the caller that builds the row is responsible for the numbers.
Imports TalroZo.DALDTOs

Namespace DALDTOsPESSOAL
Public Class DTOBalSocialQuadro9

    Public Property PK_Categoria As Int32
    Public Property Nome_Categoria As String
    ''' <summary>
    ''' Each heading has an _M and an _F property, and the constructor takes them in that same
    ''' order, so swapping two adjacent arguments still compiles and silently moves a count into the
    ''' other column.
    ''' </summary>
    Public Property Morte_M As Int32
    Public Property Morte_F As Int32
    Public Property Caducidade_M As Int32
    Public Property Caducidade_F As Int32
    Public Property Reforma_M As Int32
    Public Property Reforma_F As Int32
    Public Property Idade_M As Int32
    Public Property Idade_F As Int32
    Public Property Conclusao_M As Int32
    Public Property Conclusao_F As Int32
    Public Property Revogacao_M As Int32
    Public Property Revogacao_F As Int32
    Public Property Resolucao_M As Int32
    Public Property Resolucao_F As Int32
    Public Property Denuncia_M As Int32
    Public Property Denuncia_F As Int32
    Public Property Despedimento_M As Int32
    Public Property Despedimento_F As Int32
    Public Property Coletivo_M As Int32
    Public Property Coletivo_F As Int32
    Public Property Extincao_M As Int32
    Public Property Extincao_F As Int32
    Public Property Mobilidade_M As Int32
    Public Property Mobilidade_F As Int32
    Public Property Cedencia_M As Int32
    Public Property Cedencia_F As Int32
    Public Property Outras_M As Int32
    Public Property Outras_F As Int32
    ''' <summary>
    ''' The totals are supplied by the caller and not summed here; with Total_M 3 and Total_F 2
    ''' passed in, Total_Total is whatever third value was passed, even if it is not 5.
    ''' </summary>
    Public Property Total_M As Int32
    Public Property Total_F As Int32
    Public Property Total_Total As Int32

    ''' <summary>
    ''' Holds the list object passed to the constructor, not a copy, so later changes to that list
    ''' are seen through this property; a Nothing argument stays Nothing.
    ''' </summary>
    Public Property Lista_Pessoal As List(Of DTODadosFuncIdentificacao)

    Public Sub New(ByVal PKCategoria As Int32, ByVal NomeCategoria As String, ByVal MorteM As Int32, ByVal MorteF As Int32, ByVal CaducidadeM As Int32,
                   ByVal CaducidadeF As Int32, ByVal ReformaM As Int32, ByVal ReformaF As Int32, ByVal IdadeM As Int32, ByVal IdadeF As Int32, ByVal ConclusaoM As Int32,
                   ByVal ConclusaoF As Int32, ByVal RevogacaoM As Int32, ByVal RevogacaoF As Int32, ByVal ResolucaoM As Int32, ByVal ResolucaoF As Int32,
                   ByVal DenunciaM As Int32, ByVal DenunciaF As Int32, ByVal DespedimentoM As Int32, ByVal DespedimentoF As Int32, ByVal ColetivoM As Int32,
                   ByVal ColetivoF As Int32, ByVal ExtincaoM As Int32, ByVal ExtincaoF As Int32, ByVal MobilidadeM As Int32, ByVal MobilidadeF As Int32,
                   ByVal CedenciaM As Int32, ByVal CedenciaF As Int32, ByVal OutrasM As Int32, ByVal OutrasF As Int32, ByVal TotalM As Int32, ByVal TotalF As Int32,
                   ByVal TotalTotal As Int32, ByVal ListaPessoal As List(Of DTODadosFuncIdentificacao))

        ' Writes the auto-property backing fields directly rather than going through the property
        ' setters.
        _PK_Categoria = PKCategoria
        _Nome_Categoria = NomeCategoria
        _Morte_M = MorteM
        _Morte_F = MorteF
        _Caducidade_M = CaducidadeM
        _Caducidade_F = CaducidadeF
        _Reforma_M = ReformaM
        _Reforma_F = ReformaF
        _Idade_M = IdadeM
        _Idade_F = IdadeF
        _Conclusao_M = ConclusaoM
        _Conclusao_F = ConclusaoF
        _Revogacao_M = RevogacaoM
        _Revogacao_F = RevogacaoF
        _Resolucao_M = ResolucaoM
        _Resolucao_F = ResolucaoF
        _Denuncia_M = DenunciaM
        _Denuncia_F = DenunciaF
        _Despedimento_M = DespedimentoM
        _Despedimento_F = DespedimentoF
        _Coletivo_M = ColetivoM
        _Coletivo_F = ColetivoF
        _Extincao_M = ExtincaoM
        _Extincao_F = ExtincaoF
        _Mobilidade_M = MobilidadeM
        _Mobilidade_F = MobilidadeF
        _Cedencia_M = CedenciaM
        _Cedencia_F = CedenciaF
        _Outras_M = OutrasM
        _Outras_F = OutrasF
        _Total_M = TotalM
        _Total_F = TotalF
        _Total_Total = TotalTotal

        _Lista_Pessoal = ListaPessoal

    End Sub

End Class

End Namespace
