Namespace DALDTOs
    ''' <summary>A secondary subject as a student's choice names it: the subject, its option group and type.</summary>
    Public Class DTODisciplinasSecundarioSimples
        Public Property Pk_Disciplina As Integer
        Public Property Fk_GrupoOpcaoDisciplinar As Integer
        Public Property Fk_TipoDisciplina As Integer
        Public Property NomeDisciplina As String = ""

        Public Sub New(pkDisciplina As Integer, fkGrupoOpcaoDisciplinar As Integer, fkTipoDisciplina As Integer, nomeDisciplina As String)
            Pk_Disciplina = pkDisciplina
            Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            Fk_TipoDisciplina = fkTipoDisciplina
            Me.NomeDisciplina = nomeDisciplina
        End Sub
    End Class
End Namespace
