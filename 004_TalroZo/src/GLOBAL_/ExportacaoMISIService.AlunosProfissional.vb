' Builds the per-student export records, for one school and school year, from the
' professional-course database. It first loads whole lookup tables into memory once. It then runs
' a main enrolment query and a second query for students whose lines are in situation 6 and who
' were not found by the first, and merges the two results. It walks the merged rows, matches each
' one to the caller's identity list, and converts codes through the lookup tables. Each identity
' is emitted at most once: ListaIds records who has already been exported, so the first row seen
' for a student wins.
Imports System.Collections.Generic
Imports InovarDal
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports BriteRix
Imports DALIDENT = InovarDal.DALIDENT
Imports BriteRix.DAL
Imports System.Linq
Imports TalroZo.DALDTOs
Imports SubSonic
Imports System.Data.SqlClient

Namespace GLOBAL_
  Partial Public Class ExportacaoMISIService

    ''' <summary>
    ''' Rows whose IDAluno has no match in ListaIdentificacoes are dropped, so that list decides who
    ''' can be exported at all. DataMaxima arrives as text and goes through UtilService.CDateMinha
    ''' to become the upper bound of the enrolment-date window. ListaCP is only searched for the
    ''' student's postal code. The result holds one DTODadosAlunoMISI per distinct identity, in the
    ''' order of the merged query rows.
    ''' </summary>
    Public Function DaListaAlunosParaExportacaoMISI_Profissional(ByVal IDEscola As Int32, ByVal CodigoEscolaPorDefeito As String, ByVal AnoLectivo As Integer, ByVal DataMaxima As String, ByVal ListaIdentificacoes As List(Of DALIDENT.IdentAluno), ByVal ListaCP As List(Of DALMISI.T_Codigos_Postai)) As List(Of DTODadosAlunoMISI)

      ' Accumulates the DTOs in row order; it is returned as-is at the end.
      Dim ListaDadosExportacao As New List(Of DTODadosAlunoMISI)

      Dim u As New UtilService

      ' Identity keys already emitted; checked before building a record so that students enrolled
      ' in several classes appear only once.
      Dim ListaIds As New List(Of Integer)
      ' Declared outside the loop but reset to 0 on every row before use, so values never carry
      ' over between students.
      Dim __IDEscolaAgrup As Int32
      Dim __IDContratoME As Int32

      ' Lower bound of the enrolment-date filter: for AnoLectivo N, enrolments dated from 1 June
      ' of year N up to DataMaxima are accepted.
      Dim dtmInicioAulasMinimo As DateTime = New DateTime(AnoLectivo, 6, 1)

      Dim listaPaisNacionalidadeNaturalidadeMISI As List(Of DALMISI.Nacionalidade_Misi)
      ' These lookup tables, and those on the following lines, are loaded in full once, before the
      ' loop. The per-row conversions below then search in memory rather than querying per
      ' student.
      listaPaisNacionalidadeNaturalidadeMISI = (New DALMISI.Nacionalidade_MisiCollection).Load().GetList()

      Dim listaFormacaoAcademica As List(Of DALMISI.FormacaoAcademica_Misi)
      listaFormacaoAcademica = (New DALMISI.FormacaoAcademica_MisiCollection).Load().GetList()

      Dim listaProfissoes As List(Of DALMISI.Profissao_Misi)
      listaProfissoes = (New DALMISI.Profissao_MisiCollection).Load().GetList()

      Dim listaSituacoesEmprego As List(Of DALMISI.SituacaoEmprego_Misi)
      listaSituacoesEmprego = (New DALMISI.SituacaoEmprego_MisiCollection).Load().GetList()

      Dim listaFreguesiasMISI As List(Of DALMISI.Freguesias_Misi)
      listaFreguesiasMISI = (New DALMISI.Freguesias_MisiCollection).Load().GetList()

      Dim listaTiposContratoMEMISI As List(Of TipoContratoMEMISI)
      listaTiposContratoMEMISI = (New TipoContratoMEMISICollection).Load().GetList()


      ' obter lista de escolas agrupamento
      Dim listaEscolasAgrupamento As List(Of DALIDENT.EscolasAgrupamento)
      listaEscolasAgrupamento = (New DALIDENT.EscolasAgrupamentoCollection).Load().GetList()

      ' ---------------- obter primeiras as linhas de matrícula       --------
      Dim str_sql As String = DB.Select(Turma.Columns.Pk_Turma & " AS IDTurma" _
                              , Tables.Turma & "." & Turma.Columns.Designacao & " AS NomeTurma" _
                              , Matricula.Columns.Pk_Matricula & " AS IDMatricula" _
                              , Matricula.Columns.Fk_Aluno & " AS IDAluno" _
             , EncarregadoEducacao.Columns.Tipo & " AS TipoEE" _
             , EncarregadoEducacao.Columns.Fk_Nacionalidade & " AS NacionalidadeEE" _
                              , EncarregadoEducacao.Columns.Fk_Naturalidade & " AS NaturalidadeEE" _
                              , EncarregadoEducacao.Columns.Fk_FormacaoProfissional & " AS FormacaoEE" _
                              , EncarregadoEducacao.Columns.Fk_Profissao & " AS ProfissaoEE" _
                              , EncarregadoEducacao.Columns.Fk_SituacaoEmprego & " AS SituacaoEE" _
                              , EncarregadoEducacao.Columns.Fk_Distrito & " AS FK_DistritoEE" _
                              , EncarregadoEducacao.Columns.Fk_Concelho & " AS FK_ConcelhoEE" _
                              , Matricula.Columns.EscalaoEIniciativas & " AS EscalaoEIniciativas" _
                              , Matricula.Columns.EscalaoAbonoFamilia & " AS EscalaoAbonoFamilia" _
                              , Matricula.Columns.TemComputador & " AS TemComputador" _
                              , Matricula.Columns.TemInternet & " AS TemInternet" _
                              , Matricula.Columns.TrabalhadorEstudante & " AS TrabEstudante" _
                              , Matricula.Columns.EscalaoAse & " AS EscalaoAse" _
                              , Matricula.Columns.Despacho50_2005 & " AS Despacho50" _
                              , Matricula.Columns.AlunoComNEE & " AS NEE" _
                              , Turma.Columns.Fk_Ano & " AS IDAno" _
                              , Curso.Columns.Cod_Me & " AS CodCursoME" _
                              , Matricula.Columns.Fk_ContratoME & " AS IDContratoME" _
                              , Turma.Columns.Fk_EscolaAgrupamento & " AS IDEscolaAgrup" _
                              , Matricula.Columns.CodigoMISI_Nee & " AS ReduzTurma" _
                              , Matricula.Columns.AlunoCEI _
                              ) _
                              .From(Turma.Schema) _
                              .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                              .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                              .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                              .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                              .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                              .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                              .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                              .LeftOuterJoin(EncarregadoEducacao.Pk_EncarregadoEducacaoColumn, Matricula.EncarregadoEducacaoColumn) _
                              .BuildSqlStatement()


      ' Only IDEscola and the two date bounds are bound parameters; AnoLectivo is written into the
      ' text as an integer. The names dataInicioParaFiltro and DataMaxima must match the
      ' parameters passed when the query runs. The exact text fragments "WHERE (", "AND (… <> 6) "
      ' and "AND (… <> 0)" are rewritten by string Replace to build the second query, so changing
      ' their spacing or wording silently breaks that query. The column aliases in the SELECT
      ' above (IDAluno, TipoEE, etc.) are the names the loop reads.
      str_sql = str_sql & "WHERE (" & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_Escola & " = @IDEscola) AND " & _
                          "(" & Turma.Columns.AnoLectivo & " = " & AnoLectivo & ") AND (" & Turma.Columns.ExportarTurmaParaMISI & " <> 0) AND " & _
                            "(" & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 6) AND (" & Matricula.Columns.MatriculaActiva & " <> 0) AND " & _
                            "(" & u.SQLIsBetweenParam(Matricula.DataMatriculaColumn.QualifiedName, "dataInicioParaFiltro", "DataMaxima") & ") AND " & _
                          "(" & Matricula.Columns.ExportarMISI & " <> 0) AND " & _
                          "(" & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5)"

      ' The GROUP BY must list every non-aggregated column of the SELECT. Grouping collapses the
      ' duplicates produced by joining several offer, shift and enrolment lines into one row per
      ' distinct combination. Adding a column to the SELECT requires adding it here too.
      str_sql = str_sql & "GROUP BY " & _
                          Turma.Columns.Pk_Turma & ", " & _
                          Tables.Turma & "." & Turma.Columns.Designacao & ", " & _
                          Matricula.Columns.Pk_Matricula & ", " & _
                              Matricula.Columns.Fk_Aluno & ", " &
        EncarregadoEducacao.Columns.Tipo & ", " & _
        EncarregadoEducacao.Columns.Fk_Nacionalidade & ", " & _
        EncarregadoEducacao.Columns.Fk_Naturalidade & ", " & _
                              EncarregadoEducacao.Columns.Fk_FormacaoProfissional & ", " & _
                              EncarregadoEducacao.Columns.Fk_Profissao & ", " & _
                              EncarregadoEducacao.Columns.Fk_SituacaoEmprego & ", " & _
                              Matricula.Columns.EscalaoEIniciativas & ", " & _
                              Matricula.Columns.TemComputador & ", " & _
                              Matricula.Columns.TemInternet & ", " & _
                              Matricula.Columns.EscalaoAbonoFamilia & ", " & _
                              Matricula.Columns.TrabalhadorEstudante & ", " & _
                              Matricula.Columns.EscalaoAse & ", " & _
                              Matricula.Columns.Despacho50_2005 & ", " & _
                              Matricula.Columns.AlunoComNEE & ", " & _
                              Turma.Columns.Fk_Ano & ", " & _
                              Curso.Columns.Cod_Me & ", " & _
                              Matricula.Columns.Fk_ContratoME & ", " & _
                              Turma.Columns.Fk_EscolaAgrupamento & ", " &
                              Matricula.Columns.CodigoMISI_Nee & ", " &
                              Matricula.Columns.AlunoCEI & " " & _
                          ", " & EncarregadoEducacao.Columns.Fk_Distrito & ", " & EncarregadoEducacao.Columns.Fk_Concelho & " "

      ' Highest school year first: when a student has rows in several classes, the row for the
      ' highest year comes first in the main result and is the one kept by the ListaIds check.
      str_sql = str_sql & "ORDER BY " & Turma.Columns.Fk_Ano & " DESC "

      Dim tbEsta As DataTable
      ' The three parameters fill @IDEscola and the two date placeholders of the between
      ' condition; DataMaxima is converted with the same helper described for the method's input.
      tbEsta = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Profissional, str_sql, MilaLia.Core.SQL.Parameter("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter("dataInicioParaFiltro", dtmInicioAulasMinimo.Date), MilaLia.Core.SQL.Parameter("DataMaxima", UtilService.CDateMinha(DataMaxima).Date))
      ' Distinct student ids from the main result, used to exclude those students from the second
      ' query.
      Dim ListaIDAlunosCalculados = MilaLia.Core.Extensions.Data.DataTables.Distinct(tbEsta, "IDAluno")

      ' Pedido: buscar aqui também a lista de situações de antrada (Fk_SituacaoMatricula = 6)
      Dim str_nova_sql As String = str_sql.Replace("WHERE (", "WHERE (" & Matricula.Columns.Fk_Aluno & " NOT IN " & UtilService.BuildIN(Of Integer)(ListaIDAlunosCalculados, "") & " AND ").Replace("AND (" & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 6) ", "AND (" & LinhaMatricula.Columns.Fk_SituacaoMatricula & " = 6) ").Replace("AND (" & Matricula.Columns.MatriculaActiva & " <> 0)", "")
      ' The second query is the first with three text edits: students already found are excluded
      ' with NOT IN, situation "<> 6" becomes "= 6", and the active-enrolment condition is
      ' removed. It therefore adds only students whose matching lines are all in situation 6, even
      ' if their enrolment is inactive. Grouping and ordering are kept.
      Dim tbExtant As DataTable
      tbExtant = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Profissional, str_nova_sql, MilaLia.Core.SQL.Parameter("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter("dataInicioParaFiltro", dtmInicioAulasMinimo.Date), MilaLia.Core.SQL.Parameter("DataMaxima", UtilService.CDateMinha(DataMaxima).Date))

      ' juntar as duas tabelas
      tbEsta.Merge(tbExtant)


      ' After the merge, the second query's rows follow those of the main query. The NOT IN filter
      ' means the two sets share no student ids, so the order between them does not change which
      ' row is kept.
      For Each dr As DataRow In tbEsta.Rows

        ' obter o número de identificação deste aluno
        Dim IdentAlunoEsteAluno As DALIDENT.IdentAluno = Nothing
        Dim _IDAluno As Int32
        ' A null IDAluno would fail in CInt; an id of 0 skips the lookup, leaves the identity as
        ' Nothing, and the row is later ignored.
        _IDAluno = CInt(dr.Item("IDAluno"))

        If _IDAluno <> 0 Then
          ' Linear search by identity key; Nothing when the caller's list lacks this student,
          ' which excludes the row at the check below.
          IdentAlunoEsteAluno = ListaIdentificacoes.Find(Function(p) p.Pk_IdentAluno = _IDAluno)
        End If

        ' inicializar dados da identificação do EE
        Dim _TipoParente As Int32 = 0
        ' Guardian defaults: these empty strings and zeros are what the DTO receives when the
        ' enrolment has no guardian row (TipoEE null from the left join).
        Dim _NaturalidadeEE As String = ""
        Dim _NacionalidadeEE As String = ""
        Dim _Formacao As Integer = 0
        Dim _ProfissaoEE As String = ""
        Dim _SituacaoEE As Integer = 0
        Dim _DistritoEE As String = ""
        Dim _ConcelhoEE As String = ""

        ' inicializar dados da identificação do aluno
        Dim _TipoDocumento As Int32 = 0
        ' Student defaults, kept when the matching identity field has no value.
        Dim _NumDocumento As String = ""
        Dim _DataNascAluno As String = ""
        Dim _NacionalidadeAluno As String = ""
        Dim _NaturalidadeAluno As String = ""
        Dim _CodPostalAluno As String = ""
        Dim _TelemovelAluno As String = ""

        ' The parent flags start False and become True only in the branches below.
        Dim _PaiFalecidoOuReconhecido As Boolean = False
        Dim _NacionalidadePai As String = ""
        Dim _NaturalidadePai As String = ""
        Dim _FormacaoAcademicaPai As Int32 = 0
        Dim _SituacaoProfPai As String = ""
        Dim _SituacaoEmprPai As Int32 = 0

        Dim _MaeFalecidaOuReconhecida As Boolean = False

        Dim _NacionalidadeMae As String = ""
        Dim _NaturalidadeMae As String = ""

        Dim _FormacaoAcademicaMae As Int32 = 0
        Dim _SituacaoProfMae As String = ""
        Dim _SituacaoEmprMae As Int32 = 0

        'inicializar varaiveis que serao preenchidas mais em baixo
        Dim CodFreguesia As String = "0"
        ' Kept as "0" when the student has no residence parish.
        Dim CodigoDistrito As String = "0"
        Dim CodigoMunicipio As String = "0"

        ' Profile values from the enrolment row; each stays at its default when the column is
        ' DBNull.
        Dim TrabalhadorEstudante As Boolean = False
        Dim DeficienteOutroApoioSocial As Integer = 0
        Dim NEE As Boolean = False

        Dim Despacho50 As Integer = 0

        ' Starts as the caller's default school code and may be replaced by the grouping school's
        ' code further down.
        Dim strCodigoEscolaMISI As String = CodigoEscolaPorDefeito
        Dim strCodigoTurma As String
        Dim NBenef As String

        ' Two filters: skip rows with no identity, and skip identities already exported, so later
        ' rows for the same student are ignored.
        If Not ((IsNothing(IdentAlunoEsteAluno))) Then
          If Not (ListaIds.Contains(IdentAlunoEsteAluno.Pk_IdentAluno)) Then

            ' começar a obter a lista para esta turma

            If dr.Item("TipoEE") Is DBNull.Value Then
              _TipoParente = 0
            Else
              ' Only when a guardian row was joined: the relationship code comes from the
              ' Parentesco_Misi record built from the TipoEE id. The other guardian fields use
              ' dr.Try with default 0, so null columns reach the converters as 0.
              Dim tmp_parentesco = New DALMISI.Parentesco_Misi(CInt(dr.Item("TipoEE")))
              _TipoParente = tmp_parentesco.CodPar

              _NaturalidadeEE = DaAbreviaturaPaisNaturalidadeNacionalidade(dr.Try("NaturalidadeEE", 0), listaPaisNacionalidadeNaturalidadeMISI)
              _NacionalidadeEE = DaAbreviaturaPaisNaturalidadeNacionalidade(dr.Try("NacionalidadeEE", 0), listaPaisNacionalidadeNaturalidadeMISI)

              _Formacao = DaCodigoFormacaoAcademica(dr.Try("FormacaoEE", 0), listaFormacaoAcademica)
              _ProfissaoEE = DaCodigoProfissao(dr.Try("ProfissaoEE", 0), listaProfissoes)
              _SituacaoEE = DaCodigoSituacaoEmprego(dr.Try("SituacaoEE", 0), listaSituacoesEmprego)

              ' District and municipality ids go through GetDistrito and GetConcelho; missing ids
              ' are passed as 0.
              _DistritoEE = GetDistrito(dr.Try("Fk_DistritoEE", 0))
              _ConcelhoEE = GetConcelho(dr.Try("Fk_ConcelhoEE", 0))
            End If


            ' The document number is taken only when a document type exists, so a number without a
            ' type is exported empty.
            If IdentAlunoEsteAluno.Id_TipoDocIdentHasValue Then
              _TipoDocumento = IdentAlunoEsteAluno.Id_TipoDocIdent
              _NumDocumento = IdentAlunoEsteAluno.OutroDocIdent
            End If
            If IdentAlunoEsteAluno.NascimentoHasValue Then
              ' Birth date is sent as text through To_ddmmyyyy_ZeroPadded; it stays empty when
              ' unset.
              _DataNascAluno = IdentAlunoEsteAluno.Nascimento.To_ddmmyyyy_ZeroPadded
            End If
            If IdentAlunoEsteAluno.Id_NacionalidadeHasValue Then
              _NacionalidadeAluno = DaAbreviaturaPaisNaturalidadeNacionalidade(IdentAlunoEsteAluno.Id_Nacionalidade, listaPaisNacionalidadeNaturalidadeMISI)
            End If
            If IdentAlunoEsteAluno.Id_NaturalidadePaisHasValue Then
              _NaturalidadeAluno = DaAbreviaturaPaisNaturalidadeNacionalidade(IdentAlunoEsteAluno.Id_NaturalidadePais, listaPaisNacionalidadeNaturalidadeMISI)
            End If
            ' A postal-code id of 0 counts as none. Otherwise the text is built as "Codigo-CP3
            ' Localidade": Codigo 1000, CP3 001, Localidade X gives "1000-001 X". An id not found
            ' in ListaCP leaves the field empty.
            If IdentAlunoEsteAluno.Id_Codigo_PostalHasValue Then
              If IdentAlunoEsteAluno.Id_Codigo_Postal <> 0 Then

                Dim ListaCPa As DALMISI.T_Codigos_Postai = Nothing
                ListaCPa = ListaCP.Find(Function(p) p.Pk_Codigos_Postais = IdentAlunoEsteAluno.Id_Codigo_Postal)
                If Not (IsNothing(ListaCPa)) Then
                  _CodPostalAluno = ListaCPa.Codigo & "-" & ListaCPa.CP3 & " " & ListaCPa.Localidade
                End If
              End If
            End If

            ' TELEFONE
            If Trim(IdentAlunoEsteAluno.Telemovel) <> "" Then
              ' The mobile number is preferred; the first landline is used only when the mobile is
              ' blank after trimming, and both blank leaves the field empty.
              _TelemovelAluno = IdentAlunoEsteAluno.Telemovel
            ElseIf Trim(IdentAlunoEsteAluno.TELEFONE1) <> "" Then
              _TelemovelAluno = IdentAlunoEsteAluno.TELEFONE1
            End If

            ' pedido: aviso em caso de false (nulo)
            If Not (IdentAlunoEsteAluno.Falecido_PaiHasValue) Then IdentAlunoEsteAluno.Falecido_Pai = False

            ' A missing deceased flag is written back as False on the caller's identity object, so
            ' the list passed in is modified. When the father is not marked deceased, his codes
            ' are converted. The flag stays True only if both nationality and birthplace resolve
            ' to non-empty text. For example, a resolved nationality with no birthplace gives
            ' False, yet education, profession and job-situation codes are still filled.
            If Not (IdentAlunoEsteAluno.Falecido_Pai) Then

              _PaiFalecidoOuReconhecido = True
              If IdentAlunoEsteAluno.Id_Nacionalidade_PaiHasValue Then
                _NacionalidadePai = DaAbreviaturaPaisNaturalidadeNacionalidade(IdentAlunoEsteAluno.Id_Nacionalidade_Pai, listaPaisNacionalidadeNaturalidadeMISI)
              End If
              If IdentAlunoEsteAluno.Id_Naturalidade_PaiHasValue Then
                _NaturalidadePai = DaAbreviaturaPaisNaturalidadeNacionalidade(IdentAlunoEsteAluno.Id_Naturalidade_Pai, listaPaisNacionalidadeNaturalidadeMISI)
              End If
              If IdentAlunoEsteAluno.Codigo_Nivel_PaiHasValue Then
                _FormacaoAcademicaPai = DaCodigoFormacaoAcademica(IdentAlunoEsteAluno.Codigo_Nivel_Pai, listaFormacaoAcademica)
              End If
              If IdentAlunoEsteAluno.Codigo_Socio_PaiHasValue Then
                _SituacaoProfPai = DaCodigoProfissao(IdentAlunoEsteAluno.Codigo_Socio_Pai, listaProfissoes)
              End If
              If IdentAlunoEsteAluno.Id_SituacaoEmp_PaiHasValue Then
                _SituacaoEmprPai = DaCodigoSituacaoEmprego(IdentAlunoEsteAluno.Id_SituacaoEmp_Pai, listaSituacoesEmprego)
              End If
              If (String.IsNullOrEmpty(_NacionalidadePai) OrElse String.IsNullOrEmpty(_NaturalidadePai)) Then
                _PaiFalecidoOuReconhecido = False
              End If

            End If


            ' pedido: aviso em caso de false (nulo)
            If Not (IdentAlunoEsteAluno.Falecido_MaeHasValue) Then IdentAlunoEsteAluno.Falecido_Mae = False
            ' Same rule for the mother: the null flag becomes False on the shared object, and her
            ' flag survives only when both nationality and birthplace codes resolve.
            If Not (IdentAlunoEsteAluno.Falecido_Mae) Then
              _MaeFalecidaOuReconhecida = True

              If IdentAlunoEsteAluno.Id_Nacionalidade_MaeHasValue Then
                _NacionalidadeMae = DaAbreviaturaPaisNaturalidadeNacionalidade(IdentAlunoEsteAluno.Id_Nacionalidade_Mae, listaPaisNacionalidadeNaturalidadeMISI)
              End If
              If IdentAlunoEsteAluno.Id_Naturalidade_MaeHasValue Then
                _NaturalidadeMae = DaAbreviaturaPaisNaturalidadeNacionalidade(IdentAlunoEsteAluno.Id_Naturalidade_Mae, listaPaisNacionalidadeNaturalidadeMISI)
              End If
              If IdentAlunoEsteAluno.Codigo_Nivel_MaeHasValue Then
                _FormacaoAcademicaMae = DaCodigoFormacaoAcademica(IdentAlunoEsteAluno.Codigo_Nivel_Mae, listaFormacaoAcademica)
              End If
              If IdentAlunoEsteAluno.Codigo_Socio_MaeHasValue Then
                _SituacaoProfMae = DaCodigoProfissao(IdentAlunoEsteAluno.Codigo_Socio_Mae, listaProfissoes)
              End If
              If IdentAlunoEsteAluno.Id_SituacaoEmp_MaeHasValue Then
                _SituacaoEmprMae = DaCodigoSituacaoEmprego(IdentAlunoEsteAluno.Id_SituacaoEmp_Mae, listaSituacoesEmprego)
              End If
              If (String.IsNullOrEmpty(_NacionalidadeMae) OrElse String.IsNullOrEmpty(_NaturalidadeMae)) Then
                _MaeFalecidaOuReconhecida = False
              End If

            End If

            '===========PONTOS 11,12,13 MORADA OU DOMICILIO E FREGUESIA, MUNICIPIO E DISTRITO DE RESIDENCIA DO ALUNO ==========================
            CodFreguesia = "0"
            ' Reset before deriving the residence codes; without a parish they are exported as
            ' "0".
            CodigoDistrito = "0"
            CodigoMunicipio = "0"


            If (IdentAlunoEsteAluno.Id_Freguesia_ResidenciaHasValue) Then
              ' Municipality and district are prefixes of the parish code: a parish code "110601"
              ' gives municipality "1106" and district "11". A shorter code yields correspondingly
              ' shorter prefixes through Mid.
              CodFreguesia = u.DaCodFreguesia(IdentAlunoEsteAluno.Id_Freguesia_Residencia, listaFreguesiasMISI)
              CodigoMunicipio = Mid(CodFreguesia, 1, 4)       'Codigo do municipio
              CodigoDistrito = Mid(CodFreguesia, 1, 2)    'Codigo do distrito
            End If


            '============================================================

            '===== PONTO 23 - ALUNO: Abono de Família (escalão)

            '===== PONTOS 26,27 e 28  - SUBSÍDIOS - 
            ' Subsidio Data (Entidade Concessora) - "Entidade Subsídio"
            ' Subsidio Número (Número Título/Despacho) - "Ofício N?"
            ' Subsidio Escalão ("A", "B", ou "C") - "1" se for "B", "2" se for "A", "3" se for "C"

            '===== PONTO 29 - EE/AE: Possui Computador
            '===== PONTO 30 - EE/AE: Possui Acesso à Internet

            Dim SubsidioEntidadeAtribuidorMISI As Int32 = 0
            ' Subsidy, allowance and equipment values start at 0/empty/False and are overwritten
            ' only from non-null sources.
            Dim SubsidioOficioN As String = ""
            Dim SubsidioEscalao As Int32 = 0
            Dim AbonoFamilia As Int32 = 0
            Dim AlunoPossuiComputador As Boolean = False
            Dim AlunoPossuiInternet As Boolean = False


            ' The subsidy entity is copied only when set; the subsidy number is copied
            ' unconditionally, including Nothing.
            If (IdentAlunoEsteAluno.SubsidioEntidadeHasValue) Then
              SubsidioEntidadeAtribuidorMISI = IdentAlunoEsteAluno.SubsidioEntidade
            End If
            SubsidioOficioN = IdentAlunoEsteAluno.SubsidioNumero

            ' SUBSIDIO - Escalao
            If Not (dr.Item("EscalaoEIniciativas") Is DBNull.Value) Then
              ' Letter-to-code mapping after trimming: "A" gives 2, "B" gives 1, "C" gives 3. Any
              ' other text, including lowercase letters, leaves 0.
              Select Case Trim(dr.Item("EscalaoEIniciativas"))
                Case "A"
                  SubsidioEscalao = 2
                Case "B"
                  SubsidioEscalao = 1
                Case "C"
                  SubsidioEscalao = 3
              End Select
            End If

            ' ABONO DE FAMILIA - Escalao
            If Not (dr.Item("EscalaoAbonoFamilia") Is DBNull.Value) Then
              ' Family-allowance level is taken as an integer and then clamped below.
              AbonoFamilia = CInt(dr.Item("EscalaoAbonoFamilia"))
            End If

            'Manter os valores entre 0 e 3 apenas - manter 3 para todos os valores acima
            If AbonoFamilia > 6 Then AbonoFamilia = 0
            ' Together with the previous line: values above 6 become 0, values 4 to 6 become 3,
            ' and 0 to 3 pass unchanged. For example, 5 becomes 3 and 8 becomes 0.
            If AbonoFamilia > 3 Then AbonoFamilia = 3


            'EE/AE: Possui Computador
            If Not (dr.Item("TemComputador") Is DBNull.Value) Then AlunoPossuiComputador = dr.Item("TemComputador")

            ' EE/AE: Possui Acesso à Internet
            If Not (dr.Item("TemInternet") Is DBNull.Value) Then AlunoPossuiInternet = dr.Item("TemInternet")

            '===== PONTOS 41,42,43,44,45,46 e 47 - PERFIL DO ALUNO =======

            '===== PONTO 41 - ALUNO: Trabalhador Estudante
            '===== PONTO 42 - Outro tipo de apoio social (DEFICIENTE)
            '===== PONTO 43 - NEE com adaptações significativas
            '===== PONTO 44 - Subsídio de Refeição
            '===== PONTO 45 - Despacho Conjunto nr.50 de 2005

            If Not (dr.Item("TrabEstudante") Is DBNull.Value) Then TrabalhadorEstudante = dr.Item("TrabEstudante")
            ' NEE is copied only when the column is not null; otherwise it stays False.
            If Not (dr.Item("NEE") Is DBNull.Value) Then NEE = dr.Item("NEE")

            If Not (dr.Item("EscalaoAse") Is DBNull.Value) Then
              ' The value is upper-cased and trimmed before matching, so " poph a " becomes "POPH
              ' A" and maps to 2. The A variants and "NEEA" give 2, the B variants and "NEEB" give
              ' 1, and anything else stays 0.
              Select Case Trim(UCase(CStr(dr.Item("EscalaoAse"))))
                Case "POPHA", "POPH A", "A"
                  DeficienteOutroApoioSocial = 2
                Case "NEEA"
                  DeficienteOutroApoioSocial = 2
                Case "POPHB", "POPH B", "B"
                  DeficienteOutroApoioSocial = 1
                Case "NEEB"
                  DeficienteOutroApoioSocial = 1
              End Select
            End If

            ' The dispatch flag is assigned to an Integer through implicit conversion of the
            ' database value.
            If Not (dr.Item("Despacho50") Is DBNull.Value) Then Despacho50 = dr.Item("Despacho50")

            '===== PONTO 56 - Ano de Escolaridade
            Dim ID_AnoEscolaridadeMISI As Integer = 0
            ' The class's year id is used directly as the school-year value and is passed twice to
            ' the DTO.
            If Not (dr.Item("IDAno") Is DBNull.Value) Then ID_AnoEscolaridadeMISI = dr.Item("IDAno")


            '===== PONTO 57 - Curso ministrado a que se encontra matriculado
            Dim CodMEF As Integer = 0
            ' Course code from the joined course; 0 when null.
            If Not (dr.Item("CodCursoME") Is DBNull.Value) Then CodMEF = dr.Item("CodCursoME")


            'ESCOLA:=============================================================================================================
            'se tiver escola de agrupamento, e não tiver "código MISI em vez de código de escola"

            __IDEscolaAgrup = 0
            If Not (dr.Item("IDEscolaAgrup") Is DBNull.Value) Then
              __IDEscolaAgrup = CInt(dr.Item("IDEscolaAgrup"))
            End If
            ' When the class belongs to a grouping school found in the loaded list, that school's
            ' code replaces the default. An id not found leaves the default in place.
            If __IDEscolaAgrup <> 0 Then
              'obter dados do agrupamento
              Dim tmp_agrupamento = listaEscolasAgrupamento.Find(Function(p) p.Pk_EscolaAgrupamento = __IDEscolaAgrup)
              If Not (IsNothing(tmp_agrupamento)) Then
                strCodigoEscolaMISI = tmp_agrupamento.CodigoEscolaMISI
              End If
            End If
            ' A blank or "0" code from the grouping school falls back to the caller's default, so
            ' the exported school code is never blank unless the default itself is.
            If Trim(strCodigoEscolaMISI) = "" Or strCodigoEscolaMISI = "0" Then
              strCodigoEscolaMISI = CodigoEscolaPorDefeito
            End If
            '====== ponto 50: tipo de ensino
            strCodigoTurma = ConstroiCodigoTurmaParaMISI(AnoLectivo, CInt(dr.Item("IDTurma")), True, False, False)

            'Contrato ME
            'default 6, ou seja, é será (agora) assumido que NÃO é aplicável à escola


            '---- ponto 58: contrato ME
            '---- tirar este dado da ligação à tabela TipoContratoME (coluna CodME)
            Dim _ContratoMe As Integer = 6
            ' The contract code stays 6 unless the enrolment has a contract id that matches a
            ' loaded TipoContratoMEMISI, in which case its CodME is used.
            __IDContratoME = 0
            If Not (dr.Item("IDContratoME") Is DBNull.Value) Then
              __IDContratoME = CInt(dr.Item("IDContratoME"))
            End If
            If __IDContratoME <> 0 Then
              'obter dados do tipo de contrato
              Dim tmp_contrato = listaTiposContratoMEMISI.Find(Function(p) p.Pk_TipoContratoME = __IDContratoME)
              If Not (IsNothing(tmp_contrato)) Then
                _ContratoMe = tmp_contrato.CodME
              End If
            End If

            ' Ponto 5 ficha de aluno - N? de Beneficiário da Segurança Social
            NBenef = "999999999"
            ' The beneficiary number defaults to nine 9s. It is replaced only when the
            ' social-service id is 1 to 5 and N_Benef passes IsNumeric with exactly 9 characters,
            ' so the Left call then returns the whole string.
            If IdentAlunoEsteAluno.Id_Servico_Social.IsIn({1, 2, 3, 4, 5}) Then
              If IsNumeric(IdentAlunoEsteAluno.N_Benef) AndAlso IdentAlunoEsteAluno.N_Benef.Length = 9 Then
                NBenef = Left(IdentAlunoEsteAluno.N_Benef, 9)
              End If
            End If


            ' Arguments are positional and must follow the DTO constructor's order. Line breaks in
            ' the residence are turned into spaces, and country codes are trimmed. A null
            ' ReduzTurma defaults to 2. AlunoCEI is read by its raw column name because the SELECT
            ' gave it no alias, and defaults to False.
            ListaDadosExportacao.Add( _
              New DTODadosAlunoMISI( _
                CInt(dr.Item("IDAluno")), _
                CInt(dr.Item("IDMatricula")), _
                CInt(dr.Item("IDTurma")), _
                strCodigoTurma, _
                strCodigoEscolaMISI, _
                IdentAlunoEsteAluno.Nome, _
                IdentAlunoEsteAluno.NumeroProcesso, _
                _NumDocumento, _
                _TipoDocumento, _
                _DataNascAluno, _
                Trim(_NacionalidadeAluno), _
                Trim(_NaturalidadeAluno), _
                 IdentAlunoEsteAluno.Sexo, _
                 Replace(IdentAlunoEsteAluno.Residencia, Chr(13) & Chr(10), " "), _
                 _CodPostalAluno, _
                 _TelemovelAluno, _
                 IdentAlunoEsteAluno.Email, _
                 _PaiFalecidoOuReconhecido, _
                 Trim(_NaturalidadePai), _
                 Trim(_NacionalidadePai), _
                  _FormacaoAcademicaPai, _
                  _SituacaoProfPai, _
                  _SituacaoEmprPai, _
                 _MaeFalecidaOuReconhecida, _
                 Trim(_NaturalidadeMae), _
                 Trim(_NacionalidadeMae), _
                     _FormacaoAcademicaMae, _
                     _SituacaoProfMae, _
                     _SituacaoEmprMae, _
                      _TipoParente, _
                      Trim(_NaturalidadeEE), _
                      Trim(_NacionalidadeEE), _
                      _Formacao, _
                      _ProfissaoEE, _
                      _SituacaoEE, _
                       CodigoDistrito, _
                       CodigoMunicipio, _
                       CodFreguesia, _
                       SubsidioEntidadeAtribuidorMISI, _
                       SubsidioOficioN, _
                       SubsidioEscalao, _
                       AbonoFamilia, _
                       AlunoPossuiComputador, _
                       AlunoPossuiInternet, _
                       TrabalhadorEstudante, _
                       DeficienteOutroApoioSocial, _
                       NEE, _
                       Despacho50, _
                       False, _
                       ID_AnoEscolaridadeMISI, _
                       ID_AnoEscolaridadeMISI, _
                       CodMEF, _
                       False, _
                       "", _
                       _ContratoMe, _
                       False, _
                       dr.Try("ReduzTurma", 2), _
                       CBool(dr.Try(Matricula.Columns.AlunoCEI, False)), _
                       IdentAlunoEsteAluno.NFiscal, _
                       NBenef, _
                       IdentAlunoEsteAluno.NumUnicoMISI, _
                       _ConcelhoEE, _
                       _DistritoEE))

            ' marcar o id aluno inscrito
            ListaIds.Add(IdentAlunoEsteAluno.Pk_IdentAluno)

          End If ' do if da lista CONTAINS
        End If ' do if (lista de identações contém este aluno)


      Next

      ' One record per distinct identity, ordered as the merged rows: main-query rows by
      ' descending year, then the situation-6 additions.
      Return ListaDadosExportacao

    End Function


  End Class
End Namespace
