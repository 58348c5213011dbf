' Pairs a Nacionalidade key with its name, and both properties pass straight through to their
' fields. With no parameterless constructor, every instance needs both values.
Namespace DALDTOs
    Public Class DTONacionalidade
        Private _PK_Nacionalidade As Integer
        Private _Nacionalidade As String

        ''' <summary>
        ''' PK_Nacionalidade
        ''' </summary>
        ''' <returns>Identificador do registo</returns>
        Public Property PK_Nacionalidade() As Integer
            Get
                Return _PK_Nacionalidade
            End Get
            Set(ByVal value As Integer)
                _PK_Nacionalidade = value
            End Set
        End Property

        ''' <summary>
        ''' Nacionalidade
        ''' </summary>
        ''' <returns>Nome da Nacionalidade</returns>
        Public Property Nacionalidade() As String
            Get
                Return _Nacionalidade
            End Get
            Set(ByVal value As String)
                _Nacionalidade = value
            End Set
        End Property

        ''' <summary>
        ''' Construtor
        ''' </summary>
        Public Sub New(ByVal PKNacionalidade As Integer, ByVal NomeNacionalidade As String)
            ' The constructor writes the fields directly and never runs the setters. The name is
            ' stored as given, including Nothing.
            _PK_Nacionalidade = PKNacionalidade
            _Nacionalidade = NomeNacionalidade
        End Sub

    End Class
End Namespace
