' Builds Excel cell data for a school year and date range by passing the arguments to a new
' MunicipioAECService and returning its result unchanged.
Imports System.Data.SqlClient
Imports InovarDal
Imports System.Collections.Generic
Imports System.Web
Imports MilaLia.Core
Imports System.Runtime.Caching
Imports InovarDal.DB.DataContext

Namespace Municipios
Public Class MunicipioAECExcelService

    Public Shared Function GetExcel(anoLetivo As Integer, inicio As Date, fim As Date) As List(Of ManageExcel.PretyXLS2007.Cell())
        ' A new service instance is created on every call.
        Dim StsService As MunicipioAECService = New MunicipioAECService(anoLetivo, inicio, fim)
        Return StsService.GetExcel()
    End Function

End Class
End Namespace
