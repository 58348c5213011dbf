' Builds per-lectivo-year monitoring lists of enrolled students. There are four kinds of list:
' students aged 18 or more on a given date, students aged 20 or more, students with repeated years
' in year ids 9 to 13, and students aged 18 or more with two or more enrolments in the same
' secondary year (Fk_Ano 14, 15 or 16). Every report method follows the same path: one query
' selects the year's enrolments joined to their class, and the distinct student, guardian and
' school ids are collected. Identity and guardian rows are then fetched from DALIDENT in slices of
' 2000 ids and merged into single DataTables. A loop over the enrolment rows looks each student up
' in those tables, applies the report's filter and emits one Registo or RegistoSec per qualifying
' enrolment. GetDataParaCalculo and SetDataParaCalculo only read and write a per-year reference
' date through NewModelPersistence, while the report methods receive their date as a parameter.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.GLOBAL_
Imports SubSonic
Imports System.Linq

''' <summary>
''' Holds no fields besides the key-prefix constant, so every call queries the databases afresh and
''' the methods can be called in any order and independently of each other.
''' </summary>
Public Class GestorDeMonitorizacaoDeMatriculas


#Region "Alunos com mais de 18 anos"
    ''' <summary>
    ''' Prefix of the persistence key for the age reference date; the lectivo year is appended as
    ''' text, so year 2023 is stored under this prefix followed by 2023, giving one stored date per
    ''' year.
    ''' </summary>
    Private Const IDParaDataDeIdade As String = "DATAPARACALCULODAIDADE_MONITORIZACAOMATRICULAS_"

    ''' <summary>
    ''' Returns one Registo per enrolment of lectivo year ano whose student is not marked as passing
    ''' and whose age at data, as computed by CalculaIdade, is 18 or more; data is whatever the
    ''' caller passes, not today's date and not the persisted one.
    ''' </summary>
    Function AlunosComMais18(ano As Integer, data As Date) As List(Of Registo)

        ' Enrolments are restricted by the matrícula's own Fk_AnoNaTurma to the listed year ids,
        ' by TransitaExtenso not being "Transita" or "Aprovado", and by situação other than 7; the
        ' class's Fk_Ano, not Fk_AnoNaTurma, is what is read back for display.
        Dim matriculas As DataTable = DALENSINOBASICO.DB.Select(
            Matricula.Columns.Fk_Aluno,
            Turma.Columns.Fk_Ano,
            Turma.Columns.Designacao,
            Turma.Columns.Pk_Turma,
            Matricula.Columns.Fk_EncarregadoEducacao,
            Turma.Columns.Fk_Escola
            ).From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(ano).And(Matricula.Columns.Fk_AnoNaTurma).In(
                    {5, 6, 7, 8, 9, 10, 11, 12, 13, 18, 19, 20, 21, 22, 23, 48, 49, 50, 51, 52, 53, 54, 55, 56}
            ).And(Matricula.Columns.TransitaExtenso).NotIn("Transita", "Aprovado").And(Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7).ExecuteDataSet.Tables(0)


        ' Only GetSplittedList is used from this instance; the age calculation inside the loop
        ' creates its own UtilService per row.
        Dim Util As New UtilService
        ' Distinct ids drive the batched lookups below, so a student enrolled twice is fetched
        ' only once while still producing one report row per enrolment.
        Dim IdsAlunos As List(Of Integer) = matriculas.Distinct(Matricula.Columns.Fk_Aluno)
        Dim IdsEEs As List(Of Integer) = matriculas.Distinct(Matricula.Columns.Fk_EncarregadoEducacao)
        Dim IdsEscolas As List(Of Integer) = matriculas.Distinct(Turma.Columns.Fk_Escola)

        'Alunos
        Dim tabelaAlunos As DataTable = Nothing
        ' Ids are sent to the IN clause in slices of 2000, which keeps each query's list bounded;
        ' every slice's result is merged into one table used for the per-row lookups.
        For Each i In Util.GetSplittedList(IdsAlunos, 2000)
            Dim Alunos As DataTable = DALIDENT.DB.Select(
           IdentAluno.Columns.Pk_IdentAluno,
           IdentAluno.Columns.Nome,
           IdentAluno.Columns.NumeroProcesso,
           IdentAluno.Columns.Nascimento
           ).From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(i).ExecuteDataSet.Tables(0)
            ' The first slice's table becomes the accumulator and later slices are merged into it,
            ' so all students end up in one table with the four columns selected above.
            If tabelaAlunos Is Nothing Then
                tabelaAlunos = Alunos
            Else
                tabelaAlunos.Merge(Alunos)
            End If
        Next

        'EEs
        Dim tabEEs As DataTable = Nothing
        ' Guardians are fetched in the same slices but only with their key and Tipo, the single
        ' field the loop needs to decide EEProprio.
        For Each i In Util.GetSplittedList(IdsEEs, 2000)
            Dim Alunos As DataTable = DALIDENT.DB.Select(
           EncarregadoEducacao.Columns.Pk_EncarregadoEducacao,
           EncarregadoEducacao.Columns.Tipo
           ).From(EncarregadoEducacao.Schema).Where(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).In(i).ExecuteDataSet.Tables(0)
            If tabEEs Is Nothing Then
                tabEEs = Alunos
            Else
                tabEEs.Merge(Alunos)
            End If
        Next


        Dim res As New List(Of Registo)
        ' Year names are loaded only for the same id list used in the enrolment filter; the name
        ' lookup later searches by the class's Fk_Ano, so it expects that value to be among these
        ' ids.
        Dim anos As List(Of NomeAnoEscolar) = DALIDENT.DB.Select().From(NomeAnoEscolar.Schema).Where(NomeAnoEscolar.Columns.Pk_NomeAnoEscolar).In({5, 6, 7, 8, 9, 10, 11, 12, 13, 18, 19, 20, 21, 22, 23, 48, 49, 50, 51, 52, 53, 54, 55, 56}).ExecuteAsCollection(Of NomeAnoEscolarCollection).GetList
        ' Schools are loaded once, restricted to the ids seen in the enrolments, and then searched
        ' in memory for each row.
        Dim escolas As List(Of EscolasAgrupamento) = New EscolasAgrupamentoCollection().Where(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, SubSonic.Comparison.In, IdsEscolas).Load.GetList

        ' No deduplication happens here: a student with several enrolments in the year yields
        ' several rows, one per enrolment.
        For Each m As DataRow In matriculas.Rows

            ' Try reads the column with 0 as fallback; a guardian id read as 0 is later treated as
            ' no guardian.
            Dim idAluno As Integer = m.Try(Matricula.Columns.Fk_Aluno, 0)
            Dim idAno As Integer = m.Try(Turma.Columns.Fk_Ano, 0)
            Dim designacao As String = m.Try(Turma.Columns.Designacao)
            Dim idTurma As Integer = m.Try(Turma.Columns.Pk_Turma, 0)
            Dim ideducacao As Integer = m.Try(Matricula.Columns.Fk_EncarregadoEducacao, 0)
            Dim Idescola As Integer = m.Try(Turma.Columns.Fk_Escola, 0)

            'Dados do aluno
            Dim rowAluno As DataRow() = tabelaAlunos.Select(IdentAluno.Columns.Pk_IdentAluno & " = " & idAluno)

            ' Precondition: every Fk_Aluno must have an identity row, because First on the empty
            ' array that Select returns for a missing id throws InvalidOperationException.
            Dim nome As String = rowAluno.First().Try(IdentAluno.Columns.Nome)
            ' A missing birth date falls back to 1 January 1900 instead of failing, and that date
            ' is what the age calculation and the displayed birth date then use.
            Dim nascimento As Date = rowAluno.First().Try(IdentAluno.Columns.Nascimento, New Date(1900, 1, 1))
            Dim numProcesso As Integer = rowAluno.First().Try(IdentAluno.Columns.NumeroProcesso, 0)

            ' Calcular idade com base na data dada
            Dim idade As Integer = New UtilService().CalculaIdade(nascimento, data)

            ' Verificar se a idade é menor que 18
            If idade < 18 Then
                ' Students younger than 18 on the reference date produce no row; exactly 18 passes
                ' because the test is strictly less than 18.
                Continue For
            End If

            Dim eeProprio As Boolean = False
            ' The Integer is converted to Boolean, so any nonzero guardian id triggers the lookup
            ' and 0 skips it, leaving eeProprio False.
            If ideducacao Then
                ' The filter expression is built by concatenating the numeric id; a guardian
                ' absent from the batched table gives an empty array and eeProprio stays False.
                Dim rowEE As DataRow() = tabEEs.Select(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao & " = " & ideducacao)
                If rowEE.Length > 0 Then
                    ' EEProprio is True only when the guardian row's Tipo equals 9; a missing Tipo
                    ' reads as 0 and gives False.
                    eeProprio = rowEE.First().Try(EncarregadoEducacao.Columns.Tipo, 0) = 9
                End If
            End If

            ' Find returns Nothing when the school id is not in the loaded list, and NomeEscola is
            ' then read from the result, so every enrolment's school must exist in
            ' EscolasAgrupamento.
            Dim escola As EscolasAgrupamento = escolas.Find(Function(x) x.Pk_EscolaAgrupamento = Idescola)
            Dim linha As New Registo
            ' NomeAbreviadoParaTurma comes from the preloaded year list, which requires the
            ' class's Fk_Ano to be present in anos.
            linha.Ano = anos.Find(Function(x) x.Pk_NomeAnoEscolar = idAno).NomeAbreviadoParaTurma
            linha.Turma = designacao
            linha.Aluno = nome
            linha.Processo = numProcesso
            linha.Nascimento = nascimento.To_ddmmyyyy_ZeroPadded
            linha.EEProprio = eeProprio
            linha.Escola = escola.NomeEscola
            ' The r-prefixed fields keep the raw ids next to the display texts so that consumers
            ' can group or join by id.
            linha.rEscola = Idescola
            linha.rAluno = idAluno
            linha.rAno = idAno
            linha.rTurma = idTurma
            res.Add(linha)
        Next

        Return res

    End Function

    ''' <summary>
    ''' Returns the age reference date stored for lectivo year ano, creating it on first use: the
    ''' default is 1 September of the following calendar year, so ano 2023 yields 1 September 2024,
    ''' which is persisted before being returned.
    ''' </summary>
    Function GetDataParaCalculo(ano As Integer) As DateTime

        ' The read gives Nothing when no value was ever saved under this year's key, and that
        ' selects the default branch below.
        Dim ret As String = NewModelPersistence.DeSerializeModel(Of String)(IDParaDataDeIdade & ano.ToString)
        Dim d As New DateTime(ano + 1, 9, 1)
        If ret IsNot Nothing Then
            ' The stored text is zero-padded day-first; CDate converts it back using the current
            ' culture's date rules.
            d = CDate(ret)
        Else
            ' Saving the default makes later calls read the stored value instead of recomputing
            ' it, until SetDataParaCalculo replaces it.
            NewModelPersistence.SerializeModel(d.To_ddmmyyyy_ZeroPadded, IDParaDataDeIdade & ano.ToString)
        End If
        Return d

    End Function

    ''' <summary>
    ''' Overwrites the reference date for lectivo year ano under the same key that
    ''' GetDataParaCalculo reads, so the next read for that year returns data.
    ''' </summary>
    Function SetDataParaCalculo(data As Date, ano As Integer) As Date


        ' Stored as zero-padded day-first text, the same format GetDataParaCalculo writes for its
        ' default.
        NewModelPersistence.SerializeModel(data.To_ddmmyyyy_ZeroPadded, IDParaDataDeIdade & ano.ToString)


    End Function

    ''' <summary>
    ''' Report row shared by the 18-year, 20-year and repeated-years reports; only the
    ''' repeated-years report fills TextoTurmas.
    ''' </summary>
    Public Class Registo

        Public Property Ano As String
        Public Property Turma As String
        Public Property Aluno As String
        Public Property Processo As String
        Public Property Nascimento As Date
        ''' <summary>
        ''' True when the student's guardian record has Tipo 9.
        ''' </summary>
        Public Property EEProprio As Boolean
        Public Property Escola As String
        ''' <summary>
        ''' Comma-separated list of classes in repeated years, each as year name, class designation
        ''' and lectivo span such as (2019/20).
        ''' </summary>
        Public Property TextoTurmas As String

        ''' <summary>
        ''' Raw ids of the class, year, student and school behind the display fields.
        ''' </summary>
        Public Property rTurma As Integer
        Public Property rAno As Integer
        Public Property rAluno As Integer
        Public Property rEscola As Integer

    End Class

#End Region


#Region "Alunos com mais de 20 anos"

    ''' <summary>
    ''' Same pipeline as AlunosComMais18 with a threshold of 20 and wider coverage. Every year id
    ''' except 14, 15 and 16 comes from the matrícula query. Those three come from a second query
    ''' that judges passing by the evaluation table instead of TransitaExtenso.
    ''' </summary>
    Function AlunosComMais20(ano As Integer, data As Date) As List(Of Registo)

        ' First source: enrolments of the year whose Fk_AnoNaTurma is not 14, 15 or 16, not marked
        ' "Transita" or "Aprovado", and with situação other than 7.
        Dim matriculas As DataTable = DALENSINOBASICO.DB.Select(
            Matricula.Columns.Fk_Aluno,
            Turma.Columns.Fk_Ano,
            Turma.Columns.Designacao,
            Turma.Columns.Pk_Turma,
            Matricula.Columns.Fk_EncarregadoEducacao,
            Turma.Columns.Fk_Escola
            ).From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(ano).And(Matricula.Columns.Fk_AnoNaTurma).NotIn(
                    {14, 15, 16}
            ).And(Matricula.Columns.TransitaExtenso).NotIn("Transita", "Aprovado").And(Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7).ExecuteDataSet.Tables(0)

        ' The second source starts from the same column list, with DISTINCT prefixed to the first
        ' column. Only the generated SQL text is kept, so extra join and where clauses can be
        ' appended as text.
        Dim matriculasPre As String = DALENSINOBASICO.DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno,
            Turma.Columns.Fk_Ano,
            Turma.Columns.Designacao,
            Turma.Columns.Pk_Turma,
            Matricula.Columns.Fk_EncarregadoEducacao,
            Turma.Columns.Fk_Escola
            ).From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).BuildSqlStatement

        ' The appended clauses join AvaliacaoMatriculaTurma on both class and enrolment. They keep
        ' class year ids 14 to 16, evaluations other than 1 and 3, and situação other than 7, and
        ' the lectivo year comes in as the @ano parameter.
        matriculasPre &= " join " & DALENSINOBASICO.Tables.AvaliacaoMatriculaTurma & " a" &
                                    " on " & Turma.Columns.Pk_Turma & " = a." & AvaliacaoMatriculaTurma.Columns.Fk_Turma &
                                    " and " & Matricula.Columns.Pk_Matricula & " = a." & AvaliacaoMatriculaTurma.Columns.Fk_Matricula &
                                    " where " & Turma.Columns.AnoLectivo & " = @ano " &
                                    " And " & Turma.Columns.Fk_Ano & " In (14, 15, 16) " &
                                    " and " & AvaliacaoMatriculaTurma.Columns.Fk_AvaliacaoMatricula & " not in (1, 3) " &
                                    " and " & Matricula.Columns.Fk_SituacaoDaMatricula & " <> 7"


        ' Runs the assembled statement with ano bound to @ano; the result has the same six columns
        ' as the first source.
        Dim mpres As DataTable = SQL.Q(BdItem.Inovar, matriculasPre, SQL.Parameter("ano", ano))
        ' Merge adds the second source's rows to the first table, so matriculas now holds both
        ' sets and every later step treats them alike.
        matriculas.Merge(mpres)


        ' Ids are gathered after the merge so the batched lookups cover students from both
        ' sources.
        Dim IdsAlunos As List(Of Integer) = matriculas.Distinct(Matricula.Columns.Fk_Aluno)
        Dim IdsEEs As List(Of Integer) = matriculas.Distinct(Matricula.Columns.Fk_EncarregadoEducacao)
        Dim IdsEscolas As List(Of Integer) = matriculas.Distinct(Turma.Columns.Fk_Escola)

        Dim Util As New UtilService
        'Alunos
        Dim tabelaAlunos As DataTable = Nothing
        For Each i In Util.GetSplittedList(IdsAlunos, 2000)
            Dim Alunos As DataTable = DALIDENT.DB.Select(
           IdentAluno.Columns.Pk_IdentAluno,
           IdentAluno.Columns.Nome,
           IdentAluno.Columns.NumeroProcesso,
           IdentAluno.Columns.Nascimento
           ).From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(i).ExecuteDataSet.Tables(0)
            If tabelaAlunos Is Nothing Then
                tabelaAlunos = Alunos
            Else
                tabelaAlunos.Merge(Alunos)
            End If
        Next



        'EEs
        Dim tabEEs As DataTable = Nothing
        For Each i In Util.GetSplittedList(IdsEEs, 2000)
            Dim Alunos As DataTable = DALIDENT.DB.Select(
           EncarregadoEducacao.Columns.Pk_EncarregadoEducacao,
           EncarregadoEducacao.Columns.Tipo
           ).From(EncarregadoEducacao.Schema).Where(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).In(i).ExecuteDataSet.Tables(0)
            If tabEEs Is Nothing Then
                tabEEs = Alunos
            Else
                tabEEs.Merge(Alunos)
            End If
        Next


        Dim escolas As List(Of EscolasAgrupamento) = New EscolasAgrupamentoCollection().Where(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, SubSonic.Comparison.In, IdsEscolas).Load.GetList
        Dim res As New List(Of Registo)
        ' All year names are loaded here because enrolments may be in any year id rather than a
        ' fixed list.
        Dim anos As List(Of NomeAnoEscolar) = New NomeAnoEscolarCollection().Load().GetList

        For Each m As DataRow In matriculas.Rows

            ' Parâmetros
            Dim idAluno As Integer = m.Try(Matricula.Columns.Fk_Aluno, 0)
            Dim idAno As Integer = m.Try(Turma.Columns.Fk_Ano, 0)
            Dim designacao As String = m.Try(Turma.Columns.Designacao)
            Dim idTurma As Integer = m.Try(Turma.Columns.Pk_Turma, 0)
            Dim ideducacao As Integer = m.Try(Matricula.Columns.Fk_EncarregadoEducacao, 0)
            Dim Idescola As Integer = m.Try(Turma.Columns.Fk_Escola, 0)


            ' Dados do aluno
            Dim rowAluno As DataRow() = tabelaAlunos.Select(IdentAluno.Columns.Pk_IdentAluno & " = " & idAluno)

            Dim nome As String = rowAluno.First().Try(IdentAluno.Columns.Nome)
            Dim nascimento As Date = rowAluno.First().Try(IdentAluno.Columns.Nascimento, New Date(1900, 1, 1))
            Dim numProcesso As Integer = rowAluno.First().Try(IdentAluno.Columns.NumeroProcesso, 0)

            ' Calcular idade com base na data dada
            Dim idade As Integer = New UtilService().CalculaIdade(nascimento, data)


            ' Verificar se a idade é menor que 20
            If idade < 20 Then
                ' Students younger than 20 on data are skipped; 20 or more produces a row.
                Continue For
            End If

            Dim eeProprio As Boolean = False
            ' Same guardian rule as the 18-year report: a nonzero id triggers the lookup and Tipo
            ' 9 sets EEProprio.
            If ideducacao Then
                Dim rowEE As DataRow() = tabEEs.Select(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao & " = " & ideducacao)
                If rowEE.Length > 0 Then
                    eeProprio = rowEE.First().Try(EncarregadoEducacao.Columns.Tipo, 0) = 9
                End If
            End If


            ' As in the other reports, the school id must be among the loaded schools before
            ' NomeEscola is read.
            Dim escola As EscolasAgrupamento = escolas.Find(Function(x) x.Pk_EscolaAgrupamento = Idescola)
            Dim linha As New Registo
            linha.Ano = anos.Find(Function(x) x.Pk_NomeAnoEscolar = idAno).NomeAbreviadoParaTurma
            linha.Turma = designacao
            linha.Aluno = nome
            linha.Processo = numProcesso
            linha.Nascimento = nascimento.To_ddmmyyyy_ZeroPadded
            linha.EEProprio = eeProprio
            linha.Escola = escola.NomeEscola
            linha.rTurma = idTurma
            linha.rAno = idAno
            linha.rEscola = Idescola
            linha.rAluno = idAluno

            res.Add(linha)
        Next

        Return res

    End Function

