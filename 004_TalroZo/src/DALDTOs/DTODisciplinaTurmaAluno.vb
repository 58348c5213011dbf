Namespace DALDTOs
''' <summary>
''' A subject of the class (its first shift's offer) and whether the student attends it.
''' </summary>
Public Class DTODisciplinaTurmaAluno
    Public Property PK_Disciplina As Integer
    Public Property FK_GrupoOpcaoDisciplinar As Integer
    Public Property NomeDisciplina As String
    Public Property AlunoFrequenta As Boolean
    Public Property PK_MatrizCurricular As Integer
    Public Property FK_OfertaTurno As Integer

    ''' <summary>
    ''' Sub New with no access modifier is Public. This empty form leaves AlunoFrequenta False, the
    ''' keys at 0, and NomeDisciplina as Nothing.
    ''' </summary>
    Sub New()
    End Sub

    ''' <summary>
    ''' nomeDisciplina and alunoFrequenta match their properties apart from case, which VB ignores,
    ''' so the Me. prefix is what keeps those two assignments from targeting the parameters.
    ''' </summary>
    Sub New(pkDisciplina As Integer, fkGrupoOpcaoDisciplinar As Integer, nomeDisciplina As String, alunoFrequenta As Boolean, pkMatrizCurricular As Integer, fkOfertaTurno As Integer)
        Me.PK_Disciplina = pkDisciplina
        Me.FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
        Me.NomeDisciplina = nomeDisciplina
        Me.AlunoFrequenta = alunoFrequenta
        Me.PK_MatrizCurricular = pkMatrizCurricular
        Me.FK_OfertaTurno = fkOfertaTurno
    End Sub
End Class
End Namespace
