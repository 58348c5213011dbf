' Holds one activity entry that cannot change after it is built: the constructor stores date,
' type, information, discipline and professor, and each read-only property just returns its field.
Namespace DTOConsultas
    Public Class Actividade
        Private _Data As DateTime
        Public ReadOnly Property Data() As DateTime
            Get
                Return _Data
            End Get
        End Property

        Private _Tipo As String
        Public ReadOnly Property Tipo() As String
            Get
                Return _Tipo
            End Get
        End Property

        Private _Informacao As String
        Public ReadOnly Property Informacao() As String
            Get
                Return _Informacao
            End Get
        End Property

        Private _Disciplina As String
        Public ReadOnly Property Disciplina() As String
            Get
                Return _Disciplina
            End Get
        End Property

        Private _Professor As String
        Public ReadOnly Property Professor() As String
            Get
                Return _Professor
            End Get
        End Property

        ''' <summary>
        ''' Arguments are stored unchecked, so Nothing or empty strings reach the properties as
        ''' given; the four String parameters can be swapped by mistake without a compile error.
        ''' </summary>
        Public Sub New(ByVal data As DateTime, ByVal tipo As String, ByVal informacao As String, ByVal disciplina As String, ByVal professor As String)
            _Data = data
            _Tipo = tipo
            _Informacao = informacao
            _Disciplina = disciplina
            _Professor = professor
        End Sub
    End Class
End Namespace
