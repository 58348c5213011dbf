Namespace DALDTOs
    ''' <summary>
    ''' The key and name of one module of a class.
    ''' </summary>
    Public Class DTOModulosDaTurma

        ''' <summary>
        ''' Every instance gets this key from the constructor, because declaring a constructor with
        ''' parameters leaves the class without a parameterless one.
        ''' </summary>
        Private _Pk_ModuloTurma As Integer
        Private _NomeModulo As String

        Public Property Pk_ModuloTurma As Integer
            Get
                Return _Pk_ModuloTurma
            End Get
            Set(ByVal value As Integer)
                _Pk_ModuloTurma = value
            End Set
        End Property

        Public Property NomeModulo As String
            Get
                Return _NomeModulo
            End Get
            Set(ByVal value As String)
                _NomeModulo = value
            End Set
        End Property


        ''' <summary>
        ''' Pk_Modulo fills Pk_ModuloTurma.
        ''' </summary>
        Public Sub New(ByVal Pk_Modulo As Integer, ByVal NomeModulo As String)
            ' The constructor writes the backing fields directly, so code added later to the
            ' property setters would not run during construction.
            _Pk_ModuloTurma = Pk_Modulo
            ' The name is stored as given, with no check, so Nothing or an empty string passes
            ' through.
            _NomeModulo = NomeModulo
        End Sub

    End Class
End Namespace
