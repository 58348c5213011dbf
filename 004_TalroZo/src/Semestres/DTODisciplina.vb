Namespace Semestres

    ''' <summary>
    ''' A discipline as the assessments key it: the discipline, its option group and its type. Its JSON
    ''' (ToJson) is the Disciplina text stored with each assessment.
    ''' </summary>
    Public Class DTODisciplina
        Public Property idDisciplina As Integer
        Public Property idGrupo As Integer
        Public Property idTipo As Integer

        Public Sub New()
        End Sub

        Public Sub New(idDisciplina As Integer, idGrupo As Integer, idTipo As Integer)
            Me.IdDisciplina = idDisciplina
            Me.IdGrupo = idGrupo
            Me.IdTipo = idTipo
        End Sub

        ''' <summary>Same discipline and group, whatever the type.</summary>
        Public Function IsEqual(idDisciplina As Integer, idGrupo As Integer) As Boolean
            Return Me.IdDisciplina = idDisciplina AndAlso Me.IdGrupo = idGrupo
        End Function

        Public Function IsEqual(idDisciplina As Integer, idGrupo As Integer, idTipo As Integer) As Boolean
            Return IsEqual(idDisciplina, idGrupo) AndAlso Me.IdTipo = idTipo
        End Function
    End Class

End Namespace
