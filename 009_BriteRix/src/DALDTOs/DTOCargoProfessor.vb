Namespace DALDTOs
    ''' <summary>
    ''' A post a teacher holds in a class (1 class director, 2 course director) and its label.
    ''' </summary>
    Public Class DTOCargoProfessor

        Public Property FK_Turma As Integer
        Public Property ID_Cargo As Integer
        Public Property Descricao_Cargo As String

        Public Sub New(ByVal FK_Turma As Integer, ByVal Tipo_Cargo As Integer, ByVal Descricao As String)
            Me.FK_Turma = FK_Turma
            Me.ID_Cargo = Tipo_Cargo
            Me.Descricao_Cargo = Descricao
        End Sub

    End Class
End Namespace
