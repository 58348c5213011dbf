Imports TalroZo.EnsinoBasico

''' <summary>The PLNM enrolment lines of a list of enrolments (CurriculosServiceNovoLayout.GetDCIdMatriculaIdLinhaMatriculaPLNM).</summary>
Public Class CurriculosServiceNovoLayoutTests

    <Fact>
    Public Sub NoEnrolmentsGiveAnEmptyMap()
        Dim linhas = CurriculosServiceNovoLayout.GetDCIdMatriculaIdLinhaMatriculaPLNM(New List(Of Integer))

        Assert.Empty(linhas)
    End Sub

End Class
