' Builds, for one school year, a list of MunicipioAluno records for export, with one generator per
' teaching regime: the recurrent and professional generators read raw SQL from their own
' databases, and the regular one loads SubSonic collections from the basic-education tables. Each
' generator first fills the per-enrolment data: class, S/N flags, optional discipline, and the
' social-support and guardian objects. It then passes the whole list to FillIdentificacao, which
' adds the student's identification and parents' data looked up by IDAluno. That second pass
' writes into _AlunoASE and _AlunoEncarregadoEducacao, so it must run after every record has those
' objects assigned.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Dates
Imports TalroZo.EnsinoBasico


Namespace Municipios
''' <summary>
''' Holds no fields: each call creates its own helpers and DataTables, so the three generators are
''' independent and can be called in any order.
''' </summary>
Public Class ExportacaoMunicipioService

#Region "Municípios Recorrente"

    ''' <summary>
    ''' Returns one MunicipioAluno per row of the main query below; CodigoAgrupamento is copied into
    ''' both the group code and the school code, since no per-school key is read for this regime.
    ''' </summary>
    Public Function GenerateExportacaoRecorrente(AnoLetivo As Integer, CodigoAgrupamento As String) As List(Of MunicipioAluno)
        Dim lstA As New List(Of MunicipioAluno)

        ' Optional-discipline lookup: distinct enrolment key and discipline name for enrolment
        ' lines with situação key 1 whose matrix entry has a non-zero option group in the given
        ' year; ISNULL makes a missing option group count as 0, so those entries are excluded.
        Dim dtOpc As DataTable = SQL.Q(MilaLia.Core.Shared.BdItem.Recorrente, "select distinct PK_Matricula, NomeExtenso from M_Matricula " + _
            "join M_LinhaMatricula on PK_Matricula = FK_Matricula " + _
            "join M_OfertaTurno on FK_OfertaTurno = PK_OfertaTurno " + _
            "join M_OfertaCurricular on FK_OfertaCurricular = PK_OfertaCurricular " + _
            "join C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular " + _
            "join C_Disciplina on FK_Disciplina = PK_Disciplina " + _
            "join M_Turma on FK_Turma = PK_Turma " + _
            "where (m_linhamatricula.fk_situacaomatricula = 1) and (isnull(c_matrizcurricular.FK_GrupoOpcaoDisciplinar, 0) <> 0) " + _
            "and (anolectivo = @AnoLetivo)", _
            SQL.Parameter("AnoLetivo", AnoLetivo))

        Dim dt As DataTable

        ' Main query: class, enrolment and guardian columns for every class of the year, with no
        ' filter by enrolment situation. The right outer join keeps the enrolment chain even when
        ' the guardian, profession or profession class is missing, leaving those columns null. Ano
        ' is the stored year key minus 4, e.g. FK_Ano 11 gives Ano 7.
        dt = SQL.Q(MilaLia.Core.Shared.BdItem.Recorrente, "SELECT DISTINCT M_Turma.PK_Turma, M_Turma.FK_Ano - 4 AS Ano, M_Turma.Designacao, " + _
            "M_Matricula.PK_Matricula, M_Matricula.FK_Aluno, M_Matricula.TemInternet, M_Matricula.TemComputador, " + _
            "M_Matricula.EscalaoAse, M_Matricula.AlunoComNEE, M_Matricula.UsaTransporte, " + _
            "D_ParentescoMISI.Parentesco, D_EncarregadoEducacao.Nome, D_EncarregadoEducacao.Residencia, " + _
            "T_CODIGOS_POSTAIS.Codigo, T_CODIGOS_POSTAIS.CP3, T_CODIGOS_POSTAIS.Localidade, " + _
            "D_EncarregadoEducacao.Telefone, D_EncarregadoEducacao.Telemovel, " + _
            "D_EncarregadoEducacao.Email, D_EncarregadoEducacao.NIF, D_FreguesiasMISI.Freguesia, " + _
            "D_ProfissaoMISI.Profissao, D_FormacaoAcademicaMISI.FormacaoAcademica, " + _
            "D_SituacaoEmpregoMISI.SituacaoEmp, D_ClasseProfissaoMISI.Classe_Profissao " + _
            "FROM D_ClasseProfissaoMISI " + _
            "LEFT OUTER JOIN D_ProfissaoMISI ON D_ClasseProfissaoMISI.CodClasseProf = D_ProfissaoMISI.Classe_id " + _
            "RIGHT OUTER JOIN M_OfertaCurricular " + _
            "INNER JOIN M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma " + _
            "INNER JOIN M_OfertaTurno ON M_OfertaCurricular.PK_OfertaCurricular = M_OfertaTurno.FK_OfertaCurricular " + _
            "INNER JOIN M_Matricula " + _
            "INNER JOIN M_LinhaMatricula ON M_Matricula.PK_Matricula = M_LinhaMatricula.FK_Matricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno " + _
            "LEFT OUTER JOIN D_EncarregadoEducacao ON M_Matricula.EncarregadoEducacao = D_EncarregadoEducacao.PK_EncarregadoEducacao " + _
            "LEFT OUTER JOIN D_ParentescoMISI ON D_EncarregadoEducacao.Tipo = D_ParentescoMISI.ID " + _
            "LEFT OUTER JOIN D_FreguesiasMISI ON D_EncarregadoEducacao.FK_Freguesia = D_FreguesiasMISI.PK_FreguesiasMISI ON " + _
            "D_ProfissaoMISI.PK_ProfissaoMISI = D_EncarregadoEducacao.FK_Profissao " + _
            "LEFT OUTER JOIN D_FormacaoAcademicaMISI ON " + _
            "D_EncarregadoEducacao.FK_FormacaoProfissional = D_FormacaoAcademicaMISI.PK_FormacaoAcademicaMISI " + _
            "LEFT OUTER JOIN T_CODIGOS_POSTAIS ON D_EncarregadoEducacao.FK_CodigoPostal = T_CODIGOS_POSTAIS.ID " + _
            "LEFT OUTER JOIN D_SituacaoEmpregoMISI ON D_EncarregadoEducacao.FK_SituacaoEmprego = D_SituacaoEmpregoMISI.PK_SituacaoEmpregoMISI " + _
            "WHERE (M_Turma.AnoLectivo = @AnoLetivo) ", SQL.Parameter("AnoLetivo", AnoLetivo))

        ' DISTINCT only merges identical rows, so one enrolment linked to two classes yields two
        ' records here.
        For Each dr As DataRow In dt.Rows
            Dim a As New MunicipioAluno

            Dim nm As Integer = dr.Try("PK_Matricula", 0)
            Dim pkt As Integer = dr.Try("PK_Turma", 0)
            Dim npt As Integer = dr.Try("FK_Aluno", 0)

            Dim NomeExtensoOpc As String = ""

            ' DataTable.Select filters with an expression built from the integer key. Only the
            ' first match is used, so when a student has several optional disciplines the one
            ' exported depends on row order; with no match the name stays empty.
            Dim arro() As DataRow = dtOpc.Select("PK_Matricula = " & nm & "")

            If arro IsNot Nothing Then
                If arro.Count > 0 Then
                    NomeExtensoOpc = arro(0).Try("NomeExtenso", "")
                End If
            End If

            a.IDAluno = npt
            ' Booleans are exported as the single letters S or N.
            a._TemInternet = If(dr.Try("TemInternet", False) = True, "S", "N")
            a._TemComputador = If(dr.Try("TemComputador", False) = True, "S", "N")
            a._LinguaEstrangeira = NomeExtensoOpc
            a._NEE = If(dr.Try("AlunoComNEE", False) = True, "S", "N")
            a._AnoEscolaridade = dr.Try("Ano", "")
            a._CodigoAgrupamento = CodigoAgrupamento
            a._CodigoEscola = CodigoAgrupamento
            ' The regime prefix keeps these class codes apart from those of the other two
            ' generators, whose class keys come from other sources; class 57 becomes REC_57.
            a._CodigoTurma = "REC_" & pkt
            a._DesignacaoTurma = dr.Try("Designacao", "")

            a._Regimedeensino = "Recorrente"

            ' No allergy data is read for this regime, so all 17 positional fields are empty
            ' strings.
            Dim aseAlergias As New MunicipioAlunoAseAlergias("", "", "", "", "", "", "", "", "", "", "", _
                                                 "", "", "", "", "", "")

            a._AlunoASEAlergias = aseAlergias

            ' Positional constructor with 27 arguments: only the 3rd (ASE level), 7th (NEE flag)
            ' and 22nd (transport flag) are filled here. The beneficiary entity and number are
            ' filled later by FillIdentificacao.
            Dim ase As New MunicipioAlunoAse("", "", dr.Try("EscalaoAse", ""), "", "", "", _
                                             If(dr.Try("AlunoComNEE", False), "S", "N"), "", "", "", "", _
                                             "", "", "", "", "", "", "", "", "", "", _
                                             If(dr.Try("UsaTransporte", False) = True, "S", "N"), "", "", "", "", "")


            a._AlunoASE = ase

            ' The exit-authorisation object, and the option object below, are built with empty
            ' strings rather than left as Nothing.
            Dim autS As New MunicipioAlunoAutSaida("", "", "", "", "", "", "", "", "")

            a._AlunoAutorizacaoSaida = autS

            ' The postcode is sent as its two parts joined by a space, e.g. 1000 and 001 give
            ' "1000 001"; with no postcode row the result is a single space.
            Dim cp4 As String = dr.Try("Codigo", "")
            Dim cp3 As String = dr.Try("CP3", "")
            Dim plocal As String = dr.Try("Localidade", "")

            ' Argument order matters: email 3rd, a constant S 4th, then mobile, tax number,
            ' education, employment situation, profession, profession class, phone, parish,
            ' postcode, locality and residence; the guardian's name and relationship are the last
            ' two.
            Dim encE As New MunicipioAlunoEncEdu("", "", dr.Try("Email", ""), "S", dr.Try("Telemovel", ""), dr.Try("NIF", ""), _
                                                 dr.Try("FormacaoAcademica", ""), dr.Try("SituacaoEmp", ""), _
                                                 dr.Try("Profissao", ""), dr.Try("Classe_Profissao", ""), dr.Try("Telefone", ""), _
                                                 dr.Try("Freguesia", ""), cp4 & " " & cp3, plocal, _
                                                 dr.Try("Residencia", ""), "", "", "", "", "", _
                                                 "", "", "", "", "", "", _
                                                 dr.Try("Nome", ""), dr.Try("Parentesco", ""))


            a._AlunoEncarregadoEducacao = encE

            Dim opc As New MunicipioAlunoOpcao("", "", "", "", "", "", "")

            a._AlunoOpcao = opc

            lstA.Add(a)

        Next
        ' Must come after the loop, because it writes into the _AlunoASE and
        ' _AlunoEncarregadoEducacao objects assigned above.
        FillIdentificacao(lstA)
        Return lstA
    End Function

