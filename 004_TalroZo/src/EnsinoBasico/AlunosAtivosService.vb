' Builds active-student reports: students who are 18 or about to turn 18, students whose identity
' document has expired or expires within a month, and a contact list. It also provides yes/no
' checks for one student and for any adult. Most public methods start from active enrolments
' filtered by situation codes. These come from MatriculasNovoLayoutService and, when
' temProfissional or temRecorrente is set, also from the Profissional and Recorrente services.
' Student and guardian rows are then fetched in batches of 2000 keys through IN queries and
' matched to each enrolment by key with DataTable.Select. No state is kept between calls; every
' method is Shared.
Imports System.Collections.Generic
Imports Dto = InovarDal.DALIDENT
Imports System.Security
Imports System.Data.SqlClient
Imports System.Linq
Imports SubSonic.Extensions
Imports System.Web
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.StringExt
Imports MilaLia.Core.Shared
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions.Dates

Namespace EnsinoBasico
Public Class AlunosAtivosService

    ''' <summary>
    ''' Returns one row per basic-education enrolment in situation 2, 3, 10 or 11 whose student is
    ''' 18 or turns 18 within diasParaAniv days. Each row carries class, guardian flag and a
    ''' Situacao text. The Profissional and Recorrente lists are appended when requested, and
    ''' everything is sorted by year key, class and name. A student with several matching enrolments
    ''' appears once per enrolment.
    ''' </summary>
    Public Shared Function DaAlunosMaioresIdade(
                                           temProfissional As Boolean,
                                           temRecorrente As Boolean,
                                           anoLetivo As Integer) As List(Of DALDTOs.DTOAlunosAtivosCC)
        Dim utilb As New GLOBAL_.UtilService()
        Dim matbs = New MatriculasNovoLayoutService
        Dim matricAtivasEB = matbs.DaTodasAsMatriculasAtivas(anoLetivo, New Integer() {2, 3, 10, 11})

        ' Distinct keys keep the IN lists of the batched query short; repeated keys would not
        ' change which students come back.
        Dim lstPkAlunos As List(Of Integer) = matricAtivasEB.Select(Function(x) x.Fk_Aluno).Distinct.ToList()

        Dim diasParaAniv As Integer = 30
        ' Example: run on 2024-03-10 with 30 days, the cutoff is 2006-03-10 plus 30 days, which is
        ' 2006-04-09. A student born 2006-04-01 is returned and one born 2006-04-15 is not.
        Dim dtsAlunos18Anos = DaAlunos18AnosOuPrestesAFazer(lstPkAlunos, diasParaAniv)

        ' Narrows enrolments to the students the birth-date query returned.
        ' DaAlunos18AnosOuPrestes adds its columns even when no keys are given, so this Distinct
        ' by key column still works on an empty result.
        lstPkAlunos = dtsAlunos18Anos.Distinct(Dto.IdentAluno.Columns.Pk_IdentAluno)
        Dim matricAtivasEBMaiores = matricAtivasEB.Where(Function(x) x.Fk_Aluno.IsIn(lstPkAlunos.ToArray)).ToList


        Dim lstAnos = matricAtivasEBMaiores.Select(Function(x) x.Fk_Ano).Distinct.ToList()
        Dim NomeAnoesEscolares = utilb.DaListaNomeAnoEscolar(lstAnos)

        ' Guardian keys are not made distinct; DaDadosEncarregadoEducacao writes by key, so
        ' repeats only lengthen the IN list.
        Dim lstEE = matricAtivasEBMaiores.Select(Function(x) x.FK_EncarregadoEducacao).ToList()

        Dim matbbs = New MatriculaService
        Dim dictEbss = DaDadosEncarregadoEducacao(lstEE)

        Dim hoje = Now
        Dim LimiteFuturo = Date.Now.AddDays(diasParaAniv)

        Dim lstAlunosAtivosCC As New List(Of DALDTOs.DTOAlunosAtivosCC)
        For Each matric In matricAtivasEBMaiores

            Dim matricc = matric
            ' An enrolment whose student was not returned by the birth-date query is skipped
            ' rather than added as an empty row.
            Dim butdEBss = dtsAlunos18Anos.Select("Pk_IdentAluno = " & matricc.Fk_Aluno)

            If butdEBss.Length = 0 Then
                Continue For
            End If


            Dim dataNasc = butdEBss(0).Try(Dto.IdentAluno.Columns.Nascimento, New DateTime(1900, 1, 1))

            ' This applies the same cutoff as the query, so a student whose 18th birthday falls
            ' within diasParaAniv days is kept even across a change of calendar year.
            If dataNasc.Date > Now.AddYears(-18).AddDays(diasParaAniv).Date Then
                Continue For
            End If

            Dim dtoAluno As New DALDTOs.DTOAlunosAtivosCC()
            dtoAluno.Nome = butdEBss(0).Try("Nome", "")
            dtoAluno.Processo = butdEBss(0).Try("NumeroProcesso", 0).ToString()
            dtoAluno.DataNascimento = butdEBss(0).Try(Dto.IdentAluno.Columns.Nascimento, New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded

            ' Turma and FKAno stay unset when the year key has no name entry, which changes where
            ' the row lands in the final sort.
            If NomeAnoesEscolares.ContainsKey(matricc.Fk_Ano) Then
                Dim nomeAno = NomeAnoesEscolares(matricc.Fk_Ano)
                dtoAluno.Turma = nomeAno.NomeAbreviadoParaTurma & " - " & matric.Designacao
                dtoAluno.FKAno = matricc.Fk_Ano
            End If

            If dictEbss.ContainsKey(matricc.FK_EncarregadoEducacao) Then
                ' EE is Sim only when the guardian's Tipo equals 9. A guardian missing from the
                ' dictionary leaves EE unset instead of Não.
                dtoAluno.EE = If(dictEbss(matricc.FK_EncarregadoEducacao) = 9, "Sim", "Não")
            End If

            Dim idadeAtual = New GLOBAL_.UtilService().CalculaIdade(dataNasc, hoje)


            ' Adults get a fixed text; minors get a countdown to their 18th birthday, computed
            ' below.
            If idadeAtual >= 18 Then
                dtoAluno.Situacao = "Maior de idade"
            Else


                ' This is the 18th birthday. Feb 29 in a non-leap year throws in
                ' the DateTime constructor, so it falls back to Feb 28.
                Dim niver As DateTime = New DateTime(1900, 1, 1).Date
                If dataNasc.Month = 2 Then
                    If dataNasc.Day = 29 Then
                        Try
                            niver = New DateTime(dataNasc.Year + 18, dataNasc.Month, dataNasc.Day)
                        Catch ex As Exception
                            ' Example: a student born 2008-02-29 has no 29 February in 2026, so
                            ' niver becomes 2026-02-28.
                            niver = New DateTime(dataNasc.Year + 18, dataNasc.Month, 28)
                        End Try
                    Else
                        niver = New DateTime(dataNasc.Year + 18, dataNasc.Month, dataNasc.Day)
                    End If
                Else
                    niver = New DateTime(dataNasc.Year + 18, dataNasc.Month, dataNasc.Day)
                End If

                If niver.Year = 1900 Then
                    Continue For
                Else
                    ' Counts whole days from today's date to the birthday. On 2024-03-10 a
                    ' birthday on 2024-03-25 gives 15 and the text Maior de idade em 15 dia(s).
                    ' Outside 1 to 30 days Situacao stays unset, yet the row is still added below.
                    Dim dias As Long = DateAndTime.DateDiff(DateInterval.Day, Now.Date, niver)
                    If dias > 0 AndAlso dias <= 30 Then
                        dtoAluno.Situacao = "Maior de idade em {0} dia(s)".FormatWith(dias)
                    End If
                End If
            End If


            lstAlunosAtivosCC.Add(dtoAluno)
        Next

        ' These services return finished DTOs, so their rows skip the filtering and formatting
        ' above and only take part in the final sort.
        If temProfissional Then
            lstAlunosAtivosCC.AddRange(GLOBAL_.Profissional.ProfissionalMatriculaService.DaAlunosMaiores18Ano(anoLetivo))
        End If

        If temRecorrente Then
            lstAlunosAtivosCC.AddRange(GLOBAL_.Recorrente.RecorrenteMatriculaService.DaAlunosMaiores18Ano(anoLetivo))
        End If
        Return lstAlunosAtivosCC.OrderBy(Function(x) x.FKAno).ThenBy(Function(x) x.Turma).ThenBy(Function(x) x.Nome).ToList
    End Function

    ''' <summary>
    ''' Lists enrolments in situation 2, 3, 7, 10 or 11 from all requested sources whose student's
    ''' identity document has already expired or expires within one month. Each row carries document
    ''' type, expiry date and a Situacao text, sorted by year key, class and name.
    ''' </summary>
    Public Shared Function DaAlunosAtivosCC(
                                           temProfissional As Boolean,
                                           temRecorrente As Boolean,
                                           anoLetivo As Integer) As List(Of DALDTOs.DTOAlunosAtivosCC)
        Dim utilb As New GLOBAL_.UtilService()
        Dim matricAtivasEB = DaMatriculasAtivas(temProfissional, temRecorrente, anoLetivo, New Integer() {2, 3, 7, 10, 11})

        Dim dtAlunosEB = DaAlunosCC(matricAtivasEB.Select(Function(x) x.Fk_Aluno).Distinct.ToList())
        Dim lstAnos = matricAtivasEB.Select(Function(x) x.Fk_Ano).Distinct.ToList()
        Dim NomeAnoesEscolares = utilb.DaListaNomeAnoEscolar(lstAnos)
        Dim lstAlunosAtivosCC As New List(Of DALDTOs.DTOAlunosAtivosCC)

        For Each matric In matricAtivasEB

            Dim matricc = matric
            Dim dtbusDTEBs = dtAlunosEB.Select("Pk_IdentAluno = " & matricc.Fk_Aluno)
            If dtbusDTEBs.Length = 0 Then
                Continue For
            End If

            Dim dtValidade = dtbusDTEBs(0).Try("ValidadeDocIdent", New DateTime(1900, 1, 1))
            ' The 1900-01-01 default marks a missing expiry date, so such students are left out
            ' rather than shown as expired. Dates more than one month ahead are dropped too.
            If dtValidade = New DateTime(1900, 1, 1) Then
                Continue For
            ElseIf dtValidade > Now.AddMonths(1) Then
                Continue For
            End If

            Dim Situacao = "Caducou"
            If dtValidade > Now Then
                ' DateDiff truncates to whole days, so the +1 makes a document expiring later
                ' today read 1 day instead of 0. An expiry 2.5 days ahead gives 2 + 1 = 3.
                Situacao = "Vai caducar em {0} dia(s)".FormatWith(DateAndTime.DateDiff(DateInterval.Day, Now, dtValidade) + 1)
            End If

            Dim dtoAluno As New DALDTOs.DTOAlunosAtivosCC()
            dtoAluno.Nome = dtbusDTEBs(0).Try("Nome", "")
            dtoAluno.Processo = dtbusDTEBs(0).Try("NumeroProcesso", 0).ToString()

            Dim TpDoc = dtbusDTEBs(0).Try("Id_TipoDocIdent", 0)

            dtoAluno.Documento = utilb.DaTipoIdentificacao(TpDoc, False)
            dtoAluno.Validade = dtValidade.To_ddmmyyyy_ZeroPadded
            dtoAluno.Situacao = Situacao
            If NomeAnoesEscolares.ContainsKey(matricc.Fk_Ano) Then
                Dim nomeAno = NomeAnoesEscolares(matricc.Fk_Ano)
                dtoAluno.Turma = nomeAno.NomeAbreviadoParaTurma & " - " & matric.Designacao
                dtoAluno.FKAno = matricc.Fk_Ano
            End If

            lstAlunosAtivosCC.Add(dtoAluno)

        Next

        Return lstAlunosAtivosCC.OrderBy(Function(x) x.FKAno).ThenBy(Function(x) x.Turma).ThenBy(Function(x) x.Nome).ToList
    End Function

    ''' <summary>
    ''' Finds the student key by process number, then reports whether that student has an enrolment
    ''' in situation 2 or 3 in any requested source. A key of 0 is treated as no student and returns
    ''' False without checking enrolments.
    ''' </summary>
    Public Shared Function VerificaSeAlunoAtivo(Processo As Integer, temProfissional As Boolean, temRecorrente As Boolean, anoLetivo As Integer) As Boolean


        Dim pkAluno As Integer = Dto.DB.Select(Dto.IdentAluno.Columns.Pk_IdentAluno).From(Dto.IdentAluno.Schema).Where(Dto.IdentAluno.Columns.NumeroProcesso).IsEqualTo(Processo).ExecuteDataSet.Tables(0).FirstCell(0)

        If pkAluno = 0 Then
            Return False
        End If
        Return MatriculaAlunoAtiva(pkAluno, temProfissional, temRecorrente, anoLetivo, New Integer() {2, 3})
    End Function

    ''' <summary>
    ''' Builds a contact row (name, tax number, process, key, email, source app, guardian key) for
    ''' each enrolment in situation 2 or 3 across the requested sources. The list is not sorted.
    ''' Basic-education rows come first, then Profissional, then Recorrente, in the order
    ''' DaMatriculasAtivas concatenates them.
    ''' </summary>
    Public Shared Function DaAlunosAtivosBrivoza(
                                       temProfissional As Boolean,
                                       temRecorrente As Boolean,
                                       anoLetivo As Integer) As List(Of DALDTOs.DTOAlunosAtivosBrivoza)

        Dim matricAtivasEB = DaMatriculasAtivas(temProfissional, temRecorrente, anoLetivo, New Integer() {2, 3})
        Dim dtAlunosEB = DaAlunos(matricAtivasEB.Select(Function(x) x.Fk_Aluno).Distinct.ToList())
        Dim lstAlunosAtivosCV As New List(Of DALDTOs.DTOAlunosAtivosBrivoza)
        For Each matric In matricAtivasEB

            Dim matricc = matric
            Dim dtbusDTEBs = dtAlunosEB.Select("Pk_IdentAluno = " & matricc.Fk_Aluno)
            If dtbusDTEBs.Length = 0 Then
                Continue For
            End If
            Dim dtoAluno As New DALDTOs.DTOAlunosAtivosBrivoza()
            dtoAluno.Nome = dtbusDTEBs(0).Try("Nome", "")
            ' A missing tax number becomes the text 0 rather than an empty string.
            dtoAluno.NIF = dtbusDTEBs(0).Try("NFiscal", 0).ToString()
            dtoAluno.Processo = dtbusDTEBs(0).Try("NumeroProcesso", 0)
            dtoAluno.PkAluno = dtbusDTEBs(0).Try("Pk_IdentAluno", 0)
            dtoAluno.Email = dtbusDTEBs(0).Try("Email", "")
            ' AppOrigem is the value DaEmailTelemovelEncarregadoEducacao switches on when it is
            ' later given this guardian key.
            dtoAluno.ApplicacaoOrigem = matric.AppOrigem
            dtoAluno.Fk_encarregadoEducaco = matric.FK_EncarregadoEducacao
            lstAlunosAtivosCV.Add(dtoAluno)
        Next
        Return lstAlunosAtivosCV

    End Function

    ''' <summary>
    ''' Concatenates active enrolments for the given situations: basic education always, then
    ''' Profissional and Recorrente when flagged. No deduplication is done, so a student enrolled in
    ''' two sources appears twice.
    ''' </summary>
    Private Shared Function DaMatriculasAtivas(temProfissional As Boolean, temRecorrente As Boolean, anoLetivo As Integer, sitMatricula As IEnumerable(Of Integer)) As List(Of DALDTOs.DTOMatriculasAtivas)

        Dim matricAtivas As New List(Of DALDTOs.DTOMatriculasAtivas)()
        Dim matbs = New MatriculasNovoLayoutService
        matricAtivas.AddRange(matbs.DaTodasAsMatriculasAtivas(anoLetivo, sitMatricula))

        If temProfissional Then
            matricAtivas.AddRange(GLOBAL_.Profissional.ProfissionalMatriculaService.DaTodasAsMatriculasAtivas(anoLetivo, sitMatricula))
        End If

        If temRecorrente Then
            matricAtivas.AddRange(GLOBAL_.Recorrente.RecorrenteMatriculaService.DaTodasAsMatriculasAtivas(anoLetivo, sitMatricula))
        End If
        Return matricAtivas
    End Function

    ''' <summary>
    ''' Checks sources in the same order as DaMatriculasAtivas and returns True at the first one
    ''' with an active enrolment, so later services are not queried.
    ''' </summary>
    Private Shared Function MatriculaAlunoAtiva(FkAluno As Integer, temProfissional As Boolean, temRecorrente As Boolean, anoLetivo As Integer, sitMatricula As IEnumerable(Of Integer)) As Boolean
        Dim matbs = New MatriculasNovoLayoutService
        If matbs.MatriculaAtiva(anoLetivo, FkAluno, sitMatricula) Then
            Return True
        End If

        If temProfissional Then
            If GLOBAL_.Profissional.ProfissionalMatriculaService.MatriculaAtiva(anoLetivo, FkAluno, sitMatricula) Then
                Return True
            End If
        End If

        If temRecorrente Then
            If GLOBAL_.Recorrente.RecorrenteMatriculaService.MatriculaAtiva(anoLetivo, FkAluno, sitMatricula) Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Routes by source app. Recorrente and Profissional use their own services; any other value
    ''' goes to the private one-argument overload below, chosen by overload resolution, not by
    ''' recursion. The tuple holds email, then mobile.
    ''' </summary>
    Public Shared Function DaEmailTelemovelEncarregadoEducacao(pkEncaEducacao As Integer, ApplicacaoOrigem As AppItem) As Tuple(Of String, String)

        If ApplicacaoOrigem = AppItem.Recorrente Then
            Return GLOBAL_.Recorrente.RecorrenteMatriculaService.DaEmailTelemovelEncarregadoEducacao(pkEncaEducacao)
        ElseIf ApplicacaoOrigem = AppItem.Profissional Then
            Return GLOBAL_.Profissional.ProfissionalMatriculaService.DaEmailTelemovelEncarregadoEducacao(pkEncaEducacao)
        Else
            Return DaEmailTelemovelEncarregadoEducacao(pkEncaEducacao)
        End If

    End Function

#Region "PRIVATE"

    ''' <summary>
    ''' Fetches identity-document fields for the given student keys in batches of 2000, each batch
    ''' its own IN query, and merges them into one table. The first Merge gives the empty table its
    ''' columns. With no keys no query runs and the table has no columns; the caller then has no
    ''' enrolments to loop over, so no row filter runs on it.
    ''' </summary>
    Private Shared Function DaAlunosCC(PKSAlunos As List(Of Integer)) As DataTable
        Dim dtAlunos As New DataTable()
        Dim utb = New GLOBAL_.UtilService
        For Each listaPKTmp As List(Of Integer) In utb.GetSplittedList(PKSAlunos, 2000)
            Dim sqlb2 As String = Dto.DB.Select(Dto.IdentAluno.Columns.Pk_IdentAluno, Dto.IdentAluno.Columns.Nome, Dto.IdentAluno.Columns.NumeroProcesso, Dto.IdentAluno.Columns.Id_TipoDocIdent, Dto.IdentAluno.Columns.ValidadeDocIdent).From(Dto.IdentAluno.Schema).BuildSqlStatement()
            sqlb2 += " Where " & Dto.IdentAluno.Columns.Pk_IdentAluno & " IN " & GLOBAL_.UtilService.BuildIN(listaPKTmp, "")
            dtAlunos.Merge(Q(BdItem.GalmelioDados, sqlb2, EmptyParam))
        Next
        Return dtAlunos
    End Function

    Private Shared Function DaAlunos18AnosOuPrestesAFazer(pksAlunos As List(Of Integer), dias As Integer) As DataTable
        ' The cutoff is exactly 18 years before now plus dias, so it moves every day, unlike the
        ' year-end cutoff of DaAlunos18Anos.
        Return DaAlunos18AnosOuPrestes(pksAlunos, Now.AddYears(-18).AddDays(dias))
    End Function

    Private Shared Function DaAlunos18Anos(pksAlunos As List(Of Integer)) As DataTable
        ' The cutoff is 31 December eighteen years back. In 2024 it is 2006-12-31, so anyone born
        ' on or before that day matches, whatever the month of the birthday.
        Return DaAlunos18AnosOuPrestes(pksAlunos, New DateTime(Now.Year - 18, 12, 31))
    End Function

    ''' <summary>
    ''' Returns key, name, process number and birth date for the given students born on or before
    ''' ano. It queries in batches of 2000 keys and passes the date as a parameter without its time
    ''' part. Rows with a null birth date fail the SQL comparison and are not returned.
    ''' </summary>
    Private Shared Function DaAlunos18AnosOuPrestes(pksAlunos As List(Of Integer), ano As DateTime) As DataTable
        Dim dtAlunos As New DataTable()
        Dim utb = New GLOBAL_.UtilService
        Dim entrouNoFor = False
        For Each listaPKTmp As List(Of Integer) In utb.GetSplittedList(pksAlunos, 2000)
            Dim sqlb2 As String = Dto.DB.Select(Dto.IdentAluno.Columns.Pk_IdentAluno, Dto.IdentAluno.Columns.Nome, Dto.IdentAluno.Columns.NumeroProcesso, Dto.IdentAluno.Columns.Nascimento).From(Dto.IdentAluno.Schema).BuildSqlStatement()
            sqlb2 += " Where " & Dto.IdentAluno.Columns.Pk_IdentAluno & " IN " & GLOBAL_.UtilService.BuildIN(listaPKTmp, "")
            sqlb2 += " AND " & Dto.IdentAluno.Columns.Nascimento & "<= @ano"

            dtAlunos.Merge(Q(BdItem.GalmelioDados, sqlb2,
                             Parameter("ano", ano.Date)
                             ))
            entrouNoFor = True
        Next
        ' With an empty key list no query runs, so the columns are added by hand. This way,
        ' Distinct by key column and DataTable.Select still work on the empty result.
        If entrouNoFor = False Then
            dtAlunos.Columns.Add("Pk_IdentAluno", GetType(Integer))
            dtAlunos.Columns.Add("Nome", GetType(String))
            dtAlunos.Columns.Add("NumeroProcesso", GetType(Integer))
            dtAlunos.Columns.Add("Nascimento", GetType(DateTime))
        End If

        Return dtAlunos
    End Function

    ''' <summary>
    ''' Same batching as DaAlunosCC, but with tax number and email columns for the contact list.
    ''' </summary>
    Private Shared Function DaAlunos(PKSAlunos As List(Of Integer)) As DataTable
        Dim dtAlunos As New DataTable()
        Dim utb = New GLOBAL_.UtilService
        For Each listaPKTmp As List(Of Integer) In utb.GetSplittedList(PKSAlunos, 2000)
            Dim sqlb2 As String = Dto.DB.Select(Dto.IdentAluno.Columns.Pk_IdentAluno, Dto.IdentAluno.Columns.Nome, Dto.IdentAluno.Columns.NumeroProcesso, Dto.IdentAluno.Columns.NFiscal, Dto.IdentAluno.Columns.Email).From(Dto.IdentAluno.Schema).BuildSqlStatement()
            sqlb2 += " Where " & Dto.IdentAluno.Columns.Pk_IdentAluno & " IN " & GLOBAL_.UtilService.BuildIN(listaPKTmp, "")

            dtAlunos.Merge(Q(BdItem.GalmelioDados, sqlb2, EmptyParam))
        Next
        Return dtAlunos
    End Function

    Private Shared Function DaEmailTelemovelEncarregadoEducacao(pkEncaEducacao As Integer) As Tuple(Of String, String)
        ' Loads the guardian record by key and returns its Email and its Telemovel converted to
        ' text.
        Dim enc As New Dto.EncarregadoEducacao(pkEncaEducacao)
        Return Tuple.Create(enc.Email, enc.Telemovel.ToString())

    End Function

    ''' <summary>
    ''' Maps each guardian key to its Tipo, querying in batches of 2000. dtEBs2 keeps rows from
    ''' every earlier batch and is rescanned after each merge. Because the indexer assignment
    ''' overwrites, rescanned and duplicate keys only rewrite the same value. A missing Tipo reads
    ''' as 0.
    ''' </summary>
    Public Shared Function DaDadosEncarregadoEducacao(pkEncEdu As List(Of Integer)) As Dictionary(Of Integer, Integer)
        Dim dtEBs2 As New DataTable
        Dim utbs As New GLOBAL_.UtilService
        Dim dictEBs As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)
        For Each listaPKTmp As List(Of Integer) In utbs.GetSplittedList(pkEncEdu, 2000)
            Dim sqlbt2 As String = Dto.DB.Select(Dto.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao, Dto.EncarregadoEducacao.Columns.Tipo).From(Dto.EncarregadoEducacao.Schema).BuildSqlStatement()
            sqlbt2 += " Where " & Dto.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao & " in " & GLOBAL_.UtilService.BuildIN(listaPKTmp, "")
            dtEBs2.Merge(Q(BdItem.GalmelioDados, sqlbt2, EmptyParam))

            For Each rowDR As DataRow In dtEBs2.Rows
                Dim drtmp = rowDR
                Dim pk = drtmp.Try(Dto.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao, 0)
                Dim tip = drtmp.Try(Dto.EncarregadoEducacao.Columns.Tipo, 0)
                dictEBs(pk) = tip
            Next
        Next
        Return dictEBs
    End Function

#End Region

    ''' <summary>
    ''' True when any active enrolment in situation 2, 3, 10 or 11 belongs to a student born on or
    ''' before 31 December eighteen years ago. Profissional and Recorrente are checked only when
    ''' flagged; basic education is always checked, and last. Each check ends the search at its
    ''' first match.
    ''' </summary>
    Public Shared Function AlertaMaiores18(temProfissional As Boolean,
                                           temRecorrente As Boolean,
                                           anoLetivo As Integer) As Boolean
        Dim matricAtivas As List(Of DALDTOs.DTOMatriculasAtivas)
        If temProfissional Then
            matricAtivas = GLOBAL_.Profissional.ProfissionalMatriculaService.DaTodasAsMatriculasAtivas(anoLetivo, New Integer() {2, 3, 10, 11})
            If TemAlunosMaiores18(matricAtivas) Then
                Return True
            End If
        End If
        If temRecorrente Then
            matricAtivas = GLOBAL_.Recorrente.RecorrenteMatriculaService.DaTodasAsMatriculasAtivas(anoLetivo, New Integer() {2, 3, 10, 11})
            If TemAlunosMaiores18(matricAtivas) Then
                Return True
            End If
        End If
        Dim matbs = New MatriculasNovoLayoutService
        matricAtivas = matbs.DaTodasAsMatriculasAtivas(anoLetivo, New Integer() {2, 3, 10, 11})
        If TemAlunosMaiores18(matricAtivas) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' An empty enrolment list still works: no query runs, the column-only table has no rows and
    ''' the result is False.
    ''' </summary>
    Private Shared Function TemAlunosMaiores18(mat As List(Of DALDTOs.DTOMatriculasAtivas)) As Boolean
        Dim lstPkAlunos As List(Of Integer) = mat.Select(Function(x) x.Fk_Aluno).Distinct.ToList()
        ' This uses the 31 December cutoff, not the 30-day rule of DaAlunosMaioresIdade, so the
        ' alert and the list can disagree.
        Dim dtAlunos18Anos = DaAlunos18Anos(lstPkAlunos)
        Return dtAlunos18Anos.Rows.Count > 0
    End Function

End Class
End Namespace
