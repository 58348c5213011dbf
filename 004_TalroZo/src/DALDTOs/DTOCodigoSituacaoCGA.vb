' Bundles PK_CodigoSituacaoCGA with three strings, Codigo_Situacao, Designacao_Codigo and
' Tipo_Codigo. They are filled by the only constructor, which takes four arguments, and are then
' exposed as unvalidated read/write properties.
Namespace DALDTOs


    Public Class DTOCodigoSituacaoCGA


        Private _PK_CodigoSituacaoCGA As Int32
        Private _Codigo_Situacao As String
        Private _Designacao_Codigo As String
        ''' <summary>
        ''' Kept as free text, so nothing here limits which kinds of code it may name.
        ''' </summary>
        Private _Tipo_Codigo As String


        Public Property PK_CodigoSituacaoCGA() As Int32
            Get
                Return Me._PK_CodigoSituacaoCGA
            End Get
            Set(ByVal value As Int32)
                Me._PK_CodigoSituacaoCGA = value

            End Set
        End Property

        Public Property Codigo_Situacao() As String
            Get
                Return Me._Codigo_Situacao
            End Get
            Set(ByVal value As String)
                Me._Codigo_Situacao = value

            End Set
        End Property

        Public Property Designacao_Codigo() As String
            Get
                Return Me._Designacao_Codigo
            End Get
            Set(ByVal value As String)
                Me._Designacao_Codigo = value

            End Set
        End Property

        Public Property Tipo_Codigo() As String
            Get
                Return Me._Tipo_Codigo
            End Get
            Set(ByVal value As String)
                Me._Tipo_Codigo = value

            End Set
        End Property


        ''' <summary>
        ''' The three String arguments share a type, so passing them in the wrong order compiles and
        ''' silently puts a value in the wrong property. The order is code, then designation, then
        ''' type.
        ''' </summary>
        Public Sub New(ByVal PKCodigoSituacaoCGA As Int32, ByVal CodigoSituacao As String, ByVal DesignacaoCodigo As String, ByVal TipoCodigo As String)
            Me._PK_CodigoSituacaoCGA = PKCodigoSituacaoCGA
            Me._Codigo_Situacao = CodigoSituacao
            Me._Designacao_Codigo = DesignacaoCodigo
            Me._Tipo_Codigo = TipoCodigo
        End Sub
    End Class


End Namespace
