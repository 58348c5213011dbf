Imports TalroZo.AppServices.Models

Public Class AppServicesTests

    <Fact>
    Public Sub AnAbsenceOfTheRegularAppGoesOutWithItsLessonTimesAndTheDateAsText()
        ' The regular-app DTO gives start and end times separately. FromDTO joins them as "start -
        ' end" and writes the date as dd-MM-yyyy.
        Dim falta As New DALDTOs.DTOFaltasAluno(11, 22, 3, New Date(2024, 3, 5), "Falta de presença", "FP", "08:15", "09:05", 44, 55)

        Dim d = FaltaAlunoDetalhe.FromDTO(falta)

        Assert.Equal("08:15 - 09:05", d.Tempo)
        Assert.Equal("05-03-2024", d.Data)
        Assert.Equal({11, 22, 3, 44, 55}, {d.Id, d.IdMatricula, d.IdTipo, d.IdLinhaMatricula, d.IdModulo})
        Assert.Equal({"Falta de presença", "FP", "", ""}, {d.Tipo, d.Sigla, d.CodModulo, d.DescricaoModulo})
    End Sub

    <Fact>
    Public Sub AVocationalAbsenceCarriesItsModuleAndEnrolmentButNoEnrolmentLine()
        ' The vocational DTO already carries the time as one string and the date as ISO text.
        ' FromDTO reformats the date to dd-MM-yyyy, takes the enrolment from
        ' FK_TurmaMatriculaAluno and leaves IdLinhaMatricula at 0.
        Dim falta As New BriteRix.DALDTOs.DTOFaltasAlunoDisciplinaDiscriminado(7, 99, "2024-03-05", 2, "FI", 4, "10:00 - 10:50", 8, "Matemática", 31, "M3", "Funções") With {
            .FK_TurmaMatriculaAluno = 600, .DescricaoFalta = "Falta injustificada"}

        Dim d = FaltaAlunoDetalhe.FromDTO(falta)

        Assert.Equal({99, 0, 600, 2, 31}, {d.Id, d.IdLinhaMatricula, d.IdMatricula, d.IdTipo, d.IdModulo})
        Assert.Equal({"10:00 - 10:50", "05-03-2024", "Falta injustificada", "FI", "M3", "Funções"}, {d.Tempo, d.Data, d.Tipo, d.Sigla, d.CodModulo, d.DescricaoModulo})
    End Sub

    <Fact>
    Public Sub ARecurrentAbsenceKeepsItsDateTextAsTheServiceGaveIt()
        ' The recurrent DTO's date text passes through unchanged, and the fields it lacks default
        ' to 0 or an empty string.
        Dim falta As New RecorrenteService.DALDTOs.DTOFaltasAlunoDisciplinaDiscriminado(5, "5/3/2024", 1, "F", "1.º tempo")

        Dim d = FaltaAlunoDetalhe.FromDTO(falta)

        Assert.Equal({"5/3/2024", "1.º tempo", "F", ""}, {d.Data, d.Tempo, d.Sigla, d.Tipo})
        Assert.Equal({5, 1, 0, 0}, {d.Id, d.IdTipo, d.IdMatricula, d.IdModulo})
    End Sub

    <Fact>
    Public Sub WithoutTheAbsenceTypesTheAppGetsAnInvalidResultWithAnEmptyList()
        ' No MISI database here: the lookup fails inside, and the removal of the disciplinary type still works on the empty list.
        Dim v = TalroZo.AppServices.GalmelioApp.FaltasTipos.TryGetTiposFaltas(True, True, False, True, False)

        Assert.False(v.IsValid)
        Assert.False(String.IsNullOrEmpty(v.Message))
        Assert.Empty(v.ResultObject)
    End Sub

    <Fact>
    Public Sub AnAbsenceShareJustUnderTheLimitStillWarnsOfMoreThanHalf()
        ' A share of 99.5 must still classify as MaisMetade.
        Assert.Equal(TipoPercentagemFaltas.MaisMetade, TalroZo.AppServices.InovarApp.FaltasHelper.GetTipoPercentagemFaltas(99.5))
    End Sub

End Class
