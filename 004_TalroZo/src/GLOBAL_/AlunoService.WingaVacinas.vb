' Copies a student's personal record and vaccination booklet from the WINGA database into the
' identity store, reads and saves booklet entries, and lists the student's modular training
' classes. SincronizaDadosAlunoWinga reads one WINGA Ident row by process number and maps its
' columns onto an IdentAluno. It saves that record through GravaAlunoBasico, then uses the saved
' key to add or update BoletimVacina rows. LoadVacinasAlunoDataTable wraps LoadVacinasAluno, and
' GravaVacinasDataSet turns those table columns back into DTOs for GravaVacinas. The column names
' must therefore stay the same in both directions.
Imports MilaLia.Core
Imports System.Linq
Imports SubSonic
Imports InovarDal.DALIDENT
Imports InovarDal
Imports InovarDal.DALFormacoes
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace GLOBAL_
Partial Public Class AlunoService


#Region "Sincronização Dados pessoais WINGA"

    ''' <summary>
    ''' Sincroniza dados de um aluno para o identity. (Só funciona se a BD do WINGA estiver criada)
    ''' </summary>
    Public Sub SincronizaDadosAlunoWinga(pkEscola As Integer, processo As Integer, user As String, ip As String, idUser As Integer)
        ' WINGA keys a student by Numero, which holds the same process number this code later
        ' stores in NumeroProcesso on the identity side.
        Dim queryAluno As String = "SELECT * FROM Ident WHERE Numero = @processo"
        Dim utilServ As New UtilService

        Dim dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.WinGA, queryAluno, SQL.Parameter("processo", processo))
        ' With no WINGA row, the method returns before anything in the identity store is changed,
        ' including vaccines.
        If dt.Rows.Count = 0 Then
            Exit Sub
        End If

        Dim mISIService As New MISIService
        Dim dr As DataRow = dt.Rows(0)
        ' The record is built from the NumeroProcesso column and value, so the mapped fields below
        ' overwrite the identity record found for that process number.
        Dim alunowingi As New IdentAluno(IdentAluno.Columns.NumeroProcesso, processo)
        alunowingi.Nome = utilServ.TryGetValue(Of String)(dr("NOME"), "")
        alunowingi.Pai = utilServ.TryGetValue(Of String)(dr("PAI"), "")
        alunowingi.Mae = utilServ.TryGetValue(Of String)(dr("MAE"), "")
        alunowingi.Sexo = utilServ.TryGetValue(Of String)(dr("Sexo"), "")
        ' Clearing the flag first means a null WINGA date leaves the date empty instead of keeping
        ' a previously stored one. The same pattern is used for DATA_BI, Data_Alt, Hora_Alt and
        ' the vaccine dates.
        alunowingi.NascimentoHasValue = False
        ' Dates go through CStr and CDateMinha, while Hora_Alt further down uses CDate directly on
        ' the raw value.
        If dr("Nascimento") IsNot DBNull.Value Then alunowingi.Nascimento = UtilService.CDateMinha(CStr(dr("Nascimento")))
        Dim bi As String = utilServ.TryGetValue(Of String)(dr("BI"), "")
        ' BI is stored as an integer: empty text becomes 0, and text CInt cannot parse throws
        ' before anything has been saved.
        alunowingi.Bi = If(bi = "", 0, CInt(bi))
        alunowingi.Data_BiHasValue = False
        If dr("DATA_BI") IsNot DBNull.Value Then alunowingi.Data_Bi = UtilService.CDateMinha(CStr(dr("DATA_BI")))
        alunowingi.Residencia = utilServ.TryGetValue(Of String)(dr("RESIDENCIA"), "")
        alunowingi.TELEFONE1 = utilServ.TryGetValue(Of String)(dr("TELEFONE1"), "")
        alunowingi.TELEFONE2 = utilServ.TryGetValue(Of String)(dr("TELEFONE2"), "")
        alunowingi.TELEFONE3 = utilServ.TryGetValue(Of String)(dr("TELEFONE3"), "")
        alunowingi.Fax = utilServ.TryGetValue(Of String)(dr("FAX"), "")
        alunowingi.Email = utilServ.TryGetValue(Of String)(dr("EMAIL"), "")
        alunowingi.Deslocado = utilServ.TryGetValue(Of Boolean)(dr("Deslocado"), False)
        alunowingi.Tempo_Percurso = utilServ.TryGetValue(Of Integer)(dr("Tempo_Percurso"), 0)
        alunowingi.N_Benef = utilServ.TryGetValue(Of String)(dr("N_BENEF"), "")
        alunowingi.Fotografia = utilServ.TryGetValue(Of Boolean)(dr("FOTOGRAFIA"), False)
        alunowingi.Id_Servico_Social = utilServ.TryGetValue(Of Integer)(dr("ID_Servico_Social"), 0)
        alunowingi.Id_Naturalidade = utilServ.TryGetValue(Of Integer)(dr("ID_Naturalidade"), 0)
        alunowingi.Id_Nacionalidade = utilServ.TryGetValue(Of Integer)(dr("ID_Nacionalidade"), 0)
        alunowingi.Id_Codigo_Postal = utilServ.TryGetValue(Of Integer)(dr("ID_Codigo_Postal"), 0)
        alunowingi.Codigo_Deficiencia = utilServ.TryGetValue(Of Integer)(dr("Codigo_deficiencia"), 0)
        alunowingi.Codigo_Transporte = utilServ.TryGetValue(Of Integer)(dr("Codigo_transporte"), 0)
        alunowingi.Codigo_Nivel_Pai = utilServ.TryGetValue(Of Integer)(dr("Codigo_Nivel_Pai"), 0)
        alunowingi.Codigo_Nivel_Mae = utilServ.TryGetValue(Of Integer)(dr("Codigo_Nivel_Mae"), 0)
        ' Parent socio-professional codes pass through MISIService.DaPKProfissaoDisponivel rather
        ' than being copied as read, unlike Codigo_Prof_Pai and Codigo_Prof_Mae below.
        alunowingi.Codigo_Socio_Pai = mISIService.DaPKProfissaoDisponivel(utilServ.TryGetValue(Of Integer)(dr("Codigo_Socio_Pai"), 0))
        alunowingi.Codigo_Socio_Mae = mISIService.DaPKProfissaoDisponivel(utilServ.TryGetValue(Of Integer)(dr("Codigo_Socio_Mae"), 0))
        alunowingi.Id_Utilizador = utilServ.TryGetValue(Of Integer)(dr("ID_Utilizador"), 0)
        alunowingi.Id_Posto = utilServ.TryGetValue(Of Integer)(dr("ID_Posto"), 0)
        alunowingi.Data_AltHasValue = False
        If dr("Data_Alt") IsNot DBNull.Value Then alunowingi.Data_Alt = UtilService.CDateMinha(CStr(dr("Data_Alt")))
        alunowingi.Hora_AltHasValue = False
        If dr("Hora_Alt") IsNot DBNull.Value Then alunowingi.Hora_Alt = CDate(dr("Hora_Alt"))
        alunowingi.Id_GrupoCultural = utilServ.TryGetValue(Of Integer)(dr("ID_GrupoCultural"), 0)
        alunowingi.Id_NaturalidadePais = utilServ.TryGetValue(Of Integer)(dr("ID_NaturalidadePais"), 0)
        alunowingi.Observ = utilServ.TryGetValue(Of String)(dr("Observ"), "")
        alunowingi.Telemovel = utilServ.TryGetValue(Of String)(dr("Telemovel"), "")
        alunowingi.Id_Arquivo = utilServ.TryGetValue(Of Integer)(dr("ID_Arquivo"), 0)
        alunowingi.Codigo_Prof_Pai = utilServ.TryGetValue(Of Integer)(dr("Codigo_Prof_Pai"), 0)
        alunowingi.Codigo_Prof_Mae = utilServ.TryGetValue(Of Integer)(dr("Codigo_Prof_Mae"), 0)
        Dim passaporte As String = utilServ.TryGetValue(Of String)(dr("Passaporte"), "")
        alunowingi.Passaporte = passaporte
        Dim cedula As String = utilServ.TryGetValue(Of String)(dr("Cedula"), "")
        alunowingi.Cedula = cedula
        alunowingi.NElementosAgregado = utilServ.TryGetValue(Of Integer)(dr("NElementosAgregado"), 0)
        alunowingi.NFiscal = utilServ.TryGetValue(Of Integer)(dr("NFiscal"), 0)
        alunowingi.NFiscalPAI = utilServ.TryGetValue(Of Integer)(dr("NFiscalPAI"), 0)
        alunowingi.NFiscalMAE = utilServ.TryGetValue(Of Integer)(dr("NFiscalMAE"), 0)
        alunowingi.Id_Nacionalidade_Pai = utilServ.TryGetValue(Of Integer)(dr("ID_Nacionalidade_Pai"), 0)
        alunowingi.Id_Nacionalidade_Mae = utilServ.TryGetValue(Of Integer)(dr("ID_Nacionalidade_Mae"), 0)
        alunowingi.Id_Freguesia_Residencia = utilServ.TryGetValue(Of Integer)(dr("ID_Freguesia_Residencia"), 0)
        alunowingi.Id_SituacaoEmp_Pai = utilServ.TryGetValue(Of Integer)(dr("ID_SituacaoEmp_Pai"), 0)
        alunowingi.Id_SituacaoEmp_Mae = utilServ.TryGetValue(Of Integer)(dr("ID_SituacaoEmp_Mae"), 0)
        alunowingi.Id_Naturalidade_Mae = utilServ.TryGetValue(Of Integer)(dr("ID_Naturalidade_Mae"), 0)
        alunowingi.Id_Naturalidade_Pai = utilServ.TryGetValue(Of Integer)(dr("ID_Naturalidade_Pai"), 0)
        alunowingi.Falecido_Pai = utilServ.TryGetValue(Of Boolean)(dr("Falecido_Pai"), False)
        alunowingi.Falecido_Mae = utilServ.TryGetValue(Of Boolean)(dr("Falecido_Mae"), False)
        alunowingi.SubsidioEntidade = utilServ.TryGetValue(Of Integer)(dr("SubsidioEntidade"), 0)
        ' Any positive WINGA value is shifted up by one before saving, so 3 is stored as 4, while
        ' 0 stays 0.
        If alunowingi.SubsidioEntidade > 0 Then
            alunowingi.SubsidioEntidade += 1
        End If
        alunowingi.SubsidioNumero = utilServ.TryGetValue(Of String)(dr("SubsidioNumero"), "")
        alunowingi.Nib = utilServ.TryGetValue(Of String)(dr("NIB"), "")
        alunowingi.Email_Pai = utilServ.TryGetValue(Of String)(dr("EMAIL_Pai"), "")
        alunowingi.Email_Mae = utilServ.TryGetValue(Of String)(dr("EMAIL_Mae"), "")
        alunowingi.Telemovel_Pai = utilServ.TryGetValue(Of String)(dr("Telemovel_Pai"), "")
        alunowingi.Telemovel_Mae = utilServ.TryGetValue(Of String)(dr("Telemovel_Mae"), "")
        alunowingi.NArquivoMorto = utilServ.TryGetValue(Of String)(dr("NArquivoMorto"), "")

        ' When WINGA gives no document type (0), it is derived from the first identifier present,
        ' in order BI, Cedula, Passaporte, giving 1, 2 or 3. For example, Bi 0 and Cedula
        ' "12345678" yield type 2 with OutroDocIdent "12345678".
        Dim idtipoDoc As Integer = utilServ.TryGetValue(Of Integer)(dr("ID_TipoDocIdent"), 0)
        Dim outroDocIdent As String = utilServ.TryGetValue(Of String)(dr("OutroDocIdent"), "")
        If idtipoDoc = 0 Then
            If alunowingi.Bi <> 0 Then
                idtipoDoc = 1 'BI
                outroDocIdent = CStr(alunowingi.Bi)
            ElseIf Not utilServ.Empty(alunowingi.Cedula) Then
                idtipoDoc = 2 'CART CIDADAO
                outroDocIdent = alunowingi.Cedula
            ElseIf Not utilServ.Empty(alunowingi.Passaporte) Then
                'PASSAPORTE
                idtipoDoc = 3 'PASSAPORTE
                outroDocIdent = alunowingi.Passaporte
            End If
        End If
        ' A second pass runs whenever the document number is still empty, which includes a WINGA
        ' type with a blank OutroDocIdent. For example, type 3 with blank text and Bi 4567 becomes
        ' type 1 with "4567". If all three identifiers are empty, both values stay as read.
        If outroDocIdent = "" Then
            'ir buscar ao WINGA o documento do aluno e meter aqui e nos outros locais
            If alunowingi.Bi <> 0 Then
                idtipoDoc = 1 'BI
                outroDocIdent = CStr(alunowingi.Bi)
            ElseIf Not utilServ.Empty(alunowingi.Cedula) Then
                idtipoDoc = 2 'CART CIDADAO
                outroDocIdent = alunowingi.Cedula
            ElseIf Not utilServ.Empty(alunowingi.Passaporte) Then
                'PASSAPORTE
                idtipoDoc = 3 'PASSAPORTE
                outroDocIdent = alunowingi.Passaporte
            End If
        End If


        alunowingi.Id_TipoDocIdent = idtipoDoc
        alunowingi.OutroDocIdent = outroDocIdent

        ' The process number and school are set last, so the WINGA row cannot override them.
        alunowingi.NumeroProcesso = processo
        alunowingi.Fk_Escola = pkEscola

        Dim alunoServ As New AlunoService
        ' The user label is cut to its first 50 characters. The returned record is kept because
        ' its Pk_IdentAluno keys the vaccine rows below, so this save must come before them.
        alunowingi = alunoServ.GravaAlunoBasico(alunowingi, Nothing, Nothing, Mid("Sincronização WINGA-" & user, 1, 50), ip, "SincronizaDadosAlunoWinga", idUser, False)

        'Sincroniza as vacinas
        Dim BoletimVacinas As New BoletimVacinaCollection
        ' WINGA booklet rows are keyed by the process number, while identity booklet rows are
        ' keyed by Pk_IdentAluno.
        Dim drsVacinas As DataTable = DALWINGA.DB.Select().From(DALWINGA.Ident_Boletim.Schema).Where(DALWINGA.Ident_Boletim.Columns.Id_Aluno).IsEqualTo(processo).ExecuteDataSet().Tables(0)
        For Each drVacn As DataRow In drsVacinas.Rows
            ' The stored booklet is reloaded for every WINGA row, and nothing is saved until the
            ' loop ends. Two WINGA rows with the same ID_Vacina and no stored entry therefore
            ' produce two new entries.
            Dim lstident As List(Of BoletimVacina) = New BoletimVacinaCollection().Where(BoletimVacina.Columns.Id_Aluno, alunowingi.Pk_IdentAluno).Load().ToList()
            ' CInt fails on a null ID_Vacina, which stops the sync after the student record has
            ' already been saved.
            Dim idVacina As Integer = CInt(drVacn("ID_Vacina"))
            Dim oBoletimVacinas As New BoletimVacina
            ' A matching stored entry is updated in place; otherwise a new BoletimVacina is
            ' filled.
            If lstident.Exists(Function(i) i.Id_Vacina = idVacina) Then
                oBoletimVacinas = lstident.Find(Function(i) i.Id_Vacina = idVacina)
            End If

            oBoletimVacinas.Id_Aluno = alunowingi.Pk_IdentAluno
            oBoletimVacinas.Id_Vacina = idVacina
            oBoletimVacinas.Ultima_DoseHasValue = False
            If drVacn("Ultima_Dose") IsNot DBNull.Value Then oBoletimVacinas.Ultima_Dose = UtilService.CDateMinha(CStr(drVacn("Ultima_Dose")))
            oBoletimVacinas.Proxima_DoseHasValue = False
            If drVacn("Proxima_Dose") IsNot DBNull.Value Then oBoletimVacinas.Proxima_Dose = UtilService.CDateMinha(CStr(drVacn("Proxima_Dose")))
            oBoletimVacinas.Atrasada = utilServ.TryGetValue(Of Boolean)(drVacn("Atrasada"), False)
            oBoletimVacinas.Terminada = utilServ.TryGetValue(Of Boolean)(drVacn("Terminada"), False)
            oBoletimVacinas.Id_Utilizador = utilServ.TryGetValue(Of Integer)(drVacn("ID_Utilizador"), 0)
            oBoletimVacinas.Id_Posto = utilServ.TryGetValue(Of Integer)(drVacn("ID_Posto"), 0)
            oBoletimVacinas.Data_Hora_AltHasValue = False
            If drVacn("Data_Hora_Alt") IsNot DBNull.Value Then oBoletimVacinas.Data_Hora_Alt = UtilService.CDateMinha(CStr(drVacn("Data_Hora_Alt")))
            ' Entries are only collected here and written together by BatchSave. Identity vaccines
            ' absent from WINGA are left untouched.
            BoletimVacinas.Add(oBoletimVacinas)
        Next
        BoletimVacinas.BatchSave()
    End Sub

#End Region

#Region "Vacinas"

    ''' <summary>
    ''' Returns the earliest next-dose date on or after data as a short date, or "" when there is
    ''' none. The query drops null dates and sorts ascending, so the first match is the earliest.
    ''' For example, doses 10 Jan and 1 Mar with data of 1 Feb return 1 Mar.
    ''' </summary>
    Public Shared Function GetStringDataProximaVacina(ByVal idAluno As Integer, ByVal data As DateTime) As String
        Dim l As BoletimVacinaCollection = DALIDENT.DB.Select().From(BoletimVacina.Schema).Where(BoletimVacina.Columns.Id_Aluno).IsEqualTo(idAluno).And(BoletimVacina.Columns.Proxima_Dose).IsNotNull().OrderAsc(BoletimVacina.Columns.Proxima_Dose).ExecuteAsCollection(Of BoletimVacinaCollection)()
        Dim r As BoletimVacina = l.FirstOrDefault(Function(bb) bb.Proxima_Dose >= data)
        Return If(r Is Nothing, "", If(r.Proxima_DoseHasValue, r.Proxima_Dose.ToShortDateString(), ""))
    End Function

