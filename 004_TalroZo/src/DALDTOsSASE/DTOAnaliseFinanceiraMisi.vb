' Splits a DTOAnaliseFinanceira into two parts: a DTOMapaGlobal built from its
' AnaliseFinanceiraGlobal, and a DTODiscriminacao built from the result of
' GetAnaliseFinanceiraVerso.
Namespace DALDTOsSASE
Public Class DTOAnaliseFinanceiraMisi
    Private _MapaGlobal As DTOMapaGlobal
    Private _Discriminacao As DTODiscriminacao

    Public Property MapaGlobal() As DTOMapaGlobal
        Get
            Return _MapaGlobal
        End Get

        Set(ByVal value As DTOMapaGlobal)
            _MapaGlobal = value
        End Set
    End Property

    Public Property Discriminacao() As DTODiscriminacao
        Get
            Return _Discriminacao
        End Get
        Set(ByVal value As DTODiscriminacao)
            _Discriminacao = value
        End Set
    End Property

    ''' <summary>
    ''' The two flags reach only GetAnaliseFinanceiraVerso, so they affect Discriminacao but not
    ''' MapaGlobal; that call runs before MapaGlobal is built.
    ''' </summary>
    Public Sub New(ByVal dto As DTOAnaliseFinanceira, ByVal recalcular As Boolean, ByVal calculoRefeitorioFC As Boolean)
        Dim analiseVerso As DTOAnaliseFinanceiraVerso = dto.GetAnaliseFinanceiraVerso(recalcular, calculoRefeitorioFC)
        Me._MapaGlobal = New DTOMapaGlobal(dto.AnaliseFinanceiraGlobal)
        Me._Discriminacao = New DTODiscriminacao(analiseVerso)
    End Sub

End Class
End Namespace
