' Builds a parameterised Delete on D_Log for a fixed set of four log types created on or before a
' cutoff date, and passes it with BdItem.Logs to SQL.X.
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.EnsinoBasico

Namespace EnsinoBasico
Public Class LogServiceMaintenance
  Public Shared Sub CleanOldLogs()
    'remover apenas os logs do ano ANTERIOR
    Dim pastYearsLogs As String() = New String() {"'Matriculas Electronicas'",
                                                  "'7ED5EE6E-453D-4B23-A644-55E86F551EA3'",
                                                  "'Celula Horario Apagada'",
                                                  "'Apagar_faltas_Sumarios_Actividades_Nao_Lectivas'"}
    ' From month 9 on, the cutoff is 1 January of the current year; before that it is 1 January of
    ' the year before. So month 10 of year Y gives 1 January Y, and month 3 of year Y gives 1
    ' January Y-1.
    Dim lastYear As Integer = If(Now.Month >= 9, Now.Year(), Now.Year() - 1)
    Dim cleanDate As DateTime = New DateTime(lastYear, 1, 1)

    Try

      Dim qParam As SqlClient.SqlParameter = New SqlClient.SqlParameter("@data", cleanDate)
      Dim qstring As String = String.Format("Delete from D_Log Where Tipo in ({0}) And CreatedOn <= @data",
                                            pastYearsLogs.ToCsv)
      SQL.X(BdItem.Logs, qstring, qParam)

    Catch ex As Exception

    End Try

  End Sub

End Class
End Namespace
