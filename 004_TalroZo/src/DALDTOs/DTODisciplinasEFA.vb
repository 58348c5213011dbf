' Holds a subject's key, name and hour count as three properties over private fields.
Namespace DALDTOs
    Public Class DTODisciplinasEFA


        Private _Disciplina As String
        Private _Pk_Disciplina As Integer
        Private _Horas As Integer

        Public Property Pk_Disciplina As Integer
            Get
                Return _Pk_Disciplina
            End Get
            Set(ByVal value As Integer)
                _Pk_Disciplina = value
            End Set
        End Property


        Public Property Disciplina As String
            Get
                Return _Disciplina
            End Get
            Set(ByVal value As String)
                _Disciplina = value
            End Set
        End Property

        Public Property Horas As Integer
            Get
                Return _Horas
            End Get
            Set(ByVal value As Integer)
                _Horas = value
            End Set
        End Property


        ''' <summary>
        ''' The name comes first, the hours second and the key last, while the key is declared first
        ''' among the properties. Positional calls must follow this order. Pk_Discipina, spelled as
        ''' it is, is the key argument.
        ''' </summary>
        Public Sub New(ByVal Disciplina As String, ByVal Horas As Integer, ByVal Pk_Discipina As Integer)
            _Disciplina = Disciplina
            _Pk_Disciplina = Pk_Discipina
            _Horas = Horas
        End Sub


    End Class
End Namespace
