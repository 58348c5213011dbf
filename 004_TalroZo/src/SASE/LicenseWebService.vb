Imports InovarDal.DALSASE
Imports SubSonic
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Data

Namespace SASE
    Public Class LicenseWebService

        ''' <summary>
        ''' Returns True only when a LicencaWeb row exists for this school and version and the first
        ''' row's primary key is not null. Any exception, including a failed query, is caught and
        ''' reported as False, so callers cannot tell "no licence" from "lookup failed".
        ''' </summary>
        Public Function VerificaTabelaLicencaTemDados(IDEscola As Integer, Versao As String) As Boolean

            Try
                Dim LicWeb As New LicencaWeb(LicencaWeb.Columns.Fk_Escola, IDEscola)

                Dim LicencaTemDados As Boolean = False
                Dim ds As DataSet = DB.Select(LicencaWeb.Columns.Pk_LicencaWeb).From(LicencaWeb.Schema).Where(LicencaWeb.Columns.Fk_Escola).IsEqualTo(IDEscola).And(LicencaWeb.Columns.Versao).IsEqualTo(Versao).ExecuteDataSet()

                ' Only the first matching row is checked; further rows for the same school and
                ' version are ignored.
                If ds.Tables(0).Rows.Count <> 0 Then
                    If Not ds.Tables(0).Rows(0).Item(0) Is DBNull.Value Then LicencaTemDados = True

                End If

                Return LicencaTemDados

            Catch ex As Exception
                Return False

            End Try

        End Function

        ''' <summary>
        ''' Reads the licence text of the first row matching school and version, returning "" when
        ''' there is no row or the value is null. Unlike VerificaTabelaLicencaTemDados there is no
        ''' Try, so database errors reach the caller.
        ''' </summary>
        Public Function LeLicencaDaBaseDados(IDEscola As Integer, Versao As String) As String

            Dim LicencaDaEscola As String = ""

            Dim ds As DataSet = DB.Select(LicencaWeb.Columns.Licenca).From(LicencaWeb.Schema).Where(LicencaWeb.Columns.Fk_Escola).IsEqualTo(IDEscola).And(LicencaWeb.Columns.Versao).IsEqualTo(Versao).ExecuteDataSet()

            If ds.Tables(0).Rows.Count <> 0 Then
                If Not ds.Tables(0).Rows(0).Item(0) Is DBNull.Value Then LicencaDaEscola = ds.Tables(0).Rows(0).Item(0)

            End If

            Return LicencaDaEscola

        End Function

        ''' <summary>
        ''' Saves a licence as an update of the existing row for this school and version, or with
        ''' key 0 when none is found, the same key SaveLog uses to create a new Log.
        ''' </summary>
        Public Sub GravaLicenca(Licenca As String, IDEscola As Integer, Versao As String, UtilizadorLOG As String)

            Dim LicencaID As Integer = 0

            Dim ds As DataSet = DB.Select(LicencaWeb.Columns.Pk_LicencaWeb).From(LicencaWeb.Schema).Where(LicencaWeb.Columns.Fk_Escola).IsEqualTo(IDEscola).And(LicencaWeb.Columns.Versao).IsEqualTo(Versao).ExecuteDataSet()

            If ds.Tables(0).Rows.Count <> 0 Then
                If Not ds.Tables(0).Rows(0).Item(0) Is DBNull.Value Then LicencaID = ds.Tables(0).Rows(0).Item(0)

            End If

            Dim LicWeb As New LicencaWeb(LicencaID)
            LicWeb.Fk_Escola = IDEscola
            LicWeb.Licenca = Licenca
            LicWeb.Versao = Versao

            ' UtilizadorLOG is the user name handed to Save for the record's audit fields.
            LicWeb.Save(UtilizadorLOG)

        End Sub

        ''' <summary>
        ''' Asks the database server for its current date and drops the time part. If the query
        ''' returns no rows it falls back to the local machine's date; a null or missing column
        ''' gives 1900-01-01.
        ''' </summary>
        Public Function DaDataServidor() As Date
            Dim sqlcmd As String = "SELECT  GETDATE() AS Data"
            Dim _dt As DataTable = SQL.Q(BdItem.inovar, sqlcmd)

            If _dt.Rows.Count <> 0 Then
                Return _dt.Rows(0).Try("Data", New Date(1900, 1, 1)).Date

            Else
                Return New Date(Date.Now.Year, Date.Now.Month, Date.Now.Day)

            End If

        End Function

    End Class
End Namespace
