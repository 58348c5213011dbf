' Holds one read-only record: two integers for order and process, a name, an integer age, and Ano
' and Resultado as text. Each value sits in a private field that only the constructor writes, so
' the object cannot change after it is built and callers read it through Get-only properties.
Namespace DALDTOs
Public Class DTOEB133
#Region "Propriedades"

    Private _NumOrdem As Integer
    Private _NumProcesso As Integer
    Private _Nome As String
    Private _Idade As Integer
    Private _Ano As String
    Private _Resultado As String


    Public ReadOnly Property NumOrdem As Integer
        Get
            Return _NumOrdem
        End Get
    End Property

    Public ReadOnly Property NumProcesso As Integer
        Get
            Return _NumProcesso
        End Get
    End Property

    Public ReadOnly Property Nome As String
        Get
            Return _Nome
        End Get
    End Property

    Public ReadOnly Property Idade As Integer
        Get
            Return _Idade
        End Get
    End Property

    Public ReadOnly Property Ano As String
        Get
            Return _Ano
        End Get
    End Property

    Public ReadOnly Property Resultado As String
        Get
            Return _Resultado
        End Get
    End Property

#End Region 'Propriedades

#Region "Construtor"

    ''' <summary>
    ''' Arguments are taken in field order and stored as given, with no range or null checks, so a
    ''' Nothing nome or resultado stays Nothing.
    ''' </summary>
    Public Sub New(ByVal numOrdem As Integer, ByVal numProcesso As Integer, ByVal nome As String, ByVal idade As Integer, ByVal ano As String, ByVal resultado As String)
        _NumOrdem = numOrdem
        _NumProcesso = numProcesso
        _Nome = nome
        _Idade = idade
        _Ano = ano
        _Resultado = resultado
    End Sub

#End Region 'Construtor

End Class
End Namespace
