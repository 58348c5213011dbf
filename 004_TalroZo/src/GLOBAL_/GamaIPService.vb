' Manages a school's allowed IP address ranges: it lists them, saves or deletes one with an audit
' log entry, and checks whether an address falls inside any of them. The check reuses the listing
' method, so it sees exactly the rows stored for that school.
Imports InovarDal.DALIDENT
Imports TalroZo.DALDTOs

Namespace GLOBAL_
Public Class GamaIPService


    Public Function DaListaGamasIP(ByVal pkEscola As Integer) As List(Of DTOGamaIP)
        Using t As DataTable = _
            DB.Select() _
                .From(GamaIP.Schema) _
                .Where(GamaIP.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                    .ExecuteDataSet.Tables(0)

            Return UtilService.ToTypedList(Of DTOGamaIP)(t)
        End Using
    End Function
    Public Sub GravaEnderecoIP(ByVal pk As Integer, pkEscola As Integer, ByVal inicio As String, fim As String, ByVal descricao As String, ByVal user As String, ByVal ip As String)
        Dim logS As New EnsinoBasico.LogService(user, ip)

        Dim u As New GamaIP(pk)
        ' Only an existing record is logged, and it is logged before its fields are overwritten,
        ' so the log holds the previous values.
        If Not u.IsNew Then
            logS.SetLog("A30679F0-C433-4CAE-9469-3E50558F27A4", u)
        End If
        u.Fk_Escola = pkEscola
        u.Descricao = descricao
        u.Inicio = inicio
        u.Fim = fim
        u.IPFixo = False 'Esta classe nao esta preparada para tratar da possibilidade de ser ip fixo.
        u.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    Public Sub ApagaEnderecoIP(pk As Integer, ByVal user As String, ByVal ip As String)
        Dim logS As New EnsinoBasico.LogService(user, ip)
        ' The record is loaded and logged before the delete, because afterwards there would be
        ' nothing left to read.
        logS.SetLog("DA12C1E6-DC14-468A-BB97-28182B6474A9", New GamaIP(pk))
        GamaIP.Delete(pk)
    End Sub

    Public Function VerificaIPDentroDaGamaPrevista(ByVal pkEscola As Integer, ByVal ip As String) As Boolean
        Dim gamas = DaListaGamasIP(pkEscola)

        ' Returns True on the first range that contains the address; a school with no ranges
        ' always yields False.
        For Each gama In gamas
            If MilaLia.Core.Extensions.IpAdresses.IpAddressIsInRange(ip, gama.Inicio, gama.Fim) Then
                Return True
            End If

        Next
        Return False
    End Function

End Class
End Namespace
