Namespace DALDTOs
    ''' <summary>
    ''' A student found for an open activity (by class name, process number or name): the student, the class
    ''' name and the kind of teaching the class belongs to.
    ''' </summary>
    Public Class DTOAlunosActividadeAberta
        Public Property pkAluno As Integer
        Public Property NomeAluno As String
        Public Property NumProcesso As Integer
        Public Property Turma As String
        Public Property modalidadeEnsino As ModalidadeDeEnsino

        ''' <summary>The student's key, as the regular-teaching list names it.</summary>
        Public ReadOnly Property IDAluno As Integer
            Get
                Return pkAluno
            End Get
        End Property

        Public Sub New()
        End Sub

        Public Sub New(pkAluno As Integer, nomeAluno As String, numProcesso As Integer, turma As String, modalidadeEnsino As ModalidadeDeEnsino)
            Me.pkAluno = pkAluno
            Me.NomeAluno = nomeAluno
            Me.NumProcesso = numProcesso
            Me.Turma = turma
            Me.modalidadeEnsino = modalidadeEnsino
        End Sub
    End Class
End Namespace
