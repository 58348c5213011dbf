Imports InovarDal.DALENSINOBASICO
Imports InovarDal.subsonichelper

Namespace EnsinoBasico
    ''' <summary>
    ''' Planned and given lessons (PDAs) and absences of the classes assessed by periods.
    ''' </summary>
    Partial Public Class PDAsService

        ''' <summary>
        ''' The days with a lesson summary of the class between the two dates (both inclusive): the
        ''' given lessons of the pre-school and 1st cycle, which count days rather than lessons. The
        ''' daily-summary counterpart is ProfessoresService.DaNumeroDiasSumariosDiariosPrePriCiclo.
        ''' </summary>
        Public Function DaNumeroDiasSumariosPrePriCiclo(ByVal pkTurma As Integer, ByVal dataInicio As Date, ByVal dataTermo As Date) As Integer
            Dim query As String = "SELECT COUNT(DISTINCT " & ProfessorSumario.Columns.DataSumario & ") AS AulasDadas FROM " & Tables.ProfessorSumario &
                " WHERE " & ProfessorSumario.Columns.Fk_Turma & " = @pkTurma" &
                " AND " & ProfessorSumario.Columns.DataSumario & " BETWEEN @dataInicio AND @dataTermo "

            Dim dt As DataTable = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Basico, query, MilaLia.Core.SQL.Parameter("pkTurma", pkTurma),
                                                     MilaLia.Core.SQL.Parameter("dataInicio", dataInicio.Date), MilaLia.Core.SQL.Parameter("dataTermo", dataTermo.Date))
            If dt.Rows.Count = 0 Then Return 0
            Return dt.Rows(0).Try("AulasDadas", 0)
        End Function

    End Class
End Namespace
