Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared
Imports Dto = TalroZo.DALDTOsPESSOAL

Namespace EXP_Pessoal_IGEFE
    ''' <summary>
    ''' The log of the IGeFE staff sends: one ExportacaoIGEFE row per school, year and month, one ExportacaoIGEFELog row
    ''' per send (with the zip sent) and one ExportacaoIGEFELogPessoal row per person it covered. The tables are those
    ''' FicheiroIGEFEService reads, in the IGeFE files' database, with the columns it reads and writes; created when
    ''' missing.
    ''' </summary>
    Public Class IGEFEService

        ''' <summary>
        ''' Each CREATE TABLE runs only when OBJECT_ID finds no user table of that name, so the
        ''' script can run before every call. A table that already exists is left as it is, even if
        ''' it lacks a column listed here. The FK_ columns carry no constraint, so the links between
        ''' the three tables exist only through the keys the inserts below write.
        ''' </summary>
        Private Const CriaTabelas As String =
            "IF OBJECT_ID(N'dbo.ExportacaoIGEFE', N'U') IS NULL " &
            "CREATE TABLE dbo.ExportacaoIGEFE (PK_ExportacaoIGEFE INT IDENTITY(1,1) NOT NULL PRIMARY KEY, FK_Escola INT NULL, Ano INT NOT NULL, Mes INT NOT NULL, " &
            "CodigoEscola NVARCHAR(50) NULL, CreatedOn DATETIME NULL, CreatedBy NVARCHAR(50) NULL); " &
            "IF OBJECT_ID(N'dbo.ExportacaoIGEFELog', N'U') IS NULL " &
            "CREATE TABLE dbo.ExportacaoIGEFELog (PK_ExportacaoIGEFELog INT IDENTITY(1,1) NOT NULL PRIMARY KEY, FK_ExportacaoIGEFE INT NOT NULL, VersaoSoftware NVARCHAR(50) NULL, " &
            "EnviouFicheiro BIT NULL, EnvioComSucesso BIT NULL, Erro NVARCHAR(MAX) NULL, ResultadoIGEFE NVARCHAR(MAX) NULL, Ficheiro VARBINARY(MAX) NULL, NomeFicheiro NVARCHAR(255) NULL, " &
            "IP NVARCHAR(100) NULL, Utilizador NVARCHAR(255) NULL, CodigoEscola NVARCHAR(50) NULL, CreatedOn DATETIME NULL, CreatedBy NVARCHAR(50) NULL); " &
            "IF OBJECT_ID(N'dbo.ExportacaoIGEFELogPessoal', N'U') IS NULL " &
            "CREATE TABLE dbo.ExportacaoIGEFELogPessoal (PK_ExportacaoIGEFELogPessoal INT IDENTITY(1,1) NOT NULL PRIMARY KEY, Fk_ExportacaoIGEFELog INT NOT NULL, Fk_Pessoal INT NOT NULL, " &
            "Processo INT NULL, Nome NVARCHAR(255) NULL, FichPessal BIT NULL, FichVencimentos BIT NULL, FichFaltas BIT NULL, FichTempoServico BIT NULL, FichCessacao BIT NULL, " &
            "CreatedOn DATETIME NULL, CreatedBy NVARCHAR(50) NULL, ModifiedOn DATETIME NULL, ModifiedBy NVARCHAR(255) NULL, PDocente BIT NULL)"

        ''' <summary>The export of the school, year and month (created on its first send); returns its key.</summary>
        Public Function GravaExportacaoIGEFE(IDEscola As Integer, Ano As Integer, Mes As Integer, CodigoEscola As String, CreatedBy As String) As Integer
            ' Running the create script first means either method can be the first one called on a
            ' database that has none of the tables yet.
            SQL.X(BdItem.FichasIgefe, CriaTabelas, SQL.EmptyParam)
            ' ISNULL(FK_Escola, 0) makes a row stored with a NULL school match IDEscola 0, and
            ' ISNULL(MAX(...), 0) turns no match into 0. If several rows match, the highest key is
            ' the one reused.
            Dim Id As Integer = SQL.S(Of Integer)(BdItem.FichasIgefe, "SELECT ISNULL(MAX(PK_ExportacaoIGEFE), 0) FROM dbo.ExportacaoIGEFE WHERE (ISNULL(FK_Escola, 0) = @Escola) AND (Ano = @Ano) AND (Mes = @Mes)",
                                              SQL.Parameter("Escola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
            ' Identity keys start at 1, so a positive value can only be an existing row. For
            ' example, school 12 and month 3 with no row yet yield 0 and fall through to the
            ' insert.
            If Id > 0 Then Return Id
            ' SCOPE_IDENTITY returns the key this insert made, cast so SQL.S can read it as
            ' Integer. A Nothing school code is stored as an empty string. Left cuts CreatedBy to
            ' the column's 50 characters, so a 60-character name keeps its first 50.
            Return SQL.S(Of Integer)(BdItem.FichasIgefe, "INSERT INTO dbo.ExportacaoIGEFE (FK_Escola, Ano, Mes, CodigoEscola, CreatedOn, CreatedBy) VALUES (@Escola, @Ano, @Mes, @Codigo, GETDATE(), @By); SELECT CAST(SCOPE_IDENTITY() AS INT)",
                                     SQL.Parameter("Escola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("Codigo", If(CodigoEscola, "")), SQL.Parameter("By", Left(If(CreatedBy, ""), 50)))
        End Function

        ''' <summary>Logs one send of the export (its outcome, the zip sent) and the people it covered, one row each.</summary>
        Public Function GravaExportacaoIGEFELOG(FKExportacao As Integer, VersaoSoftware As String, EnviouFicheiro As Boolean, EnvioComSucesso As Boolean, Erro As String, ResultadoIGEFE As String, Ficheiro As Byte(), NomeFicheiro As String, IP As String, Utilizador As String, CreatedBy As String, LPessoal As List(Of Dto.DTOExpPIGEFELogPessoalEnviado), CodigoEscola As String) As Integer
            SQL.X(BdItem.FichasIgefe, CriaTabelas, SQL.EmptyParam)
            ' A Nothing zip becomes a zero-length array, so Ficheiro gets an empty value rather
            ' than NULL. Setting DbType to Binary fixes the parameter's type whatever
            ' SQL.Parameter inferred.
            Dim PFicheiro = SQL.Parameter("Ficheiro", If(Ficheiro, New Byte() {}))
            PFicheiro.DbType = DbType.Binary
            ' The new log row's key comes back from SCOPE_IDENTITY and ties every person row below
            ' to this send. Every Nothing string is stored as an empty string.
            Dim PKLog As Integer = SQL.S(Of Integer)(BdItem.FichasIgefe,
                "INSERT INTO dbo.ExportacaoIGEFELog (FK_ExportacaoIGEFE, VersaoSoftware, EnviouFicheiro, EnvioComSucesso, Erro, ResultadoIGEFE, Ficheiro, NomeFicheiro, IP, Utilizador, CodigoEscola, CreatedOn, CreatedBy) " &
                "VALUES (@Exp, @Versao, @Enviou, @Sucesso, @Erro, @Resultado, @Ficheiro, @Nome, @IP, @Utilizador, @Codigo, GETDATE(), @By); SELECT CAST(SCOPE_IDENTITY() AS INT)",
                SQL.Parameter("Exp", FKExportacao), SQL.Parameter("Versao", If(VersaoSoftware, "")), SQL.Parameter("Enviou", EnviouFicheiro), SQL.Parameter("Sucesso", EnvioComSucesso),
                SQL.Parameter("Erro", If(Erro, "")), SQL.Parameter("Resultado", If(ResultadoIGEFE, "")), PFicheiro, SQL.Parameter("Nome", If(NomeFicheiro, "")), SQL.Parameter("IP", If(IP, "")),
                SQL.Parameter("Utilizador", If(Utilizador, "")), SQL.Parameter("Codigo", If(CodigoEscola, "")), SQL.Parameter("By", Left(If(CreatedBy, ""), 50)))

            ' A Nothing list is treated as empty, so the log row is still written but no person
            ' rows follow. Each person takes one separate INSERT.
            For Each P In If(LPessoal, New List(Of Dto.DTOExpPIGEFELogPessoalEnviado))
                ' _FichPessoal is written to the column spelled FichPessal, and _Docente is
                ' written to PDocente. ModifiedOn and ModifiedBy are not set, so they stay NULL.
                SQL.X(BdItem.FichasIgefe,
                      "INSERT INTO dbo.ExportacaoIGEFELogPessoal (Fk_ExportacaoIGEFELog, Fk_Pessoal, Processo, Nome, FichPessal, FichVencimentos, FichFaltas, FichTempoServico, FichCessacao, CreatedOn, CreatedBy, PDocente) " &
                      "VALUES (@Log, @Pessoal, @Processo, @Nome, @FP, @FV, @FF, @FT, @FC, GETDATE(), @By, @Docente)",
                      SQL.Parameter("Log", PKLog), SQL.Parameter("Pessoal", P._FkPessoal), SQL.Parameter("Processo", P._Processo), SQL.Parameter("Nome", If(P._Nome, "")),
                      SQL.Parameter("FP", P._FichPessoal), SQL.Parameter("FV", P._FichVencimentos), SQL.Parameter("FF", P._FichFaltas), SQL.Parameter("FT", P._FichTempoServico),
                      SQL.Parameter("FC", P._FichCessacao), SQL.Parameter("By", Left(If(CreatedBy, ""), 50)), SQL.Parameter("Docente", P._Docente))
            Next
            ' The key of the log row is returned, not the number of people written.
            Return PKLog
        End Function

    End Class
End Namespace
