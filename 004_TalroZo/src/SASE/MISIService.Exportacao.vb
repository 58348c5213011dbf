Imports InovarDal
Imports InovarDal.DALSASE
Imports InovarDal.SubSonicHelper
Imports TalroZo.DALDTOsSASE
Imports MilaLia.Core.Extensions.Data

Namespace SASE
    ' The pieces of the monthly SASE export to MISI (DaDadosExportacaoMISI). The export's header is S_ExportacaoMISI,
    ' read by school, school year and month. Its send log and the totals saved with it (aid, transported pupils, ASE
    ' pupils) have no DAL record: tables of the SASE database named after their DTOs, created when missing (as
    ' ResticoesDisciplinasBlocosService creates its table).
    Partial Public Class MISIService

        Private Shared TabelasExportacaoCriadas As Boolean

        Private Shared Sub CriaTabelasExportacao()
            If TabelasExportacaoCriadas Then Return
            Dim tabelas As String() = {
                "S_ExportacaoMISILOG (PK_ExportacaoMISILOG INT IDENTITY(1,1) NOT NULL PRIMARY KEY, FK_ExportacaoMISI INT NOT NULL, Data DATETIME NOT NULL, Utilizador NVARCHAR(255) NULL, Descricao NVARCHAR(MAX) NULL)",
                "S_ExportacaoMISIAuxilios (PK_ExportacaoMISIAuxilios INT IDENTITY(1,1) NOT NULL PRIMARY KEY, FK_ExportacaoMISI INT NOT NULL, Ciclo INT NOT NULL, Escalao INT NOT NULL, TipoAuxilio INT NOT NULL, NumeroAlunos INT NOT NULL, Valor FLOAT NOT NULL)",
                "S_ExportacaoMISITransportados (PK_ExportacaoMISITransportados INT IDENTITY(1,1) NOT NULL PRIMARY KEY, FK_ExportacaoMISI INT NOT NULL, Ciclo INT NOT NULL, Modalidade INT NOT NULL, LocalOrigem INT NOT NULL, TotalAlunos INT NOT NULL)",
                "S_ExportacaoMISIASE (PK_ExportacaoMISIASE INT IDENTITY(1,1) NOT NULL PRIMARY KEY, FK_ExportacaoMISI INT NOT NULL, Ano INT NOT NULL, Escalao NVARCHAR(50) NULL, FK_Escalao INT NOT NULL, Total INT NOT NULL)"}
            For Each t In tabelas
                Dim nome As String = t.Substring(0, t.IndexOf(" "c))
                MilaLia.Core.SQL.X(ConnString.SubsonicProviderHelpers.Sase, "IF OBJECT_ID(N'dbo." & nome & "', N'U') IS NULL CREATE TABLE dbo." & t, MilaLia.Core.SQL.EmptyParam)
            Next
            TabelasExportacaoCriadas = True
        End Sub

        Private Shared Function LeTotais(ByVal Tabela As String, ByVal IDExportacaoMISI As Integer) As DataTable
            CriaTabelasExportacao()
            Return MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Sase, "SELECT * FROM dbo." & Tabela & " WHERE FK_ExportacaoMISI = @exp",
                                      MilaLia.Core.SQL.Parameter("exp", IDExportacaoMISI))
        End Function

        ''' <summary>The key of the school's export of that school year and month; 0 when there is none.</summary>
        Public Function DaIdExportacaoMISI(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, ByVal Mes As Integer) As Integer
            Dim dt As DataTable = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Sase,
                "SELECT TOP 1 PK_ExportacaoMISI FROM dbo.S_ExportacaoMISI WHERE FK_Escola = @escola AND AnoLectivo = @ano AND Mes = @mes ORDER BY PK_ExportacaoMISI DESC",
                MilaLia.Core.SQL.Parameter("escola", IDEscola), MilaLia.Core.SQL.Parameter("ano", AnoLectivo), MilaLia.Core.SQL.Parameter("mes", Mes))
            Return If(dt.Rows.Count = 0, 0, dt.Rows(0).Try("PK_ExportacaoMISI", 0))
        End Function

        ''' <summary>The sends of an export, oldest first (none for key 0).</summary>
        Public Function DaLOGExpMISI(ByVal IDExportacaoMISI As Integer) As List(Of DTOExpSaseMISILOG)
            Dim lista As New List(Of DTOExpSaseMISILOG)
            If IDExportacaoMISI = 0 Then Return lista
            For Each r As DataRow In LeTotais("S_ExportacaoMISILOG", IDExportacaoMISI).Select("", "Data ASC")
                lista.Add(New DTOExpSaseMISILOG With {.PK_ExportacaoMISILOG = r.Try("PK_ExportacaoMISILOG", 0), .FK_ExportacaoMISI = IDExportacaoMISI,
                          .Data = r.Try("Data", DateTime.MinValue), .Utilizador = r.Try("Utilizador", ""), .Descricao = r.Try("Descricao", "")})
            Next
            Return lista
        End Function

        ''' <summary>
        ''' The key of the economic year's quarter (S_AnoEconomicoTrimestre) whose quarter number is given; 0 when
        ''' the year or quarter is not set up.
        ''' </summary>
        Public Function GetIDTrimestreParaBalanco(ByVal Trimestre As Integer, ByVal AnoEconomico As Integer) As Integer
            Dim dt As DataTable = DB.Select(AnoEconomicoTrimestre.Columns.Pk_AnoEconomicoTrimestre).From(AnoEconomicoTrimestre.Schema).
                InnerJoin(DALSASE.AnoEconomico.Pk_AnoEconomicoColumn, AnoEconomicoTrimestre.Fk_AnoEconomicoColumn).
                InnerJoin(DALSASE.Trimestre.Pk_TrimestreColumn, AnoEconomicoTrimestre.Fk_TrimestreColumn).
                Where(DALSASE.AnoEconomico.Columns.AnoEconomicoX).IsEqualTo(CStr(AnoEconomico)).
                And(DALSASE.Trimestre.Columns.TrimestreX).IsEqualTo(CStr(Trimestre)).ExecuteDataSet.Tables(0)
            Return If(dt.Rows.Count = 0, 0, dt.Rows(0).Try(AnoEconomicoTrimestre.Columns.Pk_AnoEconomicoTrimestre, 0))
        End Function

        ''' <summary>
        ''' The school year's economic aid: the bonus movements of the school's applications (S_MovimentosContaCorrente),
        ''' by cycle, family-allowance bracket and bonus, with the applications counted once and the amounts summed.
        ''' </summary>
        Public Function GetMISI_Auxilios(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer) As DTOExpMISIAuxilios
            Dim difAF = New EscaloesService().GetDicionarioAbonoFamiliaListaIdsEscaloes(AnoLectivo)
            Dim dt As DataTable = DB.Select(MovimentosContaCorrente.Columns.Fk_Candidatura, MovimentosContaCorrente.Columns.Fk_Bonificacao, MovimentosContaCorrente.Columns.Valor,
                                            Candidatura.Columns.Fk_Ano, Candidatura.Columns.Fk_Escalao).
                From(MovimentosContaCorrente.Schema).InnerJoin(Candidatura.Pk_CandidaturaColumn, MovimentosContaCorrente.Fk_CandidaturaColumn).
                Where(Candidatura.Columns.Fk_Escola).IsEqualTo(IDEscola).And(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet.Tables(0)
            Dim ret As New DTOExpMISIAuxilios
            For Each g In dt.Rows.Cast(Of DataRow).GroupBy(Function(r) Tuple.Create(CicloDoAno(r.Try(Candidatura.Columns.Fk_Ano, 0)),
                                                                                 difAF.Where(Function(kv) kv.Value.Contains(r.Try(Candidatura.Columns.Fk_Escalao, 0))).Select(Function(kv) kv.Key).FirstOrDefault,
                                                                                 r.Try(MovimentosContaCorrente.Columns.Fk_Bonificacao, 0))).OrderBy(Function(x) x.Key.Item1).ThenBy(Function(x) x.Key.Item2).ThenBy(Function(x) x.Key.Item3)
                ret.Linhas.Add(New DTOExpMISIAuxilio With {.Ciclo = g.Key.Item1, .Escalao = g.Key.Item2, .TipoAuxilio = g.Key.Item3,
                               .NumeroAlunos = g.Select(Function(r) r.Try(MovimentosContaCorrente.Columns.Fk_Candidatura, 0)).Distinct.Count,
                               .Valor = Math.Round(g.Sum(Function(r) r.Try(MovimentosContaCorrente.Columns.Valor, 0.0)), 2)})
            Next
            Return ret
        End Function

        ''' <summary>The economic aid saved with an export.</summary>
        Public Function GetMISI_AuxiliosTabelasTotais(ByVal IDExportacaoMISI As Integer) As DTOExpMISIAuxilios
            Dim ret As New DTOExpMISIAuxilios
            For Each r As DataRow In LeTotais("S_ExportacaoMISIAuxilios", IDExportacaoMISI).Select("", "Ciclo, Escalao, TipoAuxilio")
                ret.Linhas.Add(New DTOExpMISIAuxilio With {.Ciclo = r.Try("Ciclo", 0), .Escalao = r.Try("Escalao", 0), .TipoAuxilio = r.Try("TipoAuxilio", 0),
                               .NumeroAlunos = r.Try("NumeroAlunos", 0), .Valor = r.Try("Valor", 0.0)})
            Next
            Return ret
        End Function

        ''' <summary>The school's accidents of that month of the school year (SE_Sinistro), and how many were pedestrian accidents.</summary>
        Public Function GetMISI_SeguroEscolar(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, ByVal Mes As Integer) As DTOExpMISISeguroEscolar
            Dim dt As DataTable = DB.Select(Sinistro.Columns.DataHora, Sinistro.Columns.Atropelamento).From(Sinistro.Schema).
                Where(Sinistro.Columns.Fk_Escola).IsEqualTo(IDEscola).And(Sinistro.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet.Tables(0)
            Dim doMes = dt.Rows.Cast(Of DataRow).Where(Function(r) r.Try(Sinistro.Columns.DataHora, DateTime.MinValue).Month = Mes).ToList
            Return New DTOExpMISISeguroEscolar With {.NumeroAcidentes = doMes.Count,
                                                     .NumeroAtropelamentos = doMes.Where(Function(r) r.Try(Sinistro.Columns.Atropelamento, False)).Count}
        End Function

        ''' <summary>
        ''' The school milk given out in that month of the economic year: the outputs (S_ProdutoSaida) of the
        ''' school's school-milk warehouses (S_ArmazemLeiteEscolarUtilizador), one line per warehouse.
        ''' </summary>
        Public Function GetMisi_LeiteEscolar(ByVal IDEscola As Integer, ByVal AnoLetivoTexto As String, ByVal Mes As Integer, ByVal AnoLectivo As Integer, ByVal AnoEconomico As Integer) As List(Of DTOExpMISILeiteEscolar)
            Dim lista As New List(Of DTOExpMISILeiteEscolar)
            Dim idsArmazens As List(Of Integer) = DB.Select(ArmazemLeiteEscolarUtilizador.Columns.Fk_Armazem).From(ArmazemLeiteEscolarUtilizador.Schema).
                ExecuteDataSet.Tables(0).Distinct(ArmazemLeiteEscolarUtilizador.Columns.Fk_Armazem)
            For Each idArmazem In idsArmazens
                Dim armazem As New Armazem(idArmazem)
                If armazem.IsNew OrElse armazem.Fk_Escola <> IDEscola Then Continue For
                Dim saidas = DB.Select(ProdutoSaida.Columns.DataSaida, ProdutoSaida.Columns.QuantidadeSaida, ProdutoSaida.Columns.ValorTotalSaida).From(ProdutoSaida.Schema).
                    Where(ProdutoSaida.Columns.Fk_Armazem).IsEqualTo(idArmazem).And(ProdutoSaida.Columns.AnoEconomico).IsEqualTo(AnoEconomico).
                    ExecuteDataSet.Tables(0).Rows.Cast(Of DataRow).Where(Function(r) r.Try(ProdutoSaida.Columns.DataSaida, DateTime.MinValue).Month = Mes).ToList
                lista.Add(New DTOExpMISILeiteEscolar With {.FK_Armazem = idArmazem, .NomeArmazem = armazem.NomeArmazem, .CodigoEscolaMISI = armazem.CodigoEscolaMISI,
                          .Quantidade = saidas.Sum(Function(r) r.Try(ProdutoSaida.Columns.QuantidadeSaida, 0.0)),
                          .Valor = Math.Round(saidas.Sum(Function(r) r.Try(ProdutoSaida.Columns.ValorTotalSaida, 0.0)), 2)})
            Next
            Return lista
        End Function

        ''' <summary>
        ''' The goods balance of a quarter (0 for months that close none: an empty balance) for the canteen (sector
        ''' group R), the buffet (B) and the stationery (P): purchases are the group's charges by RDF date, outputs
        ''' the value of its warehouses' outputs, the opening stock what the economic year bought less what it gave
        ''' out before the quarter.
        ''' </summary>
        Public Function GetMISI_Balanco(ByVal IDAnoEconomicoTrimestre As Integer) As DTOBalancoMercadorias
            Dim aet As New AnoEconomicoTrimestre(IDAnoEconomicoTrimestre)
            If IDAnoEconomicoTrimestre = 0 OrElse aet.IsNew Then
                Return New DTOBalancoMercadorias(New DTOItemBalancoMercadoria, New DTOItemBalancoMercadoria, New DTOItemBalancoMercadoria)
            End If
            Dim ae As New DALSASE.AnoEconomico(aet.Fk_AnoEconomico)
            Dim tri As New DALSASE.Trimestre(aet.Fk_Trimestre)
            Dim ano As Integer = CInt(Val(ae.AnoEconomicoX))
            Dim nTri As Integer = CInt(Val(tri.TrimestreX))
            Dim inicio As Date, fim As Date
            PeriodoDoTrimestre(ano, nTri, inicio, fim)
            Return New DTOBalancoMercadorias(ItemBalanco(ae.Fk_Escola, ano, "R", inicio, fim), ItemBalanco(ae.Fk_Escola, ano, "B", inicio, fim), ItemBalanco(ae.Fk_Escola, ano, "P", inicio, fim))
        End Function

        ''' <summary>
        ''' The months of an economic year's quarter, as the SASE quarters close (DaDadosExportacaoMISI, ImprimirMapaST04):
        ''' 1 January to March, 2 April to June, 3 July and August, 4 September to December. Fim is the first day after it.
        ''' </summary>
        Public Shared Sub PeriodoDoTrimestre(ByVal AnoEconomico As Integer, ByVal Trimestre As Integer, ByRef Inicio As Date, ByRef Fim As Date)
            Dim meses As Integer() = {1, 4, 7, 9, 13}
            Dim t As Integer = Math.Min(Math.Max(Trimestre, 1), 4)
            Inicio = New Date(AnoEconomico, meses(t - 1), 1)
            Fim = New Date(AnoEconomico, 1, 1).AddMonths(meses(t) - 1)
        End Sub

        Private Function ItemBalanco(ByVal IDEscola As Integer, ByVal AnoEconomico As Integer, ByVal GrupoSector As String, ByVal Inicio As Date, ByVal Fim As Date) As DTOItemBalancoMercadoria
            Dim sectores As List(Of Integer) = New SetoresService().GetIDSectoresPeloGrupo(GrupoSector)
            If sectores.Count = 0 Then Return New DTOItemBalancoMercadoria
            Dim compras = DB.Select(Encargo.Columns.DataRDF, Encargo.Columns.ValorTotalComIva).From(Encargo.Schema).
                Where(Encargo.Columns.Fk_Escola).IsEqualTo(IDEscola).And(Encargo.Columns.AnoEconomico).IsEqualTo(AnoEconomico).
                And(Encargo.Columns.Fk_Setor).In(sectores).ExecuteDataSet.Tables(0).Rows.Cast(Of DataRow).
                Select(Function(r) Tuple.Create(r.Try(Encargo.Columns.DataRDF, DateTime.MinValue), r.Try(Encargo.Columns.ValorTotalComIva, 0.0))).ToList
            Dim armazens As List(Of Integer) = DB.Select(Armazem.Columns.Pk_Armazem).From(Armazem.Schema).Where(Armazem.Columns.Fk_Escola).IsEqualTo(IDEscola).
                And(Armazem.Columns.Fk_Setor).In(sectores).ExecuteDataSet.Tables(0).Distinct(Armazem.Columns.Pk_Armazem)
            Dim saidas As New List(Of Tuple(Of Date, Double))
            If armazens.Count > 0 Then
                saidas = DB.Select(ProdutoSaida.Columns.DataSaida, ProdutoSaida.Columns.ValorTotalSaida).From(ProdutoSaida.Schema).
                    Where(ProdutoSaida.Columns.Fk_Armazem).In(armazens).And(ProdutoSaida.Columns.AnoEconomico).IsEqualTo(AnoEconomico).
                    ExecuteDataSet.Tables(0).Rows.Cast(Of DataRow).
                    Select(Function(r) Tuple.Create(r.Try(ProdutoSaida.Columns.DataSaida, DateTime.MinValue), r.Try(ProdutoSaida.Columns.ValorTotalSaida, 0.0))).ToList
            End If
            Dim antes = compras.Where(Function(x) x.Item1 < Inicio).Sum(Function(x) x.Item2) - saidas.Where(Function(x) x.Item1 < Inicio).Sum(Function(x) x.Item2)
            Return New DTOItemBalancoMercadoria(Math.Round(antes, 2),
                                                Math.Round(compras.Where(Function(x) x.Item1 >= Inicio AndAlso x.Item1 < Fim).Sum(Function(x) x.Item2), 2),
                                                Math.Round(saidas.Where(Function(x) x.Item1 >= Inicio AndAlso x.Item1 < Fim).Sum(Function(x) x.Item2), 2))
        End Function

        ''' <summary>
        ''' The pupils carried in that month: the picked-up passes of the school's transport records, each pupil once,
        ''' by cycle (of the record's year), mode (the company's transport type) and origin (the boarding point's parish).
        ''' </summary>
        Public Function GetMISI_Transportados(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, ByVal Mes As Integer) As List(Of DTOAlunosTransportados)
            Dim ts As New TransportesService
            Dim passes = ts.GetListaPassesParaMes(IDEscola, Mes, AnoLectivo, True, "")
            Dim freguesias = ts.GetlistaIdsFreguesiaPorListaIdsLocalEntrada(passes.Select(Function(p) p.FK_LocalEntrada).Distinct.ToList)
            Dim tipos As New Dictionary(Of Integer, Integer)
            For Each r As DataRow In DB.Select(Empresa.Columns.Pk_Empresa, Empresa.Columns.Fk_TipoTransporte).From(Empresa.Schema).ExecuteDataSet.Tables(0).Rows
                tipos(r.Try(Empresa.Columns.Pk_Empresa, 0)) = r.Try(Empresa.Columns.Fk_TipoTransporte, 0)
            Next
            Return passes.GroupBy(Function(p) Tuple.Create(CicloDoAno(p.FK_AnoEscolar), If(tipos.ContainsKey(p.FK_Transportadora), tipos(p.FK_Transportadora), 0),
                                                        If(freguesias.ContainsKey(p.FK_LocalEntrada), freguesias(p.FK_LocalEntrada), 0))).
                OrderBy(Function(g) g.Key.Item1).ThenBy(Function(g) g.Key.Item2).ThenBy(Function(g) g.Key.Item3).
                Select(Function(g) New DTOAlunosTransportados(g.Key.Item1, g.Key.Item2, g.Key.Item3, g.Select(Function(p) p.FK_Aluno).Distinct.Count)).ToList
        End Function

        ''' <summary>The transported pupils saved with an export.</summary>
        Public Function GetMISI_TransportadosTotais(ByVal IDExportacaoMISI As Integer) As List(Of DTOAlunosTransportados)
            Return LeTotais("S_ExportacaoMISITransportados", IDExportacaoMISI).Select("", "Ciclo, Modalidade, LocalOrigem").
                Select(Function(r) New DTOAlunosTransportados(r.Try("Ciclo", 0), r.Try("Modalidade", 0), r.Try("LocalOrigem", 0), r.Try("TotalAlunos", 0))).ToList
        End Function

        ''' <summary>The school year's applications with a tier, by year code and tier (S_Candidaturas with S_Escaloes).</summary>
        Public Function GetMISI_AlunosAse(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer) As List(Of DTOAlunosAse)
            Dim dt As DataTable = DB.Select(Candidatura.Columns.Fk_Ano, Candidatura.Columns.Fk_Escalao, Escalo.Columns.Abreviatura).From(Candidatura.Schema).
                InnerJoin(Escalo.Pk_EscalaoColumn, Candidatura.Fk_EscalaoColumn).
                Where(Candidatura.Columns.Fk_Escola).IsEqualTo(IDEscola).And(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet.Tables(0)
            Return dt.Rows.Cast(Of DataRow).GroupBy(Function(r) Tuple.Create(r.Try(Candidatura.Columns.Fk_Ano, 0), r.Try(Candidatura.Columns.Fk_Escalao, 0))).
                OrderBy(Function(g) g.Key.Item1).ThenBy(Function(g) g.Key.Item2).
                Select(Function(g) New DTOAlunosAse(g.First.Try(Escalo.Columns.Abreviatura, ""), g.Count, g.Key.Item1, g.Key.Item2)).ToList
        End Function

        ''' <summary>The ASE pupils saved with an export.</summary>
        Public Function GetMISI_ASETotais(ByVal IDExportacaoMISI As Integer) As List(Of DTOAlunosAse)
            Return LeTotais("S_ExportacaoMISIASE", IDExportacaoMISI).Select("", "Ano, FK_Escalao").
                Select(Function(r) New DTOAlunosAse(r.Try("Escalao", ""), r.Try("Total", 0), r.Try("Ano", 0), r.Try("FK_Escalao", 0))).ToList
        End Function

    End Class
End Namespace
