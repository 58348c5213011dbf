' Pairs a PK_Arquivo number with an Arquivo string. The single two-argument constructor is the
' only way to create one, and the properties then read and write those two fields without any
' checks.
Namespace DALDTOs


    Public Class DTOArquivoIdentificacao


        Private _PK_Arquivo As Int32

        Private _Arquivo As String

        Public Property PK_Arquivo() As Int32
            Get
                Return Me._PK_Arquivo
            End Get
            Set(ByVal value As Int32)
                Me._PK_Arquivo = value

            End Set
        End Property


        Public Property Arquivo() As String
            Get
                Return Me._Arquivo
            End Get
            Set(ByVal value As String)
                Me._Arquivo = value

            End Set
        End Property


        Public Sub New(ByVal PKArquivo As Int32, ByVal NomeArquivo As String)
            Me._PK_Arquivo = PKArquivo
            Me._Arquivo = NomeArquivo
        End Sub


    End Class


End Namespace
