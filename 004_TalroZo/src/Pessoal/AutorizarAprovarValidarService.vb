Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOsPESSOAL

Namespace Pessoal
''' <summary>The absence requests' authorisation, approval and validation: the kinds of absence a request can name.</summary>
Public Class AutorizarAprovarValidarService

    ''' <summary>
    ''' The kinds of absence a request names, from the absence types' table (Faltas): its letter (the code a notice
    ''' keeps in TipoFalta), its official code, and its description.
    ''' </summary>
    Public Shared Function GetTiposDeFaltasPedidosAusencia() As List(Of DTOTipoFaltaPedidoAusencia)
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                   "SELECT " & Falta.Columns.Letra & ", " & Falta.Columns.CodME & ", " & Falta.Columns.Descr & " FROM " & Tables.Falta & " ORDER BY " & Falta.Columns.Letra)
        Return T.Rows.Cast(Of DataRow).Select(Function(r) New DTOTipoFaltaPedidoAusencia(Trim(r.Try(Falta.Columns.Letra, "")), r.Try(Falta.Columns.CodME, ""), r.Try(Falta.Columns.Descr, ""))).ToList()
    End Function

End Class
End Namespace
