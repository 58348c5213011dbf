Imports InovarDal.SubSonicHelper
Imports TalroZo.DALDTOsSASE
Imports MilaLia.Core.Extensions.Data

Namespace SASE
    ' The stored monthly financial analyses (Mapa 7A): S_AnaliseFinanceira (school, economic year, month), whose key
    ' S_AnaliseFinanceiraPapelaria and S_AnaliseFinanceiraSeguroEscolar already point at, and its global lines
    ' S_AnaliseFinanceiraGlobal with DtoAnaliseFinanceiraGlobal's columns. No DAL record holds these two: they are
    ' created when missing (as ResticoesDisciplinasBlocosService creates its table).
    Partial Public Class AnaliseFinanceiraService

        Private Shared TabelasAnaliseCriadas As Boolean

        Private Shared Sub CriaTabelasAnalise()
            If TabelasAnaliseCriadas Then Return
            MilaLia.Core.SQL.X(ConnString.SubsonicProviderHelpers.Sase,
                "IF OBJECT_ID(N'dbo.S_AnaliseFinanceira', N'U') IS NULL CREATE TABLE dbo.S_AnaliseFinanceira (PK_AnaliseFinanceira INT IDENTITY(1,1) NOT NULL PRIMARY KEY, " &
                "FK_Escola INT NOT NULL, AnoEconomico INT NOT NULL, Mes INT NOT NULL)", MilaLia.Core.SQL.EmptyParam)
            MilaLia.Core.SQL.X(ConnString.SubsonicProviderHelpers.Sase,
                "IF OBJECT_ID(N'dbo.S_AnaliseFinanceiraGlobal', N'U') IS NULL CREATE TABLE dbo.S_AnaliseFinanceiraGlobal (PK_AnaliseFinanceiraGlobal INT IDENTITY(1,1) NOT NULL PRIMARY KEY, " &
                "FK_AnaliseFinanceira INT NOT NULL, Tipo INT NOT NULL, Numero NVARCHAR(50) NULL, PropN NVARCHAR(50) NULL, SaldoInicial FLOAT NOT NULL, " &
                "ReceitaPropriaNumerario FLOAT NOT NULL, VerbaEnviadaPelaDRE FLOAT NOT NULL, DespesasPagas FLOAT NOT NULL, SaldoFinal FLOAT NOT NULL, " &
                "ReceitaNaoCobradasAcumuladas FLOAT NOT NULL, EncargosAssumidosENaoSatisfeitosAcumulados FLOAT NOT NULL, PosicaoEconomica FLOAT NOT NULL)", MilaLia.Core.SQL.EmptyParam)
            TabelasAnaliseCriadas = True
        End Sub

        ''' <summary>
        ''' The school's stored analysis of that month of the economic year, with a global line for every type
        ''' (Tipos.AnaliseFinanceiraGlobal): a type with no stored line, or a month with no analysis (key 0), has zeros.
        ''' </summary>
        Public Function GetAnaliseFinaceiraByMesAnoEconomico(ByVal Mes As Integer, ByVal AnoEconomico As Integer, ByVal IDEscola As Integer) As DTOAnaliseFinanceira
            CriaTabelasAnalise()
            Dim ret As New DTOAnaliseFinanceira With {.FK_Escola = IDEscola, .AnoEconomico = AnoEconomico, .Mes = Mes}
            Dim cab As DataTable = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Sase,
                "SELECT TOP 1 PK_AnaliseFinanceira FROM dbo.S_AnaliseFinanceira WHERE FK_Escola = @escola AND AnoEconomico = @ano AND Mes = @mes ORDER BY PK_AnaliseFinanceira DESC",
                MilaLia.Core.SQL.Parameter("escola", IDEscola), MilaLia.Core.SQL.Parameter("ano", AnoEconomico), MilaLia.Core.SQL.Parameter("mes", Mes))
            If cab.Rows.Count > 0 Then ret.PK_AnaliseFinanceira = cab.Rows(0).Try("PK_AnaliseFinanceira", 0)

            Dim linhas As New Dictionary(Of Integer, DataRow)
            If ret.PK_AnaliseFinanceira <> 0 Then
                For Each r As DataRow In MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Sase,
                        "SELECT * FROM dbo.S_AnaliseFinanceiraGlobal WHERE FK_AnaliseFinanceira = @af", MilaLia.Core.SQL.Parameter("af", ret.PK_AnaliseFinanceira)).Rows
                    linhas(r.Try("Tipo", 0)) = r
                Next
            End If

            Dim descricoes = Tipos.AnaliseFinanceiraGlobal_ToDictionaryOrdV1()
            Dim ordem As Integer = 0
            For Each tipo As Tipos.AnaliseFinanceiraGlobal In [Enum].GetValues(GetType(Tipos.AnaliseFinanceiraGlobal))
                Dim t As Integer = CInt(tipo)
                ordem += 1
                Dim sigla As String = MilaLia.Core.Extensions.Enums.GetDescription(tipo)
                Dim descricao As String = If(descricoes.ContainsKey(t), descricoes(t), sigla)
                Dim r As DataRow = If(linhas.ContainsKey(t), linhas(t), Nothing)
                If r Is Nothing Then
                    ret.AnaliseFinanceiraGlobal(t) = New DtoAnaliseFinanceiraGlobal(0, ret.PK_AnaliseFinanceira, t, CStr(t), descricao, sigla, 0, 0, 0, "", 0, 0, 0, 0, 0, ordem)
                Else
                    ret.AnaliseFinanceiraGlobal(t) = New DtoAnaliseFinanceiraGlobal(r.Try("PK_AnaliseFinanceiraGlobal", 0), ret.PK_AnaliseFinanceira, t, r.Try("Numero", CStr(t)), descricao, sigla,
                        r.Try("SaldoInicial", 0.0), r.Try("ReceitaPropriaNumerario", 0.0), r.Try("VerbaEnviadaPelaDRE", 0.0), r.Try("PropN", ""),
                        r.Try("DespesasPagas", 0.0), r.Try("SaldoFinal", 0.0), r.Try("ReceitaNaoCobradasAcumuladas", 0.0),
                        r.Try("EncargosAssumidosENaoSatisfeitosAcumulados", 0.0), r.Try("PosicaoEconomica", 0.0), ordem)
                End If
            Next
            Return ret
        End Function

        ''' <summary>
        ''' The back page of an analysis: the stationery and insurance sections from the month's paid charges (as
        ''' GetPapelariaVerso and GetSeguroVerso work them out). The canteen, buffet, milk and aid sections have no
        ''' source in the code and are left empty; the flags therefore change nothing.
        ''' </summary>
        Public Function GetAnaliseFinanceiraVerso(ByVal Analise As DTOAnaliseFinanceira, ByVal Recalcular As Boolean, ByVal CalculoRefeitorioFC As Boolean) As DTOAnaliseFinanceiraVerso
            Dim papelaria = GetPapelariaVerso(Analise.PK_AnaliseFinanceira, Analise.Mes, Analise.AnoEconomico, Analise.FK_Escola)
            Dim seguro = GetSeguroVerso(Analise.PK_AnaliseFinanceira, Analise.Mes, Analise.AnoEconomico, Analise.FK_Escola)
            Return New DTOAnaliseFinanceiraVerso(Nothing, Nothing, Nothing, papelaria, seguro, New List(Of DTOAnaliseFinanceiraAuxiliosEconomicos))
        End Function

    End Class
End Namespace
