Imports System.Runtime.CompilerServices
Imports DW.Entities

''' <summary>
''' Calculations over lists of students.
''' </summary>
Public Module WareHouseExtensions

    ''' <summary>
    ''' The average of the students' numeric grades in the discipline of that name in the period; students
    ''' without one are left out, and the result is 0 when none has one.
    ''' </summary>
    <Extension>
    Public Function MediaNotasNumericas(students As IEnumerable(Of Student), discipline As String, period As PeriodsEnum) As Double
        Dim rates = students.Select(Function(s) s.GetDisciplineRate(period, discipline)).Where(Function(x) x <> 0).ToList()
        Return If(rates.Count = 0, 0, rates.Average())
    End Function

End Module
