' Converts integer school-year codes into labels and neighbouring codes. 20211 is a special code
' for the 2021/2022 year. Years after 2021 show as "yyyy/yyyy+1", and 2021 or earlier show as a
' single year.
Namespace Angola
Public Class AngolaHelper
    Public Shared Function GetRealAnoLetivo(ano As Integer) As String
        If ano = 20211 Then
            Return "2021/2022"
        ElseIf ano > 2021 Then
            Return ano.ToString & "/" & (ano + 1).ToString
        Else
            Return ano.ToString
        End If
    End Function

    Public Shared Function GetRealAnoLetivoReduzido(ano As Integer) As String
        If ano = 20211 Then
            Return "2021/22"
        ElseIf ano > 2021 Then
            ' Worked example: 2023 gives Mid("2024", 3, 2) = "24", so the label is "2023/24".
            Return ano.ToString & "/" & Mid((ano + 1), 3, 2)
        Else
            Return ano.ToString
        End If
    End Function

    Public Shared Function GetRealAnteriorAnoLetivo(ano As Integer) As String
        If ano = 20211 Then
            ' The year before 20211 is 2021, which prints as "2021".
            Return GetRealAnoLetivo(2021)
        End If
        Return GetRealAnoLetivo(ano - 1)
    End Function

    Public Shared Function GetRealProximoAnoLetivo(ano As Integer) As String
        If ano = 20211 Then
            ano = 2021
        End If
        ' 20211 is mapped to 2021 first, so the next year is 2022, giving "2022/2023".
        Return GetRealAnoLetivo(ano + 1)
    End Function

    Public Shared Function GetAnoAnterior(ano As Integer) As Integer
        If ano = 20211 Then
            Return 2021
        ElseIf ano = 2022 Then
            Return 20211
        Else
            Return ano - 1
        End If
    End Function

    Public Shared Function GetAnoParaData(ano As Integer) As Integer
        ' Maps the special code to a real calendar year for date arithmetic.
        If ano = 20211 Then
            Return 2021
        Else
            Return ano
        End If
    End Function
End Class

End Namespace
