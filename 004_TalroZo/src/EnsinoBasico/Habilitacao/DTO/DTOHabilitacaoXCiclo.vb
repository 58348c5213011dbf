Namespace EnsinoBasico.HabilitacaoAluno.DTO
    ''' <summary>
    ''' A student's qualification of one education level (Habilitacoes), read by column name, with
    ''' its subjects.
    ''' </summary>
    Public Class DTOHabilitacaoXCiclo
        Public Property Pk_Habilitacoes As Integer
        Public Property Fk_Aluno As Integer
        Public Property Fk_NivelEnsino As Integer
        Public Property Fk_Curso As Integer
        Public Property Curso As String
        Public Property AnoLectivo As Integer
        Public Property DataDiploma As Date
        Public Property RegistoManual As Boolean
        Public Property Disciplinas As List(Of DTOHabilitacaoXCicloNota)
    End Class

    ''' <summary>
    ''' One subject mark of a level qualification (HabilitacoesNotas), read by column name.
    ''' </summary>
    Public Class DTOHabilitacaoXCicloNota
        Public Property Pk_HabilitacoesNotas As Integer
        Public Property Fk_Habilitacoes As Integer
        Public Property Fk_Disciplina As Integer
        Public Property Disciplina As String
        Public Property Nota As Double
        Public Property NotaExame As String
        Public Property Ordem As Integer
        Public Property RegistoManual As Boolean
    End Class
End Namespace
