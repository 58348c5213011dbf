' Holds one accommodation measure for a class, with its students and subjects both as flat lists
' and as a map from subject to student ids.
Namespace DL54
    Public Class AcomodacoesTotaisTurma
        Public Property Acomodacao As DL54_Medida
        Public Property IdsAlunos As List(Of Integer)

        Public Property Disciplinas As List(Of DL54_Disciplina)

        ''' <summary>
        ''' DL54_Disciplina overrides no equality, so keys compare by reference and a lookup needs
        ''' the same instance that was stored.
        ''' </summary>
        Public Property DisciplinaAlunos As Dictionary(Of DL54_Disciplina, List(Of Integer))

    End Class
End Namespace
