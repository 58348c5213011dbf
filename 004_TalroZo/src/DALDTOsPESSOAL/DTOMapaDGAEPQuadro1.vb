' Carries one category row of a four-column count table, each column split into _M and _F
' integers, with caller-supplied totals and the staff list behind the row. The constructor only
' copies its arguments into the auto-property backing fields, in declaration order.
Imports TalroZo.DALDTOs

Namespace DALDTOsPESSOAL
Public Class DTOMapaDGAEPQuadro1

    Public Property PK_Categoria As Int32
    Public Property Nome_Categoria As String
    Public Property Nomeacao_M As Int32
    Public Property Nomeacao_F As Int32
    Public Property QuadroCit_M As Int32
    Public Property QuadroCit_F As Int32
    Public Property TermoCerto_M As Int32
    Public Property TermoCerto_F As Int32
    Public Property TermoIncerto_M As Int32
    Public Property TermoIncerto_F As Int32
    ''' <summary>
    ''' Totals are passed in, not derived: nothing here checks that Total_M equals the sum of the
    ''' four _M counts or that Total_Total equals Total_M plus Total_F.
    ''' </summary>
    Public Property Total_M As Int32
    Public Property Total_F As Int32
    Public Property Total_Total As Int32

    Public Property Lista_Pessoal As List(Of DTODadosFuncIdentificacao)

    Public Sub New(ByVal PKCategoria As Int32, ByVal NomeCategoria As String, ByVal NomeacaoM As Int32, ByVal NomeacaoF As Int32, ByVal QuadroCitM As Int32, ByVal QuadroCitF As Int32, ByVal TermoCertoM As Int32, ByVal TermoCertoF As Int32, ByVal TermoIncertoM As Int32, ByVal TermoIncertoF As Int32,
                   ByVal TotalM As Int32, ByVal TotalF As Int32, ByVal TotalTotal As Int32, ByVal ListaPessoal As List(Of DTODadosFuncIdentificacao))

        _PK_Categoria = PKCategoria
        _Nome_Categoria = NomeCategoria
        _Nomeacao_M = NomeacaoM
        _Nomeacao_F = NomeacaoF
        _QuadroCit_M = QuadroCitM
        _QuadroCit_F = QuadroCitF
        _TermoCerto_M = TermoCertoM
        _TermoCerto_F = TermoCertoF
        _TermoIncerto_M = TermoIncertoM
        _TermoIncerto_F = TermoIncertoF
        _Total_M = TotalM
        _Total_F = TotalF
        _Total_Total = TotalTotal

        ' Stores the caller's list reference itself, so the row and the caller share one list.
        _Lista_Pessoal = ListaPessoal

    End Sub

End Class

End Namespace