#End Region


#Region "Alunos com duas ou mais reprovações"

    ''' <summary>
    ''' Lists enrolments of the lectivo year in year ids 9 to 13 whose students have repeated years.
    ''' Every enrolment beyond the first in the same year id, across all lectivo years, counts as
    ''' one repetition, and repetitions are grouped by teaching level.
    ''' </summary>
    Function AlunosCom2ouMaisReprovacoes(ano As Integer, data As Date) As List(Of Registo)

        ' Selecionar a matrícula atual do aluno (podem haver várias dessas matrículas)
        Dim matriculas As DataTable = DALENSINOBASICO.DB.Select(
            Matricula.Columns.Fk_Aluno,
            Turma.Columns.Fk_Ano,
            Turma.Columns.Designacao,
            Turma.Columns.Pk_Turma,
            Matricula.Columns.Fk_EncarregadoEducacao,
            Turma.Columns.Fk_Escola
            ).From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(ano) _
                .And(Turma.Columns.Fk_Ano).In(
                    {9, 10, 11, 12, 13}
            ).And(Matricula.Columns.Fk_SituacaoDaMatricula).NotIn(7).ExecuteDataSet.Tables(0)

        ' With no enrolments the method returns an empty list before running any of the lookup
        ' queries, including the one with the hand-built id list.
        If matriculas.Rows.Count = 0 Then
            Return New List(Of Registo)
        End If

        Dim IdsAlunos As List(Of Integer) = matriculas.Distinct(Matricula.Columns.Fk_Aluno)
        Dim IdsEEs As List(Of Integer) = matriculas.Distinct(Matricula.Columns.Fk_EncarregadoEducacao)
        Dim IdsEscolas As List(Of Integer) = matriculas.Distinct(Turma.Columns.Fk_Escola)

        Dim Util As New UtilService
        'Alunos
        Dim tabelaAlunos As DataTable = Nothing
        ' Holds, per student, the distinct non-passing enrolments (TransitaAno other than 1) in
        ' year ids 9 to 13, with their lectivo year and class designation, used to name the
        ' repeated classes.
        Dim TabEltAlunos As DataTable = Nothing
        For Each i In Util.GetSplittedList(IdsAlunos, 2000)
            Dim AlunosIdent As DataTable = DALIDENT.DB.Select(
           IdentAluno.Columns.Pk_IdentAluno,
           IdentAluno.Columns.Nome,
           IdentAluno.Columns.NumeroProcesso,
           IdentAluno.Columns.Nascimento
           ).From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(i).ExecuteDataSet.Tables(0)

            If tabelaAlunos Is Nothing Then
                tabelaAlunos = AlunosIdent
            Else
                tabelaAlunos.Merge(AlunosIdent)
            End If

            ' Filled in the same 2000-id slices as the identity rows, so it covers exactly the
            ' students being reported.
            Dim EltAlunos As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno,
            Turma.Columns.Fk_Ano,
            Turma.Columns.AnoLectivo,
            Turma.Columns.Designacao
            ).From(Turma.Schema) _
                .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                .Where(Matricula.Columns.Fk_Aluno).In(i) _
                .And(Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7) _
                .And(Turma.Columns.Fk_Ano).In(
                    {9, 10, 11, 12, 13}
            ).And(LinhaMatricula.Columns.TransitaAno).IsNotEqualTo(1) _
                .ExecuteDataSet.Tables(0)

            If TabEltAlunos Is Nothing Then
                TabEltAlunos = EltAlunos
            Else
                TabEltAlunos.Merge(EltAlunos)
            End If
        Next

        'EEs
        Dim tabEEs As New DataTable
        For Each i In Util.GetSplittedList(IdsEEs, 2000)
            Dim Alunos As DataTable = DALIDENT.DB.Select(
           EncarregadoEducacao.Columns.Pk_EncarregadoEducacao,
           EncarregadoEducacao.Columns.Tipo
           ).From(EncarregadoEducacao.Schema).Where(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).In(i).ExecuteDataSet.Tables(0)
            If tabEEs Is Nothing Then
                tabEEs = Alunos
            Else
                tabEEs.Merge(Alunos)
            End If
        Next

        Dim escolas As List(Of EscolasAgrupamento) = New EscolasAgrupamentoCollection().Where(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, SubSonic.Comparison.In, IdsEscolas).Load.GetList

        ' Counts enrolments per student and year id over all lectivo years, in column x, for year
        ' ids 9 to 13 and situação other than 7. The student ids are written into the SQL text as
        ' a comma-separated list after -1.
        Dim tabelaAreprovacoes As DataTable = SQL.Q(
BdItem.Inovar,
"select FK_Aluno, FK_Ano, count(PK_Matricula) as x from M_Matricula" &
" join M_Turma on FK_Turma = PK_Turma where" &
" fk_aluno in (-1, " & IdsAlunos.ToCsv & ")" &
" and " & Matricula.Columns.Fk_SituacaoDaMatricula & " <> 7" &
" and " & Turma.Columns.Fk_Ano & " in (9, 10, 11, 12, 13)" &
"group by FK_Aluno, FK_Ano",
SQL.EmptyParam
)


        Dim res As New List(Of Registo)
        ' All year names are loaded because each year's teaching level (Fk_NivelEnsino) is needed,
        ' not only its display name.
        Dim anos As List(Of NomeAnoEscolar) = New NomeAnoEscolarCollection().Load().GetList

        ' The history check uses all of the student's counted enrolments regardless of which
        ' current enrolment is being looped, so each current enrolment row repeats the same check.
        For Each m As DataRow In matriculas.Rows

            ' Parâmetros
            Dim idAluno As Integer = m.Try(Matricula.Columns.Fk_Aluno, 0)
            Dim idAno As Integer = m.Try(Turma.Columns.Fk_Ano, 0)
            Dim designacao As String = m.Try(Turma.Columns.Designacao)
            Dim idTurma As Integer = m.Try(Turma.Columns.Pk_Turma, 0)
            Dim ideducacao As Integer = m.Try(Matricula.Columns.Fk_EncarregadoEducacao, 0)

            Dim Idescola As Integer = m.Try(Turma.Columns.Fk_Escola, 0)

            ' Número de anos que reprovou
            Dim mat() As DataRow = tabelaAreprovacoes.Select(Matricula.Columns.Fk_Aluno & " = " & idAluno)
            ' Distinct year ids in which the student has any counted enrolment, whether or not it
            ' was repeated; their levels seed the dictionary below.
            Dim anosReprovaocao As List(Of Integer) = mat.Distinct(Turma.Columns.Fk_Ano)

            ' Níveis de ensino dos anos com reprovações
            Dim niveisEnsino As IEnumerable(Of Integer) = anos.Where(Function(x) x.Pk_NomeAnoEscolar.IsIn(anosReprovaocao.ToArray)).Select(Function(x) x.Fk_NivelEnsino).Distinct

            ' As in the other reports, an identity row must exist for the student or First throws.
            Dim rowAluno As DataRow() = tabelaAlunos.Select(IdentAluno.Columns.Pk_IdentAluno & " = " & idAluno)

            Dim nome As String = rowAluno.First().Try(IdentAluno.Columns.Nome)
            Dim nascimento As Date = rowAluno.First().Try(IdentAluno.Columns.Nascimento, New Date(1900, 1, 1))
            Dim numProcesso As Integer = rowAluno.First().Try(IdentAluno.Columns.NumeroProcesso, 0)

            Dim eeProprio As Boolean = False
            If ideducacao Then
                Dim rowEE As DataRow() = tabEEs.Select(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao & " = " & ideducacao)
                If rowEE.Length > 0 Then
                    eeProprio = rowEE.First().Try(EncarregadoEducacao.Columns.Tipo, 0) = 9
                End If
            End If

            Dim escola As EscolasAgrupamento = escolas.Find(Function(x) x.Pk_EscolaAgrupamento = Idescola)

            ' Reprovações por nível de ensino
            Dim reprovacoesPorNivel As New Dictionary(Of Integer, Integer)
            ' Every level the student touched starts at zero, so the += below never reads a
            ' missing dictionary key, which would throw KeyNotFoundException.
            For Each nivel As Integer In niveisEnsino
                reprovacoesPorNivel(nivel) = 0
            Next

            ' Collects display texts of the repeated classes across all of this student's repeated
            ' year ids.
            Dim listaTurmas As New List(Of String)
            For Each mReprovacao As DataRow In mat

                ' Parâmetros
                Dim idAnoReprovada As Integer = mReprovacao.Try(Turma.Columns.Fk_Ano, 0)
                ' x is the enrolment count for this student and year id; a count of 1 means the
                ' year was attended once and adds nothing.
                Dim nreprovacoes As Integer = mReprovacao.Try("x", 0)

                If nreprovacoes <= 1 Then Continue For

                Dim anoEscolar As NomeAnoEscolar = anos.Find(Function(x) x.Pk_NomeAnoEscolar = idAnoReprovada)

                ' Each enrolment beyond the first counts as one repetition for that year's level,
                ' so a count of 3 in one year adds 2.
                reprovacoesPorNivel(anoEscolar.Fk_NivelEnsino) += nreprovacoes - 1

                ' Rows of TabEltAlunos for this student and year, sorted ascending by AnoLectivo
                ' through Select's sort argument.
                Dim transitaAno = TabEltAlunos.Select(Matricula.Columns.Fk_Aluno & " = " & idAluno & " AND " & Turma.Columns.Fk_Ano & " = " & idAnoReprovada, Turma.Columns.AnoLectivo)

                Dim aux As DataRow()
                ' With one row or none the rows are used as they are; with more, the most recent
                ' lectivo year is dropped, so rows for 2019, 2020 and 2021 list only 2019 and
                ' 2020.
                If transitaAno Is Nothing OrElse transitaAno.Length <= 1 Then
                    aux = transitaAno
                Else
                    aux = transitaAno.Take(transitaAno.Length - 1).ToArray
                End If

                For Each eltm As DataRow In aux
                    ' Parâmetros
                    Dim idAnoTa As Integer = eltm.Try(Turma.Columns.Fk_Ano, 0)
                    Dim anoLectivo As Integer = eltm.Try(Turma.Columns.AnoLectivo, 0)
                    Dim desigTurma As String = eltm.Try(Turma.Columns.Designacao)

                    Dim anoEscolarReprovada As NomeAnoEscolar = anos.Find(Function(x) x.Pk_NomeAnoEscolar = idAnoTa)


                    ' Builds text such as the year name, the designation and "(2019/20)"; Right of
                    ' the next year's number gives its last two digits.
                    listaTurmas.Add(anoEscolarReprovada.NomeAbreviadoParaTurma & " " & desigTurma & " (" & anoLectivo & "/" & Right(anoLectivo + 1, 2) & ")")
                Next

            Next

            ' Verificar se o aluno reprovou mais de uma vez
            Dim reprovouVariasVezesNoNivel As Boolean = reprovacoesPorNivel.Where(Function(x) x.Value > 1).Count > 0
            ' Worked example: a count of 3 in one year of level A gives A=2, flagged by the first
            ' test. Counts of 2 in three years of different levels give 1, 1 and 1 with sum 3,
            ' flagged by the second. Counts of 2 in two years of different levels give 1 and 1, so
            ' neither test passes.
            Dim totalReprovacoesSuperiorA2 As Boolean = reprovacoesPorNivel.Values.Sum > 2

            ' A row is produced when some level has more than one repetition or the total over all
            ' levels exceeds 2.
            If reprovouVariasVezesNoNivel Or totalReprovacoesSuperiorA2 Then

                Dim linha As New Registo

                linha.Ano = anos.Find(Function(x) x.Pk_NomeAnoEscolar = idAno).NomeAbreviadoParaTurma
                linha.Turma = designacao
                linha.Aluno = nome
                linha.Processo = numProcesso
                linha.Nascimento = nascimento
                linha.EEProprio = eeProprio
                linha.Escola = escola.NomeEscola

                ' Joins the repeated class texts with comma and space; the result is empty when no
                ' matching history rows were found.
                linha.TextoTurmas = String.Join(", ", listaTurmas)

                linha.rEscola = Idescola
                linha.rAluno = idAluno
                linha.rAno = idAno
                linha.rTurma = idTurma

                res.Add(linha)
            End If

        Next

        Return res


    End Function

#End Region


#Region "Alunos com mais de 18 anos e 2 Reprovações sem mudanca de curso"

    ''' <summary>
    ''' Secondary report for students aged 18 or more enrolled this year in year ids 14 to 16 who
    ''' have exactly one HabilitacoesSecundario row. Such a student is flagged when they have two or
    ''' more rows for the same secondary year across all lectivo years.
    ''' </summary>
    Function AlunosComMais18E2ReprovacoesSemMudancaDeCurso(ano As Integer, data As Date) As List(Of RegistoSec)

        ' Selecionar a matrícula atual do aluno (podem haver várias dessas matrículas)
        Dim matriculas As DataTable = DALENSINOBASICO.DB.Select(
            Matricula.Columns.Fk_Aluno,
            Turma.Columns.Fk_Ano,
            Turma.Columns.Designacao,
            Turma.Columns.Pk_Turma,
            Matricula.Columns.Fk_EncarregadoEducacao,
            Turma.Columns.Fk_Escola
            ).From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(ano).And(Matricula.Columns.Fk_AnoNaTurma).In(
                    {14, 15, 16}
            ).ExecuteDataSet.Tables(0)

        Dim IdsAlunos As List(Of Integer) = matriculas.Distinct(Matricula.Columns.Fk_Aluno)
        Dim IdsEEs As List(Of Integer) = matriculas.Distinct(Matricula.Columns.Fk_EncarregadoEducacao)
        Dim IdsEscolas As List(Of Integer) = matriculas.Distinct(Turma.Columns.Fk_Escola)

        Dim Util As New UtilService
        'Alunos
        Dim tabelaAlunos As DataTable = Nothing
        ' hb collects, per student, the distinct course, lectivo year, class designation and year
        ' id from enrolments with situação 1 or 8; these rows are counted per year id to find
        ' repetitions.
        Dim hb As DataTable = Nothing
        ' habSec holds the student's HabilitacoesSecundario rows (course code, curriculum name,
        ' Activo), used to pick the course shown and to tell this report apart from the
        ' course-change one.
        Dim habSec As DataTable = Nothing
        For Each i In Util.GetSplittedList(IdsAlunos, 2000)
            Dim Alunos As DataTable = DALIDENT.DB.Select(
           IdentAluno.Columns.Pk_IdentAluno,
           IdentAluno.Columns.Nome,
           IdentAluno.Columns.NumeroProcesso,
           IdentAluno.Columns.Nascimento
           ).From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(i).ExecuteDataSet.Tables(0)
            If tabelaAlunos Is Nothing Then
                tabelaAlunos = Alunos
            Else
                tabelaAlunos.Merge(Alunos)
            End If

            ' DISTINCT over course, lectivo year, designation, year id and student means each
            ' distinct class-and-course combination counts as one row in the repetition counts.
            Dim hbsec As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & Curso.Columns.Codigo_Interno,
            Curso.Columns.Nome,
            Turma.Columns.AnoLectivo,
            Turma.Columns.Designacao,
            Turma.Columns.Fk_Ano,
            Matricula.Columns.Fk_Aluno
            ).From(Matricula.Schema) _
                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                .Where(Matricula.Columns.Fk_Aluno).In(i) _
                .And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 8).ExecuteDataSet.Tables(0)

            If hb Is Nothing Then
                hb = hbsec
            Else
                hb.Merge(hbsec)
            End If

            Dim hbaux As DataTable = DALIDENT.DB.Select("DISTINCT " & HabilitacoesSecundario.Columns.Fk_Aluno,
                HabilitacoesSecundario.Columns.CodigoInternoCurso,
                HabilitacoesSecundario.Columns.NomeCurriculo,
                HabilitacoesSecundario.Columns.Activo
                ).From(HabilitacoesSecundario.Schema) _
                    .Where(HabilitacoesSecundario.Columns.Fk_Aluno).In(i) _
                .ExecuteDataSet.Tables(0)
            If habSec Is Nothing Then
                habSec = hbaux
            Else
                habSec.Merge(hbaux)
            End If
        Next
        'EEs
        Dim tabEEs As New DataTable
        For Each i In Util.GetSplittedList(IdsEEs, 2000)
            Dim Alunos As DataTable = DALIDENT.DB.Select(
           EncarregadoEducacao.Columns.Pk_EncarregadoEducacao,
           EncarregadoEducacao.Columns.Tipo
           ).From(EncarregadoEducacao.Schema).Where(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).In(i).ExecuteDataSet.Tables(0)
            If tabEEs Is Nothing Then
                tabEEs = Alunos
            Else
                tabEEs.Merge(Alunos)
            End If
        Next


        Dim res As New List(Of RegistoSec)
        ' Only the names for 14, 15 and 16 are loaded, matching the enrolment filter on
        ' Fk_AnoNaTurma; the lookup later uses the class's Fk_Ano.
        Dim anos As List(Of NomeAnoEscolar) = DALIDENT.DB.Select().From(NomeAnoEscolar.Schema).Where(NomeAnoEscolar.Columns.Pk_NomeAnoEscolar).In(
                    {14, 15, 16}
            ).ExecuteAsCollection(Of NomeAnoEscolarCollection).GetList
        Dim escolas As List(Of EscolasAgrupamento) = New EscolasAgrupamentoCollection().Where(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, SubSonic.Comparison.In, IdsEscolas).Load.GetList

        For Each m As DataRow In matriculas.Rows

            ' Parâmetros
            Dim idAluno As Integer = m.Try(Matricula.Columns.Fk_Aluno, 0)
            Dim idAno As Integer = m.Try(Turma.Columns.Fk_Ano, 0)
            Dim designacao As String = m.Try(Turma.Columns.Designacao)
            Dim idTurma As Integer = m.Try(Turma.Columns.Pk_Turma, 0)
            Dim ideducacao As Integer = m.Try(Matricula.Columns.Fk_EncarregadoEducacao, 0)

            Dim Idescola As Integer = m.Try(Turma.Columns.Fk_Escola, 0)
            ' Dados do aluno
            Dim rowAluno As DataRow() = tabelaAlunos.Select(IdentAluno.Columns.Pk_IdentAluno & " = " & idAluno)

            ' Unlike the basic-education reports, a student without an identity row is skipped
            ' here instead of reaching First.
            If rowAluno Is Nothing OrElse rowAluno.Count = 0 Then Continue For

            Dim nome As String = rowAluno.First().Try(IdentAluno.Columns.Nome)
            Dim nascimento As Date = rowAluno.First().Try(IdentAluno.Columns.Nascimento, New Date(1900, 1, 1))
            Dim numProcesso As Integer = rowAluno.First().Try(IdentAluno.Columns.NumeroProcesso, 0)

            ' Calcular idade com base na data dada
            Dim idade As Integer = New UtilService().CalculaIdade(nascimento, data)

            ' Verificar se a idade é menor que 18
            If idade < 18 Then
                Continue For
            End If

            ' Dados sobre habilitacoes secundarias do aluno
            Dim rowHab As DataRow() = habSec.Select(HabilitacoesSecundario.Columns.Fk_Aluno & " = " & idAluno)
            ' The student must have exactly one habilitation row; zero or several rows skip the
            ' student, and several rows are the case handled by the course-change report.
            If rowHab Is Nothing OrElse rowHab.Count <> 1 Then
                ' Deu erro porque há mais do que um registo, não deveria ser necessário fazer este tratamento!
                Continue For
            End If
            Dim idCurso As Integer = rowHab.First().Try(HabilitacoesSecundario.Columns.CodigoInternoCurso, 0)
            ' The curriculum name shown in Curso comes from that single row.
            Dim nomeCurso As String = rowHab.First().Try(HabilitacoesSecundario.Columns.NomeCurriculo)


            Dim eeProprio As Boolean = False
            If ideducacao Then
                Dim rowEE As DataRow() = tabEEs.Select(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao & " = " & ideducacao)
                If rowEE.Length > 0 Then
                    eeProprio = rowEE.First().Try(EncarregadoEducacao.Columns.Tipo, 0) = 9
                End If
            End If


            Dim escola As EscolasAgrupamento = escolas.Find(Function(x) x.Pk_EscolaAgrupamento = Idescola)

            ' All hb rows of the student over every lectivo year, split below into year ids 14, 15
            ' and 16, which the code labels 10º, 11º and 12º.
            Dim aux As DataRow() = hb.Select(Matricula.Columns.Fk_Aluno & " = " & idAluno)
            ' These are deferred LINQ queries over the selected array, evaluated again by each
            ' Count and For Each.
            Dim repetencias10 = From x In aux Where x.Try(Turma.Columns.Fk_Ano, 0) = 14
            Dim repetencias11 = From x In aux Where x.Try(Turma.Columns.Fk_Ano, 0) = 15
            Dim repetencias12 = From x In aux Where x.Try(Turma.Columns.Fk_Ano, 0) = 16

            Dim turmasRepetidas As New List(Of String)
            ' A student is considered only if one of the three years has two or more rows;
            ' otherwise Continue For skips them.
            If repetencias10.Count >= 2 Or repetencias11.Count >= 2 Or repetencias12.Count >= 2 Then

                ' A repeated 10º is listed when the current year id is 14 or lower and there are
                ' two or more rows, or in a later year when there are more than two. For a student
                ' in 15 with two 10º rows nothing is listed; with three rows all three are listed.
                If repetencias10.Count >= 2 And idAno <= 14 Then
                    For Each ey As DataRow In repetencias10
                        Dim ano10 As Integer = ey.Try(Turma.Columns.AnoLectivo, 0)
                        Dim tu10 As String = ey.Try(Turma.Columns.Designacao)
                        turmasRepetidas.Add("10º " & tu10 & " (" & ano10 & "/" & Right(ano10 + 1, 2) & ")")
                    Next
                ElseIf repetencias10.Count > 2 Then

                    For Each ey As DataRow In repetencias10
                        Dim ano10 As Integer = ey.Try(Turma.Columns.AnoLectivo, 0)
                        Dim tu10 As String = ey.Try(Turma.Columns.Designacao)
                        turmasRepetidas.Add("10º " & tu10 & " (" & ano10 & "/" & Right(ano10 + 1, 2) & ")")
                    Next
                End If

                ' Same rule for 11º: two rows suffice while the current year id is at most 15, and
                ' a current year of 16 needs three.
                If repetencias11.Count >= 2 And idAno <= 15 Then
                    For Each ey As DataRow In repetencias11
                        Dim ano11 As Integer = ey.Try(Turma.Columns.AnoLectivo, 0)
                        Dim tu11 As String = ey.Try(Turma.Columns.Designacao)
                        turmasRepetidas.Add("11º " & tu11 & " (" & ano11 & "/" & Right(ano11 + 1, 2) & ")")
                    Next
                ElseIf repetencias11.Count > 2 Then

                    For Each ey As DataRow In repetencias11
                        Dim ano11 As Integer = ey.Try(Turma.Columns.AnoLectivo, 0)
                        Dim tu11 As String = ey.Try(Turma.Columns.Designacao)
                        turmasRepetidas.Add("11º " & tu11 & " (" & ano11 & "/" & Right(ano11 + 1, 2) & ")")
                    Next
                End If

                ' For 12º two rows suffice whenever the current year id is at most 16.
                If repetencias12.Count >= 2 And idAno <= 16 Then
                    For Each ey As DataRow In repetencias12
                        Dim ano12 As Integer = ey.Try(Turma.Columns.AnoLectivo, 0)
                        Dim tu12 As String = ey.Try(Turma.Columns.Designacao)
                        turmasRepetidas.Add("12º " & tu12 & " (" & ano12 & "/" & Right(ano12 + 1, 2) & ")")
                    Next
                End If

            Else
                Continue For

            End If

            ' The list can be empty even after the check above, for example for a current 11º
            ' student with exactly two 10º rows, and such students get no row.
            If turmasRepetidas.Count = 0 Then Continue For

            Dim linha As New RegistoSec
            linha.Ano = anos.Find(Function(x) x.Pk_NomeAnoEscolar = idAno).NomeAbreviadoParaTurma
            linha.Turma = designacao
            linha.Aluno = nome
            linha.Processo = numProcesso
            linha.Nascimento = nascimento.To_ddmmyyyy_ZeroPadded
            linha.EEProprio = eeProprio
            linha.Escola = escola.NomeEscola
            linha.Curso = nomeCurso
            ' TurmasComRepetica lists the repeated secondary classes in the order 10º, 11º, 12º,
            ' each with its designation and lectivo span.
            linha.TurmasComRepetica = String.Join(", ", turmasRepetidas)


            'Para a BI
            linha.rEscola = Idescola
            linha.rAluno = idAluno
            linha.rAno = idAno
            linha.rTurma = idTurma
            res.Add(linha)

        Next

        Return res

    End Function

