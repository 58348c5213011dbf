' Builds school applications for the next school year and sends them to the central matriculation
' service over REST, together with the pick lists used to fill them in. The lookup helpers return
' agrupamentos, schools, curricular years, courses and subject options, often with a placeholder
' row and mostly sorted by name. daCandidaturasAlunos2 chooses the enrolment queries by the
' highest requested year. RetornaEscolasMisiDoAgrupamento maps local schools to MISI schools, and
' TrataAlunos2 turns each enrolment row into a CandidaturaCab whose first-preference line comes
' from CriaEscolaParaAlunoInterno2. PreparaEEnviaCandidaturasManuaisParaEnvio then sets
' municipality and provenance and drops incomplete lines, and EnviaCandidaturasV2 posts each
' application through EnviaCandidaturas. The renewal readers build Candidatura records from the
' renewal tables instead and save each one through MunicipioSISOService as it is completed.
Imports System.Text.RegularExpressions
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports InovarSisoDal.CentralCandidaturas
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.MISI
Imports TalroZo.EnsinoBasico
Imports TalroZo.MatriculaQuestionarios
Imports RestSharp
Imports ServiceStack.Text
Imports ServiceStack
Imports TaskBar

Namespace CentralCandidaturas
''' <summary>
''' Declares only Shared members and no fields, so no state of its own carries over between calls;
''' every method works from the database or the central service on each call.
''' </summary>
Public Class CentralCandidaturasService

	''' <summary>
	''' Adiciona a opção de sair do concelho
	''' </summary>
	''' <param name="codConcelho"></param>
	''' <returns></returns>
    Public Shared Function DaAgrupamentosConcelho(codConcelho As Integer) As List(Of Agrupamentos_Misi)
        ' Starts from the full DaAgrupamentos list, which already holds its placeholder title row,
        ' and then appends one extra entry for leaving the municipality.
        Dim agrupamentsConcelho = DaAgrupamentos(codConcelho)

        ' Code 999999 is the same value DaEscolaAgrupamento tests to add a single "Fora do
        ' município" school, so the two values must stay equal for the out-of-municipality choice
        ' to work at both levels.
        Dim agrupamentosForDoConcelho As New Agrupamentos_Misi
        agrupamentosForDoConcelho.Cod_Agrupamento = 999999
        agrupamentosForDoConcelho.Nome_Agrupamento = "Fora do município"
        ' Concelho is set to the entry's own code rather than to codConcelho, so this row does not
        ' carry the requested municipality the way the other entries do.
        agrupamentosForDoConcelho.Concelho = "999999"
		' Uses the same -1 marker that DaAgrupamentos puts on entries built from private schools.
		agrupamentosForDoConcelho.Pk_AgrupamentoMISI = -1
		agrupamentsConcelho.Add(agrupamentosForDoConcelho)
        ' The list is sorted again after the append, so the new entry and the title row take their
        ' place by name through the default string comparer instead of sitting at either end.
        Return agrupamentsConcelho.OrderBy(Function(ime) ime.Nome_Agrupamento).ToList()
	End Function

    ''' <summary>
    ''' Devolve a lista de agrupamentos e escolas do concelho
    ''' </summary>
    ''' <param name="codConcelho"></param>
    ''' <returns></returns>
    Public Shared Function DaAgrupamentos(codConcelho As Integer) As List(Of Agrupamentos_Misi)
        '' lista de  Agrupamento   e  Escolas sem agrupamento
        Dim lagrupamentos = New List(Of Agrupamentos_Misi)
        ' Placeholder title row with code 0 and the requested municipality; as an ordinary item it
        ' goes through the final sort together with the real entries.
        Dim AgrupamentoTitle = New Agrupamentos_Misi
        With AgrupamentoTitle
            .Cod_Agrupamento = 0
            .Nome_Agrupamento = "<Agrupamentos do município>"
            .Concelho = codConcelho.ToString()
        End With
        lagrupamentos.Add(AgrupamentoTitle)
		'' agrupamentos no concelho
        lagrupamentos.AddRange(New Agrupamentos_MisiCollection().Where(Agrupamentos_Misi.Columns.Concelho, codConcelho).Load().ToList())

		'' escolas sem agrupamento no concelho
		Dim esc As DataTable = SQL.Q(BdItem.MISI, DALENSINOBASICO.DB.Select().From(Escolas_Misi.Schema).BuildSqlStatement() & "WHERE SubString(" & Escolas_Misi.Columns.Freguesia & ", 0,5)=" & codConcelho & " AND " & Escolas_Misi.Columns.Agrup_Id & " is NULL ")
		' Rows come from public schools that have no Agrup_Id and whose Freguesia starts with the
		' municipality code; on SQL Server SUBSTRING with start 0 and length 5 yields the first
		' four characters, the same prefix RetornaProveniencia treats as the municipality. Each
		' such school becomes a pseudo-agrupamento whose Cod_Agrupamento is the school's own code,
		' which DaEscolaAgrupamento resolves through its Cod_Escola query.
		For Each dr As DataRow In esc.Rows
            Dim t = New Agrupamentos_Misi
			' A missing or null Cod_Escola falls back to 0, which gives the entry the same code as
			' the title row.
			t.Cod_Agrupamento = dr.Try(Escolas_Misi.Columns.Cod_Escola, 0)
			t.Nome_Agrupamento = dr.Try(Of String)(Escolas_Misi.Columns.Nome, "")
            t.Concelho = codConcelho.ToString
			lagrupamentos.Add(t)
		Next

		'' adiciona escolas privadas
		Dim escsp As DataTable = SQL.Q(BdItem.MISI, DALENSINOBASICO.DB.Select().From(EscolasPrivado_Misi.Schema).BuildSqlStatement() & "WHERE SubString(" & EscolasPrivado_Misi.Columns.Codigo & ", 0,5)=" & codConcelho)
		' Private schools whose Codigo starts with the municipality code join the list the same
		' way, with their Codigo as Cod_Agrupamento; DaEscolaAgrupamento later finds them again in
		' the private-school table by that code.
		For Each dr As DataRow In escsp.Rows
            Dim t = New Agrupamentos_Misi
			t.Cod_Agrupamento = dr.Try(EscolasPrivado_Misi.Columns.Codigo, 0)
			t.Nome_Agrupamento = dr.Try(Of String)(EscolasPrivado_Misi.Columns.Designacao, "")
            t.Concelho = codConcelho.ToString
			' The -1 marker sets private-school entries apart; the ungrouped public schools above
			' keep whatever default a new Agrupamentos_Misi has.
			t.Pk_AgrupamentoMISI = -1
            lagrupamentos.Add(t)
		Next

		' A single name-sorted list mixing real agrupamentos, ungrouped public schools and private
		' schools, so a caller cannot tell the kind of an entry from its position.
		Return lagrupamentos.OrderBy(Function(ime) ime.Nome_Agrupamento).ToList()
	End Function

	''' <summary>
	''' Devolve a lista de agrupamentos que não existem no municipio, para permitir os alunos que estão a sair do municipio
	''' </summary>
	''' <param name="codConcelho"></param>
	''' <returns></returns>
    Public Shared Function DaAgrupamentosForaDoConcelho(codConcelho As Integer) As List(Of Agrupamentos_Misi)
        ' Mirrors DaAgrupamentos with each municipality test inverted to "not equal" and with no
        ' placeholder title row, so every entry is a real agrupamento or school.
        Dim agrupamentos = New List(Of Agrupamentos_Misi)

        '' agrupamentos fora do concelho
		agrupamentos.AddRange(New Agrupamentos_MisiCollection().Where(Agrupamentos_Misi.Columns.Concelho, SubSonic.Comparison.NotEquals, codConcelho).Load().ToList())

		'' escolas sem agrupamento fora do concelho
		Dim esc As DataTable = SQL.Q(BdItem.MISI, DALENSINOBASICO.DB.Select().From(Escolas_Misi.Schema).BuildSqlStatement() & "WHERE SubString(" & Escolas_Misi.Columns.Freguesia & ", 0,5) <> " & codConcelho & " AND " & Escolas_Misi.Columns.Agrup_Id & " is NULL ")
        ' Ungrouped public schools whose four-character Freguesia prefix differs from codConcelho;
        ' as in DaAgrupamentos, each school stands in as its own agrupamento under its school
        ' code.
        For Each dr As DataRow In esc.Rows
            Dim t = New Agrupamentos_Misi
            t.Cod_Agrupamento = dr.Try(Escolas_Misi.Columns.Cod_Escola, 0)
            t.Nome_Agrupamento = dr.Try(Of String)(Escolas_Misi.Columns.Nome, "")
            ' Concelho holds the requested codConcelho, not the school's own municipality, so this
            ' field cannot be used to tell where these schools are located.
            t.Concelho = codConcelho.ToString
            agrupamentos.Add(t)
        Next

        '' adiciona escolas privadas fora do concelho
        Dim escsp As DataTable = SQL.Q(BdItem.MISI, DALENSINOBASICO.DB.Select().From(EscolasPrivado_Misi.Schema).BuildSqlStatement() & "WHERE SubString(" & EscolasPrivado_Misi.Columns.Codigo & ", 0,5) <> " & codConcelho)
        ' Private schools outside the municipality, keyed by their Codigo and marked with -1 like
        ' their counterparts in DaAgrupamentos.
        For Each dr As DataRow In escsp.Rows
            Dim t = New Agrupamentos_Misi
            t.Cod_Agrupamento = dr.Try(EscolasPrivado_Misi.Columns.Codigo, 0)
            t.Nome_Agrupamento = dr.Try(Of String)(EscolasPrivado_Misi.Columns.Designacao, "")
            t.Concelho = codConcelho.ToString
            t.Pk_AgrupamentoMISI = -1
            agrupamentos.Add(t)
        Next

        ' Agrupamentos, ungrouped schools and private schools outside the municipality come back
        ' as one name-sorted list.
        Return agrupamentos.OrderBy(Function(ime) ime.Nome_Agrupamento).ToList()
	End Function

    '' Devolve a lista de escolas com os códigos indicados
    Public Shared Function DaEscolas(ByVal lCodEscolas As List(Of Int32)) As List(Of Escolas_Misi)
        ' Builds a school pick list for a given set of codes, mixing public and private schools
        ' with a code-0 placeholder.
        Dim lEscolas = New List(Of Escolas_Misi)()
		' Placeholder with Cod_Escola 0 and Agrup_Id 0; its label is the same text
		' DaEscolaAgrupamento uses for its own placeholder.
		Dim AtributoDefault = New Escolas_Misi()
		AtributoDefault.Cod_Escola = 0
		AtributoDefault.Agrup_Id = 0
		AtributoDefault.Nome = "<Escolas do agrupamento>"
		'' insere linha inicial
        lEscolas.Add(AtributoDefault)

        ' Loads public schools whose Cod_Escola is any of the given codes; codes that belong to
        ' private schools match nothing here and are picked up by the next query.
        lEscolas.AddRange(New Escolas_MisiCollection().Where(Escolas_Misi.Columns.Cod_Escola, SubSonic.Comparison.In, lCodEscolas).Load().ToList())

		' adiciona escolas privadas
		Dim lEscolasPrivadas As List(Of EscolasPrivado_Misi) = New EscolasPrivado_MisiCollection().Where(EscolasPrivado_Misi.Columns.Codigo, SubSonic.Comparison.In, lCodEscolas).Load().ToList()
		' Private schools found by the same codes are converted into Escolas_Misi so a single list
		' type serves both tables; Agrup_Id is set to the school's own code, matching the
		' pseudo-agrupamento entries produced by DaAgrupamentos.
		For Each escola As EscolasPrivado_Misi In lEscolasPrivadas
			Dim escolaMisi As Escolas_Misi = New Escolas_Misi()
			' CInt converts the textual Codigo, so a private school whose Codigo is not numeric
			' makes this conversion throw.
			escolaMisi.Cod_Escola = CInt(escola.Codigo)
			escolaMisi.Agrup_Id = CInt(escola.Codigo)
			escolaMisi.Nome = escola.Designacao
            lEscolas.Add(escolaMisi)
		Next
        ' Sorting by name places the placeholder wherever its label falls among the school names.
        Return lEscolas.OrderBy(Function(ime) ime.Nome).ToList()
	End Function

	''  Devolve a lista de escolas de um agrupamento
	Public Shared Function DaEscolaAgrupamento(ByVal AgrupamentoID As Int32) As List(Of Escolas_Misi)
		' Same code-0 placeholder as DaEscolas, added before any real school.
		Dim lEscolas = New List(Of Escolas_Misi)()
		Dim AtributoDefault = New Escolas_Misi()
		AtributoDefault.Cod_Escola = 0
		AtributoDefault.Agrup_Id = 0
		AtributoDefault.Nome = "<Escolas do agrupamento>"
		'' insere linha inicial
		lEscolas.Add(AtributoDefault)
		'' adiciona escola de fora do concelho
		If AgrupamentoID = 999999 Then
			' Agrupamento 999999 is the entry DaAgrupamentosConcelho appends for leaving the
			' municipality; it gets one matching school with the same code so the choice can also
			' be made at school level.
			Dim EscolaForaConcelho = New Escolas_Misi()
			EscolaForaConcelho.Cod_Escola = 999999
			EscolaForaConcelho.Agrup_Id = 999999
			EscolaForaConcelho.Nome = "Fora do município"
			lEscolas.Add(EscolaForaConcelho)
		End If

		' Schools that belong to the agrupamento through Agrup_Id.
		lEscolas.AddRange(New Escolas_MisiCollection().Where(Escolas_Misi.Columns.Agrup_Id, AgrupamentoID).Load().ToList())

		' Also loads the school whose own code equals AgrupamentoID, which covers the ungrouped
		' schools that DaAgrupamentos lists as agrupamentos under their school code; for a real
		' agrupamento code this usually adds nothing.
		lEscolas.AddRange(New Escolas_MisiCollection().Where(Escolas_Misi.Columns.Cod_Escola, AgrupamentoID).Load().ToList())

		'' adiciona escolas privadas
		Dim lEscolasPrivadas As List(Of EscolasPrivado_Misi) = New EscolasPrivado_MisiCollection().Where(EscolasPrivado_Misi.Columns.Codigo, AgrupamentoID).Load().ToList()
		' A private school picked as an agrupamento is looked up by the same code and turned into
		' a single school entry, with Agrup_Id equal to its own code, as in DaEscolas.
		For Each escola As EscolasPrivado_Misi In lEscolasPrivadas
			Dim escolaMisi As Escolas_Misi = New Escolas_Misi()
			escolaMisi.Cod_Escola = CInt(escola.Codigo)
			escolaMisi.Agrup_Id = CInt(escola.Codigo)
			escolaMisi.Nome = escola.Designacao
			lEscolas.Add(escolaMisi)
		Next
		' The placeholder, the optional out-of-municipality school and the loaded schools are
		' returned in one name-sorted list.
		Return lEscolas.OrderBy(Function(ime) ime.Nome).ToList()
	End Function

	''' <summary>
	''' Merges duplicated applications for one school year: for each student reported as duplicated,
	''' keeps the record with the lowest Id, gives it the lines of the record with the highest Id,
	''' saves it and deletes the highest.
	''' </summary>
	Private Shared Sub RemoveCandidaturasDuplicadas(ByVal anoletivo As Integer)
		Dim lidsAlunos As List(Of Integer) = MunicipioSISOService.GetAlunosComCandidaturasEmDuplicado(anoletivo)
		For Each aluno As Int32 In lidsAlunos
			Dim lcandidaturas As List(Of Candidatura) = MunicipioSISOService.GetRegistosAlunos(anoletivo, aluno)
			' Acts only when more than one record came back; with three or more records only the
			' lowest and highest Ids are touched and the ones in between are left as they are.
			If lcandidaturas.Count > 1 Then
				Dim lids = (From c As Candidatura In lcandidaturas Select c.Id).ToList()
				Dim maxId As Integer = lids.Max()
				Dim minId As Integer = lids.Min()
				' Despite the names, candidaturaMax is the lowest-Id record, the one that is kept,
				' and candidaturaMin is the highest-Id record, whose lines are copied and which is
				' then deleted.
				Dim candidaturaMax As Candidatura = lcandidaturas.FirstOrDefault(Function(x) x.Id = minId)
				Dim candidaturaMin As Candidatura = lcandidaturas.FirstOrDefault(Function(x) x.Id = maxId)
				' Clear runs before AddRange so the kept record ends up with exactly the other
				' record's lines; Save runs before Delete so those lines are stored on the kept
				' record before their source is removed.
				candidaturaMax.Linhas.Clear()
				candidaturaMax.Linhas.AddRange(candidaturaMin.Linhas)
				MunicipioSISOService.Save(candidaturaMax)
				MunicipioSISOService.Delete(candidaturaMin)
			End If
		Next
	End Sub

    ''' <summary>
    ''' Turns one DataTable of enrolments into one CandidaturaCab per row, each with a single
    ''' first-preference line for the student's current school. Rows whose PKESCOLA is not a key of
    ''' escolasMisi are skipped and get no application. Schools without a MISI link are not in that
    ''' dictionary.
    ''' </summary>
    Private Shared Function TrataAlunos2(ByVal qMatAlunos As DataTable, ByVal Repetente As Boolean, anoLetivo As Int32, codAgrupamento As Int32, codAno As Integer, escolasMisi As Dictionary(Of Int32, Escolas_Misi)) As List(Of CandidaturaCab)

		' Level 2 is folded into 1 before any other use, so CodAnoAnterior and the year handed to
		' CriaEscolaParaAlunoInterno2 both record 1 for it.
		If codAno = 2 Then codAno = 1
		' One CachedLoader serves the whole run, so postal-code ids that repeat among students and
		' guardians go through the same loader instance.
		Dim loader As CodigoPostalService.CachedLoader = New CodigoPostalService.CachedLoader()
		Dim retorno As List(Of CandidaturaCab) = New List(Of CandidaturaCab)()
		If qMatAlunos.Rows.Count = 0 Then Return retorno
		Dim aluno As DataRow
		' Student and guardian details are loaded once for the whole table with IN lists rather
		' than per row; the appended -1 keeps each IN list from being empty.
		Dim lAlunosPK As List(Of Int32) = qMatAlunos.Distinct(Matricula.Columns.Fk_Aluno)
		lAlunosPK.Add(-1)
		' Nascimento is converted to text with SQL Server style 120 and read back through Try(Of
		' DateTime); NFiscal and OutroDocIdent are aliased NIF and BI for the per-row lookups.
		Dim qAlunos As DataTable = DALIDENT.DB.Select(IdentAluno.Columns.Pk_IdentAluno, IdentAluno.Columns.Nome, IdentAluno.Columns.Residencia, IdentAluno.Columns.Id_Codigo_Postal, "Convert(varchar," & IdentAluno.Columns.Nascimento & ", 120) Nascimento", IdentAluno.Columns.Id_TipoDocIdent, IdentAluno.Columns.OutroDocIdent & " BI", IdentAluno.Columns.NFiscal & " NIF", IdentAluno.Columns.NumeroProcesso).From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(lAlunosPK).ExecuteDataSet().Tables(0)
		Dim lEncPK As List(Of Int32) = qMatAlunos.Distinct(Matricula.Columns.Fk_EncarregadoEducacao)
		lEncPK.Add(-1)
		Dim qEnc As DataTable = DALIDENT.DB.Select(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao, EncarregadoEducacao.Columns.Nome & " NomeEE", EncarregadoEducacao.Columns.Residencia & " MoradaEER", EncarregadoEducacao.Columns.Fk_CodigoPostal & " CodPostalEER").From(EncarregadoEducacao.Schema).Where(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).In(lEncPK).ExecuteDataSet().Tables(0)
		If qMatAlunos.Rows.Count <= 0 Then Return retorno
		' The renewal table is filled only for level 14; for other levels it stays an empty
		' DataTable and is never queried.
		Dim qRenovacaoMatricula10Ano As DataTable = New DataTable()
		If codAno = 14 Then
			Dim lMatriculasPK = qMatAlunos.Distinct(Matricula.Columns.Pk_Matricula)
			lMatriculasPK.Add(-1)
			' For level 14, reads the course internal code recorded in each matrícula's 10th-year
			' renewal, joined to Curso, so the loop can prefer it to the code carried by the
			' enrolment row.
			qRenovacaoMatricula10Ano = DALENSINOBASICO.DB.Select(RenovacaoMatricula10ano.Columns.Fk_Matricula, Curso.Columns.Codigo_Interno).From(RenovacaoMatricula10ano.Schema).InnerJoin(Curso.Pk_CursoColumn, RenovacaoMatricula10ano.Id_CursoColumn).Where(RenovacaoMatricula10ano.Columns.Fk_Matricula).In(lMatriculasPK).ExecuteDataSet().Tables(0)
		End If


		For Each aluno In qMatAlunos.Rows
			Dim fkAluno As String = aluno.Try("fk_aluno")
			' Finds the preloaded student row by primary key; fkAluno comes from the same
			' enrolment table that fed the IN query.
			Dim resaluno As DataRow() = qAlunos.Select("Pk_IdentAluno=" & fkAluno)
			' The birth date falls back to DateTime.Now when the column is empty or null.
			Dim nascimentoAluno As DateTime = resaluno(0).Try(Of DateTime)("Nascimento", DateTime.Now)
			' For the first-year run (level 5), children whose age on 15 September of anoLetivo+1
			' is under six get no application. With anoLetivo N the reference day lies in N+1, the
			' year the application is for.
			If codAno = 5 And IdadeEm15DeSetembro(nascimentoAluno, anoLetivo) < 6 Then Continue For
			Dim escolaID As Integer = aluno.Try("PKESCOLA", 0)
			Dim escolaMisi As Escolas_Misi = Nothing
			' PKESCOLA is the Turma's local school key; escolaMisi supplies the MISI school code
			' used both as the previous school and as the first preference.
			If Not escolasMisi.TryGetValue(escolaID, escolaMisi) Then Continue For
			Dim novaCandidatura As CandidaturaCab = New CandidaturaCab()
			' The agrupamento passed in is used both as sender and as previous agrupamento, so
			' every application from one call carries the same pair.
			novaCandidatura.CodigoAgrupamentoMISIEnvio = codAgrupamento
			novaCandidatura.ImportadaDoPortal = False
			'' preenche candidatura com dados do aluno
			novaCandidatura.NeeCei = aluno.Try(Of Boolean)("CEI", False)
			' ReduzTurma counts as true only when the column equals 1; a missing value reads as 0
			' and therefore false.
			novaCandidatura.NeeReduzTurma = aluno.Try("ReduzTurma", 0) = 1
			' Applications target the following school year, while the extra-data lookup further
			' down still uses anoLetivo.
			novaCandidatura.AnoLetivo = anoLetivo + 1
			novaCandidatura.CodigoEscolaAnoAnterior = escolaMisi.Cod_Escola
			novaCandidatura.CodigoAgrupamentoAnoAnterior = codAgrupamento
			novaCandidatura.IdExterno = aluno.Try("fk_aluno", 0)
			' Identity fields are filled only when the student row was found in the preloaded
			' table.
			If resaluno.Count > 0 Then
				Dim nif = resaluno(0).Try(Of String)("NIF", "")
				' A non-numeric NIF becomes "0" so CInt can run; whatever ValidaNIF rejects is
				' stored as an empty identification number. EnviaCandidaturasV2 keys its result by
				' this value, so students left with an empty number share one result entry.
				If Not IsNumeric(nif) Then nif = "0"
				If Not UtilService.ValidaNIF(CInt(nif)) Then nif = ""
				novaCandidatura.NomeAluno = resaluno(0).Try(Of String)("Nome", "")
				novaCandidatura.MoaradaAluno = resaluno(0).Try(Of String)("Residencia", "")
				' Id_Codigo_Postal defaults to 0 when missing; the postal code is rebuilt as the
				' four-digit and three-digit parts joined by a hyphen.
				Dim postAluno As CodigoPostalService.CodigoPostal = loader.GetCodigoPostal(resaluno(0).Try("Id_Codigo_Postal", 0))
				novaCandidatura.CodigoPostalAluno = postAluno.Codigo4Dig & "-" & postAluno.Codigo3Dig
				novaCandidatura.LocalidadeAluno = postAluno.Localidade
				novaCandidatura.DataNascimento = resaluno(0).Try(Of DateTime)("Nascimento", DateTime.Now)
				novaCandidatura.Processo = resaluno(0).Try("NumeroProcesso", 0)
				novaCandidatura.NumeroDeIdentificacao = nif
			End If
            ' Guardian fields from the EncarregadoEducacao record are filled first; the extra-data
            ' values below overwrite residence code, locality and address whenever they carry a
            ' usable value, so the order of these blocks decides which source wins.
            Dim resEncarregado As DataRow() = qEnc.Select("Pk_EncarregadoEducacao=" & aluno.Try("Fk_EncarregadoEducacao", 0))
            If resEncarregado.Count > 0 Then
                novaCandidatura.NomeEncEduc = resEncarregado(0).Try(Of String)("nomeEE", "")
                novaCandidatura.MoaradaResidenciaEncEduc = resEncarregado(0).Try(Of String)("MoradaEER", "")
                Dim postAluno As CodigoPostalService.CodigoPostal = loader.GetCodigoPostal(resEncarregado(0).Try("CodPostalEER", 0))
                novaCandidatura.CodigoPostalResidenciaEncEduc = postAluno.Codigo4Dig & "-" & postAluno.Codigo3Dig
                novaCandidatura.LocalidadeResidenciaEncEduc = postAluno.Localidade
            End If

            ' Extra guardian data is keyed by the student and the current anoLetivo, not the
            ' target year. Its postal codes are free text, so DaCodigoPostal extracts the code and
            ' the rest of the text, trimmed, becomes the locality.
            Dim dadosEE = MatriculasDadosExtra_Service.GetRegistoDadosEE(CInt(fkAluno), anoLetivo)
            ' Example: "4000-123 Vila" gives code "4000-123" and locality "Vila"; "4000 Vila"
            ' gives code "4000-000", and because that text is not in the source, Replace finds
            ' nothing and the locality keeps the whole "4000 Vila".
            Dim codigoPostalTrab As String = CentralCandidaturasService.DaCodigoPostal(dadosEE.CodPostalTrabalho)
            If Not String.IsNullOrWhiteSpace(codigoPostalTrab) Then
                novaCandidatura.CodigoPostalTrabalhoEncEduc = codigoPostalTrab
            End If

            If Not String.IsNullOrWhiteSpace(codigoPostalTrab) Then
                novaCandidatura.LocalidadeTrabalhoEncEduc = dadosEE.CodPostalTrabalho.Replace(codigoPostalTrab, "").Trim()
            End If

            If Not String.IsNullOrWhiteSpace(dadosEE.MoradaTrabalho) Then
                novaCandidatura.MoaradaTrabalhoEncEduc = dadosEE.MoradaTrabalho
            End If

            ' Same extraction for the residence postal code; when one is found it replaces the
            ' code and locality taken from the EncarregadoEducacao record above.
            Dim codigoPostal As String = CentralCandidaturasService.DaCodigoPostal(dadosEE.CodPostal)
            If Not String.IsNullOrWhiteSpace(codigoPostal) Then
                novaCandidatura.CodigoPostalResidenciaEncEduc = codigoPostal
            End If

            If Not String.IsNullOrWhiteSpace(codigoPostal) Then
                novaCandidatura.LocalidadeResidenciaEncEduc = dadosEE.CodPostal.Replace(codigoPostal, "").Trim()
            End If

            ' A non-blank extra-data address likewise replaces the guardian's residence address
            ' taken from the EncarregadoEducacao record.
            If Not String.IsNullOrWhiteSpace(dadosEE.Morada) Then
                novaCandidatura.MoaradaResidenciaEncEduc = dadosEE.Morada
            End If

            ' PK_Matricula defaults to 0 when missing; it drives the 10th-year renewal lookup
            ' below and the moral-education and foreign-language lookups in
            ' CriaEscolaParaAlunoInterno2.
            Dim pkmatricula As Integer = aluno.Try("PK_Matricula", 0)
            novaCandidatura.CodAnoAnterior = codAno
            novaCandidatura.Repetente = Repetente
            '  evita que o agrupamento esteja a repetir linhas de candidatura 
            novaCandidatura.LinhasCandidatura.RemoveAll(Function(l) l.OrdemPreferencia = 1)
			' O Codigo Interno do Curso ( nível de ensino ) é relevante para o 10.º ano 
			Dim codigoInternoCurso As Integer = aluno.Try("Codigo_Interno", 0)
			' For level 14 the course code recorded in the 10th-year renewal takes precedence over
			' the one in the enrolment row.
			If codAno = 14 Then
				' ve se aluno já tem renovação de matrícula do 10.º ano com o codigo interno do curso
				Dim lLinhasCodigo = qRenovacaoMatricula10Ano.Select(RenovacaoMatricula10ano.Columns.Fk_Matricula & "=" & pkmatricula)
				If (lLinhasCodigo.Length > 0) Then
					' Int32.TryParse writes 0 into codigoInternoCurso when the text is not a
					' number, so an unreadable value here replaces the enrolment's code with 0
					' instead of keeping it.
					Int32.TryParse(lLinhasCodigo(0).Item(Curso.Columns.Codigo_Interno).ToString, codigoInternoCurso)
				End If
			End If

			' novaCandidatura.AnoLetivo is already anoLetivo+1; CriaEscolaParaAlunoInterno2
			' subtracts one before its age checks, so they test the same 15 September of
			' anoLetivo+1 as the level-5 filter above.
			Dim linhaCandidatura As CandidaturaLinha = CriaEscolaParaAlunoInterno2(codAno, Repetente, escolaMisi, codAgrupamento, pkmatricula, novaCandidatura.DataNascimento, novaCandidatura.AnoLetivo, codigoInternoCurso)
			' The application's curricular year is copied from the line, which can differ from
			' codAno; for example a level-1 child old enough for school gets year 5.
			novaCandidatura.AnoCurricular = linhaCandidatura.AnoCurricular
			novaCandidatura.LinhasCandidatura.Add(linhaCandidatura)
			retorno.Add(novaCandidatura)
		Next
		Return retorno
	End Function

	''' <summary>
	''' Maps each local school key (Pk_EscolaAgrupamento) to its MISI school. All MISI schools named
	''' by CodigoEscolaMISI are fetched in one query; a code with no direct match is retried as an
	''' agrupamento code, taking that agrupamento's head school (Sede = "S"). Keys with neither
	''' match are left out of the dictionary, which is how TrataAlunos2 skips their students.
	''' </summary>
	Public Shared Function RetornaEscolasMisiDoAgrupamento() As Dictionary(Of Int32, Escolas_Misi)
		Dim escolasMisiAgrupamento = New Dictionary(Of Int32, Escolas_Misi)()
		Dim qEscolas As DataTable = DALIDENT.DB.Select(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, EscolasAgrupamento.Columns.CodigoEscolaMISI).From(EscolasAgrupamento.Schema).ExecuteDataSet().Tables(0)
        ' The keys are distinct, so Dictionary.Add below never receives the same key twice.
        Dim lEscolas = qEscolas.Distinct(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento)
        ' CodigoEscolaMISI is read as text for the IN query here and as an integer further down.
        Dim lIdsExternos As IEnumerable(Of String) = (From escola In qEscolas Select escola.Field(Of String)(EscolasAgrupamento.Columns.CodigoEscolaMISI)).Distinct()
        Dim listaEscolasMisi As List(Of Escolas_Misi) = DALMISI.DB.Select().From(Escolas_Misi.Schema).Where(Escolas_Misi.Columns.Cod_Escola).In(lIdsExternos).ExecuteAsCollection(Of Escolas_MisiCollection)().ToList()
		For Each PKescola As Int32 In lEscolas
			Dim linhasEscola() As DataRow = qEscolas.Select(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento & "=" & PKescola)
			Dim escolaMisi As Escolas_Misi = Nothing
			If linhasEscola.Length > 0 Then
				' A missing code reads as 0, and the > 0 test then skips the head-school fallback,
				' leaving that school unmapped.
				Dim codigoEscolaMisi As Integer = linhasEscola(0).Try(EscolasAgrupamento.Columns.CodigoEscolaMISI, 0)
                escolaMisi = listaEscolasMisi.Find(Function(x) x.Cod_Escola = codigoEscolaMisi)
                ' não encontrou a escola pelo codigo, procura a escola sede do agrupamento
                If escolaMisi Is Nothing AndAlso codigoEscolaMisi > 0 Then
                    ' ExecuteSingle returns one school; the Pk_EscolaMISI > 0 test discards an
                    ' empty or unsaved result.
                    Dim escolaAgrupamento = DALMISI.DB.Select().From(Escolas_Misi.Schema).Where(Escolas_Misi.Columns.Agrup_Id).IsEqualTo(codigoEscolaMisi).And(Escolas_Misi.Columns.Sede).IsEqualTo("S").ExecuteSingle(Of Escolas_Misi)()
                    If (escolaAgrupamento IsNot Nothing AndAlso escolaAgrupamento.Pk_EscolaMISI > 0) Then
                        escolaMisi = escolaAgrupamento
                    End If
                End If
            End If
			' escolas sem ligação com misi , ignora !
			If escolaMisi IsNot Nothing Then
                escolasMisiAgrupamento.Add(PKescola, escolaMisi)
			End If
		Next
		Return escolasMisiAgrupamento
	End Function

	''' <summary>
	''' Curricular year codes used across this class, with 0 as the placeholder. Codes 1 and 2 both
	''' mean pre-school and 3 and 4 are absent, which is why CriaEscolaParaAlunoInterno2 folds 1 to
	''' 4 into 1 before looking a code up; a code not listed makes FirstOrDefault return Nothing.
	''' </summary>
	Public Shared Function AnosCurriculares() As List(Of Tuple(Of Integer, String))
        Dim lAnosCurriculares = New List(Of Tuple(Of Integer, String))()
		lAnosCurriculares.Add(Tuple.Create(0, "<Ano curricular>"))
		lAnosCurriculares.Add(Tuple.Create(1, "Ensino Pré-Escolar"))
		lAnosCurriculares.Add(Tuple.Create(2, "Ensino Pré-Escolar"))
		lAnosCurriculares.Add(Tuple.Create(5, "1.º Ano, Ensino Básico"))
		lAnosCurriculares.Add(Tuple.Create(6, "2.º Ano, Ensino Básico"))
		lAnosCurriculares.Add(Tuple.Create(7, "3.º Ano, Ensino Básico"))
		lAnosCurriculares.Add(Tuple.Create(8, "4.º Ano, Ensino Básico"))
		lAnosCurriculares.Add(Tuple.Create(9, "5.º Ano, Ensino Básico"))
		lAnosCurriculares.Add(Tuple.Create(10, "6.º Ano, Ensino Básico"))
		lAnosCurriculares.Add(Tuple.Create(11, "7.º Ano, Ensino Básico"))
		lAnosCurriculares.Add(Tuple.Create(12, "8.º Ano, Ensino Básico"))
		lAnosCurriculares.Add(Tuple.Create(13, "9.º Ano, Ensino Básico"))
		lAnosCurriculares.Add(Tuple.Create(14, "10.º Ano, Ensino Secundário"))
		lAnosCurriculares.Add(Tuple.Create(15, "11.º Ano, Ensino Secundário"))
		lAnosCurriculares.Add(Tuple.Create(16, "12.º Ano, Ensino Secundário"))
		Return lAnosCurriculares
	End Function

	''' <summary>
	''' Shorter list with only the placeholder, pre-school and the entry years 5, 9, 11 and 14, the
	''' same set daNumerosProcessoDeAlunosQueTransitaram accepts as a highest year.
	''' </summary>
	Public Shared Function AnosCurricularesV2() As List(Of Tuple(Of Integer, String))
		Dim lAnosCurriculares = New List(Of Tuple(Of Integer, String))()
		lAnosCurriculares.Add(Tuple.Create(0, "<Ano curricular>"))
		lAnosCurriculares.Add(Tuple.Create(1, "Ensino Pré-Escolar"))
		lAnosCurriculares.Add(Tuple.Create(5, "1.º Ano, Ensino Básico"))
		lAnosCurriculares.Add(Tuple.Create(9, "5.º Ano, Ensino Básico"))
		lAnosCurriculares.Add(Tuple.Create(11, "7.º Ano, Ensino Básico"))
		lAnosCurriculares.Add(Tuple.Create(14, "10.º Ano, Ensino Secundário"))
		Return lAnosCurriculares
	End Function


	''' <summary>
	''' Provenance codes 0 to 6; the labels must match the strings RetornaProveniencia returns,
	''' because DaCodigoProveniencia maps by label text, not by number.
	''' </summary>
	Public Shared Function Proveniencia() As List(Of Tuple(Of Integer, String))
		Dim lProveniencia = New List(Of Tuple(Of Integer, String))()
        lProveniencia.Add(Tuple.Create(0, "Proveniência desconhecida"))
		lProveniencia.Add(Tuple.Create(1, "Fora do concelho"))
		lProveniencia.Add(Tuple.Create(2, "Escola privada do concelho"))
		lProveniencia.Add(Tuple.Create(3, "Escola pública do concelho"))
		lProveniencia.Add(Tuple.Create(4, "Escola pública fora do concelho"))
		lProveniencia.Add(Tuple.Create(5, "Escola privada fora do concelho"))
		lProveniencia.Add(Tuple.Create(6, "Sem proveniência"))
		Return lProveniencia
	End Function

	Public Shared Function DaCodigoProveniencia(codigoMunicipio As Integer, codigoEscola As Integer) As Integer
		Dim provenienciaEscola As String = RetornaProveniencia(codigoMunicipio, codigoEscola)
		' First throws when no label matches, so every label RetornaProveniencia can return must
		' exist in Proveniencia. Example: a public school inside the municipality gives "Escola
		' pública do concelho", which maps to 3; codes 0 and 1 are never produced this way.
		Return Proveniencia().Where(Function(x) x.Item2 = provenienciaEscola).First().Item1
	End Function

	' Devolve a lista de cursos
	Public Shared Function Cursos() As List(Of Tuple(Of Integer, String))
		' Course catalogue: 480 pre-school, 521, 276 and 277 the three basic-education cycles, 278
		' to 281 the general secondary courses, 340 to 347 the artistic courses and values above
		' 5000 the professional courses. CursosPorAno and DaOpcoes select by these ranges, so a
		' new code has to fall into the range of its kind to be offered.
		Dim lCursos = New List(Of Tuple(Of Integer, String))()

		lCursos.Add(Tuple.Create(480, "Ensino Pré-Escolar"))
		lCursos.Add(Tuple.Create(521, "1.º Ciclo do Ensino Básico"))
		lCursos.Add(Tuple.Create(276, "2.º Ciclo do Ensino Básico"))
		lCursos.Add(Tuple.Create(277, "3.º Ciclo do Ensino Básico"))
		lCursos.Add(Tuple.Create(278, "Ensino Secundário, Ciências e Tecnologias"))
		lCursos.Add(Tuple.Create(279, "Ensino Secundário, Ciências Socioeconómicas"))
		lCursos.Add(Tuple.Create(280, "Ensino Secundário, Línguas e Humanidades"))
		lCursos.Add(Tuple.Create(281, "Ensino Secundário, Artes Visuais"))
		lCursos.Add(Tuple.Create(340, "Curso de Design de Comunicação"))
		lCursos.Add(Tuple.Create(341, "Curso de Design de Produto"))
		lCursos.Add(Tuple.Create(342, "Curso de Produção Artistica"))
		lCursos.Add(Tuple.Create(343, "Curso de Comunicação Audio-Visual"))
		lCursos.Add(Tuple.Create(344, "Curso Secundário de Dança"))
		lCursos.Add(Tuple.Create(345, "Curso Secundário de Música"))
		lCursos.Add(Tuple.Create(346, "Curso Secundário de Canto"))
		lCursos.Add(Tuple.Create(347, "Curso Secundário de Canto Gregoriano"))
		'' cursos profissionais
		lCursos.Add(Tuple.Create(5452, "Acompanhante de Turismo Equestre"))
		lCursos.Add(Tuple.Create(5212, "Animador Sociocultural"))
		lCursos.Add(Tuple.Create(5213, "Assistente de Arqueólogo"))
		lCursos.Add(Tuple.Create(5215, "Assistente de Conservação e Restauro - Azulejo, Pedra, Pintura Mural, Metais e Madeiras"))
		lCursos.Add(Tuple.Create(5214, "Assistente de Conservação e Restauro - Conservação do Património Cultural"))
		lCursos.Add(Tuple.Create(5216, "Assistente de Conservação e Restauro - Conservação e Restauro de Pintura"))
		lCursos.Add(Tuple.Create(5193, "Contramestre (Marinha Mercante)"))
		lCursos.Add(Tuple.Create(5416, "Esteticista"))
		lCursos.Add(Tuple.Create(5359, "Modelista de Vestuário"))
		lCursos.Add(Tuple.Create(5333, "Técnico Auxiliar de Saúde"))
		lCursos.Add(Tuple.Create(5418, "Técnico de Animação de Turismo"))
		lCursos.Add(Tuple.Create(5341, "Técnico de Administração Naval"))
		lCursos.Add(Tuple.Create(5160, "Técnico de Análise Laboratorial"))
		lCursos.Add(Tuple.Create(5221, "Técnico de Animação 2D e 3D"))
		lCursos.Add(Tuple.Create(5334, "Técnico de Apoio à Gestão Desportiva"))
		lCursos.Add(Tuple.Create(5222, "Técnico de Apoio à Infância"))
		lCursos.Add(Tuple.Create(5223, "Técnico de Apoio Psicossocial"))
		lCursos.Add(Tuple.Create(5228, "Técnico de Artes Gráficas"))
		lCursos.Add(Tuple.Create(5229, "Técnico de Audiovisuais"))
		lCursos.Add(Tuple.Create(5233, "Técnico de Auxiliar Protésico - Auditiva"))
		lCursos.Add(Tuple.Create(5232, "Técnico de Auxiliar Protésico - Orbitocraneal"))
		lCursos.Add(Tuple.Create(5234, "Técnico de Auxiliar Protésico - Ortopédica"))
		lCursos.Add(Tuple.Create(5230, "Técnico de Auxiliar Protésico - Prótese Dentária"))
		lCursos.Add(Tuple.Create(5231, "Técnico de Auxiliar Protésico - Prótese Maxilo-Facial"))
		lCursos.Add(Tuple.Create(5343, "Técnico de Banca e Seguros"))
		lCursos.Add(Tuple.Create(5235, "Técnico de Biblioteca, Arquivo e Documentação"))
		lCursos.Add(Tuple.Create(5338, "Técnico de Cantaria Artística"))
		lCursos.Add(Tuple.Create(5237, "Técnico de Cartografia"))
		lCursos.Add(Tuple.Create(5206, "Técnico de Cerâmica Artística"))
		lCursos.Add(Tuple.Create(5337, "Técnico de Comércio"))
		lCursos.Add(Tuple.Create(5238, "Técnico de Comunicação, Marketing, Relações Públicas e Publicidade"))
		lCursos.Add(Tuple.Create(5330, "Técnico de Construção Civil / Desenho de Construção Civil"))
		lCursos.Add(Tuple.Create(5178, "Técnico de Construção Civil / Organização e Preparação de Obra - Construção Civil"))
		lCursos.Add(Tuple.Create(5180, "Técnico de Construção Civil / Organização e Preparação de Obra - Medições e Orçamentos"))
		lCursos.Add(Tuple.Create(5179, "Técnico de Construção Civil / Organização e Preparação de Obra - Topografia"))
		lCursos.Add(Tuple.Create(5176, "Técnico de Construção Civil / Técnico de Obra - Construção Tradicional Ecoambiental"))
		lCursos.Add(Tuple.Create(5175, "Técnico de Construção Civil / Técnico de Obra - Edifícios"))
		lCursos.Add(Tuple.Create(5177, "Técnico de Construção Civil / Técnico de Obra - Infra-estrutura Urbanas"))
		lCursos.Add(Tuple.Create(5194, "Técnico de Construção Naval / Embarcações de Recreio"))
		lCursos.Add(Tuple.Create(5346, "Técnico de Contabilidade"))
		lCursos.Add(Tuple.Create(5239, "Técnico de Coordenação de Produção de Moda"))
		lCursos.Add(Tuple.Create(5275, "Técnico de Desenho Digital 3D"))
		lCursos.Add(Tuple.Create(5356, "Técnico de Desenho de Calçado e Marroquinaria"))
		lCursos.Add(Tuple.Create(5196, "Técnico de Desenho de Construções Mecânicas - Modelação Gráfica de Moldes"))
		lCursos.Add(Tuple.Create(5195, "Técnico de Desenho de Construções Mecânicas - Moldes"))
		lCursos.Add(Tuple.Create(5419, "Técnico de Desenho Gráfico"))
		lCursos.Add(Tuple.Create(5245, "Técnico de Design Gráfico"))
		lCursos.Add(Tuple.Create(5408, "Técnico de Desporto"))
		lCursos.Add(Tuple.Create(5186, "Técnico de Electrónica e Telecomunicações"))
		lCursos.Add(Tuple.Create(5182, "Técnico de Electrónica, Áudio, Vídeo e TV"))
		lCursos.Add(Tuple.Create(5183, "Técnico de Electrónica, Automação e Comando"))
		lCursos.Add(Tuple.Create(5185, "Técnico de Electrónica, Automação e Instrumentação"))
		lCursos.Add(Tuple.Create(5181, "Técnico de Electricidade Naval"))
		lCursos.Add(Tuple.Create(5187, "Técnico de Electrotecnia"))
		lCursos.Add(Tuple.Create(5352, "Técnico de Eletrónica, Automação e Computadores"))
		lCursos.Add(Tuple.Create(5198, "Técnico de Energias Renováveis - Sistemas Eólicos"))
		lCursos.Add(Tuple.Create(5197, "Técnico de Energias Renováveis - Sistemas Solares"))
		lCursos.Add(Tuple.Create(5199, "Técnico de Energias Renováveis - Sistemas de Bioenergia"))
		lCursos.Add(Tuple.Create(5247, "Técnico de Fotografia"))
		lCursos.Add(Tuple.Create(5200, "Técnico de Frio e Climatização"))
		lCursos.Add(Tuple.Create(5201, "Técnico de Gás"))
		lCursos.Add(Tuple.Create(5156, "Técnico de Gestão Cinegética"))
		lCursos.Add(Tuple.Create(5348, "Técnico de Gestão Desportiva"))
		lCursos.Add(Tuple.Create(5340, "Técnico de Gestão Equina"))
		lCursos.Add(Tuple.Create(5191, "Técnico de Gestão de Equipamentos Informáticos"))
		lCursos.Add(Tuple.Create(5208, "Técnico de Gestão de Produção Têxtil e Vestuário"))
		lCursos.Add(Tuple.Create(5204, "Técnico de Gestão do Ambiente"))
		lCursos.Add(Tuple.Create(5192, "Técnico de Gestão e Programação de Sistemas Informáticos"))
		lCursos.Add(Tuple.Create(5332, "Técnico de Gestão"))
		lCursos.Add(Tuple.Create(5205, "Técnico de Higiene e Segurança do Trabalho"))
		lCursos.Add(Tuple.Create(5345, "Técnico de Informática de Gestão"))
		lCursos.Add(Tuple.Create(5188, "Técnico de Instalações Eléctricas"))
		lCursos.Add(Tuple.Create(5151, "Técnico de Jardinagem e Espaços Verdes"))
		lCursos.Add(Tuple.Create(5354, "Técnico de Joalharia/Cravador"))
		lCursos.Add(Tuple.Create(5358, "Técnico de Logística"))
		lCursos.Add(Tuple.Create(5252, "Técnico de Manutenção Industrial - Aeronaves"))
		lCursos.Add(Tuple.Create(5249, "Técnico de Manutenção Industrial - Electromecânica"))
		lCursos.Add(Tuple.Create(5251, "Técnico de Manutenção Industrial - Mecatrónica Automóvel"))
		lCursos.Add(Tuple.Create(5250, "Técnico de Manutenção Industrial - Mecatrónica"))
		lCursos.Add(Tuple.Create(5202, "Técnico de Manutenção Industrial / Electromecânica"))
		lCursos.Add(Tuple.Create(5344, "Técnico de Marketing"))
		lCursos.Add(Tuple.Create(5203, "Técnico de Mecânica Naval"))
		lCursos.Add(Tuple.Create(5158, "Técnico de Mecânica/Manutenção Industrial"))
		lCursos.Add(Tuple.Create(5409, "Técnico de Mecatrónica Automóvel"))
		lCursos.Add(Tuple.Create(5189, "Técnico de Mecatrónica"))
		lCursos.Add(Tuple.Create(5254, "Técnico de Multimédia"))
		lCursos.Add(Tuple.Create(5355, "Técnico de Museografia e Gestão do Património"))
		lCursos.Add(Tuple.Create(5326, "Técnico de Organização de Eventos"))
		lCursos.Add(Tuple.Create(5347, "Técnico de Ótica Ocular"))
		lCursos.Add(Tuple.Create(5257, "Técnico de Pedreiras"))
		lCursos.Add(Tuple.Create(5325, "Técnico de Processamento e Controlo de Qualidade Alimentar"))
		lCursos.Add(Tuple.Create(5152, "Técnico de Produção Agrária - Produção Animal"))
		lCursos.Add(Tuple.Create(5161, "Técnico de Produção Agrária - Produção Vegetal"))
		lCursos.Add(Tuple.Create(5162, "Técnico de Produção Agrária - Transformação"))
		lCursos.Add(Tuple.Create(5259, "Técnico de Produção em Metalomecânica - Controle da Qualidade"))
		lCursos.Add(Tuple.Create(5258, "Técnico de Produção em Metalomecânica - Programação e Maquinação"))
		lCursos.Add(Tuple.Create(5331, "Técnico de Protecção Civil"))
		lCursos.Add(Tuple.Create(5327, "Técnico de Química Industrial"))
		lCursos.Add(Tuple.Create(5261, "Técnico de Qualidade / Calçado e Marroquinaria"))
		lCursos.Add(Tuple.Create(5339, "Técnico de Recepção"))
		lCursos.Add(Tuple.Create(5262, "Técnico de Recuperação do Património Edificado"))
		lCursos.Add(Tuple.Create(5166, "Técnico de Recursos Florestais e Ambientais"))
		lCursos.Add(Tuple.Create(5263, "Técnico de Restauração - Cozinha - Pastelaria"))
		lCursos.Add(Tuple.Create(5264, "Técnico de Restauração - Restaurante - Bar"))
		lCursos.Add(Tuple.Create(5342, "Técnico de Secretariado"))
		lCursos.Add(Tuple.Create(5265, "Técnico de Segurança e Salvamento em Meio Aquático"))
		lCursos.Add(Tuple.Create(5266, "Técnico de Serviços Jurídicos"))
		lCursos.Add(Tuple.Create(5267, "Técnico de Sistemas de Informação Geográfica"))
		lCursos.Add(Tuple.Create(5268, "Técnico de Som"))
		lCursos.Add(Tuple.Create(5210, "Técnico de Termalismo"))
		lCursos.Add(Tuple.Create(5209, "Técnico de Tinturaria, Estamparia e Acabamentos"))
		lCursos.Add(Tuple.Create(5271, "Técnico de Transformação de Plásticos"))
		lCursos.Add(Tuple.Create(5272, "Técnico de Transportes"))
		lCursos.Add(Tuple.Create(5336, "Técnico de Turismo Ambiental e Rural"))
		lCursos.Add(Tuple.Create(5269, "Técnico de Turismo"))
		lCursos.Add(Tuple.Create(5273, "Técnico de Vídeo"))
		lCursos.Add(Tuple.Create(5173, "Técnico de Vendas"))
		lCursos.Add(Tuple.Create(5207, "Técnico de Vidro Artístico"))
		lCursos.Add(Tuple.Create(5167, "Técnico de Viticultura e Enologia"))
		lCursos.Add(Tuple.Create(5174, "Técnico de Vitrinismo"))
		lCursos.Add(Tuple.Create(5274, "Topógrafo-Geómetra"))

		Return lCursos
	End Function

    Public Shared Function CursosPorCodigo(codCurso As Integer) As List(Of Tuple(Of Integer, String))
        ' Returns zero or one tuple; callers in this class index (0) directly, so the code must
        ' exist in Cursos.
        Return Cursos().Where(Function(x) x.Item1 = codCurso).ToList()
    End Function

    ''' <summary>
    ''' Retorna os cursos disponíveis para um dado ano curricular
    ''' </summary>
    ''' <param name="anoCurricular"></param>
    ''' <returns></returns>
    Public Shared Function CursosPorAno(anoCurricular As Integer) As List(Of Tuple(Of Integer, String))
        Dim lCursos = Cursos()
        ' Ranges follow AnosCurriculares: 1 and 2 pre-school, 5 to 8 first cycle, 9 and 10 second,
        ' 11 to 13 third, 14 to 16 secondary; years 3 and 4 fall into the empty-list branch.
        If anoCurricular.IsIn(1, 2) Then
            Return lCursos.Where(Function(t) t.Item1 = 480).ToList()
        ElseIf anoCurricular.IsIn(5, 6, 7, 8) Then
            Return lCursos.Where(Function(t) t.Item1 = 521).ToList()
        ElseIf anoCurricular.IsIn(9, 10) Then
            Return lCursos.Where(Function(t) t.Item1 = 276).ToList()
        ElseIf anoCurricular.IsIn(11, 12, 13) Then
            Return lCursos.Where(Function(t) t.Item1 = 277).ToList()
        ElseIf anoCurricular.IsIn(14, 15, 16) Then
            ' VB gives AndAlso higher precedence than Or, so this reads (278 to 281) Or (above
            ' 5000): general secondary plus all professional courses, but not the artistic 340 to
            ' 347. Callers taking (0) receive 278, the first match in catalogue order.
            Return lCursos.Where(Function(t) t.Item1 > 277 AndAlso t.Item1 < 282 Or t.Item1 > 5000).ToList()
        Else
			Return New List(Of Tuple(Of Integer, String))()
        End If
    End Function

    ''' <summary>
    ''' Table of (course, year, subject) option tuples. Internal codes 200 to 203 carry the same
    ''' subjects as 278 to 281, in line with ConverteCodigoInternoCurso, and 367 and 275 repeat the
    ''' first-cycle entries of 521.
    ''' </summary>
    Private Shared Function InitOpcoesPorCursoAno() As List(Of Tuple(Of Integer, Integer, String))
		Dim lOpcoes = New List(Of Tuple(Of Integer, Integer, String))()

		''1.º Ciclo do Ensino Básico
		lOpcoes.Add(Tuple.Create(521, 5, "Educação Moral e Religiosa"))
		lOpcoes.Add(Tuple.Create(521, 6, "Educação Moral e Religiosa"))
		lOpcoes.Add(Tuple.Create(521, 7, "Educação Moral e Religiosa"))
		lOpcoes.Add(Tuple.Create(521, 8, "Educação Moral e Religiosa"))

		lOpcoes.Add(Tuple.Create(367, 5, "Educação Moral e Religiosa"))
		lOpcoes.Add(Tuple.Create(367, 6, "Educação Moral e Religiosa"))
		lOpcoes.Add(Tuple.Create(367, 7, "Educação Moral e Religiosa"))
		lOpcoes.Add(Tuple.Create(367, 8, "Educação Moral e Religiosa"))

		lOpcoes.Add(Tuple.Create(275, 5, "Educação Moral e Religiosa"))
		lOpcoes.Add(Tuple.Create(275, 6, "Educação Moral e Religiosa"))
		lOpcoes.Add(Tuple.Create(275, 7, "Educação Moral e Religiosa"))
		lOpcoes.Add(Tuple.Create(275, 8, "Educação Moral e Religiosa"))

		''2.º Ciclo do Ensino Básico
		lOpcoes.Add(Tuple.Create(276, 9, "Educação Moral e Religiosa"))
		lOpcoes.Add(Tuple.Create(276, 10, "Educação Moral e Religiosa"))

		''3.º Ciclo do Ensino Básico
		lOpcoes.Add(Tuple.Create(277, 11, "Francês"))
		lOpcoes.Add(Tuple.Create(277, 11, "Espanhol"))
		lOpcoes.Add(Tuple.Create(277, 11, "Alemão"))
		lOpcoes.Add(Tuple.Create(277, 11, "Mandarim"))
		lOpcoes.Add(Tuple.Create(277, 11, "Educação Moral e Religiosa"))
		lOpcoes.Add(Tuple.Create(277, 12, "Educação Moral e Religiosa"))
		lOpcoes.Add(Tuple.Create(277, 13, "Educação Moral e Religiosa"))

		''	<option value="278">Ensino Secundário, Ciências e Tecnologias</option>

		lOpcoes.Add(Tuple.Create(278, 14, "Biologia e Geologia"))
		lOpcoes.Add(Tuple.Create(278, 14, "Física e Química A"))
		lOpcoes.Add(Tuple.Create(278, 14, "Geometria Descritiva A"))
		lOpcoes.Add(Tuple.Create(278, 14, "Educação Moral e Religiosa"))

		lOpcoes.Add(Tuple.Create(278, 15, "Educação Moral e Religiosa"))

		lOpcoes.Add(Tuple.Create(278, 16, "Biologia"))
		lOpcoes.Add(Tuple.Create(278, 16, "Física"))
		lOpcoes.Add(Tuple.Create(278, 16, "Geologia"))
		lOpcoes.Add(Tuple.Create(278, 16, "Química"))
		lOpcoes.Add(Tuple.Create(278, 16, "Antropologia"))
		lOpcoes.Add(Tuple.Create(278, 16, "Aplicações Informáticas B"))
		lOpcoes.Add(Tuple.Create(278, 16, "Ciência Política"))
		lOpcoes.Add(Tuple.Create(278, 16, "Clássicos da Literatura"))
		lOpcoes.Add(Tuple.Create(278, 16, "Direito"))
		lOpcoes.Add(Tuple.Create(278, 16, "Economia C"))
		lOpcoes.Add(Tuple.Create(278, 16, "Filosofia A"))
		lOpcoes.Add(Tuple.Create(278, 16, "Geografia C"))
		lOpcoes.Add(Tuple.Create(278, 16, "Grego"))
		lOpcoes.Add(Tuple.Create(278, 16, "Inglês"))
		lOpcoes.Add(Tuple.Create(278, 16, "Francês"))
		lOpcoes.Add(Tuple.Create(278, 16, "Espanhol"))
		lOpcoes.Add(Tuple.Create(278, 16, "Mandarim"))
		lOpcoes.Add(Tuple.Create(278, 16, "Alemão"))
		lOpcoes.Add(Tuple.Create(278, 16, "Psicologia B"))
		lOpcoes.Add(Tuple.Create(278, 16, "Educação Moral e Religiosa"))

        ' 200 - curso de ciências e tecnologias

        lOpcoes.Add(Tuple.Create(200, 14, "Biologia e Geologia"))
        lOpcoes.Add(Tuple.Create(200, 14, "Física e Química A"))
        lOpcoes.Add(Tuple.Create(200, 14, "Geometria Descritiva A"))
        lOpcoes.Add(Tuple.Create(200, 14, "Educação Moral e Religiosa"))

        lOpcoes.Add(Tuple.Create(200, 15, "Educação Moral e Religiosa"))

        lOpcoes.Add(Tuple.Create(200, 16, "Biologia"))
        lOpcoes.Add(Tuple.Create(200, 16, "Física"))
        lOpcoes.Add(Tuple.Create(200, 16, "Geologia"))
        lOpcoes.Add(Tuple.Create(200, 16, "Química"))
        lOpcoes.Add(Tuple.Create(200, 16, "Antropologia"))
        lOpcoes.Add(Tuple.Create(200, 16, "Aplicações Informáticas B"))
        lOpcoes.Add(Tuple.Create(200, 16, "Ciência Política"))
        lOpcoes.Add(Tuple.Create(200, 16, "Clássicos da Literatura"))
        lOpcoes.Add(Tuple.Create(200, 16, "Direito"))
        lOpcoes.Add(Tuple.Create(200, 16, "Economia C"))
        lOpcoes.Add(Tuple.Create(200, 16, "Filosofia A"))
        lOpcoes.Add(Tuple.Create(200, 16, "Geografia C"))
        lOpcoes.Add(Tuple.Create(200, 16, "Grego"))
        lOpcoes.Add(Tuple.Create(200, 16, "Inglês"))
        lOpcoes.Add(Tuple.Create(200, 16, "Francês"))
        lOpcoes.Add(Tuple.Create(200, 16, "Espanhol"))
        lOpcoes.Add(Tuple.Create(200, 16, "Alemão"))
        lOpcoes.Add(Tuple.Create(200, 16, "Mandarim"))
        lOpcoes.Add(Tuple.Create(200, 16, "Psicologia B"))
        lOpcoes.Add(Tuple.Create(200, 16, "Educação Moral e Religiosa"))

		' This block repeats the 200 entries added just above; DaOpcoes applies Distinct and Tuple
		' equality compares values, so the repeats never reach callers.
		lOpcoes.Add(Tuple.Create(200, 14, "Biologia e Geologia"))
		lOpcoes.Add(Tuple.Create(200, 14, "Física e Química A"))
		lOpcoes.Add(Tuple.Create(200, 14, "Geometria Descritiva A"))
		lOpcoes.Add(Tuple.Create(200, 14, "Educação Moral e Religiosa"))

		lOpcoes.Add(Tuple.Create(200, 15, "Educação Moral e Religiosa"))

		lOpcoes.Add(Tuple.Create(200, 16, "Biologia"))
		lOpcoes.Add(Tuple.Create(200, 16, "Física"))
		lOpcoes.Add(Tuple.Create(200, 16, "Geologia"))
		lOpcoes.Add(Tuple.Create(200, 16, "Química"))
		lOpcoes.Add(Tuple.Create(200, 16, "Antropologia"))
		lOpcoes.Add(Tuple.Create(200, 16, "Aplicações Informáticas B"))
		lOpcoes.Add(Tuple.Create(200, 16, "Ciência Política"))
		lOpcoes.Add(Tuple.Create(200, 16, "Clássicos da Literatura"))
		lOpcoes.Add(Tuple.Create(200, 16, "Direito"))
		lOpcoes.Add(Tuple.Create(200, 16, "Economia C"))
		lOpcoes.Add(Tuple.Create(200, 16, "Filosofia A"))
		lOpcoes.Add(Tuple.Create(200, 16, "Geografia C"))
		lOpcoes.Add(Tuple.Create(200, 16, "Grego"))
		lOpcoes.Add(Tuple.Create(200, 16, "Inglês"))
		lOpcoes.Add(Tuple.Create(200, 16, "Francês"))
		lOpcoes.Add(Tuple.Create(200, 16, "Espanhol"))
		lOpcoes.Add(Tuple.Create(200, 16, "Alemão"))
		lOpcoes.Add(Tuple.Create(200, 16, "Mandarim"))
		lOpcoes.Add(Tuple.Create(200, 16, "Psicologia B"))
		lOpcoes.Add(Tuple.Create(200, 16, "Educação Moral e Religiosa"))

        '279	<option value="279">Ensino Secundário, Ciências Socioeconómicas</option>

        lOpcoes.Add(Tuple.Create(279, 14, "Economia A"))
        lOpcoes.Add(Tuple.Create(279, 14, "Geografia A"))
        lOpcoes.Add(Tuple.Create(279, 14, "História B"))
        lOpcoes.Add(Tuple.Create(279, 14, "Educação Moral e Religiosa"))

        lOpcoes.Add(Tuple.Create(279, 15, "Educação Moral e Religiosa"))

        lOpcoes.Add(Tuple.Create(279, 16, "Economia C"))
        lOpcoes.Add(Tuple.Create(279, 16, "Geografia C"))
        lOpcoes.Add(Tuple.Create(279, 16, "Sociologia"))
        lOpcoes.Add(Tuple.Create(279, 16, "Química"))
        lOpcoes.Add(Tuple.Create(279, 16, "Antropologia"))
        lOpcoes.Add(Tuple.Create(279, 16, "Aplicações Informáticas B"))
        lOpcoes.Add(Tuple.Create(279, 16, "Ciência Política"))
        lOpcoes.Add(Tuple.Create(279, 16, "Clássicos da Literatura"))
        lOpcoes.Add(Tuple.Create(279, 16, "Direito"))
        lOpcoes.Add(Tuple.Create(279, 16, "Filosofia A"))
        lOpcoes.Add(Tuple.Create(279, 16, "Grego"))
        lOpcoes.Add(Tuple.Create(279, 16, "Inglês"))
        lOpcoes.Add(Tuple.Create(279, 16, "Francês"))
        lOpcoes.Add(Tuple.Create(279, 16, "Espanhol"))
        lOpcoes.Add(Tuple.Create(279, 16, "Alemão"))
        lOpcoes.Add(Tuple.Create(279, 16, "Mandarim"))
        lOpcoes.Add(Tuple.Create(279, 16, "Psicologia B"))
        lOpcoes.Add(Tuple.Create(279, 16, "Educação Moral e Religiosa"))

        lOpcoes.Add(Tuple.Create(201, 14, "Economia A"))
        lOpcoes.Add(Tuple.Create(201, 14, "Geografia A"))
        lOpcoes.Add(Tuple.Create(201, 14, "História B"))
        lOpcoes.Add(Tuple.Create(201, 14, "Educação Moral e Religiosa"))

        lOpcoes.Add(Tuple.Create(201, 15, "Educação Moral e Religiosa"))

        lOpcoes.Add(Tuple.Create(201, 16, "Economia C"))
        lOpcoes.Add(Tuple.Create(201, 16, "Geografia C"))
        lOpcoes.Add(Tuple.Create(201, 16, "Sociologia"))
        lOpcoes.Add(Tuple.Create(201, 16, "Química"))
        lOpcoes.Add(Tuple.Create(201, 16, "Antropologia"))
        lOpcoes.Add(Tuple.Create(201, 16, "Aplicações Informáticas B"))
        lOpcoes.Add(Tuple.Create(201, 16, "Ciência Política"))
        lOpcoes.Add(Tuple.Create(201, 16, "Clássicos da Literatura"))
        lOpcoes.Add(Tuple.Create(201, 16, "Direito"))
        lOpcoes.Add(Tuple.Create(201, 16, "Filosofia A"))
        lOpcoes.Add(Tuple.Create(201, 16, "Grego"))
        lOpcoes.Add(Tuple.Create(201, 16, "Inglês"))
        lOpcoes.Add(Tuple.Create(201, 16, "Francês"))
        lOpcoes.Add(Tuple.Create(201, 16, "Espanhol"))
        lOpcoes.Add(Tuple.Create(201, 16, "Alemão"))
        lOpcoes.Add(Tuple.Create(201, 16, "Mandarim"))
        lOpcoes.Add(Tuple.Create(201, 16, "Psicologia B"))

        lOpcoes.Add(Tuple.Create(201, 16, "Educação Moral e Religiosa"))

        '280	<option value="280">Ensino Secundário, Línguas e Humanidades</option>

        lOpcoes.Add(Tuple.Create(280, 14, "Geografia A"))
        lOpcoes.Add(Tuple.Create(280, 14, "Latim A"))
        lOpcoes.Add(Tuple.Create(280, 14, "Inglês"))
        lOpcoes.Add(Tuple.Create(280, 14, "Francês"))
        lOpcoes.Add(Tuple.Create(280, 14, "Espanhol"))
        lOpcoes.Add(Tuple.Create(280, 14, "Alemão"))
        lOpcoes.Add(Tuple.Create(280, 14, "Mandarim"))
        lOpcoes.Add(Tuple.Create(280, 14, "Literatura Portuguesa"))
        lOpcoes.Add(Tuple.Create(280, 14, "Matemática Aplicada às Ciências Sociais"))
        lOpcoes.Add(Tuple.Create(280, 14, "Educação Moral e Religiosa"))

        lOpcoes.Add(Tuple.Create(280, 15, "Educação Moral e Religiosa"))

        lOpcoes.Add(Tuple.Create(280, 16, "Filosofia A"))
        lOpcoes.Add(Tuple.Create(280, 16, "Geografia C"))
        lOpcoes.Add(Tuple.Create(280, 16, "Latim B"))
        lOpcoes.Add(Tuple.Create(280, 16, "Inglês"))
        lOpcoes.Add(Tuple.Create(280, 16, "Francês"))
        lOpcoes.Add(Tuple.Create(280, 16, "Espanhol"))
        lOpcoes.Add(Tuple.Create(280, 16, "Alemão"))
        lOpcoes.Add(Tuple.Create(280, 16, "Mandarim"))
        lOpcoes.Add(Tuple.Create(280, 16, "Literatura de Língua Portuguesa"))
        lOpcoes.Add(Tuple.Create(280, 16, "Psicologia B"))
        lOpcoes.Add(Tuple.Create(280, 16, "Sociologia"))
        lOpcoes.Add(Tuple.Create(280, 16, "Antropologia"))
        lOpcoes.Add(Tuple.Create(280, 16, "Aplicações Informáticas B"))
        lOpcoes.Add(Tuple.Create(280, 16, "Ciência Política"))
        lOpcoes.Add(Tuple.Create(280, 16, "Clássicos da Literatura"))
        lOpcoes.Add(Tuple.Create(280, 16, "Direito"))
        lOpcoes.Add(Tuple.Create(280, 16, "Economia C"))
        lOpcoes.Add(Tuple.Create(280, 16, "Grego"))
        lOpcoes.Add(Tuple.Create(280, 16, "Educação Moral e Religiosa"))

        lOpcoes.Add(Tuple.Create(202, 14, "Geografia A"))
        lOpcoes.Add(Tuple.Create(202, 14, "Latim A"))
        lOpcoes.Add(Tuple.Create(202, 14, "Inglês"))
        lOpcoes.Add(Tuple.Create(202, 14, "Francês"))
        lOpcoes.Add(Tuple.Create(202, 14, "Espanhol"))
        lOpcoes.Add(Tuple.Create(202, 14, "Alemão"))
        lOpcoes.Add(Tuple.Create(202, 14, "Mandarim"))
        lOpcoes.Add(Tuple.Create(202, 14, "Literatura Portuguesa"))
        lOpcoes.Add(Tuple.Create(202, 14, "Matemática Aplicada às Ciências Sociais"))
        lOpcoes.Add(Tuple.Create(202, 14, "Educação Moral e Religiosa"))

        lOpcoes.Add(Tuple.Create(202, 15, "Educação Moral e Religiosa"))

        lOpcoes.Add(Tuple.Create(202, 16, "Filosofia A"))
        lOpcoes.Add(Tuple.Create(202, 16, "Geografia C"))
        lOpcoes.Add(Tuple.Create(202, 16, "Latim B"))
        lOpcoes.Add(Tuple.Create(202, 16, "Inglês"))
        lOpcoes.Add(Tuple.Create(202, 16, "Francês"))
        lOpcoes.Add(Tuple.Create(202, 16, "Espanhol"))
        lOpcoes.Add(Tuple.Create(202, 16, "Alemão"))
        lOpcoes.Add(Tuple.Create(202, 16, "Mandarim"))
        lOpcoes.Add(Tuple.Create(202, 16, "Literatura de Língua Portuguesa"))
        lOpcoes.Add(Tuple.Create(202, 16, "Psicologia B"))
        lOpcoes.Add(Tuple.Create(202, 16, "Sociologia"))
        lOpcoes.Add(Tuple.Create(202, 16, "Antropologia"))
        lOpcoes.Add(Tuple.Create(202, 16, "Aplicações Informáticas B"))
        lOpcoes.Add(Tuple.Create(202, 16, "Ciência Política"))
        lOpcoes.Add(Tuple.Create(202, 16, "Clássicos da Literatura"))
        lOpcoes.Add(Tuple.Create(202, 16, "Direito"))
        lOpcoes.Add(Tuple.Create(202, 16, "Economia C"))
        lOpcoes.Add(Tuple.Create(202, 16, "Grego"))
        lOpcoes.Add(Tuple.Create(202, 16, "Educação Moral e Religiosa"))

        '281	<option value="281">Ensino Secundário, Artes Visuais</option>
        lOpcoes.Add(Tuple.Create(281, 14, "Geometria Descritiva A"))
        lOpcoes.Add(Tuple.Create(281, 14, "Matemática B"))
        lOpcoes.Add(Tuple.Create(281, 14, "História da Cultura e das Artes"))
        lOpcoes.Add(Tuple.Create(281, 14, "Educação Moral e Religiosa"))

        lOpcoes.Add(Tuple.Create(281, 15, "Educação Moral e Religiosa"))

        lOpcoes.Add(Tuple.Create(281, 16, "Oficina de Artes"))
        lOpcoes.Add(Tuple.Create(281, 16, "Oficina de Multimédia B"))
        lOpcoes.Add(Tuple.Create(281, 16, "Materiais e Tecnologias"))
        lOpcoes.Add(Tuple.Create(281, 16, "Antropologia"))
        lOpcoes.Add(Tuple.Create(281, 16, "Aplicações Informáticas B"))
        lOpcoes.Add(Tuple.Create(281, 16, "Ciência Política"))
        lOpcoes.Add(Tuple.Create(281, 16, "Clássicos da Literatura"))
        lOpcoes.Add(Tuple.Create(281, 16, "Direito"))
        lOpcoes.Add(Tuple.Create(281, 16, "Economia C"))
        lOpcoes.Add(Tuple.Create(281, 16, "Filosofia A"))
        lOpcoes.Add(Tuple.Create(281, 16, "Geografia C"))
        lOpcoes.Add(Tuple.Create(281, 16, "Grego"))
        lOpcoes.Add(Tuple.Create(281, 16, "Inglês"))
        lOpcoes.Add(Tuple.Create(281, 16, "Francês"))
        lOpcoes.Add(Tuple.Create(281, 16, "Espanhol"))
        lOpcoes.Add(Tuple.Create(281, 16, "Alemão"))
        lOpcoes.Add(Tuple.Create(281, 16, "Mandarim"))
        lOpcoes.Add(Tuple.Create(281, 16, "Psicologia B"))
        lOpcoes.Add(Tuple.Create(281, 16, "Educação Moral e Religiosa"))

        lOpcoes.Add(Tuple.Create(203, 14, "Geometria Descritiva A"))
        lOpcoes.Add(Tuple.Create(203, 14, "Matemática B"))
        lOpcoes.Add(Tuple.Create(203, 14, "História da Cultura e das Artes"))
        lOpcoes.Add(Tuple.Create(203, 14, "Educação Moral e Religiosa"))

        lOpcoes.Add(Tuple.Create(203, 15, "Educação Moral e Religiosa"))

        lOpcoes.Add(Tuple.Create(203, 16, "Oficina de Artes"))
        lOpcoes.Add(Tuple.Create(203, 16, "Oficina de Multimédia B"))
        lOpcoes.Add(Tuple.Create(203, 16, "Materiais e Tecnologias"))
        lOpcoes.Add(Tuple.Create(203, 16, "Antropologia"))
        lOpcoes.Add(Tuple.Create(203, 16, "Aplicações Informáticas B"))
        lOpcoes.Add(Tuple.Create(203, 16, "Ciência Política"))
        lOpcoes.Add(Tuple.Create(203, 16, "Clássicos da Literatura"))
        lOpcoes.Add(Tuple.Create(203, 16, "Direito"))
        lOpcoes.Add(Tuple.Create(203, 16, "Economia C"))
        lOpcoes.Add(Tuple.Create(203, 16, "Filosofia A"))
        lOpcoes.Add(Tuple.Create(203, 16, "Geografia C"))
        lOpcoes.Add(Tuple.Create(203, 16, "Grego"))
        lOpcoes.Add(Tuple.Create(203, 16, "Inglês"))
        lOpcoes.Add(Tuple.Create(203, 16, "Francês"))
        lOpcoes.Add(Tuple.Create(203, 16, "Espanhol"))
        lOpcoes.Add(Tuple.Create(203, 16, "Alemão"))
        lOpcoes.Add(Tuple.Create(203, 16, "Mandarim"))
        lOpcoes.Add(Tuple.Create(203, 16, "Psicologia B"))
        lOpcoes.Add(Tuple.Create(203, 16, "Educação Moral e Religiosa"))

        ''Adiciona EMR aos cursos artísticos do secundário
		Dim anoCurricular As Integer
		' Adds Educação Moral e Religiosa for each secondary year to the artistic codes 340 to 347
		' and to 639 to 646, which appear nowhere else in this class.
		For Each anoCurricular In New Integer() {14, 15, 16}
			Dim codCurso As Integer
			For Each codCurso In New Integer() {340, 341, 342, 343, 344, 345, 346, 347, 639, 640, 641, 642, 643, 644, 645, 646}
				''EMR
				lOpcoes.Add(Tuple.Create(codCurso, anoCurricular, "Educação Moral e Religiosa"))
			Next
		Next

		Return lOpcoes
	End Function


    Public Shared Function DaOpcoes(codAno As Integer, codCurso As Integer) As List(Of Tuple(Of Integer, Integer, String))
		' Professional courses (code above 5000) in year 14 get a fixed pair of language options
		' instead of the table; other years of those courses have no table rows and return an
		' empty list.
		If codCurso > 5000 And codAno = 14 Then
			Dim retorno As List(Of Tuple(Of Integer, Integer, String)) = New List(Of Tuple(Of Integer, Integer, String))()
			retorno.Add(Tuple.Create(codCurso, codAno, "Inglês"))
			retorno.Add(Tuple.Create(codCurso, codAno, "Francês"))
			Return retorno
		End If
		' Builds the whole table on each call and filters it by course and year; Distinct removes
		' the repeated 200 rows, and an unknown pair gives an empty list.
		Return InitOpcoesPorCursoAno().Where(Function(x) x.Item1 = codCurso AndAlso x.Item2 = codAno).Distinct().ToList()
    End Function


	''' <summary>
	''' Age on 15 September of the year after anoLetivo, computed by UtilService.CalculaIdade; with
	''' anoLetivo N the reference day lies in N+1.
	''' </summary>
	Public Shared Function IdadeEm15DeSetembro(dataNascimento As Date, anoLetivo As Integer) As Integer
		Dim dataCalculo As Date = New Date(anoLetivo + 1, 9, 15)
		Return New UtilService().CalculaIdade(dataNascimento, dataCalculo)
	End Function

	''' <summary>
	''' Same calculation with 31 December of the year after anoLetivo as the reference day.
	''' </summary>
	Public Shared Function IdadeEm31DeDezembro(dataNascimento As Date, anoletivo As Integer) As Integer
		Dim dataCalculo As Date = New Date(anoletivo + 1, 12, 31)
		Return New UtilService().CalculaIdade(dataNascimento, dataCalculo)
	End Function

	''' <summary>
	''' Normalises free-text postal codes to NNNN-NNN. The first NNNN-NNN found wins; failing that,
	''' the first four consecutive digits get "-000"; Nothing or text without four digits gives "".
	''' Examples: "Rua X 4000-123" gives "4000-123", "4000 Vila" gives "4000-000", "123456" gives
	''' "1234-000".
	''' </summary>
	Public Shared Function DaCodigoPostal(codPostal As String) As String
		Dim regex1 As Regex = New Regex("\d{4}(-\d{3})")
		Dim regex2 As Regex = New Regex("\d{4}")
		' The Nothing check must stay before Matches, which throws on a null input.
		If codPostal Is Nothing Then Return ""
		Dim query1 = regex1.Matches(codPostal)
		If query1.Count > 0 Then
			Return query1(0).Value
		Else
			Dim query2 = regex2.Matches(codPostal)
			If query2.Count > 0 Then
				Return query2(0).Value & "-000"
			Else
				Return ""
			End If
		End If
	End Function

	''' <summary>
	''' Builds the first-preference line for a student continuing in school: agrupamento and school
	''' from escolaMisi, the year from AnosCurriculares, a course chosen by year, repetition and
	''' age, and the desired subjects from the enrolment. anoLetivo is the target year, and the age
	''' checks pass anoLetivo-1 so the reference day is 15 September of anoLetivo.
	''' </summary>
	Public Shared Function CriaEscolaParaAlunoInterno2(FK_Ano As Integer, ByVal Repetente As Boolean, escolaMisi As Escolas_Misi, codigoAgrupamento As Integer, pkMAtricula As Int32, dataNAscimento As DateTime, anoLetivo As Integer, codigoInternoCurso As Int32) As CandidaturaLinha
		Dim _codAno As Integer = FK_Ano
        Dim lDisciplinas As New List(Of String)
        Dim linhaCandidatura As New CandidaturaLinha()
        If FK_Ano.IsIn(1, 2, 3, 4) Then _codAno = 1 ' quando vem todos os anos , assume para todos o ano 1 . Siso precisa de validar somente o ano 1 !

        linhaCandidatura.CodigoAgrupamento = codigoAgrupamento
        linhaCandidatura.CodigoEscola = escolaMisi.Cod_Escola
		' The name is copied only for a school loaded from the database; an unsaved Escolas_Misi
		' leaves NomeEscola unset.
		If Not escolaMisi.IsNew Then linhaCandidatura.NomeEscola = escolaMisi.Nome.ToString()
		linhaCandidatura.OrdemPreferencia = 1

		' The lookup runs after 1 to 4 are folded into 1, so pre-school levels find their tuple; a
		' year outside AnosCurriculares leaves tupleAno as Nothing.
		Dim tupleAno = AnosCurriculares().FirstOrDefault(Function(x) x.Item1 = _codAno)
		linhaCandidatura.AnoCurricular = tupleAno.Item1
		linhaCandidatura.AnoDescricao = tupleAno.Item2
		linhaCandidatura.Validada = False
		linhaCandidatura.AnoLetivo = anoLetivo
		' Branch order matters: a repeating 10th-year student keeps the enrolment's course,
		' converted from its internal code, while a non-repeating 10th year falls to the last
		' branch and gets 278, the first secondary course from CursosPorAno(14).
		If _codAno = 14 And Repetente Then
			''Curso
			Dim cursoCentral = CentralCandidaturasService.CursosPorCodigo(CentralCandidaturasService.ConverteCodigoInternoCurso(codigoInternoCurso))(0)
			linhaCandidatura.NomeCurso = cursoCentral.Item2
			linhaCandidatura.CodigoCurso = cursoCentral.Item1
		ElseIf _codAno >= 1 And _codAno <= 4 And IdadeEm15DeSetembro(dataNAscimento, anoLetivo - 1) >= 6 Then
			Dim tuple2 = CentralCandidaturasService.CursosPorAno(5)(0)
			tupleAno = AnosCurriculares().FirstOrDefault(Function(x) x.Item1 = 5)
			linhaCandidatura.AnoCurricular = tupleAno.Item1
			linhaCandidatura.AnoDescricao = tupleAno.Item2
			linhaCandidatura.NomeCurso = tuple2.Item2
			linhaCandidatura.CodigoCurso = tuple2.Item1
		ElseIf _codAno = 5 And IdadeEm15DeSetembro(dataNAscimento, anoLetivo - 1) >= 6 Then
			Dim tuple2 = CentralCandidaturasService.CursosPorAno(5)(0)
			tupleAno = AnosCurriculares().FirstOrDefault(Function(x) x.Item1 = 5)
			linhaCandidatura.AnoCurricular = tupleAno.Item1
			linhaCandidatura.AnoDescricao = tupleAno.Item2
			linhaCandidatura.NomeCurso = tuple2.Item2
			linhaCandidatura.CodigoCurso = tuple2.Item1
		ElseIf _codAno > 1 And (_codAno <= 4) Then
			Dim tuple2 = CentralCandidaturasService.CursosPorAno(2)(0)
			linhaCandidatura.NomeCurso = tuple2.Item2
			linhaCandidatura.CodigoCurso = tuple2.Item1
		Else
			' Any other year takes the first course CursosPorAno lists for it, for example 9 gives
			' 276 and 11 gives 277; a year with no course makes the (0) index throw.
			Dim tupleCurso = CentralCandidaturasService.CursosPorAno(_codAno)(0)
			linhaCandidatura.CodigoCurso = tupleCurso.Item1
			linhaCandidatura.NomeCurso = tupleCurso.Item2
		End If

		''adiciona as disciplinas
		Dim temEMR = New EnsinoBasico.MatriculaService().VerificarMatriculaTemMoral(pkMAtricula)
		' Educação Moral e Religiosa is requested only when the enrolment already has it.
		If temEMR Then
			linhaCandidatura.DisciplinasDesejadas.Add("Educação Moral e Religiosa")
		End If

		' adiciona lingua estrangeira
		Dim dLinguasEstrageiras As Dictionary(Of String, EnsinoBasico.MatriculaService.LinguaEstrangeira) = New EnsinoBasico.MatriculaService().GetLinguasEstrangeiras(pkMAtricula)
		' A second foreign language is added only when more than one language is recorded, and it
		' is read from the "LEII" entry.
		If dLinguasEstrageiras.Count > 1 Then
			Dim leII As EnsinoBasico.MatriculaService.LinguaEstrangeira = dLinguasEstrageiras("LEII")
			linhaCandidatura.DisciplinasDesejadas.Add(leII.Disciplina)
		End If

		' A single blank subject is normalised to "", and an empty list gets one "" entry, so the
		' line leaves here with at least one DisciplinasDesejadas element.
		If linhaCandidatura.DisciplinasDesejadas.Count = 1 AndAlso String.IsNullOrWhiteSpace(linhaCandidatura.DisciplinasDesejadas.First()) Then
			linhaCandidatura.DisciplinasDesejadas(0) = ""
		End If
		If linhaCandidatura.DisciplinasDesejadas.Count = 0 Then linhaCandidatura.DisciplinasDesejadas.Add("")
		Return linhaCandidatura
	End Function

	''' <summary>
	''' Reads basic-education renewals for anoLetivo and the levels in fk_ano, leaving out students
	''' in lCodAlunos, builds Candidatura records through RetornaCandidatura, then completes the
	''' first-preference line of each student who is not changing school and saves that record
	''' through MunicipioSISOService at once.
	''' </summary>
	Private Shared Function RetornaRenovacoesAte9Ano(ByVal fk_ano As List(Of Int32), lCodAlunos As List(Of Int32), anoLetivo As Integer, Optional transita As Boolean = True) As List(Of Candidatura)

		Dim dRem As SubSonic.SqlQuery = DALENSINOBASICO.DB.Select(RenovacaoMatricula.Columns.Transita, Matricula.Columns.Fk_Aluno, Matricula.Columns.Cei, Matricula.Columns.ReduzTurma, Turma.Columns.Fk_Escola, RenovacaoMatricula.Columns.NomeEE, RenovacaoMatricula.Columns.Morada, RenovacaoMatricula.Columns.IDCodigoPostal, RenovacaoMatricula.Columns.MudarEscola, RenovacaoMatricula.Columns.MudarEscola1, RenovacaoMatricula.Columns.MudarEscola2, RenovacaoMatricula.Columns.MudarEscola3, RenovacaoMatricula.Columns.MudarEscola4, RenovacaoMatricula.Columns.MudarEscola5, RenovacaoMatricula.Columns.TemIrmaosNasEscolasPretendidas, RenovacaoMatricula.Columns.AnoTurma, RenovacaoMatricula.Columns.Emr, RenovacaoMatricula.Columns.Leii, RenovacaoMatricula.Columns.AnoTurma, RenovacaoMatricula.Columns.AnoLectivo, Matricula.Columns.Fk_Nivel).From(RenovacaoMatricula.Schema).InnerJoin(Matricula.Pk_MatriculaColumn, RenovacaoMatricula.Fk_MatriculaColumn).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Matricula.Columns.Fk_Aluno).NotIn(lCodAlunos).And(RenovacaoMatricula.Columns.AnoLectivo).IsEqualTo(anoLetivo).And(Matricula.Columns.Fk_Nivel).In(fk_ano)
		' With transita False the query also requires Transita = False, keeping only repeating
		' students; with the default True no Transita condition is added, so both outcomes are
		' read.
		If Not transita Then dRem.And(RenovacaoMatricula.Columns.Transita).IsEqualTo(transita)
		Dim qRem As DataTable = dRem.ExecuteDataSet().Tables(0)
		Dim retorno As List(Of Candidatura) = RetornaCandidatura(qRem)
		' Lookup by student; when a student has several renewal rows, the first candidatura for
		' that student is edited each time.
		Dim dicCandidaturas As ILookup(Of Integer, Candidatura) = retorno.ToLookup(Function(c) c.PKAluno)
		For Each renovacao As DataRow In qRem.Rows
			' Students asking to change school keep the line RetornaCandidatura built for them and
			' are not saved here.
			If renovacao.Try(Of Boolean)("MudarEscola", False) Then Continue For
			Dim codAluno As Integer = renovacao.Try("Fk_Aluno", 0)
			If Not dicCandidaturas.Contains(codAluno) Then Continue For
			Dim LEII As Integer = renovacao.Try("LEii", 0)
			Dim candidaturaAluno = dicCandidaturas(codAluno)(0)
			' The first-preference line is taken out and added back after editing, so it ends up
			' last in Linhas.
			Dim linhaDaCandidatura = candidaturaAluno.Linhas.FirstOrDefault(Function(l) l.PosicaoOpcao = 1)
			candidaturaAluno.Linhas.RemoveAll(Function(l) l.PosicaoOpcao = 1)
			' A non-zero LEII is a Disciplina key; its full name is appended to Opcoes after any
			' existing text, separated by a comma. Example: Opcoes "Educação Moral e Religiosa"
			' with LEII name "Francês" becomes "Educação Moral e Religiosa,Francês".
			If IsNumeric(LEII) AndAlso LEII <> 0 Then
				Dim discLEII As New Disciplina(LEII)
				If linhaDaCandidatura.Opcoes.Length > 0 Then
					linhaDaCandidatura.Opcoes &= "," & discLEII.NomeExtenso
				Else
					linhaDaCandidatura.Opcoes = discLEII.NomeExtenso
				End If
			End If
			' The course comes from the first CursosPorAno entry for the line's year, for example
			' year 9 gives 276; this needs Ano to have been set by RetornaCandidatura.
			Dim tuple2 = CentralCandidaturasService.CursosPorAno(linhaDaCandidatura.Ano)(0)
			linhaDaCandidatura.CodigoCurso = tuple2.Item1
			linhaDaCandidatura.Curso = tuple2.Item2
			candidaturaAluno.Linhas.Add(linhaDaCandidatura)
            ' Save returns the stored instance; Remove followed by Add places that instance at the
            ' end of retorno.
            candidaturaAluno = MunicipioSISOService.Save(candidaturaAluno)
			retorno.Remove(candidaturaAluno)
			retorno.Add(candidaturaAluno)
		Next
		Return retorno
	End Function


	''' <summary>
	''' Turns renewal rows into Candidatura records with one first-preference line each. Students,
	''' postal codes, local schools and MISI schools are fetched in four batch queries before the
	''' loop, and each row then finds them in memory.
	''' </summary>
	Private Shared Function RetornaCandidatura(ByVal qRenovacoes As DataTable) As List(Of Candidatura)
		Dim retorno As New List(Of Candidatura)
		Dim lAlunosPK = (From x In qRenovacoes Select x.Try("FK_Aluno", 0)).ToList()
		Dim lAlunos = RetormaAlunos(lAlunosPK)
		Dim lCodigosPostais = (From x In qRenovacoes Select x.Try("IDCodigoPostal", 0)).ToList()
		' The guardians' postal ids from the renewals and the students' own ids go into one lookup
		' keyed by Id, shared by both address blocks below.
		lCodigosPostais.AddRange(From a In lAlunos Select Convert.ToInt32(a.Id_Codigo_Postal))
		Dim dicCodPostalAluno = RetornaCodigosPostais(lCodigosPostais).ToLookup(Function(x) x.Id)
		Dim lFKEscola = (From x In qRenovacoes Select x.Try("FK_Escola", 0)).ToList()
        Dim lEscolas = RetornaEscolasTurmas(lFKEscola)
        Dim lCodigoEscolas = (From x In lEscolas Select x.CodigoEscolaMISI).ToList()
        ' MISI schools are keyed by Cod_Escola, reached from each row's Fk_Escola through
        ' EscolasAgrupamento.CodigoEscolaMISI.
        Dim dicEscolas = RetornaEscolasMisi(lCodigoEscolas).ToLookup(Function(dr) dr.Cod_Escola)

		For Each renovacao As DataRow In qRenovacoes.Rows
			Dim fkCodigoPostal As Int32
			Dim fkescola As Int32
			Dim novaCandidatura = New Candidatura
            ' After PreLoad a line with PosicaoOpcao 1 has to exist, since the code below uses it
            ' without a Nothing check.
            novaCandidatura.PreLoad()
			novaCandidatura.PKAluno = renovacao.Try(Matricula.Columns.Fk_Aluno, 0)
			' igual para todos os anos
			novaCandidatura.Repetente = Not renovacao.Try(Of Boolean)("Transita", False)
			' encontra o aluno
			Dim aluno_ As IdentAluno = lAlunos.FirstOrDefault(Function(x) x.Pk_IdentAluno = novaCandidatura.PKAluno)
			' aluno_ is read without a check, so every renewal's Fk_Aluno must exist in
			' IdentAluno.
			novaCandidatura.NomeAluno = aluno_.Nome
            ' NFiscal is copied as text as it stands; no NIF check runs on this path.
            novaCandidatura.numeroDeIdentificacao = aluno_.NFiscal.ToString()
            novaCandidatura.DataNascimentoAluno = aluno_.Nascimento
            novaCandidatura.Processo = aluno_.NumeroProcesso
            novaCandidatura.MoaradaAluno = aluno_.Residencia
            ' The postal code text is Codigo followed directly by CP3, or by "000" when CP3 is
            ' blank; no hyphen is inserted here.
            If dicCodPostalAluno.Contains(aluno_.Id_Codigo_Postal) Then
                Dim codPostal = dicCodPostalAluno(aluno_.Id_Codigo_Postal)(0)
                novaCandidatura.CodigoPostalAluno = codPostal.Codigo
                If String.IsNullOrWhiteSpace(codPostal.CP3) Then
                    novaCandidatura.CodigoPostalAluno &= "000"
                Else
                    novaCandidatura.CodigoPostalAluno &= codPostal.CP3
                End If
                novaCandidatura.LocalidadeAluno = codPostal.Localidade
            End If
            novaCandidatura.NomeEncEduc = renovacao.Try(Of String)("NomeEE", "")

            ' The renewal's Morada is first stored as the guardian's locality and then replaced by
            ' the postal locality when the postal id resolves, so the address text remains only
            ' when the id is not found.
            novaCandidatura.LocalidadeResidenciaEncEduc = renovacao.Try(Of String)("Morada", "")
            fkCodigoPostal = renovacao.Try("IDCodigoPostal", 0)
            If dicCodPostalAluno.Contains(fkCodigoPostal) Then
                Dim codPostal = dicCodPostalAluno(fkCodigoPostal)(0)
                novaCandidatura.CodigoPostalResidenciaEncEduc = codPostal.Codigo
                If String.IsNullOrWhiteSpace(codPostal.CP3) Then
                    novaCandidatura.CodigoPostalResidenciaEncEduc &= "000"
                Else
                    novaCandidatura.CodigoPostalResidenciaEncEduc &= codPostal.CP3
                End If
                novaCandidatura.LocalidadeResidenciaEncEduc = codPostal.Localidade
            End If
            novaCandidatura.CEI = renovacao.Try(Of Boolean)(Matricula.Columns.Cei, False)
			novaCandidatura.ReduzTurma = renovacao.Try(Of Boolean)(Matricula.Columns.ReduzTurma, False)
			' CodAnoAnterior is the enrolment level; the target year is the renewal's AnoLectivo
			' plus one.
			novaCandidatura.CodAnoAnterior = renovacao.Try("fk_nivel", 0)
			novaCandidatura.AnoLetivo = renovacao.Try("AnoLectivo", 0) + 1
			fkescola = renovacao.Try(Turma.Columns.Fk_Escola, 0)
            ' escolaAgrupamento is read without a check, so each Fk_Escola must exist in
            ' EscolasAgrupamento.
            Dim escolaAgrupamento As EscolasAgrupamento = lEscolas.FirstOrDefault(Function(x) x.Pk_EscolaAgrupamento = fkescola)
            'Carrega codigo agrupamento origem
            Dim escolaAgOrigem = New Escolas_Misi
            ' CodEscolaAtual and CodAgrupamentoAtual are set only when the MISI school is found;
            ' otherwise escolaAgOrigem stays a new object and NomeEscola is not filled below.
            If dicEscolas.Contains(CInt(escolaAgrupamento.CodigoEscolaMISI)) Then
                escolaAgOrigem = dicEscolas(CInt(escolaAgrupamento.CodigoEscolaMISI))(0)
                novaCandidatura.CodEscolaAtual = escolaAgOrigem.Cod_Escola
                novaCandidatura.CodAgrupamentoAtual = escolaAgOrigem.Agrup_Id
            End If
            Dim linhaCandidatura = novaCandidatura.Linhas.FirstOrDefault(Function(l) l.PosicaoOpcao = 1)
            ' Educação Moral e Religiosa goes into Opcoes only for students staying at their
            ' school; the renewal readers later append languages and subjects to this text.
            If renovacao.Try(Of Boolean)("Emr", False) And Not renovacao.Try(Of Boolean)("MudarEscola", False) Then
                linhaCandidatura.Opcoes = "Educação Moral e Religiosa"
            End If
            linhaCandidatura.CodigoEscola = novaCandidatura.CodEscolaAtual
            linhaCandidatura.Agrupamento = novaCandidatura.CodAgrupamentoAtual
            If Not escolaAgOrigem.IsNew Then linhaCandidatura.NomeEscola = escolaAgOrigem.Nome
            ' The target year is the current level, plus one when the student transits. Example:
            ' level 8 transiting gives 9, the 5th year; level 8 not transiting stays 8, the 4th
            ' year. Level 16 transiting gives 17, which AnosCurriculares lacks, so Ano and
            ' AnoDescricao keep their previous values.
            Dim anocurricularRenovacao As Int32 = renovacao.Try("fk_nivel", 0)
            If renovacao.Try(Of Boolean)("Transita", False) Then anocurricularRenovacao += 1
            Dim lAnosCurriculares As List(Of Tuple(Of Integer, String)) = CentralCandidaturasService.AnosCurriculares()
            Dim anoCurricular As Tuple(Of Integer, String) = lAnosCurriculares.FirstOrDefault(Function(x) x.Item1 = anocurricularRenovacao)
            If anoCurricular IsNot Nothing Then
                linhaCandidatura.Ano = anoCurricular.Item1
                linhaCandidatura.AnoDescricao = anoCurricular.Item2
            End If
            ' The edited line replaces any first-preference line that PreLoad produced.
            novaCandidatura.Linhas.RemoveAll(Function(l) l.PosicaoOpcao = 1)
            novaCandidatura.Linhas.Add(linhaCandidatura)
			retorno.Add(novaCandidatura)
		Next
		Return retorno
	End Function


	''' <summary>
	''' Shared by the three secondary renewal readers: builds candidaturas with RetornaCandidatura,
	''' then for students staying at their school appends the foreign language and up to three
	''' subjects to Opcoes, sets the course from the renewal's Curso, and saves each record.
	''' </summary>
	Private Shared Function RetornCandidaturasSecundario(ByVal qrenovacoes As DataTable) As List(Of Candidatura)
		Dim retorno As List(Of Candidatura) = RetornaCandidatura(qrenovacoes)
		Dim dicCandidaturas As ILookup(Of Integer, Candidatura) = retorno.ToLookup(Function(x) x.PKAluno)
		For Each renovacao As DataRow In qrenovacoes.Rows
			If renovacao.Try(Of Boolean)("MudarEscola", False) Then Continue For
			Dim codAluno As Integer = renovacao.Try("Fk_Aluno", 0)
			If Not dicCandidaturas.Contains(codAluno) Then Continue For
			' LE defaults to "0", which RetornaDisciplinas turns into an empty string, so no
			' language is appended.
			Dim strLE As String = renovacao.Try(Of String)("LE", "0")
			Dim candidaturaAluno = dicCandidaturas(codAluno)(0)
			Dim linhaDaCandidatura As CandidaturaEscolas = candidaturaAluno.Linhas.FirstOrDefault(Function(l) l.PosicaoOpcao = 1)
			candidaturaAluno.Linhas.RemoveAll(Function(l) l.PosicaoOpcao = 1)

			' When Opcoes is empty the result replaces it, even if the result is empty; when
			' Opcoes has text, only a non-empty result is appended after a comma.
			If strLE.Length > 0 Then
				Dim disc = CentralCandidaturasService.RetornaDisciplinas(strLE, "", "")
				If linhaDaCandidatura.Opcoes.Length > 0 Then
					If disc.Length > 0 Then linhaDaCandidatura.Opcoes &= "," & disc
				Else
					linhaDaCandidatura.Opcoes = disc
				End If
			End If

			' Disc1 to Disc3 hold text whose part before the first # is a subject key;
			' RetornaDisciplinas looks up the names of those keys.
			Dim D1 = renovacao.Try(Of String)("Disc1", "")
			Dim D2 = renovacao.Try(Of String)("Disc2", "")
			Dim D3 = renovacao.Try(Of String)("Disc3", "")
			Dim disciplinas = CentralCandidaturasService.RetornaDisciplinas(D1, D2, D3)
			' acrescenta no item 
			If linhaDaCandidatura.Opcoes.Length > 0 Then
				If disciplinas.Length > 0 Then linhaDaCandidatura.Opcoes &= "," & disciplinas
			Else
				linhaDaCandidatura.Opcoes = disciplinas
			End If

			' Id_Curso defaults to 0; when no saved Curso is found, the line keeps the course
			' RetornaCandidatura gave it.
			Dim cursoRenovacao As New Curso(renovacao.Try("Id_Curso", 0))
			If Not cursoRenovacao.IsNew() Then
				''codigo interno
				Dim cursoCentral = CentralCandidaturasService.CursosPorCodigo(CentralCandidaturasService.ConverteCodigoInternoCurso(cursoRenovacao.Codigo_Interno))(0)
				' The internal course code is mapped onto the catalogue by
				' ConverteCodigoInternoCurso before CursosPorCodigo, for example 200 or 613 become
				' 278; the mapped code must then exist in Cursos, or the (0) index throws.
				linhaDaCandidatura.CodigoCurso = cursoCentral.Item1
				linhaDaCandidatura.Curso = cursoCentral.Item2
			End If

			candidaturaAluno.Linhas.Add(linhaDaCandidatura)
			candidaturaAluno = MunicipioSISOService.Save(candidaturaAluno)
			retorno.Remove(candidaturaAluno)
			retorno.Add(candidaturaAluno)
		Next
		Return retorno
	End Function

	''' <summary>
	''' Reads 9th-year renewals for anoletivo and students not in lCodAlunos; unlike the 10th and
	''' 12th readers it adds no level filter.
	''' </summary>
	Private Shared Function RetornaRenovacoes9Para10Ano(lCodAlunos As List(Of Int32), anoletivo As Integer) As List(Of Candidatura)
		Dim qRenovacoes As DataTable = DALENSINOBASICO.DB.Select(RenovacaoMatricula9ano.Columns.Transita, Matricula.Columns.Fk_Aluno, Matricula.Columns.Cei, Matricula.Columns.ReduzTurma, Turma.Columns.Fk_Escola, RenovacaoMatricula9ano.Columns.NomeEE, RenovacaoMatricula9ano.Columns.Morada, RenovacaoMatricula9ano.Columns.IDCodigoPostal, RenovacaoMatricula9ano.Columns.MudarEscola, RenovacaoMatricula9ano.Columns.MudarEscola1, RenovacaoMatricula9ano.Columns.MudarEscola2, RenovacaoMatricula9ano.Columns.MudarEscola3, RenovacaoMatricula9ano.Columns.MudarEscola4, RenovacaoMatricula9ano.Columns.MudarEscola5, RenovacaoMatricula9ano.Columns.TemIrmaosNasEscolasPretendidas, RenovacaoMatricula9ano.Columns.AnoTurma, RenovacaoMatricula9ano.Columns.Emr, RenovacaoMatricula9ano.Columns.Le, RenovacaoMatricula9ano.Columns.Disc1, RenovacaoMatricula9ano.Columns.Disc2, RenovacaoMatricula9ano.Columns.Disc3, RenovacaoMatricula9ano.Columns.AnoTurma, RenovacaoMatricula9ano.Columns.AnoLectivo, RenovacaoMatricula9ano.Columns.Id_Curso, Matricula.Columns.Fk_Nivel).From(RenovacaoMatricula9ano.Schema).InnerJoin(Matricula.Pk_MatriculaColumn, RenovacaoMatricula9ano.Fk_MatriculaColumn).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Matricula.Columns.Fk_Aluno).NotIn(lCodAlunos).And(RenovacaoMatricula9ano.Columns.AnoLectivo).IsEqualTo(anoletivo).ExecuteDataSet().Tables(0)

		Return RetornCandidaturasSecundario(qRenovacoes)
	End Function

	''' <summary>
	''' Same columns from RenovacaoMatricula10ano, restricted to the levels in lCodAno, then handled
	''' by RetornCandidaturasSecundario.
	''' </summary>
	Private Shared Function RetornaRenovacoes10Ano(lCodAno As List(Of Int32), lCodAlunos As List(Of Int32), anoLetivo As Integer) As List(Of Candidatura)
		Dim qRenovacoes As DataTable = DALENSINOBASICO.DB.Select(RenovacaoMatricula10ano.Columns.Transita, Matricula.Columns.Fk_Aluno, Matricula.Columns.Cei, Matricula.Columns.ReduzTurma, Turma.Columns.Fk_Escola, RenovacaoMatricula10ano.Columns.NomeEE, RenovacaoMatricula10ano.Columns.Morada, RenovacaoMatricula10ano.Columns.IDCodigoPostal, RenovacaoMatricula10ano.Columns.MudarEscola, RenovacaoMatricula10ano.Columns.MudarEscola1, RenovacaoMatricula10ano.Columns.MudarEscola2, RenovacaoMatricula10ano.Columns.MudarEscola3, RenovacaoMatricula10ano.Columns.MudarEscola4, RenovacaoMatricula10ano.Columns.MudarEscola5, RenovacaoMatricula10ano.Columns.TemIrmaosNasEscolasPretendidas, RenovacaoMatricula10ano.Columns.AnoTurma, RenovacaoMatricula10ano.Columns.Emr, RenovacaoMatricula10ano.Columns.Le, RenovacaoMatricula10ano.Columns.Disc1, RenovacaoMatricula10ano.Columns.Disc2, RenovacaoMatricula10ano.Columns.Disc3, RenovacaoMatricula10ano.Columns.AnoTurma, RenovacaoMatricula10ano.Columns.AnoLectivo, RenovacaoMatricula10ano.Columns.Id_Curso, Matricula.Columns.Fk_Nivel).From(RenovacaoMatricula10ano.Schema).InnerJoin(Matricula.Pk_MatriculaColumn, RenovacaoMatricula10ano.Fk_MatriculaColumn).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Matricula.Columns.Fk_Aluno).NotIn(lCodAlunos).And(RenovacaoMatricula10ano.Columns.AnoLectivo).IsEqualTo(anoLetivo).And(Matricula.Columns.Fk_Nivel).In(lCodAno).ExecuteDataSet().Tables(0)
		Return RetornCandidaturasSecundario(qRenovacoes)
	End Function


	''' <summary>
	''' Same columns from RenovacaoMatricula12ano, restricted to the levels in lCodAno, then handled
	''' by RetornCandidaturasSecundario.
	''' </summary>
	Private Shared Function RetornaRenovacoes12Ano(lCodAno As List(Of Int32), lCodAlunos As List(Of Int32), anoLetivo As Integer) As List(Of Candidatura)
		Dim qRenovacoes As DataTable = DALENSINOBASICO.DB.Select(RenovacaoMatricula12ano.Columns.Transita, Matricula.Columns.Fk_Aluno, Matricula.Columns.Cei, Matricula.Columns.ReduzTurma, Turma.Columns.Fk_Escola, RenovacaoMatricula12ano.Columns.NomeEE, RenovacaoMatricula12ano.Columns.Morada, RenovacaoMatricula12ano.Columns.IDCodigoPostal, RenovacaoMatricula12ano.Columns.MudarEscola, RenovacaoMatricula12ano.Columns.MudarEscola1, RenovacaoMatricula12ano.Columns.MudarEscola2, RenovacaoMatricula12ano.Columns.MudarEscola3, RenovacaoMatricula12ano.Columns.MudarEscola4, RenovacaoMatricula12ano.Columns.MudarEscola5, RenovacaoMatricula12ano.Columns.TemIrmaosNasEscolasPretendidas, RenovacaoMatricula12ano.Columns.AnoTurma, RenovacaoMatricula12ano.Columns.Emr, RenovacaoMatricula12ano.Columns.Le, RenovacaoMatricula12ano.Columns.Disc1, RenovacaoMatricula12ano.Columns.Disc2, RenovacaoMatricula12ano.Columns.Disc3, RenovacaoMatricula12ano.Columns.AnoTurma, RenovacaoMatricula12ano.Columns.AnoLectivo, RenovacaoMatricula12ano.Columns.Id_Curso, Matricula.Columns.Fk_Nivel).From(RenovacaoMatricula12ano.Schema).InnerJoin(Matricula.Pk_MatriculaColumn, RenovacaoMatricula12ano.Fk_MatriculaColumn).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Matricula.Columns.Fk_Aluno).NotIn(lCodAlunos).And(RenovacaoMatricula12ano.Columns.AnoLectivo).IsEqualTo(anoLetivo).And(Matricula.Columns.Fk_Nivel).In(lCodAno).ExecuteDataSet().Tables(0)
		Return RetornCandidaturasSecundario(qRenovacoes)
	End Function

	''' <summary>
	''' Collects the non-blank values of columns 6 to 10 by position, so the result depends on the
	''' column order of the table the rows came from.
	''' </summary>
	Private Shared Function RetornaEscolasRenovacao(renovacao As ICollection(Of DataRow)) As List(Of String)
		Dim escolas As New List(Of String)
		For Each dr As DataRow In renovacao
			Dim ecola As String
			' colunas 6 até ao 10
			For i = 6 To 10
				ecola = dr(i).ToString()
				If Not String.IsNullOrWhiteSpace(ecola) Then
					escolas.Add(ecola)
				End If
			Next
		Next
		Return escolas
	End Function

	''' <summary>
	''' Each batch loader below runs one IN query over the given keys and returns the loaded
	''' entities as a list.
	''' </summary>
	Private Shared Function RetornaEscolasMisi(lEscolas As List(Of String)) As List(Of Escolas_Misi)
		Return DALENSINOBASICO.DB.Select().From(Escolas_Misi.Schema).Where(Escolas_Misi.Columns.Cod_Escola).In(lEscolas).ExecuteAsCollection(Of Escolas_MisiCollection)().ToList()
	End Function

    Private Shared Function RetornaCodigosPostais(lCodigosPostais As List(Of Integer)) As List(Of T_Codigos_Postai)
        Return DALENSINOBASICO.DB.Select().From(T_Codigos_Postai.Schema).Where(T_Codigos_Postai.Columns.Id).In(lCodigosPostais).ExecuteAsCollection(Of T_Codigos_PostaiCollection)().ToList()
    End Function

    Private Shared Function RetornaEscolasTurmas(lFKEscola As List(Of Integer)) As List(Of EscolasAgrupamento)
        Return DALENSINOBASICO.DB.Select().From(EscolasAgrupamento.Schema).Where(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento).In(lFKEscola).ExecuteAsCollection(Of EscolasAgrupamentoCollection)().ToList()
    End Function

    ''' <summary>
    ''' Returns only the full names, in the order the query yields them rather than the order of the
    ''' given codes.
    ''' </summary>
    Private Shared Function RetornasDisciplinas(lCodigosDisciplinas As List(Of Integer)) As List(Of String)
        Dim lDisc As List(Of Disciplina) = DALENSINOBASICO.DB.Select().From(Disciplina.Schema).Where(Disciplina.Columns.Pk_Disciplina).In(lCodigosDisciplinas).ExecuteAsCollection(Of DisciplinaCollection)().ToList()
        Return lDisc.Select(Function(x) x.NomeExtenso).ToList()
    End Function

    Private Shared Function RetormaAlunos(lPKalunos As List(Of Integer)) As List(Of IdentAluno)
		Return DALENSINOBASICO.DB.Select().From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(lPKalunos).ExecuteAsCollection(Of IdentAlunoCollection)().ToList()
	End Function

	''' <summary>
	''' Builds a comma-separated list of subject names from up to three texts. A part that is not
	''' numeric counts as 0 and adds nothing, and all three codes go into one IN query. Example:
	''' ("12#X", "", "") gives the name of subject 12; ("", "5#Y", "") gives "," followed by the
	''' name of 5, because the comma is written before each later name.
	''' </summary>
	Private Shared Function RetornaDisciplinas(disc1 As String, disc2 As String, disc3 As String) As String
		Dim retorno As String = ""
		' SplitOnFirst splits at the first # only; an empty text gives a part for which IsNumeric
		' is false, so its code stays 0.
		Dim aDisc1 = disc1.SplitOnFirst("#")
		Dim Cod1 As Integer = 0
		If aDisc1.Length > 0 AndAlso IsNumeric(aDisc1(0)) Then Cod1 = CInt(aDisc1(0))
		Dim aDisc2 = disc2.SplitOnFirst("#")
		Dim Cod2 As Integer = 0
		If aDisc2.Length > 0 AndAlso IsNumeric(aDisc2(0)) Then Cod2 = CInt(aDisc2(0))
		Dim aDisc3 = disc3.SplitOnFirst("#")
		Dim Cod3 As Integer = 0
		If aDisc3.Length > 0 AndAlso IsNumeric(aDisc3(0)) Then Cod3 = CInt(aDisc3(0))
		Dim lDisc As List(Of Disciplina) = DALENSINOBASICO.DB.Select(Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso).From(Disciplina.Schema).Where(Disciplina.Columns.Pk_Disciplina).In(Cod1, Cod2, Cod3).ExecuteAsCollection(Of DisciplinaCollection)().ToList()

		If Cod1 > 0 Then
            ' FirstOrDefault is followed by NomeExtenso directly, so a key absent from Disciplina
            ' makes this line throw.
            retorno = lDisc.FirstOrDefault(Function(x) x.Pk_Disciplina = Cod1).NomeExtenso
        End If

        If Cod2 > 0 Then
            retorno &= "," & lDisc.FirstOrDefault(Function(x) x.Pk_Disciplina = Cod2).NomeExtenso
        End If

        If Cod3 > 0 Then
            retorno &= "," & lDisc.FirstOrDefault(Function(x) x.Pk_Disciplina = Cod3).NomeExtenso
        End If

        Return retorno
    End Function

    ''' <summary>
    ''' Maps internal course codes onto Cursos codes: 200 and 613 give 278, 201 and 616 give 279,
    ''' 202 and 615 give 280, 203 and 614 give 281; any other code is returned unchanged, which
    ''' suits codes already in the catalogue such as professional courses.
    ''' </summary>
    Private Shared Function ConverteCodigoInternoCurso(codInterno As Integer) As Integer
		If codInterno = 200 Then
			Return 278
		ElseIf codInterno = 203 Then
			Return 281
		ElseIf codInterno = 202 Then
			Return 280
		ElseIf codInterno = 201 Then
			Return 279
		ElseIf codInterno = 613 Then
			Return 278
		ElseIf codInterno = 614 Then
			Return 281
		ElseIf codInterno = 615 Then
			Return 280
		ElseIf codInterno = 616 Then
			Return 279
		Else
			Return codInterno
		End If
    End Function

    ''' <summary>
    ''' Classifies a code as a public or private school inside or outside codigoMunicipio, returning
    ''' one of the labels listed in Proveniencia. The code is first tried as an agrupamento
    ''' (Agrup_Id), then as a public school code, and separately as a private school code; a public
    ''' match is checked before a private one.
    ''' </summary>
    Public Shared Function RetornaProveniencia(codigoMunicipio As Integer, codigoAgrupamentoMisi As Integer) As String

        Dim escolas As List(Of Escolas_Misi) = DALENSINOBASICO.DB.Select().From(
            Escolas_Misi.Schema).Where(Escolas_Misi.Columns.Agrup_Id).IsEqualTo(
            codigoAgrupamentoMisi).ExecuteAsCollection(Of Escolas_MisiCollection)().ToList()
        ' The fallback lets an ungrouped school code, which DaAgrupamentos offers as a
        ' pseudo-agrupamento, be classified too.
        If Not escolas.Any() Then
            '' procura pelo código da escola
            escolas = DALENSINOBASICO.DB.Select().From(Escolas_Misi.Schema).Where(
                Escolas_Misi.Columns.Cod_Escola).IsEqualTo(codigoAgrupamentoMisi).ExecuteAsCollection(
                Of Escolas_MisiCollection)().ToList()
        End If


        Dim escolasPrivadas As List(Of EscolasPrivado_Misi) = DALENSINOBASICO.DB.Select().From(
            EscolasPrivado_Misi.Schema).Where(EscolasPrivado_Misi.Columns.Codigo).IsEqualTo(
            codigoAgrupamentoMisi).ExecuteAsCollection(Of EscolasPrivado_MisiCollection)().ToList()

        If (escolas.Count > 0) Then
            ' o código do município são os primeiros quatro digitos do código da freguesia
            Dim escola As Escolas_Misi = escolas(0)
            ' Only the first matching school is used, and its municipality is the first four
            ' characters of Freguesia; a non-numeric prefix skips to the private-school check.
            Dim codigoMunicipioEscola As String = escola.Freguesia.Substring(0, 4)
            If IsNumeric(codigoMunicipioEscola) Then
                If CInt(codigoMunicipioEscola) = codigoMunicipio Then
                    Return "Escola pública do concelho"
                ElseIf CInt(codigoMunicipioEscola) <> codigoMunicipio Then
                    Return "Escola pública fora do concelho"
                End If
            End If
        End If

        '' se não encontra na tabela de escolas tenta a de escolas privadas
        If (escolasPrivadas.Count > 0) Then
            ' o código do município são os primeiros quatro digitos do código da escola
            Dim escola As EscolasPrivado_Misi = escolasPrivadas(0)
            ' Private schools take the prefix from Codigo instead of Freguesia.
            Dim codigoMunicipioEscola As String = escola.Codigo.Substring(0, 4)
            If IsNumeric(codigoMunicipioEscola) Then
                If CInt(codigoMunicipioEscola) = codigoMunicipio Then
                    Return "Escola privada do concelho"
                ElseIf CInt(codigoMunicipioEscola) <> codigoMunicipio Then
                    Return "Escola privada fora do concelho"
                End If
            End If
        End If
        ' Reached when neither table matched or the prefixes were not numeric.
        Return "Sem proveniência"
    End Function

	''' <summary>
	''' Returns the four-character municipality prefix of a public or private school as text, or "0"
	''' when neither table has the code; the public prefix is returned without a numeric check, the
	''' private one only when numeric.
	''' </summary>
	Public Shared Function RetornaMunicipioDaEscola(codigoEscolaMisi As Int32) As String
        Dim escolas As List(Of Escolas_Misi) = DALENSINOBASICO.DB.Select().From(Escolas_Misi.Schema).Where(Escolas_Misi.Columns.Cod_Escola).IsEqualTo(codigoEscolaMisi).ExecuteAsCollection(Of Escolas_MisiCollection)().ToList()
		Dim escolasPrivadas As List(Of EscolasPrivado_Misi) = DALENSINOBASICO.DB.Select().From(EscolasPrivado_Misi.Schema).Where(EscolasPrivado_Misi.Columns.Codigo).IsEqualTo(codigoEscolaMisi).ExecuteAsCollection(Of EscolasPrivado_MisiCollection)().ToList()
		If (escolas.Count > 0) Then
			' o código do município são os primeiros quatro digitos do código da freguesia
			Dim escola As Escolas_Misi = escolas(0)
			Dim codigoMunicipioEscola As String = escola.Freguesia.Substring(0, 4)
			Return codigoMunicipioEscola.ToString()
		ElseIf (escolasPrivadas.Count > 0) Then
			' o código do município são os primeiros quatro digitos do código da escola
			Dim escola As EscolasPrivado_Misi = escolasPrivadas(0)
			Dim codigoMunicipioEscola As String = escola.Codigo.Substring(0, 4)
			If IsNumeric(codigoMunicipioEscola) Then
				Return codigoMunicipioEscola.ToString()
			End If
		End If
		Return "0"
	End Function

	''' <summary>
	''' Sends each application in turn and returns the service message per identification number. A
	''' reply containing "supérflua" skips the application without recording it; a reply lacking
	''' both "sucesso" and "gravadas" (case-insensitive) triggers one more send, and the second
	''' reply is the one recorded.
	''' </summary>
	Public Shared Function EnviaCandidaturasV2(codigoMunicipio As Integer, codigoAgrupamento As Integer, lCandidaturas As List(Of CandidaturaCab), anoLetivo As Int32, userName As String, PBar As ProgrBar) As Dictionary(Of String, String)
        Dim retorno = New Dictionary(Of String, String)

        Dim total = lCandidaturas.Count
		' Each application adds 100/total percent to the progress text; with an empty list VB's /
		' gives infinity here without an error, and the loop never runs.
		Dim soma As Double = (100 / total)
		' The progress range runs from 1 to total+1, widened to 2 for a single item, and ind
		' starts at 1 and grows by one per application. Example: 4 applications give a range of 1
		' to 5 and texts of 25, 50, 75 and 100 percent.
		If Not PBar Is Nothing Then PBar.SetMinMaxProgressBar(1, If(total = 1, 2, total + 1))
		Dim ind As Int32 = 1
		Dim somPercent As Double = 0
        For Each candidaturaEnvio As CandidaturaCab In lCandidaturas
			somPercent = somPercent + soma
			If Not PBar Is Nothing Then PBar.ReportProgress(ind, "", "A processar " & Math.Round(somPercent, 2) & "% ...")
			ind += 1

			' envia a candidatura
            Dim response = EnviaCandidaturas(codigoMunicipio, anoLetivo, codigoAgrupamento, candidaturaEnvio, "/api/candidaturas/NovaCandidatura", userName)
			' The "supérflua" test is case-sensitive, while the success tests compare the
			' lowercased message.
			If response.Mensagem.Contains("supérflua") Then
                Continue For
            ElseIf Not response.Mensagem.ToLower().Contains("sucesso") AndAlso Not response.Mensagem.ToLower().Contains("gravadas") Then
                ''repete
                response = EnviaCandidaturas(codigoMunicipio, anoLetivo, codigoAgrupamento, candidaturaEnvio, "/api/candidaturas/NovaCandidatura", userName)
                If response.Mensagem.Contains("supérflua") Then Continue For
            End If
            ' Only the first reply per NumeroDeIdentificacao is kept, so applications sharing a
            ' number, including an empty one, share one entry.
            If Not retorno.ContainsKey(candidaturaEnvio.NumeroDeIdentificacao) Then retorno(candidaturaEnvio.NumeroDeIdentificacao) = response.Mensagem
        Next
        Return retorno
    End Function

    ''' <summary>
    ''' Executa as chamadas aos web services de envio e retorna mensagem de erro
    ''' </summary>
    ''' <param name="jSONCandidaturas"></param>
	''' <returns>response</returns>
	Public Shared Function EnviaCandidaturas(Of T)(codMunicipio As Integer, anoLetivo As Integer, CodigoAgrupamento As Integer, jSONCandidaturas As T, APIUrl As String, Optional username As String = "") As MyResponse
        ' Throws when the central service is not configured, before any request is built.
        If SharedFunctions.CentralNaoConfigurada() Then
            Throw New Exception("central de matricula não configurada.")
        End If
		' One POST per call to the central base URL plus APIUrl, with the common central headers,
		' the target AnoLetivo, the login, and the object serialised as JSON.
		Dim client As RestClient = New RestClient(SharedFunctions.GetUrlCentral())
		Dim restRequest As RestRequest = New RestRequest(APIUrl, Method.POST)
		restRequest.AddCentralHeaders()
		restRequest.AddHeader("AnoLetivo", anoLetivo.ToString())
		restRequest.AddHeader("loginInovar", username)
		restRequest.AddJsonBody(jSONCandidaturas)
		Dim response As IRestResponse = client.Execute(restRequest)
		Dim msgStr As String = response.Content
		' An empty body falls back to the HTTP status description, so callers still get text to
		' search when no body came back.
		If String.IsNullOrEmpty(response.Content) Then msgStr = response.StatusDescription
		Dim retorno As New MyResponse()
		retorno.Status = response.StatusCode
		retorno.Mensagem = msgStr
		Return retorno
	End Function

    ''' <summary>
    ''' Asks the central service to delete a continuation application identified by process number,
    ''' year, agrupamento and curricular year. The body is serialised with ServiceStack's ToJson and
    ''' posted with the central headers; the response is not read, so the method reports nothing
    ''' about the outcome.
    ''' </summary>
    Public Shared Sub ApagaCandidaturaDeContinuacao(ByVal numeroProcesso As Integer, ByVal anoLetivo As Integer, ByVal codigoAgrupamento As Integer, ByVal codigoMunicipio As Integer, ByVal anoCurricular As Integer, ByVal loginInovar As String)
        If SharedFunctions.CentralNaoConfigurada() Then
            Throw New Exception("Central de Matricula não configurada.")
        End If
        Dim apagaCandidatura = New ApagaCandidatura()
        apagaCandidatura.AnoCurricular = anoCurricular
        apagaCandidatura.AnoLetivo = anoLetivo
        apagaCandidatura.CodigoAgrupamento = codigoAgrupamento
        apagaCandidatura.Processo = numeroProcesso
        apagaCandidatura.LoginGalmelio = loginInovar
		Dim client As RestClient = New RestClient(SharedFunctions.GetUrlCentral() & "/api/candidaturas/ApagaCandidaturaDaEscola")
        Dim request As RestRequest = New RestRequest(Method.POST)
        Dim requestJSON = apagaCandidatura.ToJson()
        request.AddCentralHeaders()
        request.AddHeader("accept", "application/json")
		request.AddParameter("application/json", requestJSON, ParameterType.RequestBody)
		Dim response As IRestResponse = client.Execute(request)
	End Sub

	''' <summary>
	''' Posts a ready JSON string to the comparator endpoint and returns the raw response body.
	''' </summary>
	Public Shared Function EnviaPedidoComparador(codMunicipio As Integer, anoLetivo As Integer, CodigoAgrupamento As Integer, jSONPedido As String) As String
		If SharedFunctions.CentralNaoConfigurada() Then
			Throw New Exception("Central de Matricula não configurada.")
		End If
        Dim client = New RestClient(SharedFunctions.GetUrlCentral() & "/api/comparador/")
        Dim request As New RestRequest(Method.POST)
        request.AddCentralHeaders()
        request.AddHeader("accept", "application/json")
        request.AddParameter("application/json", jSONPedido, ParameterType.RequestBody)
        Dim response = client.Execute(request)
        Return response.Content
    End Function

	''' <summary>
	''' Cria uma lista de candidaturas manuais e prepara-as para submeter à central de matricula
	''' </summary>
	''' <param name="codMunicipio"></param>
	''' <param name="anoLetivo"></param>
	''' <param name="codigoAgrupamento"></param>
	''' <param name="codAno"></param>
	''' <returns>candidaturas , continuações de estudo</returns>
	Public Shared Function PreparaEEnviaCandidaturasManuaisParaEnvio(codMunicipio As Integer, anoLetivo As Integer, codigoAgrupamento As Int32, codAno As List(Of Int32)) As List(Of CandidaturaCab)
		' The applications come from daCandidaturasAlunos2 for the requested years.
		Dim candidaturas = daCandidaturasAlunos2(anoLetivo, codigoAgrupamento, codAno)
        ' Provenance is computed once from the agrupamento and set on every application of this
        ' call.
        Dim provenienciaAgrupamento As String = RetornaProveniencia(codMunicipio, codigoAgrupamento)
		For Each cand As CandidaturaCab In candidaturas
			cand.CodigoMunicipio = codMunicipio
			cand.Proveniencia = provenienciaAgrupamento
            cand.ImportadaDoPortal = False
			' Iterates over a separate list of preference numbers so lines can be removed from
			' LinhasCandidatura without disturbing the loop; each number is looked up again with
			' Find, which returns the first line holding it.
			Dim codigosInternosOpcoes As List(Of Int32) = (From x As CandidaturaLinha In cand.LinhasCandidatura Select x.OrdemPreferencia).ToList()
			For Each codigoInterno As Int32 In codigosInternosOpcoes
				Dim linha As CandidaturaLinha = cand.LinhasCandidatura.Find(Function(l) l.OrdemPreferencia = codigoInterno)
				linha.CriadaPelaCentral = False
				linha.CodigoMunicipio = codMunicipio
				If (linha Is Nothing) Then Continue For
				' A line with school code 0 and one specific school name gets a fixed code for
				' both school and agrupamento, so the check below keeps it.
				If (linha.CodigoEscola = 0 AndAlso linha.NomeEscola = "Escola Salesianos de Manique") Then
					linha.CodigoEscola = 1105158
					linha.CodigoAgrupamento = 1105158
				End If
				' Lines still without a school, or without a curricular year, are dropped; an
				' application can end up with no lines at all.
				If (linha.CodigoEscola = 0) Then
					cand.LinhasCandidatura.Remove(linha)
				ElseIf (linha.AnoCurricular = 0) Then
					cand.LinhasCandidatura.Remove(linha)
				End If
			Next
		Next
		Return candidaturas
	End Function

	''' <summary>
	''' Returns the process numbers of students who transit out of the highest requested year,
	''' handled only for 5, 9, 11 and 14; any other maximum gives an empty list. Level 14 reads
	''' secondary evaluations, the others read Matricula.TransitaExtenso for lcodAno.First().
	''' </summary>
	Public Shared Function daNumerosProcessoDeAlunosQueTransitaram(anoLetivo As Integer, ByVal lcodAno As List(Of Int32)) As List(Of Int32)
		Dim fkAno As Int32 = lcodAno.Max()
		Dim qMatAlunos As DataTable, lAlunosPK As List(Of Int32)
		If Not fkAno.IsIn(5, 9, 11, 14) Then Return New List(Of Int32)()
		Dim qMatOrigemAlunos As DataTable = New DataTable()
		If lcodAno.Max() = 14 Then
			qMatOrigemAlunos = DevolveMatriculasAlunosQueTransitamSecundario(anoLetivo)
		Else
			qMatOrigemAlunos = DevolveMatriculasAlunosQueTransitam(anoLetivo, lcodAno.First())
		End If
		lAlunosPK = qMatOrigemAlunos.Distinct(Matricula.Columns.Fk_Aluno)
		lAlunosPK.Add(-1)
		' Reuses the student query shape of TrataAlunos2, but only the NumeroProcesso column is
		' returned, deduplicated.
		qMatAlunos = DALIDENT.DB.Select(IdentAluno.Columns.Pk_IdentAluno, IdentAluno.Columns.Nome, IdentAluno.Columns.Residencia, IdentAluno.Columns.Id_Codigo_Postal, "Convert(varchar," & IdentAluno.Columns.Nascimento & ", 120) Nascimento", IdentAluno.Columns.Id_TipoDocIdent, IdentAluno.Columns.OutroDocIdent & " BI", IdentAluno.Columns.NFiscal & " NIF", IdentAluno.Columns.NumeroProcesso).From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(lAlunosPK).ExecuteDataSet().Tables(0)
        Return (qMatAlunos.Distinct(IdentAluno.Columns.NumeroProcesso))
    End Function

	''' <summary>
	''' Chooses the enrolment queries by the highest requested year and converts them with
	''' TrataAlunos2, first as non-repeating and then as repeating students. Example: {9} reads
	''' level-8 students who transit and level-9 students who don't; both get codAno 9, so their
	''' lines carry year 9 and course 276.
	''' </summary>
	Public Shared Function daCandidaturasAlunos2(anoLetivo As Integer, codAgrupamento As Int32, ByVal lcodAno As List(Of Int32)) As List(Of CandidaturaCab)
		Dim retorno As New List(Of CandidaturaCab)
		Dim qMatAlunos As DataTable = Nothing
		Dim qMatRepAlunos As DataTable = Nothing
		If lcodAno.Max() = 4 Then
			qMatAlunos = DevolveMatriculasPre(anoLetivo, lcodAno)
		ElseIf lcodAno.Max() = 5 Then
			qMatAlunos = DevolveMatriculasPrePara1Ciclo(anoLetivo, lcodAno)
		ElseIf lcodAno.Max() = 9 Or lcodAno.Max() = 11 Then
            qMatAlunos = DevolveMatriculas2Ciclo3Ciclo(anoLetivo, lcodAno.First())
            qMatRepAlunos = DevolveMatriculas2Ciclo3CicloRep(anoLetivo, lcodAno.First())
		ElseIf lcodAno.Max() = 14 Then
			' For 14 only the repeating list is filled, so the first TrataAlunos2 call receives an
			' empty table.
			qMatRepAlunos = DevolveMatriculasSecundarioRep(anoLetivo)
		End If
		' Missing tables become empty ones so TrataAlunos2 returns at once for them.
		If qMatAlunos Is Nothing Then qMatAlunos = New DataTable()
		If qMatRepAlunos Is Nothing Then qMatRepAlunos = New DataTable()
		' The school map is built once and shared by both TrataAlunos2 calls.
		Dim dicEscolasMisi As Dictionary(Of Int32, Escolas_Misi) = RetornaEscolasMisiDoAgrupamento()
        retorno.AddRange(TrataAlunos2(qMatAlunos, False, anoLetivo, codAgrupamento, lcodAno.Min(), dicEscolasMisi))
        ' Students in the second list are marked repeating unless the highest year is 4, a case in
        ' which that list is empty.
        retorno.AddRange(TrataAlunos2(qMatRepAlunos, Not CBool(lcodAno.Max() = 4), anoLetivo, codAgrupamento, lcodAno.Min(), dicEscolasMisi))
        Return (retorno)
    End Function

    ''' <summary>
    ''' Este método devolve os alunos matriculados nos anos indicados
    ''' </summary>
    Private Shared Function DevolveMatriculasPre(anoLetivo As Integer, lCodAno As List(Of Integer)) As DataTable
		' Enrolments of anoLetivo at the levels in lCodAno with Fk_SituacaoDaMatricula 1, one row
		' per distinct column set, with the course internal code and the Turma school aliased
		' PKESCOLA as TrataAlunos2 reads them.
		Return DALENSINOBASICO.DB.Select("distinct " & Matricula.Columns.Pk_Matricula, Matricula.Columns.Fk_Aluno, Matricula.Columns.Fk_Turma, Matricula.Columns.Fk_Nivel, Matricula.Columns.Cei, Matricula.Columns.ReduzTurma, Curso.Columns.Codigo_Interno, Turma.Fk_EscolaColumn.QualifiedName & " PKESCOLA", Matricula.Columns.Fk_EncarregadoEducacao).From(Matricula.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Matricula.Fk_TurmaColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).And(Matricula.Columns.Fk_Nivel).In(lCodAno).And(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(1).ExecuteDataSet().Tables(0)
    End Function

    ''' <summary>
    ''' Este método devolve os alunos pré-escolares matriculados que irão prosseguir para o 1.º ciclo
    ''' </summary>
    ''' <param name="anoLetivo"></param>
    ''' <param name="lCodAno"></param>
    ''' <returns></returns>
    Private Shared Function DevolveMatriculasPrePara1Ciclo(anoLetivo As Integer, lCodAno As List(Of Integer)) As DataTable
        ' Same query as DevolveMatriculasPre but with levels 1 to 4 written into the filter, so
        ' lCodAno does not narrow it.
        Return _
            DALENSINOBASICO.DB.Select("distinct " & Matricula.Columns.Pk_Matricula,
                Matricula.Columns.Fk_Aluno, Matricula.Columns.Fk_Turma, Matricula.Columns.Fk_Nivel,
                Matricula.Columns.Cei, Matricula.Columns.ReduzTurma, Curso.Columns.Codigo_Interno,
                Turma.Fk_EscolaColumn.QualifiedName & " PKESCOLA", Matricula.Columns.Fk_EncarregadoEducacao).From(
                Matricula.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Matricula.Fk_TurmaColumn).InnerJoin(
                MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(
                Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).InnerJoin(Turma.Pk_TurmaColumn,
                Matricula.Fk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).And(
                Matricula.Columns.Fk_Nivel).In(1, 2, 3, 4).And(
                Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(1).ExecuteDataSet().Tables(0)
    End Function


    ''' <summary>
    ''' Enrolments at exactly codAno whose TransitaExtenso is Transita or Aprovado.
    ''' </summary>
    Private Shared Function DevolveMatriculasAlunosQueTransitam(anoLetivo As Integer, codAno As Integer) As DataTable
		Return _
			DALENSINOBASICO.DB.Select("distinct " & Matricula.Columns.Pk_Matricula,
				Matricula.Columns.Fk_Aluno, Matricula.Columns.Fk_Turma, Matricula.Columns.Fk_Nivel,
				Matricula.Columns.Cei, Matricula.Columns.ReduzTurma, Curso.Columns.Codigo_Interno,
				Turma.Fk_EscolaColumn.QualifiedName & " PKESCOLA", Matricula.Columns.Fk_EncarregadoEducacao).From(
				Matricula.Schema).
				InnerJoin(OfertaCurricular.Fk_TurmaColumn, Matricula.Fk_TurmaColumn).
				InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
				InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
				InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).
				And(Matricula.Columns.Fk_Nivel).IsEqualTo(codAno).And(Matricula.Columns.TransitaExtenso).In("Transita", "Aprovado").
				And(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(1).ExecuteDataSet().Tables(0)
	End Function

    ''' <summary>
    ''' Secondary version: level-14 enrolments whose evaluation description is Progride or Aprovado,
    ''' reached through AvaliacaoMatriculaTurma and TipoAvaliacaoSecundario; distinct keeps one row
    ''' per enrolment even when several evaluations match.
    ''' </summary>
    Private Shared Function DevolveMatriculasAlunosQueTransitamSecundario(anoLetivo As Integer) As DataTable
		Return _
			DALENSINOBASICO.DB.Select("distinct " & Matricula.Columns.Pk_Matricula,
				Matricula.Columns.Fk_Aluno, Matricula.Columns.Fk_Turma, Matricula.Columns.Fk_Nivel,
				Matricula.Columns.Cei, Matricula.Columns.ReduzTurma, Curso.Columns.Codigo_Interno,
				Turma.Fk_EscolaColumn.QualifiedName & " PKESCOLA", Matricula.Columns.Fk_EncarregadoEducacao).From(
				Matricula.Schema).
				InnerJoin(OfertaCurricular.Fk_TurmaColumn, Matricula.Fk_TurmaColumn).
				InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
				InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
				InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
				InnerJoin(AvaliacaoMatriculaTurma.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
				InnerJoin(TipoAvaliacaoSecundario.Pk_TipoAvaliacaoSecundarioColumn, AvaliacaoMatriculaTurma.Fk_AvaliacaoMatriculaColumn).Where(
				Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).
				And(Matricula.Columns.Fk_Nivel).In(14).
				And(TipoAvaliacaoSecundario.Columns.Descricao).In("Progride", "Aprovado").And(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(
				1).ExecuteDataSet().Tables(0)
	End Function

    ''' <summary>
    ''' Takes the level below codAno: for codAno 9 it reads level-8 students who transit, who then
    ''' apply for year 9.
    ''' </summary>
    Private Shared Function DevolveMatriculas2Ciclo3Ciclo(anoLetivo As Integer, codAno As Integer) As DataTable
		Return _
			DALENSINOBASICO.DB.Select("distinct " & Matricula.Columns.Pk_Matricula,
				Matricula.Columns.Fk_Aluno, Matricula.Columns.Fk_Turma, Matricula.Columns.Fk_Nivel,
				Matricula.Columns.Cei, Matricula.Columns.ReduzTurma, Curso.Columns.Codigo_Interno,
				Turma.Fk_EscolaColumn.QualifiedName & " PKESCOLA", Matricula.Columns.Fk_EncarregadoEducacao).From(
				Matricula.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Matricula.Fk_TurmaColumn).InnerJoin(
				MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(
				Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).InnerJoin(Turma.Pk_TurmaColumn,
				Matricula.Fk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).And(
				Matricula.Columns.Fk_Nivel).IsEqualTo(codAno - 1).And(Matricula.Columns.TransitaExtenso).In("Transita",
				"Aprovado").And(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(1).ExecuteDataSet().Tables(0)
	End Function

    ''' <summary>
    ''' Devolve as matrículas dos alunos que não transitaram no ano indicado.
    ''' </summary>
    ''' <param name="anoLetivo">O ano letivo.</param>
    ''' <returns>Datatable o resultado da computação.</returns>
    Private Shared Function DevolveMatriculas2Ciclo3CicloRep(anoLetivo As Integer, codAno As Integer) As DataTable
        ' Repeaters stay at codAno itself, with situations 1, 4 and 6. AndExpression opens a
        ' grouped condition so the NOT IN and IS NULL tests are joined with Or, which also lets
        ' rows with no recorded outcome through.
        Return _
            DALENSINOBASICO.DB.Select("distinct " & Matricula.Columns.Pk_Matricula,
                Matricula.Columns.Fk_Aluno, Matricula.Columns.Fk_Turma, Matricula.Columns.Fk_Nivel,
                Matricula.Columns.Cei, Matricula.Columns.ReduzTurma, Curso.Columns.Codigo_Interno,
                Turma.Fk_EscolaColumn.QualifiedName & " PKESCOLA", Matricula.Columns.Fk_EncarregadoEducacao).From(
                Matricula.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Matricula.Fk_TurmaColumn).InnerJoin(
                MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(
                Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).InnerJoin(Turma.Pk_TurmaColumn,
                Matricula.Fk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).And(
                Matricula.Columns.Fk_Nivel).In(codAno).And(
                Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 4, 6).AndExpression(Matricula.Columns.TransitaExtenso
                ).NotIn("Transita",
                "Aprovado").Or(Matricula.Columns.TransitaExtenso).IsNull().ExecuteDataSet().Tables(0)
    End Function


	''' <summary>
	''' Devolve as matrículas dos alunos do secundário que não progridem.
	''' </summary>
	''' <param name="anoLetivo">O ano letivo.</param>
	''' <returns>Datatable o resultado da computação.</returns>
	Private Shared Function DevolveMatriculasSecundarioRep(anoLetivo As Integer) As DataTable
        ' Level-14 students with situation 1, 4 or 6 whose evaluation description is not Progride
        ' or Aprovado, or is empty, grouped the same way as the basic-education repeaters.
        Return _
            DALENSINOBASICO.DB.Select("distinct " & Matricula.Columns.Pk_Matricula,
                Matricula.Columns.Fk_Aluno, Matricula.Columns.Fk_Turma, Matricula.Columns.Fk_Nivel,
                Matricula.Columns.Cei, Matricula.Columns.ReduzTurma, Curso.Columns.Codigo_Interno,
                Turma.Fk_EscolaColumn.QualifiedName & " PKESCOLA", Matricula.Columns.Fk_EncarregadoEducacao).From(
                Matricula.Schema).
                InnerJoin(OfertaCurricular.Fk_TurmaColumn, Matricula.Fk_TurmaColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
                InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
                InnerJoin(AvaliacaoMatriculaTurma.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                InnerJoin(TipoAvaliacaoSecundario.Pk_TipoAvaliacaoSecundarioColumn, AvaliacaoMatriculaTurma.Fk_AvaliacaoMatriculaColumn).Where(
                Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).
                And(Matricula.Columns.Fk_Nivel).In(14).And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 4, 6).AndExpression(
                TipoAvaliacaoSecundario.Columns.Descricao).NotIn("Progride", "Aprovado").Or(TipoAvaliacaoSecundario.Columns.Descricao).IsNull().
                ExecuteDataSet().Tables(0)
    End Function

    ''' <summary>
    ''' Uploads a zip as the multipart file "zipper.zip" with the curricular year in a header; the
    ''' response is not read.
    ''' </summary>
    Public Shared Sub EnviaFicheiro(anoCurricular As Integer, ficheirosZip As Byte())
        If SharedFunctions.CentralNaoConfigurada() Then
            Throw New Exception("central de matricula não configurada.")
        End If

        Dim client As RestClient = New RestClient(SharedFunctions.GetUrlCentral())
        Dim restRequest As RestRequest = New RestRequest("/api/candidaturas/SendFiles", Method.POST)
        restRequest.AddCentralHeaders()
        restRequest.AddHeader("AnoCurricular", anoCurricular.ToString())
        restRequest.AddFileBytes("zipper.zip", ficheirosZip, "zipper.zip", "application/x-gzip")
        Dim response As IRestResponse = client.Execute(restRequest)
    End Sub
End Class

''Deve ser semelhante ao record devolvido pelo RestServices.CandidaturaService.ServiceCandidaturas
Public Class MyResponse
    ''' <summary>
    ''' HTTP status of the central reply, filled by EnviaCandidaturas.
    ''' </summary>
    Public Property Status As System.Net.HttpStatusCode
    ''' <summary>
    ''' Response body, or the status description when the body is empty; EnviaCandidaturasV2
    ''' searches this text for its result words.
    ''' </summary>
    Public Property Mensagem As String
End Class
End Namespace
