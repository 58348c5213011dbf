' Lists one reference code with its referential name and its level.
Namespace DALDTOs
    Public Class DTOListagemCodigosReferenciais

        Private _CodigoReferencia As String
        Private _Referencial As String
        Private _Nivel As Integer

        ''' <summary>
        ''' The public name is CodigoRefencia, although the field is _CodigoReferencia. Anything
        ''' that binds by property name sees the shorter spelling.
        ''' </summary>
        Public Property CodigoRefencia As String
            Get
                Return _CodigoReferencia
            End Get
            Set(ByVal value As String)
                _CodigoReferencia = value
            End Set
        End Property

        Public Property Referencial As String
            Get
                Return _Referencial
            End Get
            Set(ByVal value As String)
                _Referencial = value
            End Set
        End Property

        Public Property Nivel As Integer
            Get
                Return _Nivel
            End Get
            Set(ByVal value As Integer)
                _Nivel = value
            End Set
        End Property

        ''' <summary>
        ''' CodigoReferenciais fills the code, Referencia fills the referential text and NivelUFCD
        ''' fills the level.
        ''' </summary>
        Public Sub New(ByVal CodigoReferenciais As String, ByVal Referencia As String, ByVal NivelUFCD As Integer)
            _CodigoReferencia = CodigoReferenciais
            _Referencial = Referencia
            _Nivel = NivelUFCD
        End Sub

    End Class
End Namespace
