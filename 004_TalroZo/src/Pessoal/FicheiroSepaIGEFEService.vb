Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOsPESSOAL

Namespace Pessoal
    ''' <summary>
    ''' The SEPA payment files sent to IGeFE: one T_ExpFaturaSEPAIGEFE row per school, year and month (the table
    ''' DTOExpIGEFESepa names) and one T_ExpFaturaSEPAIGEFELog row per export, with the DTOs' fields as columns, in
    ''' the IGeFE files' database; created when missing.
    ''' </summary>
    Public Class FicheiroSepaIGEFEService

        Private Const CriaTabelas As String =
            "IF OBJECT_ID(N'dbo.T_ExpFaturaSEPAIGEFE', N'U') IS NULL " &
            "CREATE TABLE dbo.T_ExpFaturaSEPAIGEFE (PK_ExpIGEFE INT IDENTITY(1,1) NOT NULL PRIMARY KEY, FK_Escola INT NOT NULL, Ano INT NOT NULL, Mes INT NOT NULL, " &
            "CodigoEscola NVARCHAR(50) NULL, DataDR DATETIME NULL, ReferenciaEscola NVARCHAR(100) NULL, Iban NVARCHAR(50) NULL, BicSwift NVARCHAR(20) NULL); " &
            "IF OBJECT_ID(N'dbo.T_ExpFaturaSEPAIGEFELog', N'U') IS NULL " &
            "CREATE TABLE dbo.T_ExpFaturaSEPAIGEFELog (PK_ExpIGEFELog INT IDENTITY(1,1) NOT NULL PRIMARY KEY, FK_ExpIGEFE INT NOT NULL, VersaoSoftware NVARCHAR(50) NULL, " &
            "IBANEscola NVARCHAR(50) NULL, SWIFTEscola NVARCHAR(20) NULL, DescricaoBancoEscola NVARCHAR(255) NULL, DataRD DATETIME NULL, DataEnvio NVARCHAR(50) NULL, " &
            "RelatorioErros VARBINARY(MAX) NULL, TemErrosPDF BIT NULL, FicheiroExportado VARBINARY(MAX) NULL, NomeFicheiro NVARCHAR(255) NULL, EnderecoIP NVARCHAR(100) NULL, " &
            "Utilizador NVARCHAR(255) NULL, EnviouFicheiro BIT NULL, EnviouFicheiroComSucesso BIT NULL, RelatorioEnvioFicheiro NVARCHAR(MAX) NULL, FFEnviada NVARCHAR(50) NULL)"

        ''' <summary>
        ''' The school's SEPA export of the year and month with its exports' log (newest first); an empty one (key 0,
        ''' no code, bank data or log) when the month has none yet.
        ''' </summary>
        Public Function DaDadosExportacaoIGEFESEPA(IDEscola As Integer, Ano As Integer, Mes As Integer) As DTOExpIGEFESepa
            SQL.X(BdItem.FichasIgefe, CriaTabelas, SQL.EmptyParam)
            Dim T As DataTable = SQL.Q(BdItem.FichasIgefe, "SELECT TOP 1 * FROM dbo.T_ExpFaturaSEPAIGEFE WHERE (FK_Escola = @Escola) AND (Ano = @Ano) AND (Mes = @Mes) ORDER BY PK_ExpIGEFE DESC",
                                       SQL.Parameter("Escola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
            If T.Rows.Count = 0 Then
                Return New DTOExpIGEFESepa(0, Ano, Mes, "", Date.Today, "", "", "", New List(Of DTOExpIGEFESepaLOG))
            End If
            Dim R As DataRow = T.Rows(0)
            Dim PK As Integer = R.Try("PK_ExpIGEFE", 0)
            Dim Logs As New List(Of DTOExpIGEFESepaLOG)
            For Each L As DataRow In SQL.Q(BdItem.FichasIgefe, "SELECT * FROM dbo.T_ExpFaturaSEPAIGEFELog WHERE (FK_ExpIGEFE = @PK) ORDER BY PK_ExpIGEFELog DESC", SQL.Parameter("PK", PK)).Rows
                Dim Ficheiro As Byte() = L.Try(Of Byte())("FicheiroExportado", Nothing)
                Logs.Add(New DTOExpIGEFESepaLOG(L.Try("PK_ExpIGEFELog", 0), L.Try("VersaoSoftware", ""), L.Try("IBANEscola", ""), L.Try("SWIFTEscola", ""), L.Try("DescricaoBancoEscola", ""),
                                                L.Try(Of Date)("DataRD", New Date(1900, 1, 1)), L.Try("DataEnvio", ""), L.Try(Of Byte())("RelatorioErros", Nothing), L.Try("TemErrosPDF", False),
                                                Ficheiro, L.Try("NomeFicheiro", ""), L.Try("EnderecoIP", ""), L.Try("Utilizador", ""), L.Try("EnviouFicheiro", False),
                                                L.Try("EnviouFicheiroComSucesso", False), L.Try("RelatorioEnvioFicheiro", ""), Ficheiro IsNot Nothing AndAlso Ficheiro.Length > 0, L.Try("FFEnviada", "")))
            Next
            Return New DTOExpIGEFESepa(PK, Ano, Mes, R.Try("CodigoEscola", ""), R.Try(Of Date)("DataDR", Date.Today), R.Try("ReferenciaEscola", ""), R.Try("Iban", ""), R.Try("BicSwift", ""), Logs)
        End Function

    End Class
End Namespace
