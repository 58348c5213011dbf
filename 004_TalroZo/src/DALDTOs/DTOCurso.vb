' Describes a course by key, designation, levels text, a professional flag and an integer of
' options. Each property is a plain getter and setter over its own private field. The constructor
' writes those fields directly, so neither creating nor assigning runs any validation or change
' logic.
Namespace DALDTOs
    Public Class DTOCurso

        Private _Designacao As String
        Private _Pk_Curso As Integer

        ''' <summary>
        ''' Levels are kept as free text, not as a number.
        ''' </summary>
        Private _Niveis As String
        Private _Profissional As Boolean
        Private _Opcoes As Integer


        Public Property Opcoes As Integer
            Get
                Return _Opcoes
            End Get
            Set(value As Integer)
                _Opcoes = value
            End Set
        End Property

        Public Property Niveis As String
            Get
                Return _Niveis
            End Get
            Set(value As String)
                _Niveis = value
            End Set
        End Property

        Public Property Profissional As Boolean
            Get
                Return _Profissional
            End Get
            Set(value As Boolean)
                _Profissional = value
            End Set
        End Property

        Public Property Pk_Curso As Integer
            Get
                Return _Pk_Curso
            End Get
            Set(ByVal value As Integer)
                _Pk_Curso = value
            End Set
        End Property

        Public Property Designacao As String
            Get
                Return _Designacao
            End Get
            Set(ByVal value As String)
                _Designacao = value
            End Set
        End Property


        ''' <summary>
        ''' Arguments come in key, designation, levels, professional, options order, which differs
        ''' from the order the fields are declared in.
        ''' </summary>
        Public Sub New(Pk_Curso As Integer, ByVal Designacao As String, Niveis As String, Profissional As Boolean, Opcoes As Integer)
            Me._Pk_Curso = Pk_Curso
            Me._Designacao = Designacao
            Me._Niveis = Niveis
            Me._Profissional = Profissional
            Me._Opcoes = Opcoes
        End Sub

    End Class
End Namespace
