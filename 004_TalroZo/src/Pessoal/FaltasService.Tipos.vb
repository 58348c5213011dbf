Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
    ''' <summary>The staff absence types (Faltas) by their code ("F94", ...).</summary>
    Partial Public Class FaltasService

        ''' <summary>The key of the absence type with the code given (Faltas.Letra); 0 when there is none.</summary>
        Public Function DaIDFaltaPelaLetra(ByVal Letra As String) As Integer
            Dim S As String = "SELECT TOP 1 " & Falta.Columns.Pk_Falta & " FROM " & Tables.Falta & " WHERE (" & Falta.Columns.Letra & " = @Letra)"
            Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, S, SQL.Parameter("Letra", Letra))
            If T.Rows.Count = 0 Then Return 0
            Return T.Rows(0).Try(Falta.Columns.Pk_Falta, 0)
        End Function

        ''' <summary>True when the absence type counts working days only (its Faltas.DiasUteis is set and not 0).</summary>
        Public Function FaltaDeDiasUteis(ByVal PKFalta As Integer) As Boolean
            Dim S As String = "SELECT " & Falta.Columns.DiasUteis & " FROM " & Tables.Falta & " WHERE (" & Falta.Columns.Pk_Falta & " = @PKFalta)"
            Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, S, SQL.Parameter("PKFalta", PKFalta))
            Return T.Rows.Count > 0 AndAlso T.Rows(0).Try(Of Double)(Falta.Columns.DiasUteis, 0) <> 0
        End Function

    End Class
End Namespace
