' Records which teacher takes a module in a class and turn: the line's own key, the class, module
' and teacher keys, the turn number, and start and end as strings. Every property simply reads and
' writes its private field. The seven-argument constructor sets all of them at once, so the object
' is fully populated from creation.
Namespace DALDTOs
    Public Class DTOLinhaProfessorModulo

        Private _Pk_LinhaProfessorModulo As Integer
        Private _Fk_Turma As Integer
        Private _Fk_Modulo As Integer
        ''' <summary>
        ''' Turno is a plain integer, and no range limit is applied to it.
        ''' </summary>
        Private _Turno As Integer
        Private _Fk_Professor As Integer
        ''' <summary>
        ''' Start and end are kept as strings, so nothing here parses them or checks their range.
        ''' Any date comparison needs them converted first.
        ''' </summary>
        Private _Inicio As String
        Private _Fim As String



        Public Property Pk_LinhaProfessorModulo As Integer
            Get
                Return _Pk_LinhaProfessorModulo
            End Get
            Set(value As Integer)
                _Pk_LinhaProfessorModulo = value
            End Set
        End Property

        Public Property Fk_Turma As Integer
            Get
                Return _Fk_Turma
            End Get
            Set(value As Integer)
                _Fk_Turma = value
            End Set
        End Property

        Public Property Fk_Modulo As Integer
            Get
                Return _Fk_Modulo
            End Get
            Set(value As Integer)
                _Fk_Modulo = value
            End Set
        End Property

        Public Property Turno As Integer
            Get
                Return _Turno
            End Get
            Set(value As Integer)
                _Turno = value
            End Set
        End Property

        Public Property Fk_Professor As Integer
            Get
                Return _Fk_Professor
            End Get
            Set(value As Integer)
                _Fk_Professor = value
            End Set
        End Property

        Public Property Inicio As String
            Get
                Return _Inicio
            End Get
            Set(value As String)
                _Inicio = value
            End Set
        End Property

        Public Property Fim As String
            Get
                Return _Fim
            End Get
            Set(value As String)
                _Fim = value
            End Set
        End Property


        ''' <summary>
        ''' Arguments follow the field order exactly: line key, class, module, turn, teacher, start,
        ''' end. Swapping two of the integer arguments compiles without error and stores the wrong
        ''' keys.
        ''' </summary>
        Public Sub New(ByVal Pk_LinhaProfessorModulo As Integer, ByVal Fk_Turma As Integer, ByVal Fk_Modulo As Integer, ByVal Turno As Integer,
                       ByVal Fk_Professor As Integer, ByVal Inicio As String, ByVal Fim As String)
            Me._Pk_LinhaProfessorModulo = Pk_LinhaProfessorModulo
            Me._Fk_Turma = Fk_Turma
            Me._Fk_Modulo = Fk_Modulo
            Me._Turno = Turno
            Me._Fk_Professor = Fk_Professor
            Me._Inicio = Inicio
            Me._Fim = Fim
        End Sub
    End Class
End Namespace
