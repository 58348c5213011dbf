''' <summary>
''' DaDicAnos counts back from the latest enrolment, so course year 12 in 2021 gives 11 in 2020 and
''' 10 in 2019.
''' </summary>
Public Class RegistoBiograficoServiceTests

    <Fact>
    Public Sub EachCourseYearTakesItsSchoolYearCountedBackFromTheLatestEnrolment()
        Dim anos = New RegistoBiograficoService().DaDicAnos(New List(Of Integer) From {10, 11, 12}, 12, 2021)
        Assert.Equal(2019, anos(10))
        Assert.Equal(2020, anos(11))
        Assert.Equal(2021, anos(12))
    End Sub

End Class
