Imports System.Runtime.CompilerServices

Public Module PeriodsExtensions

    ''' <summary>The moment's number (PeriodsEnum.P1.ID = 1).</summary>
    <Extension>
    Public Function ID(period As PeriodsEnum) As Integer
        ' CInt yields the enum's underlying value without a range check, so an undefined
        ' PeriodsEnum value passes through unchanged.
        Return CInt(period)
    End Function

    ''' <summary>The moment's name as the reports print it.</summary>
    <Extension>
    Public Function Description(period As PeriodsEnum) As String
        ' The cases go by number; any value outside 1 to 8, including 0, falls to "Outro".
        Select Case CInt(period)
            Case 1 : Return "1º período"
            Case 2 : Return "2º período"
            Case 3 : Return "3º período"
            Case 4 : Return "Exame 1ª fase"
            Case 5 : Return "Exame 2ª fase"
            Case 6 : Return "Classificação interna final"
            Case 7 : Return "Classificação final da disciplina"
            Case 8 : Return "Avaliação anual"
            Case Else : Return "Outro"
        End Select
    End Function

End Module
