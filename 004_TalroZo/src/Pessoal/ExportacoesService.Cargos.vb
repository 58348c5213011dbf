Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
''' <summary>The positions (ME codes) the school leaves out of the staff exports.</summary>
Partial Public Class ExportacoesService

    ''' <summary>
    ''' The ME position codes not exported in a school year (AnoLetivo: its first year), as the school lists them
    ''' in CargosNaoExportar (created when missing, as the other auxiliary tables are); none listed: every position goes.
    ''' </summary>
    Public Function GetListaCargosNaoExportar(ByVal AnoLetivo As Integer) As List(Of String)
        Dim Cn As String = SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal
        SQL.X(Cn, "IF OBJECT_ID('dbo.CargosNaoExportar', 'U') IS NULL CREATE TABLE dbo.CargosNaoExportar (PK_CargoNaoExportar INT IDENTITY(1,1) NOT NULL PRIMARY KEY, " &
                  "AnoLetivo INT NOT NULL, CodCargo VARCHAR(20) NOT NULL)")
        Return SQL.Q(Cn, "SELECT CodCargo FROM dbo.CargosNaoExportar WHERE (AnoLetivo = @Ano)", SQL.Parameter("Ano", AnoLetivo)).Rows.Cast(Of DataRow) _
                  .Select(Function(r) Trim(r.Try("CodCargo", ""))).ToList()
    End Function

End Class
End Namespace