#End Region

#Region "Municipios Profissional"

    ''' <summary>
    ''' Same shape as the recurrent generator but reads the professional database; the school code
    ''' is resolved per class through FK_EscolaAgrupamento instead of being copied from
    ''' CodigoAgrupamento.
    ''' </summary>
    Public Function GenerateExportacaoProfissional(AnoLetivo As Integer, CodigoAgrupamento As String) As List(Of MunicipioAluno)
        Dim lstA As New List(Of MunicipioAluno)
        Dim us As New GLOBAL_.UtilService

        Dim s As String = ""

        ' Optional-discipline lookup restricted to active lines, offers with a non-zero hourly
        ' load, and the component and option-group keys fixed in the WHERE clause; the curricular
        ' matrix is reached through C_DistribuicaoCurricular rather than directly from the offer.
        s = "SELECT DISTINCT M_LinhaMatricula.FK_Matricula, C_Disciplina.NomeExtenso "
        s = s & "FROM C_MatrizCurricular INNER JOIN "
        s = s & "C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina INNER JOIN "
        s = s & "C_DistribuicaoCurricular ON C_MatrizCurricular.PK_MatrizCurricular = C_DistribuicaoCurricular.FK_MatrizCurricular INNER JOIN "
        s = s & "M_LinhaMatricula INNER JOIN "
        s = s & "M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno INNER JOIN "
        s = s & "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular ON "
        s = s & "C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular INNER JOIN "
        s = s & "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma "
        s = s & "WHERE (M_LinhaMatricula.FK_SituacaoMatricula = 1) AND (M_OfertaCurricular.CargaHoraria <> 0) AND (C_MatrizCurricular.FK_ComponenteFormacao = 13) AND "
        s = s & "(C_MatrizCurricular.FK_GrupoOpcaoDisciplinar = 21) AND (M_Turma.AnoLectivo = @AnoLetivo) "


        Dim dtOpc As DataTable = SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Profissional, s, _
            SQL.Parameter("AnoLetivo", AnoLetivo))

        ' The main query repeats the recurrent one and adds M_Turma.FK_EscolaAgrupamento, which is
        ' used below to find the school code.
        s = "SELECT DISTINCT "
        s = s & "M_Turma.PK_Turma, M_Turma.FK_Ano - 4 AS Ano, M_Turma.Designacao, M_Matricula.PK_Matricula, M_Matricula.FK_Aluno, M_Matricula.TemInternet, M_Matricula.TemComputador, "
        s = s & "M_Turma.FK_EscolaAgrupamento, M_Matricula.EscalaoAse, M_Matricula.AlunoComNEE, M_Matricula.UsaTransporte, D_ParentescoMISI.Parentesco, "
        s = s & "D_EncarregadoEducacao.Nome, D_EncarregadoEducacao.Residencia, T_CODIGOS_POSTAIS.Codigo, T_CODIGOS_POSTAIS.CP3, T_CODIGOS_POSTAIS.Localidade, "
        s = s & "D_EncarregadoEducacao.Telefone, D_EncarregadoEducacao.Telemovel, D_EncarregadoEducacao.Email, D_EncarregadoEducacao.NIF, D_FreguesiasMISI.Freguesia, "
        s = s & "D_ProfissaoMISI.Profissao, D_FormacaoAcademicaMISI.FormacaoAcademica, D_SituacaoEmpregoMISI.SituacaoEmp, D_ClasseProfissaoMISI.Classe_Profissao "
        s = s & "FROM D_ClasseProfissaoMISI LEFT OUTER JOIN "
        s = s & "D_ProfissaoMISI ON D_ClasseProfissaoMISI.CodClasseProf = D_ProfissaoMISI.Classe_id RIGHT OUTER JOIN "
        s = s & "M_OfertaCurricular INNER JOIN "
        s = s & "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma INNER JOIN "
        s = s & "M_OfertaTurno ON M_OfertaCurricular.PK_OfertaCurricular = M_OfertaTurno.FK_OfertaCurricular INNER JOIN "
        s = s & "M_Matricula INNER JOIN "
        s = s & "M_LinhaMatricula ON M_Matricula.PK_Matricula = M_LinhaMatricula.FK_Matricula ON "
        s = s & "M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno LEFT OUTER JOIN "
        s = s & "D_EncarregadoEducacao ON M_Matricula.EncarregadoEducacao = D_EncarregadoEducacao.PK_EncarregadoEducacao LEFT OUTER JOIN "
        s = s & "D_ParentescoMISI ON D_EncarregadoEducacao.Tipo = D_ParentescoMISI.ID LEFT OUTER JOIN "
        s = s & "D_FreguesiasMISI ON D_EncarregadoEducacao.FK_Freguesia = D_FreguesiasMISI.PK_FreguesiasMISI ON "
        s = s & "D_ProfissaoMISI.PK_ProfissaoMISI = D_EncarregadoEducacao.FK_Profissao LEFT OUTER JOIN "
        s = s & "D_FormacaoAcademicaMISI ON D_EncarregadoEducacao.FK_FormacaoProfissional = D_FormacaoAcademicaMISI.PK_FormacaoAcademicaMISI LEFT OUTER JOIN "
        s = s & "T_CODIGOS_POSTAIS ON D_EncarregadoEducacao.FK_CodigoPostal = T_CODIGOS_POSTAIS.ID LEFT OUTER JOIN "
        s = s & "D_SituacaoEmpregoMISI ON D_EncarregadoEducacao.FK_SituacaoEmprego = D_SituacaoEmpregoMISI.PK_SituacaoEmpregoMISI "
        s = s & "WHERE (M_Turma.AnoLectivo = @AnoLetivo) "

        Dim dt As DataTable = SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Profissional, s, _
            SQL.Parameter("AnoLetivo", AnoLetivo))

        ' All school-in-group rows are loaded once before the loop, so each row is matched in
        ' memory instead of by a query per student.
        Dim lstE As List(Of DALIDENT.EscolasAgrupamento) = DALIDENT.DB.Select().From(DALIDENT.EscolasAgrupamento.Schema).ExecuteAsCollection(Of DALIDENT.EscolasAgrupamentoCollection).GetList

        For Each dr As DataRow In dt.Rows
            Dim a As New MunicipioAluno

            Dim nm As Integer = dr.Try("PK_Matricula", 0)
            Dim idEscolaAgrupamento As Integer = dr.Try("FK_EscolaAgrupamento", 0)
            Dim pkt As Integer = dr.Try("PK_Turma", 0)
            Dim npt As Integer = dr.Try("FK_Aluno", 0)

            Dim NomeExtensoOpc As String = ""

            ' The key column here is FK_Matricula, as the lookup query names it; as in the
            ' recurrent generator, only the first match is used.
            Dim arro() As DataRow = dtOpc.Select("FK_Matricula = " & nm & "")

            If arro IsNot Nothing Then
                If arro.Count > 0 Then
                    NomeExtensoOpc = arro(0).Try("NomeExtenso", "")
                End If
            End If

            a.IDAluno = npt
            a._TemInternet = If(dr.Try("TemInternet", False) = True, "S", "N")
            a._TemComputador = If(dr.Try("TemComputador", False) = True, "S", "N")
            a._LinguaEstrangeira = NomeExtensoOpc
            a._NEE = If(dr.Try("AlunoComNEE", False) = True, "S", "N")
            a._AnoEscolaridade = dr.Try("Ano", "")
            a._CodigoAgrupamento = CodigoAgrupamento
            ' Find returns the first match. When no row has that school-in-group key, _CodigoEscola
            ' is not assigned for this student.
            Dim esa As DALIDENT.EscolasAgrupamento = lstE.Find(Function(x) x.Pk_EscolaAgrupamento = idEscolaAgrupamento)
            If esa IsNot Nothing Then
                a._CodigoEscola = esa.CodigoEscola
            End If
            ' PROF_ prefix plus the class key, e.g. class 57 gives PROF_57.
            a._CodigoTurma = "PROF_" & pkt
            a._DesignacaoTurma = dr.Try("Designacao", "")
            a._Regimedeensino = "Profissional"

            Dim aseAlergias As New MunicipioAlunoAseAlergias("", "", "", "", "", "", "", "", "", "", "", _
                                                 "", "", "", "", "", "")

            a._AlunoASEAlergias = aseAlergias

            Dim ase As New MunicipioAlunoAse("", "", dr.Try("EscalaoAse", ""), "", "", "", _
                                             If(dr.Try("AlunoComNEE", False), "S", "N"), "", "", "", "", _
                                             "", "", "", "", "", "", "", "", "", "", _
                                             If(dr.Try("UsaTransporte", False) = True, "S", "N"), "", "", "", "", "")


            a._AlunoASE = ase

            Dim autS As New MunicipioAlunoAutSaida("", "", "", "", "", "", "", "", "")

            a._AlunoAutorizacaoSaida = autS

            Dim cp4 As String = dr.Try("Codigo", "")
            Dim cp3 As String = dr.Try("CP3", "")
            Dim plocal As String = dr.Try("Localidade", "")

            Dim encE As New MunicipioAlunoEncEdu("", "", dr.Try("Email", ""), "S", dr.Try("Telemovel", ""), dr.Try("NIF", ""), _
                                                 dr.Try("FormacaoAcademica", ""), dr.Try("SituacaoEmp", ""), _
                                                 dr.Try("Profissao", ""), dr.Try("Classe_Profissao", ""), dr.Try("Telefone", ""), _
                                                 dr.Try("Freguesia", ""), cp4 & " " & cp3, plocal, _
                                                 dr.Try("Residencia", ""), "", "", "", "", "", _
                                                 "", "", "", "", "", "", _
                                                 dr.Try("Nome", ""), dr.Try("Parentesco", ""))


            a._AlunoEncarregadoEducacao = encE

            Dim opc As New MunicipioAlunoOpcao("", "", "", "", "", "", "")

            a._AlunoOpcao = opc

            lstA.Add(a)


        Next

        ' The same second pass as in the recurrent generator, with the same need for the ASE and
        ' guardian objects to be set first.
        FillIdentificacao(lstA)
        Return lstA
    End Function

#End Region

#Region "Municipios Regular"

    ''' <summary>
    ''' Regular regime, read from the basic-education tables through SubSonic. The group and school
    ''' codes come from each class's school records, so no group code parameter is taken.
    ''' </summary>
    Public Function GenerateExportacaoRegular(anoLetivo As Integer) As List(Of MunicipioAluno)
        Dim lstA As New List(Of MunicipioAluno)

        Dim fTurmas As TurmaCollection = New TurmaCollection().Where(Turma.Columns.AnoLectivo, anoLetivo).Load
        ' Returns an empty list when the year has no classes, so the IN clause below is never
        ' built from an empty set.
        If fTurmas.Count = 0 Then Return lstA

        ' Loads every enrolment whose class belongs to that year, with no filter on enrolment
        ' situation.
        Dim fMatriculas As MatriculaCollection = New MatriculaCollection() _
        .Where(Matricula.Columns.Fk_Turma, SubSonic.Comparison.In, fTurmas.Select(Function(x) x.Pk_Turma)).Load()

        ' The helper services are created once and reused for every enrolment in the loop.
        Dim imps As New ImpressoesServiceNovoLayout
        Dim ts As New TurmaServiceNovoLayout
        Dim mtsNivel As New MatriculaService

        For Each m As DALENSINOBASICO.Matricula In fMatriculas

            ' Each related record is loaded by key, one load per lookup per enrolment. Order
            ' matters only where one key comes from another loaded record: the school from the
            ' school-in-group record, and the profession class from the profession.
            Dim enc As DALIDENT.EncarregadoEducacao = New DALIDENT.EncarregadoEducacao(m.Fk_EncarregadoEducacao)
            Dim nae As New DALIDENT.NomeAnoEscolar(m.Fk_Nivel) 'nivel do aluno
            ' First cannot fail here, because the enrolments were selected by exactly these class
            ' keys.
            Dim trm As Turma = fTurmas.First(Function(x) x.Pk_Turma = m.Fk_Turma)
            Dim eas As DALIDENT.EscolasAgrupamento = New DALIDENT.EscolasAgrupamento(trm.Fk_Escola)
            Dim eso As DALIDENT.Escola = New DALIDENT.Escola(eas.Fk_Escola)

            Dim cpo As DALMISI.T_Codigos_Postai = New DALMISI.T_Codigos_Postai(enc.Fk_CodigoPostal)
            Dim fmc As DALMISI.FormacaoAcademica_Misi = New DALMISI.FormacaoAcademica_Misi(enc.Fk_FormacaoProfissional)
            Dim sme As New DALMISI.SituacaoEmprego_Misi(enc.Fk_SituacaoEmprego)
            Dim fpf As DALMISI.Profissao_Misi = New DALMISI.Profissao_Misi(enc.Fk_Profissao)
            Dim cfp As DALMISI.ClasseProfissao_Misi = New DALMISI.ClasseProfissao_Misi(fpf.Classe_Id)
            Dim fRes As DALMISI.Freguesias_Misi = New DALMISI.Freguesias_Misi(enc.Fk_Freguesia)
            Dim pAE As New DALMISI.Parentesco_Misi(enc.Tipo)

            'Ir buscar os niveis de ensino.

            Dim niveis = ts.VerificaNivelPeloAluno(m.Fk_Nivel)
            ' The teaching-level record comes from the student's year-name record, and its
            ' abbreviation becomes the regime below.
            Dim nvBase As DALMISI.NivelEnsino = New DALMISI.NivelEnsino(nae.Fk_NivelEnsino)

            Dim a As New MunicipioAluno

            a.IDAluno = m.Fk_Aluno

            a._TemInternet = If(m.TemInternet, "S", "N")
            a._TemComputador = If(m.TemComputador, "S", "N")
            ' LEI is preferred and LEII is used only when LEI is absent; with neither key,
            ' _LinguaEstrangeira is left unassigned.
            Dim aidiomas = imps.DaDadosParaEB017eEB100(m.Pk_Matricula)

            If aidiomas.ContainsKey("LEI") Then
                a._LinguaEstrangeira = aidiomas("LEI")
            ElseIf aidiomas.ContainsKey("LEII") Then
                a._LinguaEstrangeira = aidiomas("LEII")
            End If

            a._NEE = If(m.AlunoComNEE, "S", "N")

            a._AnoEscolaridade = nae.Designacao

            ' The group code is taken from the parent Escola and the school code from the
            ' school-in-group record, reversing the single source used for recurrent students.
            a._CodigoAgrupamento = eso.CodigoEscola

            a._CodigoEscola = eas.CodigoEscola
            ' REG_ plus the enrolment's class key, e.g. class 57 gives REG_57.
            a._CodigoTurma = "REG_" & m.Fk_Turma
            a._DesignacaoTurma = trm.Designacao
            a._Regimedeensino = nvBase.Abreviatura

            ' The pre-school flag reads the level map returned for the student's level, and the
            ' years-in-pre-school count comes from the enrolment service by student key, converted
            ' to text.
            a._EscolaridadePreEscolarSN = If(niveis(NivelEnsino.Pre), "S", "N")
            a._AnosdeEscolaridadenoPreEscolar = CStr(mtsNivel.GetNumeroAnosNoPre(m.Fk_Aluno))
            a._CurriculoAlternativo = If(m.CurriculoAlternativo, "S", "N")

            Dim aseAlergias As New MunicipioAlunoAseAlergias("", "", "", "", "", "", _
                                                 "", "", "", "", "", _
                                                 "", "", "", "", _
                                                 "", "")
            a._AlunoASEAlergias = aseAlergias

            ' Same 27-argument layout as in the other generators, fed from the enrolment record
            ' instead of a DataRow.
            Dim ase As New MunicipioAlunoAse("", "", m.EscalaoAse, "", "", "", _
                                             If(m.AlunoComNEE, "S", "N"), "", "", "", "", _
                                             "", "", "", "", "", "", "", "", "", "", _
                                             If(m.UsaTransporte, "S", "N"), "", "", "", "", "")


            a._AlunoASE = ase

            Dim autS As New MunicipioAlunoAutSaida("", "", "", "", "", "", "", _
                                                      "", "")

            a._AlunoAutorizacaoSaida = autS

            Dim cp4 As String = cpo.Codigo
            Dim cp3 As String = cpo.CP3
            Dim plocal As String = cpo.Localidade
            ' Same positional order as in the other generators, with values taken from the records
            ' loaded above.
            Dim encE As New MunicipioAlunoEncEdu("", "", enc.Email, "S", enc.Telemovel, enc.Nif, _
                                                 fmc.FormacaoAcademica, sme.SituacaoEmp, fpf.Profissao, cfp.Classe_Profissao, enc.Telefone, _
                                                 fRes.Freguesia, cp4 & " " & cp3, plocal, enc.Residencia, "", "", "", "", "", "", _
                                                 "", "", "", "", "", enc.Nome, pAE.Parentesco)


            a._AlunoEncarregadoEducacao = encE

            Dim opc As New MunicipioAlunoOpcao("", "", "", "", "", "", "")

            a._AlunoOpcao = opc

            lstA.Add(a)
        Next

        FillIdentificacao(lstA)

        Return lstA
    End Function

    ''' <summary>
    ''' Second pass shared by all three generators: for each record it loads the identification by
    ''' IDAluno and copies the identity, parents', support and transport data onto it. It writes
    ''' into _AlunoASE and _AlunoEncarregadoEducacao, so both must already be set or the write fails
    ''' with a null reference.
    ''' </summary>
    Private Sub FillIdentificacao(ByRef alunos As IEnumerable(Of MunicipioAluno))
        Dim us As New GLOBAL_.UtilService

        For Each a As MunicipioAluno In alunos

            Dim ia As New DALIDENT.IdentAluno(a.IDAluno)

            ' When no identification record exists for the key, the student keeps only the
            ' per-enrolment data from the generator.
            If ia.IsNew Then Continue For

            ' Naturality and nationality, for the student and for each parent, are all read from
            ' the nationality table, keyed by different ids.
            Dim nap As New DALMISI.Nacionalidade_Misi(ia.Id_NaturalidadePais)
            Dim nac As New DALMISI.Nacionalidade_Misi(ia.Id_Nacionalidade)

            Dim rsid As New DALMISI.Freguesias_Misi(ia.Id_Freguesia_Residencia)
            Dim cpa As New DALMISI.T_Codigos_Postai(ia.Id_Codigo_Postal)
            Dim aii As New DALMISI.ArquivoIdentificacao(ia.Id_Arquivo)
            Dim ndp As New DALMISI.Nacionalidade_Misi(ia.Id_Nacionalidade_Pai)
            Dim ndm As New DALMISI.Nacionalidade_Misi(ia.Id_Nacionalidade_Mae)

            Dim nnp As New DALMISI.Nacionalidade_Misi(ia.Id_Naturalidade_Pai)
            Dim nnm As New DALMISI.Nacionalidade_Misi(ia.Id_Naturalidade_Mae)
            Dim hlp As New DALMISI.FormacaoAcademica_Misi(ia.Codigo_Nivel_Pai)
            Dim ppi As New DALMISI.Profissao_Misi(ia.Codigo_Socio_Pai)
            Dim pmi As New DALMISI.Profissao_Misi(ia.Codigo_Socio_Mae)

            Dim sse As New DALMISI.TipoAbonoFamilium(ia.SubsidioEntidade)

            Dim sep As New DALMISI.SituacaoEmprego_Misi(ia.Id_SituacaoEmp_Pai)
            Dim sem As New DALMISI.SituacaoEmprego_Misi(ia.Id_SituacaoEmp_Mae)

            Dim tmt As New DALMISI.TipoTransporte(ia.Codigo_Transporte)

            a._Naturalidade = nap.Nacionalidade
            a._Nacionalidade = nac.Nacionalidade
            ' The document type text comes from the shared utility service, given the stored type
            ' id.
            a._TipodeDocumentoIdentificacao = us.DaTipoIdentificacao(ia.Id_TipoDocIdent, False)
            a._ContatoEmail = ia.Email
            a._Telemovel = ia.Telemovel
            a._Ncontribuinte = ia.NFiscal
            a._Telefone = ia.TELEFONE1
            a._Freguesia = rsid.Freguesia
            ' Same space-joined form as the guardian's postcode, e.g. "1000 001".
            a._CodigoPostal43 = cpa.Codigo + " " + cpa.CP3
            a._Localidade = cpa.Localidade
            a._Morada = ia.Residencia
            a._NomeMae = ia.Mae
            a._NomePai = ia.Pai
            a._DataNascimento = ia.Nascimento.To_ddmmyyyy_ZeroPadded
            a._Genero = ia.Sexo
            a._NomeAluno = ia.Nome
            ' The archive date and both parents' birth dates are always sent as empty strings.
            a._DataArquivoIdentificacao = ""
            a._ArquivoIdentificação = aii.Descr

            a._NumeroDocumentoIdentificacao = ia.OutroDocIdent
            a._CodigoProcesso = ia.NumeroProcesso
            a._DatadeNascimentodopai = ""
            a._Datadenascimentodamae = ""
            ' Both parents' addresses are taken from the student's own residence.
            a._Moradadopai = ia.Residencia
            a._Moradadamae = ia.Residencia
            a._Nacionalidadedopai = ndp.Nacionalidade
            a._Nacionalidadedamae = ndm.Nacionalidade

            a._Naturalidadedopai = nnp.Nacionalidade
            a._Naturalidadedamae = nnm.Nacionalidade
            ' Only the father's academic qualifications are filled; there is no matching
            ' assignment for the mother.
            a._HabilitacoesLiterariasdopai = hlp.FormacaoAcademica

            a._Profissaodopai = ppi.Profissao
            a._Profissaodamae = pmi.Profissao
            a._Situacaofaceaoempregopai = sep.SituacaoEmp
            a._Situacaofaceaoempregomae = sem.SituacaoEmp

            ' Fills the ASE object created by the generator, whose beneficiary fields were left
            ' empty there.
            a._AlunoASE._EntidadeBeneficiaria = sse.Descricao
            a._AlunoASE._NumeroBeneficiario = ia.SubsidioNumero

            ' S when the student's residence equals the guardian's _Morada under VB string
            ' comparison, N otherwise.
            a._AlunoEncarregadoEducacao._MoradaIgualaoAlunoSN = If(ia.Residencia = a._AlunoEncarregadoEducacao._Morada, "S", "N")

            a._MeioTransporteutilizadopercursoCasaEscola = tmt.Designacao
            ' Travel time is sent as text with a unit, e.g. Tempo_Percurso 15 gives "15
            ' minuto(s)".
            a._TempodeslocacaodespendidonopercursoCasaEscola = CStr(ia.Tempo_Percurso) + " minuto(s)"


        Next
    End Sub

#End Region

End Class

End Namespace
