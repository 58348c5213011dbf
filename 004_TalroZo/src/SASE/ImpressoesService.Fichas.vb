' Builds the data tables and dictionaries that feed SASE printouts: grant-bracket summary rows,
' study-visit lines, a student and guardian form, an accident report and the end date of the
' previous accounting period. preencheDTC and preencheDTD append rows to a table the caller
' supplies, aggregating raw DataRows by bracket and year, and preencheDTD hands each per-year
' breakdown to PreencheDTD_sub. The public functions each build and return a fresh result from
' DTOs or from DAL objects constructed by id. These methods keep nothing between calls beyond
' their locals, so they can be called in any order.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports InovarDal
Imports TalroZo.DALDTOs
Imports System.Xml.Serialization
Imports System.Data.OleDb
Imports TalroZo.DALRepositories
Imports MilaLia.Core.Web
Imports TalroZo.DALDTOsSASE
Imports TalroZo.DALRepositoriesSASE

Namespace SASE
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Appends three rows labelled A, B and C*, each holding merit-grant sums for one bracket; dt
    ''' must already have a leading text column followed by eight numeric columns, filled in the
    ''' order the sums are collected below.
    ''' </summary>
    Private Sub preencheDTC(ByRef dt As DataTable, ByVal fdtrow As DataRow())
        For i As Integer = 1 To 3

            Dim e As Integer = i
            Dim pc As String = ""

            Select Case e
                Case 1 : pc = "A"
                Case 2 : pc = "B"
                Case 3 : pc = "C*"
            End Select

            Dim fdtrowescalao As New List(Of DataRow)

            Select Case e
                ' Each bracket matches both its plain abbreviation and its NEE variant, so a
                ' "NEEA" row counts under A; a row without AbreviaturaEscalao reads as "" and
                ' matches no bracket.
                Case 1 : fdtrowescalao = fdtrow.Where(Function(x) ({"A", "NEEA"}.ToList).Contains(DataRows.Try(Of String)(x, "AbreviaturaEscalao", ""))).ToList
                Case 2 : fdtrowescalao = fdtrow.Where(Function(x) ({"B", "NEEB"}.ToList).Contains(DataRows.Try(Of String)(x, "AbreviaturaEscalao", ""))).ToList
                Case 3 : fdtrowescalao = fdtrow.Where(Function(x) ({"C", "NEEC"}.ToList).Contains(DataRows.Try(Of String)(x, "AbreviaturaEscalao", ""))).ToList
            End Select

            ' Five sums are collected per student type, MatAlunos first and then MatPro, so
            ' indices 0 to 4 belong to MatAlunos and 5 to 9 to MatPro.
            Dim nrBolsasSE As New List(Of Integer)

            For Each typealunomatpro As String In ({"MatAlunos", "MatPro"}.ToList)

                Dim fdta As IEnumerable(Of DataRow) = fdtrowescalao.Where(Function(x) DataRows.Try(Of String)(x, "TipoAluno") = typealunomatpro)

                ' One sum per FKAno value 14, 15 and 16, with FKAno read through DataRows.Try
                ' rather than directly.
                For ano As Integer = 14 To 16
                    Dim anos As List(Of Integer) = {ano}.ToList
                    nrBolsasSE.Add(fdta.Where(Function(x) anos.Contains(DataRows.Try(Of Integer)(x, "FKAno"))).Select(Function(x) CInt(x.Item("N_BolsasMerito"))).Sum)
                Next
                ' The two grouped sums read the Fk_Ano column directly with CInt, unlike the
                ' per-year sums, which read FKAno; every row whose value is in the listed set is
                ' added into one total.
                nrBolsasSE.Add(fdta.Where(Function(x) {42, 43, 44, 45}.Contains(CInt(x.Item("Fk_Ano")))).Select(Function(x) CInt(x.Item("N_BolsasMerito"))).Sum)
                nrBolsasSE.Add(fdta.Where(Function(x) {57, 58, 59, 60, 62}.Contains(CInt(x.Item("Fk_Ano")))).Select(Function(x) CInt(x.Item("N_BolsasMerito"))).Sum)
            Next
            ' The row takes items 0 to 7, which are the five MatAlunos sums followed by the MatPro
            ' sums for FKAno 14, 15 and 16.
            dt.Rows.Add(pc, nrBolsasSE.Item(0), nrBolsasSE.Item(1), nrBolsasSE.Item(2), nrBolsasSE.Item(3), nrBolsasSE.Item(4), nrBolsasSE.Item(5), nrBolsasSE.Item(6), nrBolsasSE.Item(7))
        Next
    End Sub

    ''' <summary>
    ''' Appends up to three rows for POPHA, POPHB and POPHC, each with eight values: four counts of
    ''' students without a merit grant (per year 14 to 16, then the NEE total) followed by four
    ''' merit-grant sums on the same breakdown.
    ''' </summary>
    Private Sub preencheDTD(ByRef dt As DataTable, ByVal fdtrow As DataRow(), anolectivo As Integer)

        ' Only the dictionary's keys are used, to decide which POPH brackets exist for anolectivo.
        Dim de As Dictionary(Of String, String) = (New EscaloesService).GetDicionarioEscaloesPOPH(anolectivo)

        For i As Integer = 1 To 3

            Dim pc As String = ""
            Select Case i
                Case 1 : pc = "POPHA"
                Case 2 : pc = "POPHB"
                Case 3 : pc = "POPHC"
            End Select

            ' A bracket missing from the dictionary adds no row, so dt can end with fewer than
            ' three rows.
            If Not de.ContainsKey(pc) Then Continue For

            Dim nralunos As New List(Of Integer)

            ' The filter is lazy and is enumerated twice below, once for all rows of the bracket
            ' and once for the rows that have grants.
            Dim linhasEscalao = fdtrow.Where(Function(x) (DataRows.Try(Of String)(x, "TipoEscalao")) = pc)

            ' Obter uma lista com as minhas rows deste escalao
            Dim listaLinhasEscalao = linhasEscalao.ToList
            ' With bolsas False, FKAno 14 rows with N_Alunos 10 and N_BolsasMerito 2 plus N_Alunos
            ' 5 and N_BolsasMerito 0 give 15 - 2 = 13.
            nralunos.AddRange(PreencheDTD_sub(listaLinhasEscalao, False))

            ' N_BolsasMerito is read with a default of 0, so a row lacking the value counts as
            ' having no grant; in the example above only the first row is kept, giving 2 for FKAno
            ' 14.
            Dim linhasComBolsas = linhasEscalao.Where(Function(x) (DataRows.Try(x, "N_BolsasMerito", 0)) <> 0).ToList
            nralunos.AddRange(PreencheDTD_sub(linhasComBolsas, True))

            ' The label is changed after filtering, so rows are still matched on "POPHC" while the
            ' printed label reads "POPHC*".
            If i = 3 Then pc = "POPHC*"
            dt.Rows.Add(pc, nralunos.Item(0), nralunos.Item(1), nralunos.Item(2), nralunos.Item(3), nralunos.Item(4), nralunos.Item(5), nralunos.Item(6), nralunos.Item(7))
        Next
    End Sub

    ''' <summary>
    ''' Returns exactly four numbers for the given rows: one per FKAno 14, 15 and 16, then a total
    ''' over rows with non-zero AlunoNEE whatever their year; an empty list gives four zeros.
    ''' </summary>
    Private Function PreencheDTD_sub(fdtrow As List(Of DataRow), bolsas As Boolean) As List(Of Integer)
        Dim nralunos As New List(Of Integer)

        For Ano As Integer = 14 To 16
            ' FKAno is read as the raw item and compared with the year through late binding, not
            ' through DataRows.Try.
            Dim fdtrowano As IEnumerable(Of DataRow) = fdtrow.Where(Function(e) e("FKAno") = Ano)

            If bolsas Then
                nralunos.Add(fdtrowano.Select(Function(x) CInt(x.Item("N_BolsasMerito"))).Sum)
            Else
                ' Students without a merit grant for the year: the N_Alunos sum minus the
                ' N_BolsasMerito sum.
                nralunos.Add(fdtrowano.Select(Function(x) CInt(x.Item("N_Alunos"))).Sum - fdtrowano.Select(Function(x) CInt(x.Item("N_BolsasMerito"))).Sum)
            End If
        Next

        ' Proceder para calcular nrbolsas e nr Total, Aqui não tenho que ver se as escolas tem Secções 
        If bolsas Then
            ' When called from preencheDTD, rows here have already been filtered to non-zero
            ' grants, so this is the grant total of NEE rows.
            nralunos.Add(fdtrow.Where(Function(x) CInt(x.Item("AlunoNEE")) <> 0).Select(Function(x) CInt(x.Item("N_BolsasMerito"))).Sum)
        Else
            ' The NEE student total sums N_Alunos without subtracting grants, unlike the per-year
            ' values above.
            nralunos.Add(fdtrow.Where(Function(x) CInt(x.Item("AlunoNEE")) <> 0).Select(Function(x) CInt(x.Item("N_Alunos"))).Sum)
        End If

        Return nralunos
    End Function

    ''' <summary>
    ''' Returns one row per DTO in the column order defined below; an empty list yields a table with
    ''' only its columns.
    ''' </summary>
    Public Function PreencheTabelaSAS09(dtos As List(Of DTOVisitaEstudo)) As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("Local", GetType(String))
        dt.Columns.Add("DataFormatada", GetType(String))
        dt.Columns.Add("Ano", GetType(Integer))
        dt.Columns.Add("BonifA", GetType(Integer))
        dt.Columns.Add("BonifB", GetType(Integer))
        dt.Columns.Add("BonifTotal", GetType(Integer))
        dt.Columns.Add("DespA", GetType(Double))
        dt.Columns.Add("DespB", GetType(Double))
        dt.Columns.Add("DespPA", GetType(Double))
        dt.Columns.Add("DespPB", GetType(Double))
        dt.Columns.Add("DespPTotal", GetType(Double))
        dt.Columns.Add("TipoDespesa", GetType(String))
        dt.Columns.Add("DataRegisto", GetType(String))
        dt.AcceptChanges()

        If dtos.Count > 0 Then
            For Each dto As DTOVisitaEstudo In dtos
                ' Values are matched to columns by position, so reordering or adding columns above
                ' requires the same change to this list.
                dt.Rows.Add(dto.Local, dto.Data.To_ddmmyyyy_ZeroPadded, dto.Ano, dto.TAEscA, dto.TAEscB, dto.TotalAlunos, dto.DAEscA, dto.DAEscB, dto.DPEscA, dto.DPEscB, dto.TotalD, dto.TipoDespesa, dto.Turma)
            Next
        End If

        Return dt

    End Function

    ''' <summary>
    ''' Returns the text fields of a student form, keyed by the names the form reads. Parent codes
    ''' are turned into descriptions only when a code is present, otherwise "" is stored. Guardian
    ''' keys are added only when matalunos or matpro is true.
    ''' </summary>
    Public Function PreencheInfoSAS15(idaluno As Integer, idmatricula As Integer, idcandidatura As Integer, matpro As Boolean, matalunos As Boolean, idescola As Integer, anolectivo As Integer) As Dictionary(Of String, String)

        Dim _UtilService As New GLOBAL_.UtilService

        Dim dic As New Dictionary(Of String, String)
        Dim ia As New DALIDENT.IdentAluno(idaluno)

        dic.Add("MoradaAluno", ia.Residencia)
        dic.Add("DataNascimento", ia.Nascimento.To_ddmmyyyy_ZeroPadded)

        dic.Add("AgregadoFamiliar", _UtilService.TryGetValue(Of String)(ia.NElementosAgregado, ""))

        dic.Add("NomePai", ia.Pai)
        dic.Add("ContactoPai", ia.Telemovel_Pai)

        dic.Add("NomeMae", ia.Mae)
        dic.Add("ContactoMae", ia.Telemovel_Mae)


        ' calcular se o Aluno tem bolsa de merito
        Dim _BolsaMeritoService As New BolsaMeritoService
        ' Checks whether the student already has a merit grant at idescola in anolectivo; the form
        ' shows "Sim" or "Não".
        Dim ambolsa As Boolean = _BolsaMeritoService.JaTemBolsaMerito(idaluno, idescola, anolectivo)
        dic.Add("BolsaMerito", If(ambolsa, "Sim", "Não"))

        ' Naturalidade Pai
        dic.Add("NaturalidadePai", If(ia.Id_Naturalidade_PaiHasValue, (New DALMISI.Nacionalidade_Misi(ia.Id_Naturalidade_Pai)).Nacionalidade, ""))

        ' Nacionalidade Pai
        dic.Add("NacionalidadePai", If(ia.Id_Nacionalidade_PaiHasValue, (New DALMISI.Nacionalidade_Misi(ia.Id_Nacionalidade_Pai)).Nacionalidade, ""))

        ' FormacaoAcademica Pai
        dic.Add("FormacaoAcademicaPai", If(ia.Codigo_Nivel_PaiHasValue, (New DALMISI.FormacaoAcademica_Misi(ia.Codigo_Nivel_Pai)).FormacaoAcademica, ""))

        ' Profissão Pai
        dic.Add("ProfissaoPai", If(ia.Codigo_Socio_PaiHasValue, (New DALMISI.Profissao_Misi(ia.Codigo_Socio_Pai)).Profissao, ""))

        ' SituacaoEmprego Pai
        dic.Add("SituacaoEmpregoPai", If(ia.Id_SituacaoEmp_PaiHasValue, (New DALMISI.SituacaoEmprego_Misi(ia.Id_SituacaoEmp_Pai)).SituacaoEmp, ""))

        ' Naturalidade Mae
        dic.Add("NaturalidadeMae", If(ia.Id_Naturalidade_MaeHasValue, (New DALMISI.Nacionalidade_Misi(ia.Id_Naturalidade_Mae)).Nacionalidade, ""))

        ' Nacionalidade Mae
        dic.Add("NacionalidadeMae", If(ia.Id_Nacionalidade_MaeHasValue, (New DALMISI.Nacionalidade_Misi(ia.Id_Nacionalidade_Mae)).Nacionalidade, ""))

        ' FormacaoAcademica Mae
        dic.Add("FormacaoAcademicaMae", If(ia.Codigo_Nivel_MaeHasValue, (New DALMISI.FormacaoAcademica_Misi(ia.Codigo_Nivel_Mae)).FormacaoAcademica, ""))

        ' Profissão Mae
        dic.Add("ProfissaoMae", If(ia.Codigo_Socio_MaeHasValue, (New DALMISI.Profissao_Misi(ia.Codigo_Socio_Mae)).Profissao, ""))

        ' SituacaoEmprego Mae
        dic.Add("SituacaoEmpregoMae", If(ia.Id_SituacaoEmp_MaeHasValue, (New DALMISI.SituacaoEmprego_Misi(ia.Id_SituacaoEmp_Mae)).SituacaoEmp, ""))

        ' Nib
        dic.Add("NibAluno", If(ia.Nib <> "", ia.Nib, ""))

        ' NIF
        dic.Add("NIFAluno", If(ia.NFiscal <> 0, CStr(ia.NFiscal), ""))

        ' matalunos wins when both flags are true; when neither is, no guardian keys are added, so
        ' readers of this dictionary must not assume they exist.
        If matalunos Then
            ' Codigo Postal
            '   -> Dados Encarregado Educação
            Dim ee As Integer = (New DALENSINOBASICO.Matricula(idmatricula)).Fk_EncarregadoEducacao
            Dim dtoEncarregado As DTOEncEducacao = (New EnsinoBasico.MatriculaService).DaDadosEncarregadoEducacao(ee)
            dic.Add("NomeEE", dtoEncarregado.Nome)
            dic.Add("NaturalidadeEE", (New DALMISI.Nacionalidade_Misi(dtoEncarregado.Fk_Naturalidade)).Nacionalidade)
            dic.Add("NacionalidadeEE", (New DALMISI.Nacionalidade_Misi(dtoEncarregado.Fk_Nacionalidade)).Nacionalidade)
            dic.Add("FormacaoAcademicaEE", (New DALMISI.FormacaoAcademica_Misi(dtoEncarregado.Fk_FormacaoProfissional)).FormacaoAcademica)
            dic.Add("ProfissaoEE", (New DALMISI.Profissao_Misi(dtoEncarregado.Fk_Profissao)).Profissao)
            dic.Add("SituacaoEmpregoEE", (New DALMISI.SituacaoEmprego_Misi(dtoEncarregado.Fk_SituacaoEmprego)).SituacaoEmp)
            dic.Add("ParentescoEE", _UtilService.TryGetValue(Of String)((New DALMISI.Parentesco_Misi(dtoEncarregado.Tipo)).Parentesco, ""))
            ' The mobile number is preferred; the fixed phone is used only when the mobile is an
            ' empty string.
            dic.Add("ContactoEE", If(dtoEncarregado.Telemovel = "", dtoEncarregado.Telefone, dtoEncarregado.Telemovel))
            dic.Add("EmailEE", dtoEncarregado.Email)
            dic.Add("MoradaEE", dtoEncarregado.Residencia)
            ' Built from the DTO's own fields as CP4, a hyphen, CP3, a space and the locality.
            dic.Add("CodigoPostalEE", dtoEncarregado.CP4 & "-" & dtoEncarregado.CP3 & " " & dtoEncarregado.Localidade)
        ElseIf matpro Then
            ' For professional matriculas the guardian id and record come from the BriteRix DAL
            ' instead of the basic-education one.
            Dim ee As Integer = (New BriteRix.DAL.Matricula(idmatricula)).EncarregadoEducacao
            Dim _EncarregadoEducacao As New BriteRix.DAL.EncarregadoEducacao(ee)
            dic.Add("NomeEE", _EncarregadoEducacao.Nome)
            dic.Add("NaturalidadeEE", (New DALMISI.Nacionalidade_Misi(_EncarregadoEducacao.Fk_Naturalidade)).Nacionalidade)
            dic.Add("NacionalidadeEE", (New DALMISI.Nacionalidade_Misi(_EncarregadoEducacao.Fk_Nacionalidade)).Nacionalidade)
            dic.Add("FormacaoAcademicaEE", (New DALMISI.FormacaoAcademica_Misi(_EncarregadoEducacao.Fk_FormacaoProfissional)).FormacaoAcademica)
            dic.Add("ProfissaoEE", (New DALMISI.Profissao_Misi(_EncarregadoEducacao.Fk_Profissao)).Profissao)
            dic.Add("SituacaoEmpregoEE", (New DALMISI.SituacaoEmprego_Misi(_EncarregadoEducacao.Fk_SituacaoEmprego)).SituacaoEmp)
            dic.Add("ParentescoEE", _UtilService.TryGetValue(Of String)((New DALMISI.Parentesco_Misi(_EncarregadoEducacao.Tipo)).Parentesco, ""))
            dic.Add("ContactoEE", If(_EncarregadoEducacao.Telemovel = "", _EncarregadoEducacao.Telefone, _EncarregadoEducacao.Telemovel))
            dic.Add("EmailEE", _EncarregadoEducacao.Email)
            dic.Add("MoradaEE", _EncarregadoEducacao.Residencia)
            ' Here the postal code is a key resolved through T_Codigos_Postai, and a missing CP3
            ' becomes "".
            Dim CP As Integer = _EncarregadoEducacao.Fk_CodigoPostal
            Dim _CP As New DALMISI.T_Codigos_Postai(CP)
            dic.Add("CodigoPostalEE", _CP.Codigo & "-" & _UtilService.TryGetValue(Of String)(_CP.CP3, "") & " " & _CP.Localidade)
        End If

        Return dic
    End Function

    ''' <summary>
    ''' Returns an 18-column table with at most one row describing the accident; an id with no match
    ''' returns the table with only its columns.
    ''' </summary>
    Public Function PreencheInfoSS19(idsinistro As Integer) As DataTable

        Dim dt As New DataTable
        dt.Columns.Add("NOME", GetType(String))
        dt.Columns.Add("NumAcidente", GetType(Integer))
        dt.Columns.Add("Processo", GetType(Integer))
        dt.Columns.Add("Ano", GetType(String))
        dt.Columns.Add("Turma", GetType(String))
        dt.Columns.Add("Curso", GetType(String))
        dt.Columns.Add("Idade", GetType(Integer))
        dt.Columns.Add("Sexo", GetType(String))
        dt.Columns.Add("Morada", GetType(String))
        dt.Columns.Add("PAI", GetType(String))
        dt.Columns.Add("MAE", GetType(String))
        dt.Columns.Add("NumBenef", GetType(String))
        dt.Columns.Add("DescrAcidente", GetType(String))
        dt.Columns.Add("Descricao", GetType(String))
        dt.Columns.Add("NASCIMENTO", GetType(DateTime))
        dt.Columns.Add("Telemovel_Pai", GetType(String))
        dt.Columns.Add("Telemovel_Mae", GetType(String))
        dt.Columns.Add("FKAluno", GetType(Integer))
        dt.AcceptChanges()

        ' The query filters on the primary key, so only the first item of the collection is read.
        Dim coll As DALSASE.SinistroCollection = DALSASE.DB.Select.From(DALSASE.Sinistro.Schema).Where(DALSASE.Sinistro.Columns.Pk_Sinistro).IsEqualTo(idsinistro).ExecuteAsCollection(Of DALSASE.SinistroCollection)()
        Dim _SetoresService As New SetoresService

        If coll.Count = 0 Then
            Return dt
        End If

        Dim sin As DALSASE.Sinistro = coll.Item(0)

        Dim ia As New DALIDENT.IdentAluno(sin.Fk_Aluno)

        Dim nomeescola As String = ""

        Dim nomecurso As String = ""
        ' Select Case True runs the first case whose flag is true, checked in the order Alunos,
        ' Profissional, EFA; if none is true the course name stays "".
        Select Case True
            Case sin.MatriculaInovarAlunos
                Dim _currosSer As New EnsinoBasico.CurriculosService
                Dim ea As New DALIDENT.EscolasAgrupamento(sin.Fk_Escola)
                nomeescola = ea.NomeEscola
                nomecurso = _currosSer.DaCursoDaTurma(sin.Fk_Turma).Nome
            Case sin.MatriculaInovarProfissional
                Dim _DALPROServiceCursos As New BriteRix.DAL.CursoService
                Dim ea As New DALIDENT.EscolasAgrupamento(sin.Fk_Escola)
                nomeescola = ea.NomeEscola
                nomecurso = _DALPROServiceCursos.DaNomeCursoPelaTurma(sin.Fk_Turma)
            Case sin.MatriculaInovarEFA
                ' For EFA the school comes from the class record rather than sin.Fk_Escola, and
                ' the course label is the fixed text "EFA".
                Dim t As EFAOrmModel.Turma = DataAcessFactorys.EFAFactory.GetTurmaById(sin.Fk_Turma)
                Dim ea As New DALIDENT.EscolasAgrupamento(t.IdEscola)
                nomeescola = ea.NomeEscola
                nomecurso = "EFA"
        End Select

        Dim loc As String = ""

        ' Fills the Descricao column: the referral description for an Atropelamento accident,
        ' otherwise the treatment location from the detail record sharing the accident key.
        If sin.Atropelamento Then
            loc = New DALSASE.TipoEncaminhamento(sin.Fk_TipoEncaminhamento).DescricaoEncaminhamento
        Else
            loc = (New DALSASE.SinistroNormalDetalhe(sin.Pk_Sinistro)).LocalTratamento
        End If


        ' Idade subtracts calendar years only, so a birth year ten years before the current one
        ' gives 10 for the whole current year, even before the birthday; all values are placed by
        ' column position.
        dt.Rows.Add(ia.Nome, sin.Numero, ia.NumeroProcesso, sin.Ano, sin.Turma, nomecurso, Now.Date.Year - (ia.Nascimento).Year, ia.Sexo, ia.Residencia, ia.Pai, ia.Mae, ia.N_Benef, sin.DescricaoSinistro, loc, ia.Nascimento, ia.Telemovel_Pai, ia.Telemovel_Mae, ia.Pk_IdentAluno)

        Return dt
    End Function

    ''' <summary>
    ''' Returns the latest DataFim strictly earlier than datainicio, or the 1900 fallback when there
    ''' is none.
    ''' </summary>
    Public Function DaDataTermoGerenciaAnterior(datainicio As DateTime) As DateTime
        ' Both sides are converted in SQL with style 105, day-month-year, so the parameter text
        ' produced by To_ddmmyyyy_ZeroPadded must stay readable in that style; the descending
        ' order puts the latest earlier end date first.
        Dim query As String = DALSASE.DB.Select(DALSASE.ContaGerencium.Columns.DataFim & " DataFim") _
            .From(DALSASE.ContaGerencium.Schema) _
            .BuildSqlStatement & " Where convert(datetime, " & DALSASE.ContaGerencium.Columns.DataFim & ", 105) < convert(datetime, @datainicio, 105) " & " order by " & DALSASE.ContaGerencium.Columns.DataFim & " desc"

        Dim dth As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, query, SQL.Parameter("datainicio", datainicio.To_ddmmyyyy_ZeroPadded))
        ' No earlier accounting period exists.
        If dth.Rows.Count = 0 Then Return New DateTime(1900, 1, 1)
        ' The 1900 fallback is also returned when DataFim cannot be read as a DateTime.
        Return DataRows.Try(Of DateTime)(dth.Rows(0), "DataFim", New DateTime(1900, 1, 1))
    End Function


End Class
End Namespace
