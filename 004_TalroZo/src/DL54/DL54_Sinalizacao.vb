' Describes the signalling of a student in a school year: who proposed it, enrolment data and
' class details. It has three constructors: an empty one, a short one for a new record, and a full
' one that the short one chains to.
Namespace DL54
    Public Class DL54_Sinalizacao
        Public Property Id As Integer
        Public Property IdAluno As integer
        Public Property AnoLetivo As integer
        Public Property DataSinalizacao As date
        Public Property IdProfessorProposta As Integer
        Public Property IdUtilizadorProposta As Integer
        Public Property IdMatricula As Integer
        Public Property DataMatricula As Date
        Public Property AlunoNome As String
        Public Property DadosTurma As DL54_Turma

         ''' <summary>
         ''' Leaves every property at its default, so DadosTurma and AlunoNome are Nothing.
         ''' </summary>
         Sub New()

        End Sub


        Sub New(ByVal anoLetivo As Integer, idAluno As Integer, dataSinalizacao As DateTime, idProfessor As Integer, idUser As Integer)
            ' Passes Id 0, an empty name and a default DL54_Turma, so a new signalling always has
            ' class data rather than Nothing.
            Me.New(0, anoLetivo, idAluno, "", New DL54_Turma(), dataSinalizacao, idProfessor, idUser)
        End Sub



        ''' <summary>
        ''' No constructor sets IdMatricula or DataMatricula, so they keep their defaults until
        ''' assigned.
        ''' </summary>
        Sub New(id As Integer, anoLetivo As Integer, idAluno As Integer, nomeAluno As String, dadosTurma As DL54_Turma, dataSinalizacao As DateTime, idProfessor As Integer, idUser As Integer)
            Me.Id = id
            Me.AnoLetivo = anoLetivo
            Me.IdAluno = idAluno
            Me.AlunoNome = nomeAluno
            Me.DataSinalizacao = dataSinalizacao
            Me.IdProfessorProposta = idProfessor
            Me.IdUtilizadorProposta = idUser
            Me.DadosTurma = dadosTurma
        End Sub

    End Class
End Namespace
