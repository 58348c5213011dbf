' Links one matrix row key to a course key and a module key through plain get/set properties over
' private fields that the constructor fills. The keys are stored exactly as given, with no check
' that they refer to anything.
Namespace DALDTOs
    Public Class DTODadosMatrizModulo
        Private _Pk_Matriz As Integer
        Private _Fk_Curso As Integer
        Private _Fk_Modulo As Integer


        Public Property Pk_Matriz As Integer
            Get
                Return _Pk_Matriz
            End Get
            Set(ByVal value As Integer)
                _Pk_Matriz = value
            End Set
        End Property

        Public Property Fk_Curso As Integer
            Get
                Return _Fk_Curso
            End Get
            Set(ByVal value As Integer)
                _Fk_Curso = value
            End Set
        End Property

        Public Property Fk_Modulo As Integer
            Get
                Return _Fk_Modulo
            End Get
            Set(ByVal value As Integer)
                _Fk_Modulo = value
            End Set
        End Property

        ''' <summary>
        ''' Arguments go in matrix, course, module order, matching the property order.
        ''' </summary>
        Public Sub New(ByVal Pk_Matriz As Integer, ByVal Fk_Curso As Integer, ByVal Fk_Modulo As Integer)
            _Pk_Matriz = Pk_Matriz
            _Fk_Curso = Fk_Curso
            _Fk_Modulo = Fk_Modulo

        End Sub
    End Class
End Namespace
