' Holds a teacher's two keys, name and NIF for notifications. The name and NIF setters replace
' Nothing with "". Because the constructor goes through these setters, neither value is Nothing
' after construction.
Namespace DALDTOs
    Public Class DTOProfessoresNotificacoes

        Private _Pk_ProfessorAlunos As Integer
        Private _Pk_ProfessorProfissional As Integer
        Private _NomeProfessor As String
        Private _NIFProfessor As String

        Public Property Pk_ProfessorAlunos As Integer
            Get
                Return _Pk_ProfessorAlunos
            End Get
            Set(value As Integer)
                _Pk_ProfessorAlunos = value
            End Set
        End Property

        Public Property Pk_ProfessorProfissional As Integer
            Get
                Return _Pk_ProfessorProfissional
            End Get
            Set(value As Integer)
                _Pk_ProfessorProfissional = value
            End Set
        End Property

        Public Property NomeProfessor As String
            Get
                Return _NomeProfessor
            End Get
            Set(value As String)
                ' Readers never have to check for Nothing; a missing name is read back as "".
                If (value Is Nothing) Then value = ""
                _NomeProfessor = value
            End Set
        End Property

        Public Property NIFProfessor As String
            Get
                Return _NIFProfessor
            End Get
            Set(value As String)
                If (value Is Nothing) Then value = ""
                _NIFProfessor = value
            End Set
        End Property


        ''' <summary>
        ''' The professional key comes before the student-facing key, the reverse of the property
        ''' order. Callers must not swap them.
        ''' </summary>
        Public Sub New(ByVal idProfProfissional As Integer, idProfAlunos As Integer, ByVal nome As String, ByVal nif As String)
            Me.Pk_ProfessorAlunos = idProfAlunos
            Me.Pk_ProfessorProfissional = idProfProfissional
            ' Assigning through the properties, not the fields, is what applies the Nothing-to-""
            ' rule at construction.
            Me.NomeProfessor = nome
            Me.NIFProfessor = nif
        End Sub

    End Class
End Namespace
