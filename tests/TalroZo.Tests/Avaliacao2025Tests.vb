Imports System.Data
Imports TalroZo.Angola

''' <summary>Angola's 2025 grading: the per-subject summary of one enrolment.</summary>
Public Class Avaliacao2025Tests

    <Fact>
    Public Sub ATermMarkSavedWithoutAFinalMarkInItsActivityKeepsItsValue()
        ' This table has only the two key columns and no rows, so absences play no part in this
        ' test.
        Dim semFaltas As New DataTable
        semFaltas.Columns.Add("Fk_Matricula", GetType(Integer))
        semFaltas.Columns.Add("Fk_TipoFalta", GetType(Integer))
        ' The activity JSON has no final-mark key, and MT1 shows the saved term mark NotaValor.
        Dim av1 As New MilaLia.Avaliacoes.V3.Avaliacao With {.NotaValor = "14", .Actividade = "{""MAC"":""13"",""PT"":""15""}"}

        Dim d = (New Avaliacao2025).GetDisciplinaAvaliar(av1, Nothing, Nothing, semFaltas, semFaltas, semFaltas, 5, 1, 0, "Matemática", "")

        Assert.Equal("14", d.MT1)
    End Sub

    <Fact>
    Public Sub UnjustifiedAbsencesOfBothTypesAreAddedUp()
        Dim faltas As New DataTable
        faltas.Columns.Add("Fk_Matricula", GetType(Integer))
        faltas.Columns.Add("Fk_TipoFalta", GetType(Integer))
        faltas.Columns.Add("Faltas", GetType(Integer))
        faltas.Rows.Add(5, 1, 4)
        faltas.Rows.Add(5, 3, 2)

        ' Rows of types 1 and 3 for enrolment 5 are added together into FI1: 4 + 2 = 6.
        Dim d = (New Avaliacao2025).GetDisciplinaAvaliar(Nothing, Nothing, Nothing, faltas, faltas, faltas, 5, 1, 0, "Matemática", "")

        Assert.Equal(6, d.FI1)
    End Sub

End Class
