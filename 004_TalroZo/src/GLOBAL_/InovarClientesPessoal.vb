' Reads the logged MISI export sends for one year and groups them by export. GetRequisicoesFundos
' joins each export header to its log rows that record a sent file. For each distinct export, it
' builds one ReqFundosEnviada with the month name, the latest send time and that send's success
' flag, plus one detail per log row. The two nested classes only carry data, and each has an empty
' constructor and a full one.
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_
Public Class InovarClientesPessoal

    Public Class ReqFundosEnviada
        Public Property mes As String
        Public Property ultimoenvioefetuado As String
        Public Property enviosucesso As Boolean
        ''' <summary>
        ''' Filled in the order the rows are read, newest send first.
        ''' </summary>
        Public Property detalheenvio As List(Of ReqFundosEnviadaDetalhe)

        Sub New()
        End Sub

        Sub New(mes As String, ultimoenvioefetuado As String, enviosucesso As Boolean, detalheenvio As List(Of ReqFundosEnviadaDetalhe))
            Me.mes = mes
            Me.ultimoenvioefetuado = ultimoenvioefetuado
            Me.enviosucesso = enviosucesso
            Me.detalheenvio = detalheenvio
        End Sub
    End Class

    Public Class ReqFundosEnviadaDetalhe
        Public Property dataEnvio As Date
        Public Property envioSucesso As Boolean
        Public Property errosMisi As String
        Public Property resultadoIGEFE As String

        Sub New()
        End Sub

        Sub New(dataEnvio As Date, envioSucesso As Boolean, errosMisi As String, resultadoIGEFE As String)
            Me.dataEnvio = dataEnvio
            Me.envioSucesso = envioSucesso
            Me.errosMisi = errosMisi
            Me.resultadoIGEFE = resultadoIGEFE
        End Sub
    End Class

    Function GetRequisicoesFundos(Ano As Integer) As List(Of ReqFundosEnviada)
        Dim reqFundos As New List(Of ReqFundosEnviada)

        Dim strSQL As String = "SELECT ExportacaoMISI.PK_ExportacaoMISI, ExportacaoMISI.Mes, ExportacaoMISILOG.EnvioComSucesso, ExportacaoMISILOG.RelatorioEnvio, ExportacaoMISILOG.DataEnvio, "
        strSQL &= "ExportacaoMISILOG.RelatorioErros, ExportacaoMISILOG.ResultadoIGEFE, ExportacaoMISILOG.NomeFicheiroIGEFE "
        strSQL &= "FROM ExportacaoMISI INNER JOIN ExportacaoMISILOG ON ExportacaoMISI.PK_ExportacaoMISI = ExportacaoMISILOG.FK_ExportacaoMISI "
        ' Only log rows with EnviouFicheiro nonzero are included, which excludes attempts that
        ' sent no file.
        strSQL &= "WHERE (ExportacaoMISI.Ano = @Ano) AND (ExportacaoMISILOG.EnviouFicheiro <> 0) "
        strSQL &= "order by ExportacaoMISI.Mes "
        Dim table As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.NA, strSQL, MilaLia.Core.SQL.Parameter("Ano", Ano))

        ' A year with no matching rows returns an empty list, not Nothing.
        If (table.Rows.Count = 0) Then
            Return reqFundos
        End If

        Dim serUV As New Pessoal.UtilVencimentosService

        ' Produces one ReqFundosEnviada per distinct export id, whatever the number of log rows
        ' each has.
        Dim lstPKExportacaoMISI = table.Distinct("PK_ExportacaoMISI").ToList()

        For Each pkExportMISI In lstPKExportacaoMISI
            Dim NomeMes As String = ""
            ' A fixed early sentinel that any real send date beats. If no row has a date, it
            ' remains the reported last send and EnvioSucesso stays False.
            Dim DataUltimoEnvioEfetuado As Date = New Date(1900, 1, 1).Date
            Dim EnvioSucesso As Boolean = False

            Dim DetalheEnvio As New List(Of ReqFundosEnviadaDetalhe)

            ' Rows are filtered to this export and sorted by DataEnvio descending, so the month
            ' name comes from the newest row.
            For Each lnhDados In table.Select("PK_ExportacaoMISI = " & pkExportMISI, "DataEnvio Desc")
                If NomeMes = "" Then
                    NomeMes = serUV.DaNomeMesVencimento(lnhDados.Try("Mes", 0), True, False)
                End If

                Dim DataEnvio As Date = lnhDados.Try("DataEnvio", New Date(1900, 1, 1, 0, 0, 0))
                ' Uses a strict comparison, so when two sends share the newest date, the success
                ' flag comes from the first one read.
                If DataEnvio > DataUltimoEnvioEfetuado Then
                    DataUltimoEnvioEfetuado = DataEnvio
                    EnvioSucesso = lnhDados.Try("EnvioComSucesso", False)
                End If

                Dim resultadoIGEFE As String = lnhDados.Try("ResultadoIGEFE", "")
                ' A result that is blank or only line breaks is replaced with a fixed message.
                If Trim(Replace(resultadoIGEFE, vbCrLf, "")) = "" Then
                    resultadoIGEFE = "Não foi enviado para o IGEFE"
                End If

                DetalheEnvio.Add(New ReqFundosEnviadaDetalhe(DataEnvio, lnhDados.Try("EnvioComSucesso", False), lnhDados.Try("RelatorioErros", ""), resultadoIGEFE))
            Next

            ' The latest send date is stored as text formatted with To_ddmmyyyyhhmmss.
            reqFundos.Add(New ReqFundosEnviada(NomeMes, DataUltimoEnvioEfetuado.To_ddmmyyyyhhmmss(), EnvioSucesso, DetalheEnvio))
        Next

        Return reqFundos
    End Function
End Class
End Namespace
