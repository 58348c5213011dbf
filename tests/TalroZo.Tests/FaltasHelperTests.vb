Imports TalroZo.DALDTOs
Imports TalroZo.Faltas

Public Class FaltasHelperTests

    <Fact>
    Public Sub AVocationalMarkingGivesOneEntryPerKindSetWithTheKindsCodes()
        ' injustificada, justificada, disciplinar, pontualidade, material (the caller's order).
        Dim faltas = FaltasHelper.GetDTOFalta(True, True, False, True, True, False, 77)

        Assert.Equal({1, 2, 4, 5}, faltas.Select(Function(f) f.FK_TipoFalta).ToArray)
        Assert.All(faltas, Sub(f) Assert.Equal(77, f.PK_MatriculaFalta))
        Assert.Empty(FaltasHelper.GetDTOFalta(False, False, False, False, False, True, 77))
    End Sub

    <Fact>
    Public Sub TheRecordsOfALessonTimeGiveEachKindOnceAndNoneForKindZero()
        Dim registos = {3, 1, 3, 0}.Select(Function(t) New BriteRix.DALDTOs.DTOFaltasAlunoDisciplinaDiscriminado(1, 9, "01/01/2026", t, "", 1, "1", 2, "", 0, "", "")).ToList

        Dim faltas = FaltasHelper.GetDTOFalta(registos, 9)

        Assert.Equal({3, 1}, faltas.Select(Function(f) f.FK_TipoFalta).ToArray)
        Assert.All(faltas, Sub(f) Assert.Equal(9, f.PK_MatriculaFalta))
    End Sub

End Class
