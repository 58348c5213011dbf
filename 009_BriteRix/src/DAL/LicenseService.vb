' Reads and saves one school's licence string in the Licenca table and reads the current date from
' the database server. The check, the read and the save each load the record by the school key
' Fk_Escola, so saving updates the row found there or inserts one when none exists.
Imports SubSonic
Namespace DAL
    Public Class LicenseService

        Dim ServicoUtil As UtilService = New UtilService

#Region " Verifica Licença "

        Public Function VerificaTabelaLicencaTemDados(ByVal IDEscola As Integer) As Boolean
            Try
                Dim L As Licenca = New Licenca(Licenca.Columns.Fk_Escola, IDEscola)
                ' IsNew means no row matched, so a school without a licence and a failed query
                ' both return False.
                Return Not L.IsNew
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Function LeLicencaDaBaseDados(ByVal IDEscola As Integer) As String
            Dim L As Licenca = New Licenca(Licenca.Columns.Fk_Escola, IDEscola)
            Return L.LicencaX
        End Function

        Public Sub GravaLicenca(ByVal Licenca As String, ByVal IDEscola As Integer)
            Dim L As DAL.Licenca = New DAL.Licenca(DAL.Licenca.Columns.Fk_Escola, IDEscola)
            L.Fk_Escola = IDEscola
            L.LicencaX = Licenca
            L.Save()
        End Sub

        Function DaDataServidor() As DateTime
            Dim sSQL As String = "SELECT CONVERT(DATETIME, GETDATE(), 105) AS Data"
            Dim Ds As DataSet = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)

            If Ds.Tables(0).Rows.Count <> 0 Then
                Return UtilService.CDateMinha(CStr(Ds.Tables(0).Rows(0).Item(0)))
            End If
            Return New Date(Date.Now.Year, Date.Now.Month, Date.Now.Day)
        End Function
#End Region
    End Class
End Namespace
