' Carries only data: integer keys for module, discipline, option group, discipline type and year,
' plus an ordering value.
Namespace Semestres.Criterios
    Public Class HelperDisciplinasCurriculo
        Public Property Fk_Modulo As Integer
        Public Property Fk_Disciplina As Integer
        Public Property Fk_GrupoOpcaoDisciplinar As Integer
        Public Property Fk_TipoDisciplina As Integer
        Public Property Fk_Ano As Integer
        Public Property Ordem As Integer
    End Class
End Namespace
