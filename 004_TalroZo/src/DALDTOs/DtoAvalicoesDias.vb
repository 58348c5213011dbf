' Pairs a key and a short string with a month and a day kept as separate integers, each behind a
' plain get-and-set property. Nothing checks that month and day form a real calendar day, so a day
' of 40 is stored as given.
Namespace DALDTOs
Public Class DtoAvalicoesDias


    Private _IdAvaliacao As Integer
    Private _Sigla As String
    Private _Mes As Integer
    Private _Dia As Integer

    Public Property IdAvaliacao() As Integer
        Get
            Return _IdAvaliacao
        End Get
        Set(ByVal value As Integer)
            _IdAvaliacao = value
        End Set
    End Property


    Public Property Mes() As Integer
        Get
            Return _Mes
        End Get
        Set(ByVal value As Integer)
            _Mes = value
        End Set
    End Property


    Public Property Dia() As Integer
        Get
            Return _Dia
        End Get
        Set(ByVal value As Integer)
            _Dia = value
        End Set
    End Property


    Public Property Sigla() As String
        Get
            Return _Sigla
        End Get
        Set(ByVal value As String)
            _Sigla = value
        End Set
    End Property


    ''' <summary>
    ''' dia is taken before mes, the reverse of the property order, and both are Integer, so a swap
    ''' compiles.
    ''' </summary>
    Public Sub New(idAvaliaccao As Integer, dia As Integer, mes As Integer, sigla As String)
        Me._IdAvaliacao = idAvaliaccao
        Me._Sigla = sigla
        Me._Mes = mes
        Me._Dia = dia

    End Sub
End Class

End Namespace
