' Groups PK_Categoria, Sigla, Categoria and the Docente flag into one object built by a single
' four-argument constructor. Each property simply reads or replaces its field, so no rule ties the
' Sigla text to the Categoria text.
Namespace DALDTOs


    Public Class DTOCategoriaProfissional


        Private _PK_Categoria As Int32
        Private _Sigla As String
        Private _Categoria As String
        ''' <summary>
        ''' Set only from the CategoriaDocente argument at construction or through the Docente
        ''' setter, and no other member reads it.
        ''' </summary>
        Private _Docente As Boolean

        Public Property PK_Categoria() As Int32
            Get
                Return Me._PK_Categoria
            End Get
            Set(ByVal value As Int32)
                Me._PK_Categoria = value

            End Set
        End Property

        Public Property Sigla() As String
            Get
                Return Me._Sigla
            End Get
            Set(ByVal value As String)
                Me._Sigla = value

            End Set
        End Property

        Public Property Categoria() As String
            Get
                Return Me._Categoria
            End Get
            Set(ByVal value As String)
                Me._Categoria = value

            End Set
        End Property

        Public Property Docente() As Boolean
            Get
                Return Me._Docente
            End Get
            Set(ByVal value As Boolean)
                Me._Docente = value

            End Set
        End Property

        ''' <summary>
        ''' The arguments go key, short text, long text, flag. Swapping SiglaCategoria and
        ''' NomeCategoria still compiles because both are String.
        ''' </summary>
        Public Sub New(ByVal PKCategoria As Int32, ByVal SiglaCategoria As String, ByVal NomeCategoria As String, ByVal CategoriaDocente As Boolean)

            Me._PK_Categoria = PKCategoria
            Me._Sigla = SiglaCategoria
            Me._Categoria = NomeCategoria
            Me._Docente = CategoriaDocente
        End Sub


    End Class


End Namespace
