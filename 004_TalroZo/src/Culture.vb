' Maps the current thread's UI culture name to a Country by checking whether it contains each
' value's Description text, then builds a school-year label for that country. Angola delegates to
' Angola.AngolaHelper, and every other country uses the start-year/two-digit-next-year form.
Imports System.ComponentModel

Imports MilaLia.Core.Extensions

Public Class Culture

    Public Shared Function GetName() As String
        Return System.Threading.Thread.CurrentThread.CurrentUICulture.Name
    End Function

    Public Shared Function GetCountry() As Country
        Dim desc = GetName.ToLower()

        ' Values are tried in declaration order and the first match wins, so a "pt-BR" culture
        ' resolves to Angola.
        For Each c As Country In [Enum].GetValues(GetType(Country))
            If (desc.Contains(c.GetDescription.ToLower())) Then
                Return c
            End If
        Next

        ' Fallback when no description matches.
        Return Country.Portugal
    End Function

    Public Enum Country
        <Description("pt-PT")> Portugal = 0
        <Description("pt-BR")> Angola = 1
        <Description("es-MX")> Mexico = 2

    End Enum

    Public Shared Function GetSchoolYear(ByVal schoolYear As Integer) As String
        If GetCountry() = Country.Angola Then
            Return GetSchoolYearIfAngola(schoolYear)
        Else
            Return GetSchoolYearIfPortugal(schoolYear)
        End If
    End Function

    Public Shared Function GetSchoolYearIfAngola(ByVal schoolYear As Integer) As String
        Return Angola.AngolaHelper.GetRealAnoLetivo(schoolYear)
    End Function

    Public Shared Function GetSchoolYearIfPortugal(ByVal schoolYear As Integer) As String
        ' For 2023, 2024 becomes "24", giving "2023/24".
        Return "{0}/{1}".FormatWith(schoolYear, CStr(schoolYear + 1).Substring(2))
    End Function

End Class
