' Builds, for one school and month, the list of teaching staff records sent in the MISI personnel
' export. The single function first loads lookup data: funding-source timetables, ME code lists,
' QZP tables, the parent school code and the employees with processed salary. It then runs one
' three-branch UNION query over the staff table. Each returned row passes in-memory filters on
' bond code, funding timetable, cessation date and active flag. Surviving rows are enriched with
' helper calls for qualifications, internships, step, service time, posts, absences and pay items,
' and added in the query's name order as DTOExpPessoalMISIFuncionario objects.
Imports InovarDal

Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports TalroZo.Validacoes
Imports TalroZo.Enumeradores
Imports MilaLia.Auxilio.Enumeradores
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports InovarDal.DALIgefe
Imports ServiceStack.Text
Imports CrystalDecisions.CrystalReports.Engine
Imports Ionic.Zip
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.Drawing.Printing
Imports System.Net.Mail

Namespace Pessoal

    Partial Public Class ExportacoesService

        ''' <summary>
        ''' Returns one DTO per teacher who passes every filter, in SQL name order. AnoLetivo must
        ''' start with a four-digit year, because the first four characters are passed on as the
        ''' year for excluded posts. DataInicio and DataFim bound the cessation-date window, and Ano
        ''' and Mes select the salary period. The ListaCP, LFormacaoAcad, LUniversidade, LCurso and
        ''' LTipoEstagio lists are in-memory lookups that replace per-row queries. LFuncNaoExportar
        ''' only flags records; it does not remove them. The three LFich lists are passed through to
        ''' the pay-item helper.
        ''' </summary>
        Public Function DaListaPessoalDocenteExportarMISI(ByVal IDEscola As Integer, ByVal IDConcelhoEscola As Integer, ByVal Ano As Integer, ByVal AnoLetivo As String, ByVal Mes As Integer, ByVal NovoFormatoAPartirFevereiro2014 As Boolean, ByVal DataInicio As Date, ByVal DataFim As Date, ByVal ListaCP As List(Of DALMISI.T_Codigos_Postai), ByVal LFormacaoAcad As List(Of DALPESSOAL.Me_FormacaoAcademica), ByVal LUniversidade As List(Of DALPESSOAL.Me_Universidade), ByVal LCurso As List(Of DALPESSOAL.Me_CursosSuperiore), ByVal LTipoEstagio As List(Of DALPESSOAL.Me_TipoEstagio), ByVal LFuncNaoExportar As List(Of Integer), LFichADSE As List(Of DTOLinhaFicheiroADSE), LFichCGA As List(Of DTOLinhaFicheiroCGA), LFichSS As List(Of DTOLinhaFicheiroSS)) As List(Of DALDTOs.DTOExpPessoalMISIFuncionario)
            ' Accumulates the result; entries are appended in the order the query returns rows.
            Dim ListaFuncs As New List(Of DALDTOs.DTOExpPessoalMISIFuncionario)
            Dim ServComboBox As New GLOBAL_.ComboBoxService
            Dim ServUtil As New GLOBAL_.UtilService
            ' Filled once from the school with ID 1 and used as the fallback work-school code for
            ' every teacher.
            Dim CodEscolaPaiMISI As String = ""

            ' The general QZP list is used to translate two-character provision codes to their
            ' 2014 form. The separate 2024 list is searched by ID for FK_QZPNovo.
            Dim ListaQZPs As List(Of DTOQZP) = New GLOBAL_.ComboBoxService().DaListaQZP(True)
            Dim ListaQZPs2024 As List(Of DTOQZP) = New GLOBAL_.ComboBoxService().DaListaQZP_2024()
            ' Maps a cessation-reason key to the code written as codCessFunc_TxtMISI.
            Dim ListaCessFunc As Dictionary(Of Integer, String) = GetListaCodigosME_CessacaoFuncoes()
            Dim ListaCargsNExport As List(Of String) = GetListaCargosNaoExportar(Mid(AnoLetivo, 1, 4))
            ' IDs of staff with salary processed for Ano/Mes. The list feeds the third UNION
            ' branch and the in-memory cessation filter, so teachers who left outside the window
            ' are still exported if they were paid this month.
            Dim ListaFuncsComVencimento As List(Of Integer) = (New UtilVencimentosService).GetFuncionariosComVencimentoProcessado(IDEscola, Ano, Mes, True, Nothing, False)
            ' These three ID lists are filled from the funding-source timetables below and act as
            ' inclusion sets in the row loop.
            Dim ListaFuncsNExport As New List(Of Integer)
            Dim ListaFuncsNExport_AECProfCEF As New List(Of Integer)
            Dim ListaFuncsNExport_Dança As New List(Of Integer)

            '----Carregar horários dos docentes
            Dim ds As DataSet = DALPESSOAL.DB.Select(
                    DALPESSOAL.PessoalTempoServico.Columns.Fk_Pessoal,
                    DALPESSOAL.PessoalTempoServico.Columns.HorarioFonteFinanc123,
                    DALPESSOAL.PessoalTempoServico.Columns.HorarioFonteFinanc111,
                    DALPESSOAL.PessoalTempoServico.Columns.HorarioFonteFinanc242
                ).From(DALPESSOAL.PessoalTempoServico.Schema).Where(DALPESSOAL.PessoalTempoServico.Columns.AnoDescricao).IsEqualTo(AnoLetivo).ExecuteDataSet()

            ' Sorts each timetable row for the school year into the three lists. A person can land
            ' in more than one list. Example: FF123=5, FF111=0, FF242=0 goes only to
            ' ListaFuncsNExport_AECProfCEF. FF111=3 and FF242=2 goes to both
            ' ListaFuncsNExport_Dança and ListaFuncsNExport. A row with all three at zero or null
            ' joins no list.
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim HorarioFF111 As Double = 0
                Dim HorarioFF123 As Double = 0
                Dim HorarioFF242 As Double = 0
                ' A null hour column counts as zero, so it never qualifies a person for a list.
                If dr("HorarioFonteFinanc111") IsNot DBNull.Value Then HorarioFF111 = dr("HorarioFonteFinanc111")
                If dr("HorarioFonteFinanc123") IsNot DBNull.Value Then HorarioFF123 = dr("HorarioFonteFinanc123")
                If dr("HorarioFonteFinanc242") IsNot DBNull.Value Then HorarioFF242 = dr("HorarioFonteFinanc242")
                ' Only a FF123-only timetable counts here. If FF111 or FF242 is also nonzero, the
                ' person is covered by the other lists instead.
                If HorarioFF123 <> 0 And (HorarioFF111 = 0 And HorarioFF242 = 0) Then ListaFuncsNExport_AECProfCEF.Add(dr("Fk_Pessoal"))
                If HorarioFF111 <> 0 Then ListaFuncsNExport_Dança.Add(dr("Fk_Pessoal"))
                If HorarioFF242 <> 0 Then ListaFuncsNExport.Add(dr("Fk_Pessoal"))
            Next

            '----Carregar Codigo ME da EscolaPai MISI
            Dim EscolaPaiMISI As New DALPESSOAL.Escola(1)
            ' Keeps the first six characters of the MISI code of school 1. The same six-character
            ' limit is used further down to reject work-school and provision codes.
            CodEscolaPaiMISI = Mid(EscolaPaiMISI.CodigoEscolaMISI, 1, 6)

            '---Carregar os Codigos DGEstE(ME) das Categorias de Pessoal Docente
            Dim ListaCodigosMEDocentes As List(Of Integer) = DaListaCodCategoriasME_Docentes()

            '---Carregar os Codigos DGEstE(ME) dos vinculos a contemplar
            Dim ListaCodigosMEVinculos As List(Of Integer) = DaListaCodVinculosME(True, NovoFormatoAPartirFevereiro2014, Ano)

            '---Carregar os Codigos ME Grupos Docência
            '--Carregar os codigos das grupos de docencia e respectivos indices definidos na ME
            Dim ListaGruposDocencia As Dictionary(Of String, Integer) = DaListaIndices_D_ME()

            '---Carregar as escolas do concelho que se pode escolher para Provimento do Funcionario
            Dim ListaEscolasProvimento As List(Of DTOEscolas) = ServComboBox.DaListaEscolasProvimento(IDConcelhoEscola)

            ' The SELECT and the joins are built once and reused verbatim in all three UNION
            ' branches. Each branch must therefore return the same column list. Column aliases
            ' such as TipoIdentificacao, NomeVinculo, CodigoVinculo, CodCategoria, NomeEscola and
            ' DescricaoSituacao are the names the row loop reads. Renaming any of them breaks the
            ' dr(...) lookups.
            Dim sql As String = "SELECT DISTINCT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Me_TipoIdentificacao.CodColumn.QualifiedName & " AS TipoIdentificacao, " & DALPESSOAL.Pessoal.NumeroIdentificacaoColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Data_NasColumn.QualifiedName & ", "
            sql = sql & DALPESSOAL.Me_Nacionalidade.SiglaColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.SexoColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.CfColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.TelefColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.TelemovelColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.EmailColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.MoradaColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Id_CodPostalColumn.QualifiedName & ", "
            sql = sql & DALPESSOAL.Me_Acesso.VinculoContinenteColumn.QualifiedName & " AS NomeVinculo, " & DALPESSOAL.Me_Acesso.CodVincColumn.QualifiedName & " AS CodigoVinculo, " & DALPESSOAL.Me_Distrito.DistritoColumn.QualifiedName & ", " & DALPESSOAL.Me_Distrito.CodDistColumn.QualifiedName & ", " & DALPESSOAL.Me_Concelho.ConcelhoColumn.QualifiedName & ", "
            sql = sql & DALPESSOAL.Me_Concelho.CodConcColumn.QualifiedName & ", " & DALPESSOAL.Me_Freguesia.FreguesiaColumn.QualifiedName & ", " & DALPESSOAL.Me_Freguesia.CodFregColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Fk_MotivoCessacaoFuncaoColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DataCessacaoFuncaoColumn.QualifiedName & ", "
            sql = sql & DALPESSOAL.CategoriaProfissional.CategoriaColumn.QualifiedName & " AS NomeCategoria, " & DALPESSOAL.CategoriaProfissional.Pk_CategoriaProfissionalColumn.QualifiedName & ", " & DALPESSOAL.CategoriaProfissional.CodMEColumn.QualifiedName & " AS CodCategoria, " & DALPESSOAL.Pessoal.GrColumn.QualifiedName & ", "
            sql = sql & DALPESSOAL.Me_GrupoDocencium.GrupoDocenciaColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.CodProvimentoMEColumn.QualifiedName & ", " & DALPESSOAL.Me_Escola.Cod_EscolaColumn.QualifiedName & ", " & DALPESSOAL.Me_Escola.NomeColumn.QualifiedName & " AS NomeEscola, " & DALPESSOAL.Pessoal.InicioContratoColumn.QualifiedName & ", "
            sql = sql & DALPESSOAL.Pessoal.TermoContratoColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.EscolaColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DataEntradaEscolaColumn.QualifiedName & ", " & DALPESSOAL.Me_Situacao_Pd.CodSitDColumn.QualifiedName & ", " & DALPESSOAL.Me_Situacao_Pd.SituacaoColumn.QualifiedName & " AS DescricaoSituacao, "
            sql = sql & DALPESSOAL.Pessoal.SubstituicaoTemporariaColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.AcumulacaoColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.ApoioPreColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Apoio1CicloColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Apoio2CicloColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Apoio3CicloColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.ApoioSecColumn.QualifiedName & ", "
            sql = sql & DALPESSOAL.Pessoal.IndiceColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.CLPreColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.CL1CicloColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.CL2CicloColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.CL3CicloColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.CLSecColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.HorasNLectivasColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.ActivoColumn.QualifiedName & ", "
            sql = sql & DALPESSOAL.Pessoal.EscolaExerceAgrupamentoColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.CodMEGrupoDocenciaDancaColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.CodMEGrupoDocenciaMusicaColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.HorarioDoCicloColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.HorasAECColumn.QualifiedName & ", "
            sql = sql & DALPESSOAL.Pessoal.HorasCoadjuvacaoColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.HorasCEFColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.HorasEFAColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.HorasProfissionalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.HorasVocacionalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.HorasCQEPColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.HorasPIEFColumn.QualifiedName & ", "
            sql = sql & DALPESSOAL.Pessoal.NumeroBeneficiarioSistSaudeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Fk_QZPNovoColumn.QualifiedName & " "
            ' Every join is LEFT OUTER, so a teacher missing a district, category, situation or
            ' school still returns a row. Those columns come back as DBNull and fall to the
            ' defaults below.
            sql = sql & "FROM " & DALPESSOAL.Tables.Pessoal & " LEFT OUTER JOIN "
            sql = sql & DALPESSOAL.Tables.Me_TipoIdentificacao & " ON " & DALPESSOAL.Pessoal.Fk_TipoIdentificacaoColumn.QualifiedName & " = " & DALPESSOAL.Me_TipoIdentificacao.Pk_Me_TipoIdentificacaoColumn.QualifiedName & " LEFT OUTER JOIN "
            sql = sql & DALPESSOAL.Tables.Me_Nacionalidade & " ON " & DALPESSOAL.Pessoal.NacionalidadeColumn.QualifiedName & " = " & DALPESSOAL.Me_Nacionalidade.Pk_NacionalidadeColumn.QualifiedName & " LEFT OUTER JOIN "
            sql = sql & DALPESSOAL.Tables.Me_Distrito & " ON " & DALPESSOAL.Pessoal.DistritoColumn.QualifiedName & " = " & DALPESSOAL.Me_Distrito.Pk_MEDistritoColumn.QualifiedName & " LEFT OUTER JOIN "
            sql = sql & DALPESSOAL.Tables.Me_Concelho & " ON " & DALPESSOAL.Pessoal.ConcelhoColumn.QualifiedName & " = " & DALPESSOAL.Me_Concelho.Pk_MEConcelhoColumn.QualifiedName & " LEFT OUTER JOIN "
            sql = sql & DALPESSOAL.Tables.Me_Freguesia & " ON " & DALPESSOAL.Pessoal.FreguesiaColumn.QualifiedName & " = " & DALPESSOAL.Me_Freguesia.Pk_MEFreguesiaColumn.QualifiedName & " LEFT OUTER JOIN "
            sql = sql & DALPESSOAL.Tables.CategoriaProfissional & " ON " & DALPESSOAL.Pessoal.Id_CategoriaColumn.QualifiedName & " = " & DALPESSOAL.CategoriaProfissional.Pk_CategoriaProfissionalColumn.QualifiedName & " LEFT OUTER JOIN "
            sql = sql & DALPESSOAL.Tables.Me_Situacao_Pd & " ON " & DALPESSOAL.Pessoal.SituacaoColumn.QualifiedName & " = " & DALPESSOAL.Me_Situacao_Pd.Pk_SituacaoPDColumn.QualifiedName & " LEFT OUTER JOIN "
            sql = sql & DALPESSOAL.Tables.Me_Acesso & " ON " & DALPESSOAL.Pessoal.VinculoColumn.QualifiedName & " = " & DALPESSOAL.Me_Acesso.Pk_MEAcessosColumn.QualifiedName & " LEFT OUTER JOIN "
            sql = sql & DALPESSOAL.Tables.Me_GrupoDocencium & " ON " & DALPESSOAL.Pessoal.GrColumn.QualifiedName & " = " & DALPESSOAL.Me_GrupoDocencium.CodGrupColumn.QualifiedName & " LEFT OUTER JOIN "
            sql = sql & DALPESSOAL.Tables.Me_Escola & " ON " & DALPESSOAL.Pessoal.EscolaColumn.QualifiedName & " = " & DALPESSOAL.Me_Escola.Pk_MEEscolaColumn.QualifiedName & " "

            ' sqlUnion grows into three SELECTs joined by UNION. UNION drops identical rows, so a
            ' teacher who matches several branches appears once.
            Dim sqlUnion As String = sql

            ' First branch: non-deleted, active teachers whose bond code is in the ME list. It
            ' applies no cessation-date condition.
            sqlUnion = sqlUnion & "WHERE (" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & " = 0) and (" & DALPESSOAL.Pessoal.ActivoColumn.QualifiedName & " <> 0) AND (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = 'S') AND (" & DALPESSOAL.Me_Acesso.CodVincColumn.QualifiedName & " IN " & UtilService.BuildIN(ListaCodigosMEVinculos, "") & ") "

            sqlUnion = sqlUnion & "UNION "

            sqlUnion = sqlUnion & sql
            ' Second branch: non-deleted teachers whose cessation date lies inside [@DataInicio,
            ' @DataFim], whether active or not. This is how staff who left during the period are
            ' picked up.
            sqlUnion = sqlUnion & "WHERE (" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & " = 0) and ((" & DALPESSOAL.Pessoal.DataCessacaoFuncaoColumn.QualifiedName & " >= @DataInicio) AND (" & DALPESSOAL.Pessoal.DataCessacaoFuncaoColumn.QualifiedName & " <= @DataFim)) "
            sqlUnion = sqlUnion & "AND (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = 'S') AND (" & DALPESSOAL.Me_Acesso.CodVincColumn.QualifiedName & " IN " & UtilService.BuildIN(ListaCodigosMEVinculos, "") & ") "

            sqlUnion = sqlUnion & "UNION "

            sqlUnion = sqlUnion & sql
            ' Third branch: teachers whose cessation date lies outside the window but who have
            ' processed salary for the month. A null cessation date fails both comparisons, so
            ' teachers without a cessation date never come in through this branch.
            sqlUnion = sqlUnion & "WHERE (" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & " = 0) and ((" & DALPESSOAL.Pessoal.DataCessacaoFuncaoColumn.QualifiedName & " < @DataInicio) or (" & DALPESSOAL.Pessoal.DataCessacaoFuncaoColumn.QualifiedName & " > @DataFim)) "
            sqlUnion = sqlUnion & "AND (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = 'S') AND (" & DALPESSOAL.Me_Acesso.CodVincColumn.QualifiedName & " IN " & UtilService.BuildIN(ListaCodigosMEVinculos, "") & ") AND (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " IN " & UtilService.BuildIN(ListaFuncsComVencimento, "") & ") "

            ' The ORDER BY applies to the whole UNION. The loop only skips rows, never reorders
            ' them, so the returned list stays sorted by name.
            sqlUnion = sqlUnion & "ORDER BY " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " "

            ' Both parameters are passed as date-only values, so the window comparisons in SQL
            ' ignore time of day.
            Dim Tabela As DataTable = MilaLia.Core.SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sqlUnion, MilaLia.Core.SQL.Parameter(Of Date)("DataInicio", DataInicio.Date), MilaLia.Core.SQL.Parameter(Of Date)("DataFim", DataFim.Date))

            ' The per-row filters below repeat and tighten the SQL conditions. A row reaches
            ' ListaFuncs.Add only if it passes each Continue For in order.
            For Each dr As DataRow In Tabela.Rows
                Dim CodVinculo As Integer = 0
                Dim NomeVinculo As String = ""
                Dim IDPessoal As Integer = dr.Try("PK_Pessoal", 0)
                Dim FuncActivo As Boolean = ServUtil.TryGetValue(dr("Activo"), True)

                ' Before 2020, a teacher whose timetable is funded only by FF123 is left out
                ' completely. This matches the FF123 hours being added to Horario_TrabProfessor
                ' only from 2020.
                If Ano < 2020 AndAlso ListaFuncsNExport_AECProfCEF.Contains(IDPessoal) Then Continue For

                ' CodVinculo stays 0 when the bond column is null. A code outside
                ' ListaCodigosMEVinculos skips the row, which repeats the IN filter every SQL
                ' branch already applied.
                If dr("CodigoVinculo") IsNot DBNull.Value Then
                    CodVinculo = dr("CodigoVinculo")
                    NomeVinculo = dr("NomeVinculo")
                    If Not ListaCodigosMEVinculos.Contains(CodVinculo) Then
                        Continue For
                    End If
                End If

                '---Excluir docentes sem horário nas fontes de financiamento
                If Not ListaFuncsNExport_Dança.Contains(IDPessoal) AndAlso Not ListaFuncsNExport.Contains(IDPessoal) AndAlso Not ListaFuncsNExport_AECProfCEF.Contains(IDPessoal) AndAlso CodVinculo <> 999 Then
                    Continue For
                End If

                ' These stay empty and zero when there is no cessation date, and that empty string
                ' drives the branch at the next filter.
                Dim DataCessFunca As String = ""
                Dim codCessFunc_TxtMISI As Integer = 0

                If dr("DataCessacaoFuncao") IsNot DBNull.Value Then
                    Dim codFuncao As Integer = dr.Try("Fk_MotivoCessacaoFuncao", 0)
                    If ListaCessFunc.ContainsKey(codFuncao) Then
                        ' A reason key missing from ListaCessFunc leaves the code at 0 while the
                        ' date is still exported.
                        codCessFunc_TxtMISI = ListaCessFunc(codFuncao)
                    End If

                    ' The cessation date is kept as a short-date string for the DTO. The filter
                    ' below parses it back with CDateMinha for comparison.
                    DataCessFunca = dr.Try(Of Date)("DataCessacaoFuncao", New Date(1900, 1, 1)).ToShortDateString
                End If

                '---Excluir todos os funcionarios sem cessacao de funcao no ano
                If DataCessFunca <> "" Then
                    ' Cessation outside the window: kept only if salary was processed this month.
                    ' Example: window 01/09–31/08, cessation 10/07 of the year before, no
                    ' processed salary, so skipped. No cessation date: kept only if Activo is
                    ' true. Activo defaults to True when it cannot be read.
                    If UtilService.CDateMinha(DataCessFunca).Date < DataInicio.Date Or UtilService.CDateMinha(DataCessFunca).Date > DataFim.Date Then
                        If Not ListaFuncsComVencimento.Contains(IDPessoal) Then
                            Continue For
                        End If
                    End If
                Else
                    If Not FuncActivo Then
                        Continue For
                    End If
                End If

                ' Defaults for optional personal data. The code fields start at "0" rather than
                ' empty, so a missing parish, municipality or district is exported as 0.
                Dim codTipoID As Integer = 0
                Dim siglaTipoID As String = ""
                Dim numIdentif As String = ""
                Dim dataNasc As String = ""
                Dim siglaNacion As String = ""
                Dim CartProf As String = ""
                Dim Morada As String = ""
                Dim CodigoPostal As String = ""
                Dim CP3 As String = ""
                Dim Localidade As String = ""
                Dim CodeFreg As String = "0"
                Dim NomeFreg As String = ""
                Dim CodConcelho As String = "0"
                Dim NomeConcelho As String = ""
                Dim CodDistrito As String = "0"
                Dim NomeDistrito As String = ""
                Dim TelefemMovel As String = ""
                Dim Email As String = ""

                If dr("TipoIdentificacao") IsNot DBNull.Value Then codTipoID = dr("TipoIdentificacao")
                ' The identification acronym is derived even when codTipoID stayed 0.
                siglaTipoID = DaSiglaTipoIdentificacao(codTipoID)
                If dr("NumeroIdentificacao") IsNot DBNull.Value Then numIdentif = dr("NumeroIdentificacao")
                ' Dates are written as zero-padded dd/mm/yyyy strings for the export.
                If dr("Data_Nas") IsNot DBNull.Value Then dataNasc = UtilService.CDateMinha(dr("Data_Nas")).To_ddmmyyyy_ZeroPadded
                If dr("Sigla") IsNot DBNull.Value Then siglaNacion = dr("Sigla")
                If dr("CF") IsNot DBNull.Value Then CartProf = dr("CF")
                ' CR+LF pairs in the address become spaces, keeping the address on one line.
                If dr("Morada") IsNot DBNull.Value Then Morada = Replace(dr("Morada"), Chr(13) & Chr(10), " ")

                ' Mobile is preferred. The landline is used only when the mobile is null, blank or
                ' the literal "0". The chosen number has its letters removed by
                ' RetiraLetrasDaString.
                If dr("Telemovel") IsNot DBNull.Value Then
                    If Trim(dr("Telemovel")) <> "" And CStr(dr("Telemovel")) <> "0" Then
                        TelefemMovel = UtilService.RetiraLetrasDaString(dr("Telemovel"))
                    End If
                End If

                If TelefemMovel = "" Then
                    If dr("Telef") IsNot DBNull.Value Then
                        If Trim(dr("Telef")) <> "" And CStr(dr("Telef")) <> "0" Then
                            TelefemMovel = UtilService.RetiraLetrasDaString(dr("Telef"))
                        End If
                    End If
                End If
                If dr("Email") IsNot DBNull.Value Then Email = dr("Email")

                ' The postal-code ID is resolved against ListaCP in memory. An ID not found leaves
                ' postal code, CP3 and locality empty.
                If dr("Id_CodPostal") IsNot DBNull.Value Then
                    Dim cod As Integer = dr("Id_CodPostal")
                    Dim obj As DALMISI.T_Codigos_Postai = ListaCP.Find(Function(p) p.ID = cod)
                    If obj IsNot Nothing Then
                        CodigoPostal = obj.Codigo
                        CP3 = obj.CP3
                        Localidade = obj.Localidade
                    End If
                End If

                If dr("CodFreg") IsNot DBNull.Value Then
                    CodeFreg = dr("CodFreg")
                End If
                If dr("Freguesia") IsNot DBNull.Value Then
                    NomeFreg = dr("Freguesia")
                End If
                If dr("CodConc") IsNot DBNull.Value Then
                    CodConcelho = dr("CodConc")
                End If
                If dr("Concelho") IsNot DBNull.Value Then
                    NomeConcelho = dr("Concelho")
                End If
                If dr("CodDist") IsNot DBNull.Value Then
                    CodDistrito = dr("CodDist")
                End If
                If dr("Distrito") IsNot DBNull.Value Then
                    NomeDistrito = dr("Distrito")
                End If

                ' Qualifications and internships are resolved per teacher from the lookup lists
                ' passed in by the caller.
                Dim listaHabilit As List(Of DTOExpPessoalMISIHabilitacao) = DaHabilitacoesFuncionario(IDPessoal, LFormacaoAcad, LUniversidade, LCurso)

                Dim listaEstagios As List(Of DTOExpPessoalMISIEstagio) = DaEstagiosFuncionario(IDPessoal, LTipoEstagio)

                Dim IDCategFunc As Integer = 0
                Dim CodCategFunc As String = "0"
                Dim NomeCategFunc As String = ""
                ' IDCategFunc is taken even for non-teaching categories, because the provision
                ' description below needs it.
                If dr("Pk_CategoriaProfissional") IsNot DBNull.Value Then
                    IDCategFunc = dr("Pk_CategoriaProfissional")
                End If
                If dr("CodCategoria") IsNot DBNull.Value Then
                    ' The category code and name are exported only when the ME code is in the
                    ' teaching list; otherwise "0" and an empty name are sent. Codes 39, 40 and 41
                    ' are all reported as 99, so a teacher in category 40 is exported as category
                    ' 99 with the original category name.
                    If ListaCodigosMEDocentes.Contains(dr("CodCategoria")) Then
                        CodCategFunc = dr("CodCategoria")
                        If CodCategFunc.IsIn("39", "40", "41") Then
                            CodCategFunc = "99"
                        End If

                        NomeCategFunc = Trim(dr("NomeCategoria"))

                    End If
                End If

                ' The helper returns a two-item list: item 0 is the step class and item 1 is the
                ' step date. DataEsc feeds the service-time calculation below.
                Dim ListaClasseDataEscClasse As List(Of String) = DaEscalaoDataEscalaoFuncionario(IDPessoal, NovoFormatoAPartirFevereiro2014)
                Dim ClasseEsc As String = ListaClasseDataEscClasse.Item(0)
                Dim DataEsc As String = ListaClasseDataEscClasse.Item(1)
                Dim codIndiceFunc As Integer = 0
                ' The raw Indice value is exported as NomeIndiceFunc. codIndiceFunc holds its
                ' translated ME index, which stays 0 when the value is null or missing from
                ' ListaGruposDocencia.
                Dim NomeIndiceFunc As String = dr.Try(Of String)("Indice", "0")

                '----Confirmar se os codigos de Grupos de docencia existem
                '----Confirmar se o codigos do grupo de docencia exite, traduzir um codigo ME correspondente
                If dr("Indice") IsNot DBNull.Value Then
                    '----Obter Indice de docentes
                    If ListaGruposDocencia.ContainsKey(dr("Indice")) Then
                        codIndiceFunc = ListaGruposDocencia.Item(dr("Indice"))
                    End If
                End If

                Dim CodGrupoDoc As String = dr.Try(Of String)("GR", "0")
                Dim NomeGrupoDoc As String = dr.Try(Of String)("GrupoDocencia", "")
                Dim CodGrupoDocMusica As String = dr.Try(Of String)("CodMEGrupoDocenciaMusica", "")
                Dim CodGrupoDocDanca As String = dr.Try(Of String)("CodMEGrupoDocenciaDanca", "")

                '---Obter o tempo de Serviço do Docente até menos 1 dia de FinAno
                Dim objTS As DALDTOs.DTOPessoalTempoServico = DaTempoServicoFuncionario(IDPessoal, True, DataEsc, DataFim)

                Dim codTipoProvimento As String = ""
                Dim NomeFunc As String = ""

                '---Obter o TIpo de Provimento e Funcao do Docente 
                If dr("CodProvimentoME") IsNot DBNull.Value Then
                    codTipoProvimento = dr("CodProvimentoME")
                    ' The description is resolved from the original code, before any translation,
                    ' using the category and the municipality's provision schools.
                    NomeFunc = DaDescricaoProvimentoFuncionario(codTipoProvimento, True, IDCategFunc, ListaEscolasProvimento)

                    '---Novo formato do ficheiro a partir de 2014
                    If NovoFormatoAPartirFevereiro2014 AndAlso Len(codTipoProvimento) = 2 Then
                        Dim objQZP As DTOQZP = ListaQZPs.Find(Function(p) p._CodigoQZP = codTipoProvimento)
                        If objQZP Is Nothing Then
                            codTipoProvimento = ""
                        Else
                            codTipoProvimento = objQZP._CodigoQZP2014
                        End If
                    End If

                    '---Confirmar se o CodProvimento não existe na GALMELIO
                    If Len(codTipoProvimento) > 6 Then codTipoProvimento = ""
                End If

                '----Obter Codigo QZP para o ano de 2024 
                Dim IDFk_QZPNovo As Integer = dr.Try("FK_QZPNovo", 0)
                ' From 2024, FK_QZPNovo overrides the provision code and description when the
                ' current code has at most three characters. This includes the empty code left by
                ' a failed lookup. In 2024 the override applies only from February (Mes > 1); from
                ' 2025 on it applies every month. A CodQZP of -99 or -999 is replaced by the QZP
                ' number.
                If Ano >= 2024 AndAlso IDFk_QZPNovo > 0 AndAlso Len(codTipoProvimento) <= 3 Then
                    If Ano = 2024 Then
                        If Mes > 1 Then
                            Dim objQZP As DTOQZP = ListaQZPs2024.Find(Function(p) p._IDQZP = IDFk_QZPNovo)
                            If objQZP IsNot Nothing Then
                                codTipoProvimento = If(New String() {"-99", "-999"}.Contains(objQZP.CodQZP), objQZP._NumeroQZP, objQZP.CodQZP)
                                NomeFunc = objQZP.QZP
                            End If
                        End If
                    Else
                        Dim objQZP As DTOQZP = ListaQZPs2024.Find(Function(p) p._IDQZP = IDFk_QZPNovo)
                        If objQZP IsNot Nothing Then
                            codTipoProvimento = If(New String() {"-99", "-999"}.Contains(objQZP.CodQZP), objQZP._NumeroQZP, objQZP.CodQZP)
                            NomeFunc = objQZP.QZP
                        End If
                    End If
                End If

                '---Obter a escola de trabalho MISI do docente
                Dim codEscTrab As String = ""
                Dim nomeEscTrab As String = ""
                Dim DataEntEscola As String = ""
                Dim DataInicioContrato As String = ""
                Dim DataTermoContrato As String = ""

                Dim EscolaExerceAgrupamento As Boolean = False
                ' EscolaExerceAgrupamento decides whether the school grouping code replaces the
                ' individual school code.
                EscolaExerceAgrupamento = ServUtil.TryGetValue(dr("EscolaExerceAgrupamento"), False)
                If dr("Cod_Escola") IsNot DBNull.Value Then
                    codEscTrab = dr("Cod_Escola")
                    '---Escola não existe
                    If Len(codEscTrab) > 6 Then codEscTrab = ""
                    nomeEscTrab = dr.Try(Of String)("NomeEscola", "")
                End If
                If EscolaExerceAgrupamento Then
                    ' In this case the Escola column is used as a grouping ID. The grouping code
                    ' and name are used only when it has a code.
                    Dim IDAgrup As Integer = ServUtil.TryGetValue(dr("Escola"), 0)
                    Dim objAgrupam As New DALPESSOAL.Me_Agrupamento(IDAgrup)
                    If objAgrupam.Cod_AgrupamentoHasValue Then
                        codEscTrab = objAgrupam.Cod_Agrupamento
                        nomeEscTrab = objAgrupam.Nome_Agrupamento
                    End If
                End If
                ' A teacher with no usable work school is reported under the parent school code
                ' loaded at the start.
                If codEscTrab = "" Then codEscTrab = CodEscolaPaiMISI
                If dr("DataEntradaEscola") IsNot DBNull.Value Then DataEntEscola = UtilService.CDateMinha(dr("DataEntradaEscola")).To_ddmmyyyy_ZeroPadded
                If dr("InicioContrato") IsNot DBNull.Value Then DataInicioContrato = UtilService.CDateMinha(dr("InicioContrato")).To_ddmmyyyy_ZeroPadded
                If dr("TermoContrato") IsNot DBNull.Value Then DataTermoContrato = UtilService.CDateMinha(dr("TermoContrato")).To_ddmmyyyy_ZeroPadded

                '----Obter a Situacao Docente MISI
                Dim codSitDoc As Integer = 0
                Dim NomeSitDoc As String = ""
                If dr("CodSitD") IsNot DBNull.Value Then
                    ' An empty-string situation code is left at 0 rather than converted.
                    If CStr(dr("CodSitD")) <> "" Then codSitDoc = dr("CodSitD")
                End If
                If dr("DescricaoSituacao") IsNot DBNull.Value Then NomeSitDoc = dr("DescricaoSituacao")

                '---Obter os dados do docente substituto, se estiver em substituição
                Dim SubstTemporaria As Boolean = False
                Dim NIFDocSubst As Integer = 0
                Dim StrDataInicioSubst As String = ""
                Dim StrDataFimSubst As String = ""
                If dr("SubstituicaoTemporaria") IsNot DBNull.Value Then SubstTemporaria = dr("SubstituicaoTemporaria")
                If SubstTemporaria Then
                    ' Loads the substitution record by Fk_Pessoal. IsNew means no record was
                    ' found, so the NIF and dates stay 0 and empty even when the flag is set.
                    Dim objSubtutTemp As New DALPESSOAL.PessoalSubstTemporarium(DALPESSOAL.PessoalSubstTemporarium.Columns.Fk_Pessoal, IDPessoal)
                    If Not objSubtutTemp.IsNew Then
                        If objSubtutTemp.NIFDocenteSubstituidoHasValue Then NIFDocSubst = objSubtutTemp.NIFDocenteSubstituido
                        If objSubtutTemp.DataInicioHasValue Then StrDataInicioSubst = objSubtutTemp.DataInicio.To_ddmmyyyy_ZeroPadded
                        If objSubtutTemp.DataFimHasValue Then StrDataFimSubst = objSubtutTemp.DataFim.To_ddmmyyyy_ZeroPadded
                    End If
                End If

                '---EFetuar a extracção dos funcionarios acumuladores
                Dim AcumFunc As String = ""
                ' The accumulation value is passed through as stored.
                If dr("Acumulacao") IsNot DBNull.Value Then AcumFunc = dr("Acumulacao")

                '---Obter os valores de Crédito Horário
                Dim TemCreditoHorario As Boolean = False
                Dim Horas_ApoioPre As Integer = 0
                Dim Horas_Apoio1Ciclo As Integer = 0
                Dim Horas_Apoio2Ciclo As Integer = 0
                Dim Horas_Apoio3Ciclo As Integer = 0
                Dim Horas_ApoioSec As Integer = 0
                If dr("ApoioPre") IsNot DBNull.Value Then Horas_ApoioPre = dr("ApoioPre")
                If dr("Apoio1Ciclo") IsNot DBNull.Value Then Horas_Apoio1Ciclo = dr("Apoio1Ciclo")
                If dr("Apoio2Ciclo") IsNot DBNull.Value Then Horas_Apoio2Ciclo = dr("Apoio2Ciclo")
                If dr("Apoio3Ciclo") IsNot DBNull.Value Then Horas_Apoio3Ciclo = dr("Apoio3Ciclo")
                If dr("ApoioSec") IsNot DBNull.Value Then Horas_ApoioSec = dr("ApoioSec")
                ' Credit hours exist when the five support-hour columns sum to more than zero.
                ' Example: 0+2+0+0+0 = 2, so TemCreditoHorario is True.
                TemCreditoHorario = (Horas_ApoioPre + Horas_Apoio1Ciclo + Horas_Apoio2Ciclo + Horas_Apoio3Ciclo + Horas_ApoioSec) > 0

                '---Obter os Cargos e Funcoes Administrativas Exercidas Para Cursos Profissionais e Cursos EFA-G1 (não sei se já exportara do MISI)
                Dim ListaCargs As List(Of DTOExpPessoalMISICargos) = DaCargosExercidosFuncionario(IDPessoal, ListaCargsNExport, DataInicio, DataFim, codSitDoc)
                Dim HorasRed_CL As Integer = 0

                For Each objfunc As DALDTOs.DTOExpPessoalMISICargos In ListaCargs
                    HorasRed_CL += objfunc.HorasReducao_CL
                Next

                '----Obter o Horário de Trabalho do Professor para os cursos normais
                Dim objHorarioProf As DALDTOs.DTOPessoalTempoServico = DaHorarioFuncionario(IDPessoal)

                '---Obter Horário com Ciclos / Turmas
                Dim Horario_CiclosTurmas As Integer = dr.Try("HorarioDoCiclo", 0)

                '---Obter Horário de trabalhao Professor
                Dim Horario_TrabProfessor As Integer = objHorarioProf.Horario_FF111 +
                    If(Ano >= 2020, objHorarioProf.Horario_FF123, 0) +
                    objHorarioProf.Horario_FF242

                '----Turmas CL
                Dim CL_PRE = dr.Try("CLPre", 0)
                Dim CL_1Ciclo = dr.Try("CL1Ciclo", 0)
                Dim CL_2Ciclo = dr.Try("CL2Ciclo", 0)
                Dim CL_3Ciclo = dr.Try("CL3Ciclo", 0)
                Dim CL_Sec = dr.Try("CLSec", 0)

                Dim Horas_Al_PreEscolar = dr.Try("HorasNLectivas", 0)

                '---Horas AEC
                Dim Horas_AEC = dr.Try("HorasAEC", 0)

                '---Obter Horas de Coadjuvação
                Dim Horas_Coadjuvacao = dr.Try("HorasCoadjuvacao", 0)

                '---Obter Horas de CEF
                Dim Horas_CEF = dr.Try("HorasCEF", 0)

                '---Obter Horas de EFA
                Dim Horas_EFA = dr.Try("HorasEFA", 0)

                '---Escolas Profissionais
                Dim Horas_Profissionais = dr.Try("HorasProfissional", 0)

                '---Horas Vocacional
                Dim Horas_Vocacional = dr.Try("HorasVocacional", 0)

                '----Horas_CQEP
                Dim Horas_CQEP = dr.Try("HorasCQEP", 0)

                '----Horas_PIEF
                Dim Horas_PIEF = dr.Try("HorasPIEF", 0)

                '---Obter os dados do vencimento
                Dim ListaVenciment As List(Of Integer) = DaIndiceActividadeHorasExtra_Vencimento(IDPessoal, Ano, Mes, True, "")
                ' The salary helper returns an indexed list. Item 1 is the activity index and item
                ' 2 is the extra teaching hours; item 0 is not used here.
                Dim IndActividade As Integer = ListaVenciment.Item(1)
                Dim HorasDocExtra As Integer = ListaVenciment.Item(2)
                ' ListaFaltas holds two lists; they are passed to the constructor as
                ' ListaFaltas(1) then ListaFaltas(0). Pay items use the CGA, ADSE and SS file
                ' lines given by the caller.
                Dim ListaFaltas As List(Of List(Of DTOExpPessoalMISIFaltas)) = DaListaFaltasFuncionario(IDPessoal, Ano, Mes)
                Dim ListaRubric As List(Of DTOExpPessoalMISIVencimento) = DaListaRubricasVencimentoFuncionario(IDPessoal, True, Ano, Mes, LFichCGA, LFichADSE, LFichSS)

                '----Entradas estão excluidas APÓS processamento
                Dim Expor As Boolean = Not LFuncNaoExportar.Contains(IDPessoal)

                ' The constructor is positional, so the argument order must match the DTO
                ' signature exactly. NumProc, Nome and Sexo are read without a null check, and
                ' Sexo is trimmed.
                ListaFuncs.Add(New DTOExpPessoalMISIFuncionario(IDPessoal, dr("NumProc"), dr("Nome"), codTipoID, siglaTipoID, numIdentif, dataNasc, siglaNacion, Trim(dr("Sexo")), CartProf, Morada,
                                                                CodigoPostal, CP3, Localidade, CodeFreg, NomeFreg, CodConcelho, NomeConcelho, CodDistrito, NomeDistrito, TelefemMovel, Email,
                                                                listaHabilit, listaEstagios, CodVinculo, NomeVinculo, "", CodCategFunc, NomeCategFunc, "", "", 0, ClasseEsc, DataEsc,
                                                                CodGrupoDoc, NomeGrupoDoc, CodGrupoDocMusica, CodGrupoDocDanca,
                                                                objTS.Aposentacao, objTS.Antiguidade, objTS.Progressao, objTS.ConcursoAntes, objTS.ConcursoDepois,
                                                                codTipoProvimento, NomeFunc, codEscTrab, nomeEscTrab, DataEntEscola, DataInicioContrato, DataTermoContrato,
                                                                codSitDoc, NomeSitDoc, SubstTemporaria, NIFDocSubst, StrDataInicioSubst, StrDataFimSubst, AcumFunc, TemCreditoHorario, Horas_ApoioPre, Horas_Apoio1Ciclo,
                                                                Horas_Apoio2Ciclo, Horas_Apoio3Ciclo, Horas_ApoioSec, ListaCargs, DataCessFunca, codCessFunc_TxtMISI,
                                                                Horario_TrabProfessor, Horario_CiclosTurmas, HorasRed_CL, CL_PRE, CL_1Ciclo, CL_2Ciclo, CL_3Ciclo, CL_Sec,
                                                                Horas_AEC, Horas_Coadjuvacao, Horas_CEF, Horas_EFA, Horas_Profissionais, Horas_Vocacional, Horas_CQEP, Horas_PIEF, Horas_Al_PreEscolar,
                                                                codIndiceFunc, IndActividade, HorasDocExtra, ListaFaltas(1), ListaFaltas(0), ListaRubric, Expor, dr.Try(Of String)("NumeroBeneficiarioSistSaude", ""), "", NomeIndiceFunc))

            Next

            ' Only rows that passed every filter are returned, still in name order.
            Return ListaFuncs

        End Function

    End Class

End Namespace
