' For one pairing of a course id and a group id, holds a minimum and a maximum integer for each of
' the suffixes 10, 11 and 12. All eight values are set together at construction and exposed
' through plain read-write properties, with no logic in the getters or setters.
Namespace DALDTOs

    Public Class DTOMaximoMinimoDoCursoGrupo


        Private _idCurso As Integer
        Public Property idCurso() As Integer
            Get
                Return _idCurso
            End Get
            Set(ByVal value As Integer)
                _idCurso = value
            End Set
        End Property

        Private _idGrupo As Integer
        Public Property idGrupo() As Integer
            Get
                Return _idGrupo
            End Get
            Set(ByVal value As Integer)
                _idGrupo = value
            End Set
        End Property

        Private _minimo10 As Integer
        Public Property minimo10() As Integer
            Get
                Return _minimo10
            End Get
            Set(ByVal value As Integer)
                _minimo10 = value
            End Set
        End Property

        Private _minimo11 As Integer
        Public Property minimo11() As Integer
            Get
                Return _minimo11
            End Get
            Set(ByVal value As Integer)
                _minimo11 = value
            End Set
        End Property
        Private _minimo12 As Integer
        Public Property minimo12() As Integer
            Get
                Return _minimo12
            End Get
            Set(ByVal value As Integer)
                _minimo12 = value
            End Set
        End Property


        Private _maximo10 As Integer
        Public Property maximo10() As Integer
            Get
                Return _maximo10
            End Get
            Set(ByVal value As Integer)
                _maximo10 = value
            End Set
        End Property

        Private _maximo11 As Integer
        Public Property maximo11() As Integer
            Get
                Return _maximo11
            End Get
            Set(ByVal value As Integer)
                _maximo11 = value
            End Set
        End Property
        Private _maximo12 As Integer
        Public Property maximo12() As Integer
            Get
                Return _maximo12
            End Get
            Set(ByVal value As Integer)
                _maximo12 = value
            End Set
        End Property

        ''' <summary>
        ''' Arguments come as the two ids, then all three minimums, then all three maximums. For
        ''' example, New(5, 2, 1, 1, 0, 3, 3, 2) gives idCurso 5, minimo10 1, minimo12 0, maximo10 3
        ''' and maximo12 2. Every parameter is Integer, so a mixed-up order still compiles. No range
        ''' check is made, so a maximum lower than its minimum is stored unchanged.
        ''' </summary>
        Public Sub New(ByVal fkCurso As Integer, ByVal fkGrupo As Integer, ByVal min10Ano As Integer, ByVal min11Ano As Integer, ByVal min12Ano As Integer, ByVal max10Ano As Integer, ByVal max11Ano As Integer, ByVal max12Ano As Integer)
            _idCurso = fkCurso
            _idGrupo = fkGrupo
            _minimo10 = min10Ano
            _minimo11 = min11Ano
            _minimo12 = min12Ano
            _maximo10 = max10Ano
            _maximo11 = max11Ano
            _maximo12 = max12Ano
        End Sub

    End Class
End Namespace
