' Holds one accommodation measure recorded for a student, optionally with the record id, the
' teacher id and the date it was registered.
Namespace DL54


    Public Class DL54_AlunoAcomodacoes
        Public Property Acomodacao As DL54_Medida
        Public Property Id As Integer
        Public Property IdProfessor As Integer
        Public Property Data As Date
        Public Property Deleted As Boolean
        ''' <summary>
        ''' Leaves Id, IdProfessor and Data at their defaults, so the measure is not yet tied to a
        ''' record.
        ''' </summary>
        Public Sub New(acomodacao As DL54_Medida)
            Me.Acomodacao = acomodacao
        End Sub

        Public Sub New(id As Integer, idProfessor As Integer, acomodacao As DL54_Medida, data As Date)
            Me.Id = id
            Me.IdProfessor = idProfessor
            Me.Acomodacao = acomodacao
            Me.Data = data
        End Sub
    End Class

End Namespace