#End Region

#Region "Alunos com mais de 18 anos e 2 Reprovações com mudanca de curso"

    ''' <summary>
    ''' Same as the previous report, except that the student must have more than one
    ''' HabilitacoesSecundario row and the course shown comes from the first of them marked Activo.
    ''' </summary>
    Function AlunosComMais18E2ReprovacoesComMudancaDeCurso(ano As Integer, data As Date) As List(Of RegistoSec)

        ' Selecionar a matrícula atual do aluno (podem haver várias dessas matrículas)
        Dim matriculas As DataTable = DALENSINOBASICO.DB.Select(
            Matricula.Columns.Fk_Aluno,
            Turma.Columns.Fk_Ano,
            Turma.Columns.Designacao,
            Turma.Columns.Pk_Turma,
            Matricula.Columns.Fk_EncarregadoEducacao,
            Turma.Columns.Fk_Escola
            ).From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(ano).And(Matricula.Columns.Fk_AnoNaTurma).In(
                    {14, 15, 16}
            ).ExecuteDataSet.Tables(0)

        Dim IdsAlunos As List(Of Integer) = matriculas.Distinct(Matricula.Columns.Fk_Aluno)
        Dim IdsEEs As List(Of Integer) = matriculas.Distinct(Matricula.Columns.Fk_EncarregadoEducacao)
        Dim IdsEscolas As List(Of Integer) = matriculas.Distinct(Turma.Columns.Fk_Escola)

        Dim Util As New UtilService
        'Alunos
        Dim tabelaAlunos As DataTable = Nothing
        Dim hb As DataTable = Nothing
        Dim habSec As DataTable = Nothing
        For Each i In Util.GetSplittedList(IdsAlunos, 2000)
            Dim Alunos As DataTable = DALIDENT.DB.Select(
           IdentAluno.Columns.Pk_IdentAluno,
           IdentAluno.Columns.Nome,
           IdentAluno.Columns.NumeroProcesso,
           IdentAluno.Columns.Nascimento
           ).From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(i).ExecuteDataSet.Tables(0)
            If tabelaAlunos Is Nothing Then
                tabelaAlunos = Alunos
            Else
                tabelaAlunos.Merge(Alunos)
            End If


            Dim hbsec As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & Curso.Columns.Codigo_Interno,
            Curso.Columns.Nome,
            Turma.Columns.AnoLectivo,
            Turma.Columns.Designacao,
            Turma.Columns.Fk_Ano,
            Matricula.Columns.Fk_Aluno
            ).From(Matricula.Schema) _
                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                .Where(Matricula.Columns.Fk_Aluno).In(i) _
                .And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 8).ExecuteDataSet.Tables(0)

            If hb Is Nothing Then
                hb = hbsec
            Else
                hb.Merge(hbsec)
            End If

            Dim hbaux As DataTable = DALIDENT.DB.Select("DISTINCT " & HabilitacoesSecundario.Columns.Fk_Aluno,
                HabilitacoesSecundario.Columns.CodigoInternoCurso,
                HabilitacoesSecundario.Columns.NomeCurriculo,
                HabilitacoesSecundario.Columns.Activo
                ).From(HabilitacoesSecundario.Schema) _
                    .Where(HabilitacoesSecundario.Columns.Fk_Aluno).In(i) _
                .ExecuteDataSet.Tables(0)
            If habSec Is Nothing Then
                habSec = hbaux
            Else
                habSec.Merge(hbaux)
            End If

        Next

        'EEs
        Dim tabEEs As DataTable = Nothing
        For Each i In Util.GetSplittedList(IdsEEs, 2000)
            Dim Alunos As DataTable = DALIDENT.DB.Select(
           EncarregadoEducacao.Columns.Pk_EncarregadoEducacao,
           EncarregadoEducacao.Columns.Tipo
           ).From(EncarregadoEducacao.Schema).Where(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).In(i).ExecuteDataSet.Tables(0)
            If tabEEs Is Nothing Then
                tabEEs = Alunos
            Else
                tabEEs.Merge(Alunos)
            End If
        Next


        Dim res As New List(Of RegistoSec)
        Dim anos As List(Of NomeAnoEscolar) = DALIDENT.DB.Select().From(NomeAnoEscolar.Schema).Where(NomeAnoEscolar.Columns.Pk_NomeAnoEscolar).In(
                    {14, 15, 16}
            ).ExecuteAsCollection(Of NomeAnoEscolarCollection).GetList
        Dim escolas As List(Of EscolasAgrupamento) = New EscolasAgrupamentoCollection().Where(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, SubSonic.Comparison.In, IdsEscolas).Load.GetList

        For Each m As DataRow In matriculas.Rows

            ' Parâmetros
            Dim idAluno As Integer = m.Try(Matricula.Columns.Fk_Aluno, 0)
            Dim idAno As Integer = m.Try(Turma.Columns.Fk_Ano, 0)
            Dim designacao As String = m.Try(Turma.Columns.Designacao)
            Dim idTurma As Integer = m.Try(Turma.Columns.Pk_Turma, 0)
            Dim ideducacao As Integer = m.Try(Matricula.Columns.Fk_EncarregadoEducacao, 0)

            Dim Idescola As Integer = m.Try(Turma.Columns.Fk_Escola, 0)

            ' Dados do aluno
            Dim rowAluno As DataRow() = tabelaAlunos.Select(IdentAluno.Columns.Pk_IdentAluno & " = " & idAluno)

            If rowAluno Is Nothing OrElse rowAluno.Count = 0 Then Continue For

            Dim nome As String = rowAluno.First().Try(IdentAluno.Columns.Nome)
            Dim nascimento As Date = rowAluno.First().Try(IdentAluno.Columns.Nascimento, New Date(1900, 1, 1))
            Dim numProcesso As Integer = rowAluno.First().Try(IdentAluno.Columns.NumeroProcesso, 0)

            ' Calcular idade com base na data dada
            Dim idade As Integer = New UtilService().CalculaIdade(nascimento, data)

            ' Verificar se a idade é menor que 18
            If idade < 18 Then
                Continue For
            End If


            ' Dados sobre habilitacoes secundarias do aluno
            Dim rowHab As DataRow() = habSec.Select(HabilitacoesSecundario.Columns.Fk_Aluno & " = " & idAluno)
            ' Zero or one habilitation row skips the student; those with exactly one are covered
            ' by the no-course-change report.
            If rowHab Is Nothing OrElse rowHab.Count <= 1 Then
                Continue For
            End If

            ' Takes the first row whose Activo reads True, with False as the fallback for a
            ' missing value; when no row is active, this student gets no row.
            Dim oneRowHab As DataRow = rowHab.Where(Function(x) x.Try(HabilitacoesSecundario.Columns.Activo, False)).FirstOrDefault

            If oneRowHab Is Nothing Then Continue For

            Dim idCurso As Integer = oneRowHab.Try(HabilitacoesSecundario.Columns.CodigoInternoCurso, 0)
            Dim nomeCurso As String = oneRowHab.Try(HabilitacoesSecundario.Columns.NomeCurriculo)


            Dim eeProprio As Boolean = False
            If ideducacao Then
                Dim rowEE As DataRow() = tabEEs.Select(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao & " = " & ideducacao)
                If rowEE.Length > 0 Then
                    eeProprio = rowEE.First().Try(EncarregadoEducacao.Columns.Tipo, 0) = 9
                End If
            End If


            Dim escola As EscolasAgrupamento = escolas.Find(Function(x) x.Pk_EscolaAgrupamento = Idescola)

            Dim aux As DataRow() = hb.Select(Matricula.Columns.Fk_Aluno & " = " & idAluno)

            Dim repetencias10 = From x In aux Where x.Try(Turma.Columns.Fk_Ano, 0) = 14
            Dim repetencias11 = From x In aux Where x.Try(Turma.Columns.Fk_Ano, 0) = 15
            Dim repetencias12 = From x In aux Where x.Try(Turma.Columns.Fk_Ano, 0) = 16

            Dim turmasRepetidas As New List(Of String)
            ' Counting and listing rules are identical to the no-course-change report: two or more
            ' rows in a year trigger the check, and later current years need more than two rows to
            ' list 10º or 11º.
            If repetencias10.Count >= 2 Or repetencias11.Count >= 2 Or repetencias12.Count >= 2 Then
                If repetencias10.Count >= 2 And idAno <= 14 Then
                    For Each ey As DataRow In repetencias10
                        Dim ano10 As Integer = ey.Try(Turma.Columns.AnoLectivo, 0)
                        Dim tu10 As String = ey.Try(Turma.Columns.Designacao)
                        turmasRepetidas.Add("10º " & tu10 & " (" & ano10 & "/" & Right(ano10 + 1, 2) & ")")
                    Next
                ElseIf repetencias10.Count > 2 Then
                    For Each ey As DataRow In repetencias10
                        Dim ano10 As Integer = ey.Try(Turma.Columns.AnoLectivo, 0)
                        Dim tu10 As String = ey.Try(Turma.Columns.Designacao)
                        turmasRepetidas.Add("10º " & tu10 & " (" & ano10 & "/" & Right(ano10 + 1, 2) & ")")

                    Next
                End If

                If repetencias11.Count >= 2 And idAno <= 15 Then
                    For Each ey As DataRow In repetencias11
                        Dim ano11 As Integer = ey.Try(Turma.Columns.AnoLectivo, 0)
                        Dim tu11 As String = ey.Try(Turma.Columns.Designacao)
                        turmasRepetidas.Add("11º " & tu11 & " (" & ano11 & "/" & Right(ano11 + 1, 2) & ")")
                    Next
                ElseIf repetencias11.Count > 2 Then
                    For Each ey As DataRow In repetencias11
                        Dim ano11 As Integer = ey.Try(Turma.Columns.AnoLectivo, 0)
                        Dim tu11 As String = ey.Try(Turma.Columns.Designacao)
                        turmasRepetidas.Add("11º " & tu11 & " (" & ano11 & "/" & Right(ano11 + 1, 2) & ")")
                    Next
                End If

                If repetencias12.Count >= 2 And idAno <= 16 Then
                    For Each ey As DataRow In repetencias12
                        Dim ano12 As Integer = ey.Try(Turma.Columns.AnoLectivo, 0)
                        Dim tu12 As String = ey.Try(Turma.Columns.Designacao)
                        turmasRepetidas.Add("12º " & tu12 & " (" & ano12 & "/" & Right(ano12 + 1, 2) & ")")
                    Next
                End If

            Else
                Continue For
            End If

            ' Students whose repetitions are all filtered out by the current-year rules produce no
            ' row.
            If turmasRepetidas.Count = 0 Then Continue For


            Dim linha As New RegistoSec
            linha.Ano = anos.Find(Function(x) x.Pk_NomeAnoEscolar = idAno).NomeAbreviadoParaTurma
            linha.Turma = designacao
            linha.Aluno = nome
            linha.Processo = numProcesso
            linha.Nascimento = nascimento.To_ddmmyyyy_ZeroPadded
            linha.EEProprio = eeProprio
            linha.Escola = escola.NomeEscola
            linha.Curso = nomeCurso
            linha.TurmasComRepetica = String.Join(", ", turmasRepetidas)


            'Para a BI
            linha.rEscola = Idescola
            linha.rAluno = idAluno
            linha.rAno = idAno
            linha.rTurma = idTurma


            res.Add(linha)

        Next

        Return res

    End Function

#End Region

#Region "Row Classes"

    ''' <summary>
    ''' Row of the two secondary reports; it adds the course name and the list of repeated classes
    ''' to the fields Registo also has.
    ''' </summary>
    Public Class RegistoSec

        Public Property Ano As String
        Public Property Turma As String
        Public Property Aluno As String
        Public Property Processo As String
        Public Property Nascimento As Date
        Public Property EEProprio As Boolean
        Public Property Escola As String
        Public Property Curso As String
        ''' <summary>
        ''' Comma-separated repeated classes, each starting with "10º", "11º" or "12º" followed by
        ''' the designation and lectivo span.
        ''' </summary>
        Public Property TurmasComRepetica As String
        Public Property rCurso As Integer
        Public Property rTurma As Integer
        Public Property rAno As Integer
        Public Property rAluno As Integer
        Public Property rEscola As Integer

    End Class

#End Region


End Class
