' Holds the path, file name and description of a file to be saved. The constructor sets all three
' values, and each can be changed later through its property.
Namespace DALDTOs
    Public Class DTOAnexosParaGravar
        Private _Caminho As String
        Private _NomeFicheiro As String
        Private _Descricao As String

        Public Property Caminho As String
            Get
                Return _Caminho
            End Get

            Set(value As String)
                _Caminho = value
            End Set
        End Property

        Public Property NomeFicheiro As String
            Get
                Return _NomeFicheiro
            End Get
            Set(value As String)
                _NomeFicheiro = value
            End Set
        End Property

        ''' <summary>
        ''' The plural property name Descricoes reads and writes the single _Descricao field.
        ''' </summary>
        Public Property Descricoes As String
            Get
                Return _Descricao
            End Get
            Set(value As String)
                _Descricao = value
            End Set
        End Property

        Public Sub New(ByVal caminhoFicheiro As String, ByVal nome As String, ByVal descricaoFicheiro As String)
            _Caminho = caminhoFicheiro
            _NomeFicheiro = nome
            _Descricao = descricaoFicheiro

        End Sub


    End Class
End Namespace
