' Holds one file belonging to an IdPortfolioAluno: its own ID, a name, a description and the file
' contents as a byte array, all set by the constructor and replaceable through properties.
Namespace DALDTOs
Public Class DtoFicheirosPortfolioAluno

    Private _IdFicheiroPortfolioAluno As Integer
    Private _IdPortfolioAluno As Integer
    Private _Nome_Ficheiro As String
    Private _Descricao_Ficheiro As String
    ''' <summary>
    ''' Keeps the array reference it receives rather than a copy, and is Nothing if the caller
    ''' passed Nothing.
    ''' </summary>
    Private _Ficheiro As Byte()

    Public Property IdFicheiroPortfolioAluno As Integer
        Get
            Return _IdFicheiroPortfolioAluno
        End Get
        Set(value As Integer)
            _IdFicheiroPortfolioAluno = value
        End Set
    End Property

    Public Property IdPortfolioAluno As Integer
        Get
            Return _IdPortfolioAluno
        End Get
        Set(value As Integer)
            _IdPortfolioAluno = value
        End Set
    End Property

    Public Property Nome_Ficheiro As String
        Get
            Return _Nome_Ficheiro
        End Get
        Set(value As String)
            _Nome_Ficheiro = value
        End Set
    End Property

    Public Property Descricao_Ficheiro As String
        Get
            Return _Descricao_Ficheiro
        End Get
        Set(value As String)
            _Descricao_Ficheiro = value
        End Set
    End Property

    ''' <summary>
    ''' Returns that same array, so writing to its elements through the returned value changes the
    ''' bytes this instance holds. Assigning a new array through the setter replaces the reference.
    ''' </summary>
    Public Property Ficheiro As Byte()
        Get
            Return _Ficheiro
        End Get
        Set(value As Byte())
            _Ficheiro = value
        End Set
    End Property

    Public Sub New(ByVal PKicheiroPortfolioAluno As Integer, ByVal FKPortfolioAluno As Integer, ByVal NomeFicheiro As String, ByVal DescricaoFicheiro As String,
                   ByVal FicheiroBinario As Byte())
        _IdFicheiroPortfolioAluno = PKicheiroPortfolioAluno
        _IdPortfolioAluno = FKPortfolioAluno
        _Nome_Ficheiro = NomeFicheiro
        _Descricao_Ficheiro = DescricaoFicheiro
        _Ficheiro = FicheiroBinario
    End Sub
End Class
End Namespace
