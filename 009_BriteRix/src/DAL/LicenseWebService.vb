' Stores one licence string per school and version in the LicencaWeb table and fetches licences
' from a SOAP licence service. SetLicenseToBDByWebService drives the flow: it takes the school's
' print name and NIF, asks the service for a licence, parses it with LicenseWeb to learn its
' version, and saves it under that version through GravaLicenca. Rows are looked up by the pair
' Fk_Escola and Versao, and reads and saves use the first row returned. The two web-service
' methods write failures to the error log under Caminho instead of raising them.
Imports SubSonic

Namespace DAL
    Public Class LicenseWebService

        Public Sub New()

        End Sub

        Public Function VerificaTabelaLicencaTemDados(ByVal IDEscola As Integer, ByVal Versao As String) As Boolean
            Try
                Dim Encontrou As Boolean

                Dim L As New LicencaWeb(LicencaWeb.Columns.Fk_Escola, IDEscola)

                Encontrou = False
                Dim Ds As DataSet = DB.Select(LicencaWeb.Columns.Pk_LicencaWeb).From(LicencaWeb.Schema).Where(LicencaWeb.Columns.Fk_Escola).IsEqualTo(IDEscola).And(LicencaWeb.Columns.Versao).IsEqualTo(Versao).ExecuteDataSet

                ' A row with a DBNull key counts as not found; any exception also gives False.
                If Ds.Tables(0).Rows.Count <> 0 AndAlso Ds.Tables(0).Rows(0).Item(0) IsNot DBNull.Value Then
                    Encontrou = True
                End If

                Return Encontrou

            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Function LeLicencaDaBaseDados(ByVal IDEscola As Integer, ByVal Versao As String) As String
            Dim Licenca As String = ""
            Dim Ds As DataSet = DB.Select(LicencaWeb.Columns.Licenca).From(LicencaWeb.Schema).Where(LicencaWeb.Columns.Fk_Escola).IsEqualTo(IDEscola).And(LicencaWeb.Columns.Versao).IsEqualTo(Versao).ExecuteDataSet

            If Ds.Tables(0).Rows.Count <> 0 AndAlso Ds.Tables(0).Rows(0).Item(0) IsNot DBNull.Value Then
                Licenca = CStr(Ds.Tables(0).Rows(0).Item(0))
            End If

            Return Licenca
        End Function


        Public Sub GravaLicenca(ByVal Licenca As String, ByVal IDEscola As Integer, ByVal Versao As String)
            Dim PK As Integer = 0
            Dim Ds As DataSet = DB.Select(LicencaWeb.Columns.Pk_LicencaWeb).From(LicencaWeb.Schema).Where(LicencaWeb.Columns.Fk_Escola).IsEqualTo(IDEscola).And(LicencaWeb.Columns.Versao).IsEqualTo(Versao).ExecuteDataSet

            ' PK stays 0 when the school has no row for this version; that key is then expected to
            ' load a new record, so Save inserts instead of updating.
            If Ds.Tables(0).Rows.Count <> 0 AndAlso Ds.Tables(0).Rows(0).Item(0) IsNot DBNull.Value Then
                PK = CInt(Ds.Tables(0).Rows(0).Item(0))
            End If

            Dim L As New LicencaWeb(PK)
            L.Fk_Escola = IDEscola
            L.Licenca = Licenca
            L.Versao = Versao
            L.Save()
        End Sub

        Function DaDataServidor() As DateTime
            Dim sSQL As String = "SELECT CONVERT(DATETIME, GETDATE(), 105) AS Data"
            Dim UServ As New UtilService
            Dim Ds As DataSet = UServ.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)

            If Ds.Tables(0).Rows.Count <> 0 Then
                Return UtilService.CDateMinha(CStr(Ds.Tables(0).Rows(0).Item(0)))
            End If
            Return New Date(Date.Now.Year, Date.Now.Month, Date.Now.Day)
        End Function

        Public Function GetLicenseFromWebService(ByVal Caminho As String, ByVal appitem As MilaLia.Core.Shared.AppItem, ByVal nomeImpressao As String, ByVal nif As String, ByVal major As Integer) As String
            Dim US As New UtilService
            ' Assigning the function name sets the result, so a failed call returns an empty
            ' string.
            GetLicenseFromWebService = ""
            Try
                ' Only the first configured service address is used, and it replaces the client's
                ' own endpoint before the call.
                Dim S As String = MilaLia.Core.Shared.LicenseWeb.ServiceUrls().First
                Dim LWS As New GalmelioLicensesWS.LicensesSoapClient
                Dim EP As System.ServiceModel.EndpointAddress = New System.ServiceModel.EndpointAddress(S)
                LWS.Endpoint.Address = EP
                GetLicenseFromWebService = LWS.GetLicenseData(CInt(appitem), nomeImpressao, nif, major)

            Catch ex As Exception
                US.WriteLogErros(Caminho, ex, "GetLicenseFromWebService")
            End Try
        End Function

        Public Sub SetLicenseToBDByWebService(ByVal Caminho As String, ByVal IDEscola As Integer, ByVal app As MilaLia.Core.Shared.AppItem, ByVal major As Integer)
            Dim US As New UtilService

            Try
                Dim E As New Escola(IDEscola)
                Dim LicAnterior As String = ""
                Dim linha As String = ""
                Dim linhanif As String = ""

                linha = E.NomeImpressao
                ' A school without a NIF sends an empty string as its NIF.
                If E.NifHasValue Then
                    linhanif = CStr(E.Nif)
                End If

                LicAnterior = GetLicenseFromWebService(Caminho, app, linha, linhanif, major)
                ' An empty reply, whether from the service or from a logged failure, stores
                ' nothing. Otherwise the licence is parsed only for its version, which keys the
                ' saved row; an unreadable licence parses as version 0.
                If LicAnterior <> "" Then
                    Dim L As New LicenseWeb(LicAnterior)
                    GravaLicenca(LicAnterior, IDEscola, CStr(L.Version))
                End If
            Catch ex As Exception
                US.WriteLogErros(Caminho, ex, "SetLicenseToBDByWebService")
            End Try
        End Sub
    End Class
End Namespace