#End Region

#Region "Formações Profissionais"
    ''' <summary>
    ''' A process number of 0 returns an empty list without querying.
    ''' </summary>
    Public Function LoadFormacoesModulares(Processo As Integer) As List(Of DTOFModularesMenuAlunos)
        Dim listResult As New List(Of DTOFModularesMenuAlunos)
        If Processo = 0 Then
            Return listResult
        End If

        'obter lista com todas as turmas
        Dim cmd = DALFormacoes.DB.Select(FModulare.Columns.Pk_FModulares, FModulare.Columns.CodigoUnidadeFormacaoCurtaDuracao, FModulare.Columns.UnidadeFormacaoCurtaDuracao, FModulare.Columns.HorasFormacao,
                             FModulare.Columns.Turma, FModulare.Columns.Inicio, FModulare.Columns.Fim, AlunosTurma.Columns.Presencas, AlunosTurma.Columns.Certificacao, FModulare.Columns.Fk_Docente_Diversos).From(AlunosTurma.Schema).LeftOuterJoin(FModulare.Pk_FModularesColumn, AlunosTurma.Fk_FormacaoModular_FModularColumn).Where(AlunosTurma.Columns.Processo).IsEqualTo(Processo)
        ' The query starts from the student's class enrolments and left-joins the module table, so
        ' each enrolment gives one row. Module columns may be null, which the Try reads turn into
        ' 0 or "".
        Dim dt As DataTable = cmd.ExecuteDataSet().Tables(0)

        ' Teacher ids are gathered once so all teachers are resolved in a single lookup rather
        ' than per row.
        Dim distintProfs = DataTables.Distinct(dt, FModulare.Columns.Fk_Docente_Diversos)
        Dim dicProfs As Dictionary(Of Integer, GalmelioDal.DALIDENT.Professor) = EnsinoBasico.UtilService.DaIdentProfs(distintProfs)

        For Each dr As DataRow In dt.Rows
            Dim id = DataRows.[Try](Of Integer)(dr, FModulare.Columns.Pk_FModulares, 0)
            Dim CodigoUnidadeFormacaoCurtaDuracao = DataRows.[Try](Of String)(dr, FModulare.Columns.CodigoUnidadeFormacaoCurtaDuracao, "")
            Dim UnidadeFormacaoCurtaDuracao = DataRows.[Try](Of String)(dr, FModulare.Columns.UnidadeFormacaoCurtaDuracao, "")
            Dim HorasFormacao = DataRows.[Try](Of Integer)(dr, FModulare.Columns.HorasFormacao, 0)
            Dim Turma = DataRows.[Try](Of String)(dr, FModulare.Columns.Turma, "")
            Dim Inicio = DataRows.[Try](Of String)(dr, FModulare.Columns.Inicio, "")
            Dim Fim = DataRows.[Try](Of String)(dr, FModulare.Columns.Fim, "")
            Dim presencas = DataRows.[Try](Of Integer)(dr, AlunosTurma.Columns.Presencas, 0)
            Dim certificado = DataRows.[Try](Of Boolean)(dr, AlunosTurma.Columns.Certificacao, False)
            Dim fk_docente = DataRows.[Try](Of Integer)(dr, FModulare.Columns.Fk_Docente_Diversos, 0)
            ' The dictionary indexer is used, so a teacher id missing from dicProfs, including the
            ' 0 default, raises KeyNotFoundException and ends the whole load.
            Dim docente_nome As String = dicProfs(fk_docente).Nome
            ' Hours are passed as text, and Inicio and Fim are kept as the strings read.
            listResult.Add(New DTOFModularesMenuAlunos(id, CodigoUnidadeFormacaoCurtaDuracao, UnidadeFormacaoCurtaDuracao, HorasFormacao.ToString(), Turma, Inicio, Fim, presencas, certificado, fk_docente, docente_nome))
        Next

        Return listResult

    End Function
#End Region


#Region "Vacinas"

    ''' <summary>
    ''' Builds one DTO per booklet row of the student, keyed by Pk_IdentAluno.
    ''' </summary>
    Public Function LoadVacinasAluno(PK_Aluno As Integer) As List(Of DTOAlunoVacinas)
        Dim DsVacinas As DataSet = DALIDENT.DB.Select().From(BoletimVacina.Schema).Where(BoletimVacina.Columns.Id_Aluno).IsEqualTo(PK_Aluno).ExecuteDataSet()
        Dim lstVacinas As New List(Of DTOAlunoVacinas)
        For Each DrVacinas As DataRow In DsVacinas.Tables(0).Rows
            Dim ultimadose As String = ""
            Dim proximadose As String = ""
            If DrVacinas(BoletimVacina.Columns.Ultima_Dose) IsNot DBNull.Value Then
                ' Only the first 10 characters of the culture-formatted date are kept, so
                ' "05-03-2021 00:00:00" becomes "05-03-2021".
                ultimadose = Mid(CStr(DrVacinas(BoletimVacina.Columns.Ultima_Dose)), 1, 10)
            End If
            If DrVacinas(BoletimVacina.Columns.Proxima_Dose) IsNot DBNull.Value Then
                proximadose = Mid(CStr(DrVacinas(BoletimVacina.Columns.Proxima_Dose)), 1, 10)
            End If
            ' Each row loads its TipoVacina separately to get the vaccine name and whether it is
            ' mandatory.
            Dim vacina As New TipoVacina(DrVacinas(BoletimVacina.Columns.Id_Vacina))
            lstVacinas.Add(New DTOAlunoVacinas(CInt(DrVacinas(BoletimVacina.Columns.Pk_BoletimVacina)), CInt(DrVacinas(BoletimVacina.Columns.Id_Vacina)), vacina.Vacina, ultimadose, proximadose, vacina.Obrigatoria))
        Next
        Return lstVacinas
    End Function

    ''' <summary>
    ''' The column names and order match the DTOAlunoVacinas fields. GravaVacinasDataSet reads these
    ''' columns back by name, and DataTable name lookup ignores case, so "Pk_BoletimVacinas" still
    ''' finds "PK_BoletimVacinas".
    ''' </summary>
    Public Function LoadVacinasAlunoDataTable(PK_Aluno As Integer) As DataTable
        Dim dataTableResult As New DataTable
        dataTableResult.Columns.Add("PK_BoletimVacinas", GetType(Integer))
        dataTableResult.Columns.Add("FK_Vacina", GetType(Integer))
        dataTableResult.Columns.Add("Vacina", GetType(String))
        dataTableResult.Columns.Add("DataTexto", GetType(String))
        dataTableResult.Columns.Add("ProximaDoseTexto", GetType(String))
        dataTableResult.Columns.Add("Obrigatoria", GetType(Boolean))
        dataTableResult.AcceptChanges()

        Dim lstVacinas As List(Of DTOAlunoVacinas) = LoadVacinasAluno(PK_Aluno)
        For Each vacina As DTOAlunoVacinas In lstVacinas
            dataTableResult.Rows.Add(vacina.PK_BoletimVacinas, vacina.FK_Vacina, vacina.Vacina, vacina.DataTexto, vacina.ProximaDoseTexto, vacina.Obrigatoria)
        Next

        Return dataTableResult
    End Function

    ''' <summary>
    ''' Empty text and an unmatched description both return False. Otherwise only the first matching
    ''' row's Obrigatoria value decides.
    ''' </summary>
    Public Function VerificaVacinaObrigatoria(Descricao As String) As Boolean
        If Descricao = "" Then
            Return False
        End If
        ' Like is given the description as is, so any wildcards must already be in Descricao;
        ' without them this behaves like an exact match.
        Dim DsVacina As DataSet = DALIDENT.DB.Select().From(TipoVacina.Schema).Where(TipoVacina.Columns.Vacina).Like(Descricao).ExecuteDataSet()
        If DsVacina.Tables(0).Rows.Count = 0 Then Return False
        Dim Obrigatoria As Boolean = CBool(DsVacina.Tables(0).Rows(0)("Obrigatoria"))
        If Obrigatoria Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Deletes by booklet primary key without checking which student owns the row.
    ''' </summary>
    Public Sub ApagaVacina(pkBoletimVacinas As Integer)
        BoletimVacina.Delete(pkBoletimVacinas)
    End Sub

    ''' <summary>
    ''' Each entry is saved on its own, so if a later one fails on CDate, the earlier ones are
    ''' already stored.
    ''' </summary>
    Public Sub GravaVacinas(Lista As List(Of DTOAlunoVacinas), PKAluno As Integer)
        For Each VacinaAtual As DTOAlunoVacinas In Lista
            ' The record is built from PK_BoletimVacinas, so an existing row with that key is
            ' updated. The student id is then forced to PKAluno.
            Dim VacAtual As New BoletimVacina(VacinaAtual.PK_BoletimVacinas)
            VacAtual.Id_Aluno = PKAluno
            VacAtual.Id_Vacina = VacinaAtual.FK_Vacina
            ' "  -  -" is treated like blank text, meaning no date. Any other text goes through
            ' CDate with the current culture.
            If VacinaAtual.DataTexto = "  -  -" Or Trim(VacinaAtual.DataTexto) = "" Then
                VacAtual.Ultima_DoseHasValue = False
            Else
                VacAtual.Ultima_Dose = CDate(VacinaAtual.DataTexto)
            End If
            If VacinaAtual.ProximaDoseTexto = "  -  -" Or Trim(VacinaAtual.ProximaDoseTexto) = "" Then
                VacAtual.Proxima_DoseHasValue = False
            Else
                VacAtual.Proxima_Dose = CDate(VacinaAtual.ProximaDoseTexto)
            End If
            VacAtual.Save()
        Next
    End Sub

    ''' <summary>
    ''' Converts rows shaped like LoadVacinasAlunoDataTable output back into DTOs. The name and
    ''' mandatory flag get placeholder values because GravaVacinas ignores them.
    ''' </summary>
    Public Sub GravaVacinasDataSet(DSVacinas As DataSet, PKAluno As Integer)
        Dim Lista As New List(Of DTOAlunoVacinas)
        For Each VacinaAtual As System.Data.DataRow In DSVacinas.Tables(0).Rows
            ' CStr on a null DataTexto or ProximaDoseTexto throws, so blank dates must arrive as
            ' empty text rather than DBNull.
            Dim Dto As New DTOAlunoVacinas(CInt(VacinaAtual("Pk_BoletimVacinas")), CInt(VacinaAtual("FK_Vacina")), "", CStr(VacinaAtual("DataTexto")), CStr(VacinaAtual("ProximaDoseTexto")), False)
            Lista.Add(Dto)
        Next
        GravaVacinas(Lista, PKAluno)
    End Sub

#End Region

End Class
End Namespace
