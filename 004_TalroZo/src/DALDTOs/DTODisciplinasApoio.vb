' Carries one subject, its group number and the enrolment lines attached to it. Each value sits in
' a private field behind a plain read-write property, and the constructor fills all four fields in
' one call.
Namespace DALDTOs
    Public Class DTODisciplinasApoio
        Private _ID_Disciplina As Integer
        Private _Disciplina As String
        Private _Grupo As Integer
        Private _MatriculaList As List(Of DTOMatriculaLinhaMatricula)

        Public Property [ID_Disciplina] As Integer
            Get
                Return _ID_Disciplina
            End Get
            Set(ByVal value As Integer)
                _ID_Disciplina = value
            End Set
        End Property

        Public Property [Disciplina] As String
            Get
                Return _Disciplina
            End Get
            Set(ByVal value As String)
                _Disciplina = value
            End Set

        End Property

        Public Property [Grupo] As Integer
            Get
                Return _Grupo
            End Get
            Set(ByVal value As Integer)
                Me._Grupo = value
            End Set
        End Property

        ''' <summary>
        ''' The getter and setter pass the list reference straight through, so this DTO and whoever
        ''' built the list share one instance, and changes made through either side are seen by
        ''' both. Nothing is accepted here and returned as is.
        ''' </summary>
        Public Property [MatriculaList] As List(Of DTOMatriculaLinhaMatricula)
            Get
                Return _MatriculaList
            End Get
            Set(ByVal value As List(Of DTOMatriculaLinhaMatricula))
                Me._MatriculaList = value
            End Set
        End Property

        Public Sub New(ByVal IDDisciplina As Integer, ByVal Disciplina As String, ByVal Grupo As Integer, ByVal MatriculaList As List(Of DTOMatriculaLinhaMatricula))
            Me._ID_Disciplina = IDDisciplina
            Me._Disciplina = Disciplina
            Me._Grupo = Grupo
            Me._MatriculaList = MatriculaList
        End Sub

    End Class
End Namespace
