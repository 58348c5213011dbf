Namespace DALDTOs
    ''' <summary>
    ''' A student of a class as the class director lists it.
    ''' </summary>
    Public Class DTOListaAlunosDirectorTurma

        ''' <summary>
        ''' The class has no parameterless constructor, so all six values must be supplied together
        ''' when a row is built.
        ''' </summary>
        Public Property NumOrdem As Integer
        Public Property FK_Aluno As Integer
        Public Property NomeAluno As String
        Public Property Idade As Integer
        Public Property Processo As Integer
        Public Property IDMatricula As Integer

        ''' <summary>
        ''' Each argument is copied unchanged into the property of the same name. Nothing is
        ''' validated, so a Nothing NomeAluno or a zero key stays as passed.
        ''' </summary>
        Public Sub New(ByVal NumOrdem As Integer, ByVal FK_Aluno As Integer, ByVal NomeAluno As String, ByVal Idade As Integer, ByVal Processo As Integer, ByVal IDMatricula As Integer)
            Me.NumOrdem = NumOrdem
            Me.FK_Aluno = FK_Aluno
            Me.NomeAluno = NomeAluno
            Me.Idade = Idade
            Me.Processo = Processo
            Me.IDMatricula = IDMatricula
        End Sub

    End Class
End Namespace
