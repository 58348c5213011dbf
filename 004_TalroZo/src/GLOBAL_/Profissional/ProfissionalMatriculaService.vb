' Reads and writes enrolment (matrícula) data: the turmas and matrículas a student has in a school
' year, the encarregado de educação record linked to each matrícula, and the flag, supplementary,
' statistical and exit-permission columns on the matrícula row. Most reads join Matricula to
' LinhaMatricula, OfertaTurno, OfertaCurricular and Turma and filter on Turma.AnoLectivo, so a
' matrícula belongs to a year only through the turmas of its lines. Writes load the entity by
' primary key, log the old values through LogMatriculaService or LogService before assigning the
' new ones, and then call Save with a user string. All encarregado updates go through
' GravaDadosMatriculaEncEdu_V2 or the shorter static GravaDadosMatriculaEncEdu. Both create the
' record when the matrícula has none and link it back only after it is saved. Large id lists are
' split into chunks of 2000 and merged into one DataTable.
Imports clsFaturacao
Imports System.Runtime.CompilerServices
Imports InovarDal
Imports SubSonic
Imports BriteRix.DAL
Imports TalroZo.DALDTO
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico.UtilService
Imports TalroZo.GLOBAL_.UtilsService
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports BriteRix.DAL.DTO


Namespace GLOBAL_.Profissional
''' <summary>
''' Mixes Shared and instance members, and the instance members keep no state, so a fresh instance
''' is as good as any other; several Shared methods create one on the spot to reach instance
''' methods.
''' </summary>
Public Class ProfissionalMatriculaService

#Region "Aux"
    ''' <summary>
    ''' Row shape for GetIdMatriculaAndIdTurma; ExecuteTypedList fills it by matching the column
    ''' aliases IdLinhaMatricula, IdMatricula and IdTurma to these property names, so renaming a
    ''' property needs the same change to the alias.
    ''' </summary>
    Class IdMatriculaIdTurma
        Public Property IdLinhaMatricula As Integer
        Public Property IdMatricula As Integer
        Public Property IdTurma As Integer
    End Class
#End Region

    ''' <summary>
    ''' Maps each matrícula line to its matrícula and turma by going from the line through its
    ''' OfertaTurno to the OfertaCurricular that holds the turma; ids with no such chain are missing
    ''' from the result.
    ''' </summary>
    Public Shared Function GetIdMatriculaAndIdTurma(ByVal idsLinhaMatriculas As List(Of Integer)) As List(Of IdMatriculaIdTurma)
        ' Returns early on Nothing or an empty list, so the query never runs with an empty IN
        ' filter.
        If idsLinhaMatriculas Is Nothing OrElse Not idsLinhaMatriculas.Any() Then Return New List(Of IdMatriculaIdTurma)

        Return DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula & " IdLinhaMatricula",
                         LinhaMatricula.Columns.Fk_Matricula & " IdMatricula",
                         OfertaCurricular.Columns.Fk_Turma & " IdTurma").From(LinhaMatricula.Schema) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .Where(LinhaMatricula.Columns.Pk_LinhaMatricula).In(idsLinhaMatriculas) _
            .ExecuteTypedList(Of IdMatriculaIdTurma)
    End Function

    ''' <summary>
    ''' Uses the same line to turno to curricular-offer chain as above but filters by matrícula; a
    ''' matrícula with lines in several turmas still yields one scalar, taken from whichever row the
    ''' database returns first.
    ''' </summary>
    Public Shared Function GetIdTurmaDaMatricula(idMatricula As Integer) As Integer
        Return DB.Select(OfertaCurricular.Columns.Fk_Turma & " IdTurma").From(LinhaMatricula.Schema) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(idMatricula) _
            .ExecuteScalar(Of Integer)()
    End Function

    ''' <summary>
    ''' Returns the first matrícula found for the student in the year, together with the school, the
    ''' ano and a label such as "&lt;ano description&gt; - &lt;designação&gt;"; with no ORDER BY,
    ''' the row picked is not fixed when there are several.
    ''' </summary>
    Public Shared Function DaPKMatricula(FK_Aluno As Integer, AnoLetivo As Integer, AnoCurricular123 As Boolean) As DTOMatriculaTurma
        Dim dtMatricula = DB.Select(Matricula.Columns.Pk_Matricula,
                                        Turma.Columns.Designacao,
                                        Turma.Columns.Fk_EscolaAgrupamento,
                                        Turma.Columns.Fk_Ano).From(Matricula.Schema) _
            .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLetivo) _
            .And(Matricula.Columns.Fk_Aluno).IsEqualTo(FK_Aluno) _
            .ExecuteDataSet().Tables(0)

        ' With no matrícula in that year the caller gets an empty DTO, not Nothing.
        If dtMatricula.Rows.Count = 0 Then Return New DTOMatriculaTurma()

        ' Try reads the column with a fallback of 0, so a null column gives 0 and does not throw.
        Dim escola = dtMatricula(0).Try(Turma.Columns.Fk_EscolaAgrupamento, 0)
        Dim ano = dtMatricula(0).Try(Turma.Columns.Fk_Ano, 0)
        ' AnoCurricular123 is only passed through to the shared description helper and decides how
        ' the ano is written in AnoTurma.
        Dim descAno = BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(ano, AnoCurricular123)
        Dim pkMatricula = dtMatricula(0).Try(Matricula.Columns.Pk_Matricula, 0)
        Dim designacao = dtMatricula(0).Try(Turma.Columns.Designacao)

        Dim dto As New DTOMatriculaTurma With {
            .Fk_Ano = ano,
            .Fk_Escola = escola,
            .Pk_Matricula = pkMatricula,
            .AnoTurma = descAno & " - " & designacao
        }

        Return dto
    End Function

    ''' <summary>
    ''' True when the student has at least one matrícula line in the year whose situation is not in
    ''' sitMatricula; the list works as an exclusion list, so passing the situations to ignore is
    ''' what "active" means here.
    ''' </summary>
    Public Shared Function MatriculaAtiva(AnoLetivo As Integer, FkAluno As Integer, sitMatricula As IEnumerable(Of Integer)) As Boolean

        Dim dt = DB.Select("Distinct " & Matricula.Columns.Fk_Aluno, Matricula.Columns.Pk_Matricula, Turma.Columns.Designacao, Turma.Columns.Fk_Ano,
                 OfertaCurricular.Columns.Fk_Turma, Matricula.Columns.EncarregadoEducacao).From(Matricula.Schema) _
            .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLetivo) _
            .And(Matricula.Columns.Fk_Aluno).IsEqualTo(FkAluno) _
            .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).NotIn(sitMatricula) _
            .ExecuteDataSet().Tables(0)

        ' Only the row count matters; the selected columns do not affect the result.
        Return dt.Rows.Count > 0
    End Function

    ''' <summary>
    ''' Same exclusion-list query as MatriculaAtiva across every student of the year. DISTINCT is
    ''' over all six columns together, so a student whose lines fall in two turmas gives two
    ''' entries.
    ''' </summary>
    Public Shared Function DaTodasAsMatriculasAtivas(anoLetivo As Integer, sitMatricula As IEnumerable(Of Integer)) As List(Of DTOMatriculasAtivas)

        Dim dt = DB.Select("Distinct " & Matricula.Columns.Fk_Aluno, Matricula.Columns.Pk_Matricula, Turma.Columns.Designacao, Turma.Columns.Fk_Ano,
                           OfertaCurricular.Columns.Fk_Turma, Matricula.Columns.EncarregadoEducacao).From(Matricula.Schema) _
            .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
            .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).NotIn(sitMatricula) _
            .ExecuteDataSet().Tables(0)

        Dim retList As New List(Of DTOMatriculasAtivas)
        ' Every missing column falls back to "" or 0, and each entry is tagged with
        ' AppItem.MilaLia as its origin.
        For Each linha As DataRow In dt.Rows
            Dim d = New DTOMatriculasAtivas With {
                .Designacao = linha.Try(Turma.Columns.Designacao, ""),
                .Fk_Ano = linha.Try(Turma.Columns.Fk_Ano, 0),
                .Fk_Aluno = linha.Try(Matricula.Columns.Fk_Aluno, 0),
                .FK_Turma = linha.Try(OfertaCurricular.Columns.Fk_Turma, 0),
                .Pk_Matricula = linha.Try(Matricula.Columns.Pk_Matricula, 0),
                .FK_EncarregadoEducacao = linha.Try(Matricula.Columns.EncarregadoEducacao, 0),
                .AppOrigem = AppItem.MilaLia}
            retList.Add(d)
        Next

        Return retList
    End Function

    ''' <summary>
    ''' Loads the encarregado by key and returns (Email, Telemovel as text); the caller gets the two
    ''' values even when the record does not exist.
    ''' </summary>
    Public Shared Function DaEmailTelemovelEncarregadoEducacao(pkEncaEducacao As Integer) As Tuple(Of String, String)
        Dim encaEducacao As New EncarregadoEducacao(pkEncaEducacao)

        Return Tuple.Create(encaEducacao.Email, encaEducacao.Telemovel.ToString())
    End Function

    ''' <summary>
    ''' Builds a map from encarregado key to its Tipo column, querying in chunks of 2000 ids; a key
    ''' absent from the table is absent from the map.
    ''' </summary>
    Public Shared Function DaTipoEncEducacao(pksEncEdu As List(Of Integer)) As Dictionary(Of Integer, Integer)
        Dim dt As New DataTable
        Dim utilService As New UtilService
        Dim dic As New Dictionary(Of Integer, Integer)

        ' dt is declared outside the loop and keeps rows from earlier chunks, so each pass walks
        ' those rows again; the indexer assignment below overwrites rather than adds, so repeats
        ' never throw.
        For Each idsEncEdu In utilService.GetSplittedList(pksEncEdu, 2000)
            Dim sSQL = DB.Select(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao, EncarregadoEducacao.Columns.Tipo).From(EncarregadoEducacao.Schema).BuildSqlStatement
            ' The IN list is written into the SQL text by BuildIN instead of being passed as
            ' parameters; the ids are integers.
            sSQL &= " Where " & EncarregadoEducacao.Columns.Pk_EncarregadoEducacao & " in " & UtilService.BuildIN(idsEncEdu, "")
            dt.Merge(MilaLia.Core.SQL.Q(BdItem.MilaLiaBd, sSQL, MilaLia.Core.SQL.EmptyParam))
            For Each dr As DataRow In dt.Rows
                Dim pkEncEdu As Integer = dr.Try(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao, 0)
                Dim valor As Integer = dr.Try(EncarregadoEducacao.Columns.Tipo, 0)
                dic(pkEncEdu) = valor
            Next
        Next

        Return dic
    End Function

    ''' <summary>
    ''' Lists students enrolled in the year who are already 18 or turn 18 within 30 days. It takes
    ''' the year's matrículas excluding situations 2, 3, 10 and 11, filters by birth date in the
    ''' Ident database, and then adds the turma label, the encarregado Tipo check and a Situacao
    ''' text.
    ''' </summary>
    Public Shared Function DaAlunosMaiores18Ano(anoLetivo As Integer) As List(Of DTOAlunosAtivosCC)
        Dim utilService As New UtilService
        Dim matriculas = DaTodasAsMatriculasAtivas(anoLetivo, {2, 3, 10, 11})
        ' Distinct matters because DaTodasAsMatriculasAtivas can return a student once per turma.
        Dim pksAlunos = matriculas.Select(Function(x) x.Fk_Aluno).Distinct.ToList
        ' The 30 here must match the hard-coded 30 in the day-count test further down; changing
        ' only one of them shifts the window between query and label.
        Dim dias = 30

        ' Returns only the students born on or before today minus 18 years plus dias. For example,
        ' today 10 May with dias 30 keeps births up to 9 June of the year eighteen years back.
        Dim dt = DaAlunos18AnosOuPrestesAFazer(pksAlunos, dias)

        Dim retList As New List(Of DTOAlunosAtivosCC)

        If dt.Rows.Count = 0 Then Return retList

        ' Narrows the key list to the students the birth-date query kept, so the matrícula filter
        ' below drops everyone younger.
        pksAlunos = dt.Distinct(BriteRix.DALIDENT.IdentAluno.Columns.Pk_IdentAluno).ToList

        Dim matriculasA18anosOUMenosAFazer = matriculas.Where(Function(x) pksAlunos.Contains(x.Fk_Aluno)).ToList
        Dim pksEncEdu = matriculasA18anosOUMenosAFazer.Select(Function(x) x.FK_EncarregadoEducacao).Distinct.ToList
        ' One bulk lookup of Tipo for all encarregados involved, instead of one query per student.
        Dim dtEncEdu = DaTipoEncEducacao(pksEncEdu)
        ' dataHoje is used only for the age calculation; the cutoff and the day count read Now
        ' again.
        Dim dataHoje As Date = DateAndTime.Now
        Dim dataDos18deHojeMaisXDias As Date = Now.AddDays(dias)

        Dim pksAnos = matriculasA18anosOUMenosAFazer.Select(Function(x) x.Fk_Ano).Distinct.ToList
        ' Keyed by ano id; matrículas whose ano is missing from the map keep Turma and FKAno
        ' unset.
        Dim anos = utilService.DaListaNomeAnoEscolar(pksAnos)

        ' A student with matrículas in several turmas appears once per matrícula in the result.
        For Each matricula As DTOMatriculasAtivas In matriculasA18anosOUMenosAFazer
            Dim matriculaSend = matricula

            ' Filters the in-memory Ident rows; the key is an integer, so the expression needs no
            ' quoting.
            Dim aluno = dt.Select("Pk_IdentAluno = " & matriculaSend.Fk_Aluno)

            If aluno.Length = 0 Then Continue For

            ' A null birth date falls back to 1 January 1900.
            Dim dataNascimento = aluno(0).Try(BriteRix.DALIDENT.IdentAluno.Columns.Nascimento, New Date(1900, 1, 1))

            Dim nomeFinal As String
            ' Nome and NumeroProcesso are read by literal column names, which must match the names
            ' produced by the Ident query.
            nomeFinal = aluno(0).Try("Nome", "")

            ' The same cutoff as the query, so a student turning 18 within dias days is kept even
            ' across a change of calendar year. The exact age is worked out later with CalculaIdade.
            If dataNascimento.Date > Now.AddYears(-18).AddDays(dias).Date Then
                Continue For
            End If


            ' The birth date is formatted again from the row, not from dataNascimento, with the
            ' same 1900 fallback.
            Dim dtoAluno = New DTOAlunosAtivosCC
            dtoAluno.Nome = nomeFinal
            dtoAluno.Processo = aluno(0).Try("NumeroProcesso", 0).ToString
            dtoAluno.DataNascimento = aluno(0).Try(Of DateTime)(BriteRix.DALIDENT.IdentAluno.Columns.Nascimento, New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded


            If anos.ContainsKey(matricula.Fk_Ano) Then
                Dim nomeAno = anos(matricula.Fk_Ano)
                dtoAluno.Turma = nomeAno.NomeAbreviadoParaTurma & " - " & matriculaSend.Designacao
                dtoAluno.FKAno = matricula.Fk_Ano
            End If
            ' EE becomes "Sim" only for Tipo 9; any other Tipo gives "Não", and an encarregado
            ' missing from the map leaves EE unset.
            If dtEncEdu.ContainsKey(matricula.FK_EncarregadoEducacao) Then
                Dim e As Integer = dtEncEdu.Item(matricula.FK_EncarregadoEducacao)
                dtoAluno.EE = If(e = 9, "Sim", "Não")
            End If

            ' CalculaIdade decides between the two branches: 18 or more is labelled directly,
            ' while younger students get a countdown to their 18th birthday.
            Dim idade = (New UtilService).CalculaIdade(dataNascimento, dataHoje)
            If idade >= 18 Then
                dtoAluno.Situacao = "Maior de idade"
            Else
                ' Starts from the 1900 sentinel; every branch below overwrites it.
                Dim dtMaiorIdade = New Date(1900, 1, 1).Date

                ' Builds the 18th birthday. For 29 February in a non-leap year the Date
                ' constructor throws, and the catch falls back to 28 February. For example,
                ' someone born 29/02/2008 gets 28/02/2026.
                If dataNascimento.Month = 2 Then 'Trato o Ano bissexto
                    If dataNascimento.Day = 29 Then
                        'Se é ano bisexto, vai fazer 18 anos no dia 29/02 do ano atual?
                        Try
                            dtMaiorIdade = New Date(dataNascimento.Year + 18, dataNascimento.Month, dataNascimento.Day)
                        Catch ex As Exception
                            'Se o ano atual não tiver dia 29/02
                            dtMaiorIdade = New Date(dataNascimento.Year + 18, dataNascimento.Month, 28)
                        End Try
                    Else
                        dtMaiorIdade = New Date(dataNascimento.Year + 18, dataNascimento.Month, dataNascimento.Day)
                    End If
                Else
                    dtMaiorIdade = New Date(dataNascimento.Year + 18, dataNascimento.Month, dataNascimento.Day)
                End If

                If dtMaiorIdade.Year = 1900 Then Continue For

                ' Counts days from today to the 18th birthday. For example, today 15 March and
                ' birthday 10 April gives 26, shown as "Maior de idade em 26 dia(s)". A zero or
                ' negative count leaves Situacao unset, but the student is still added to the
                ' list.
                Dim totalDias = DateAndTime.DateDiff(DateInterval.Day, Now.Date, dtMaiorIdade)
                If totalDias > 0 AndAlso Not totalDias > 30 Then
                    dtoAluno.Situacao = "Maior de idade em {0} dia(s)".FormatWith(totalDias)
                End If
            End If
            retList.Add(dtoAluno)
        Next

        Return retList
    End Function

    ''' <summary>
    ''' Cutoff for the students who are 18 or turn 18 within dias days, counted from the current
    ''' moment.
    ''' </summary>
    Private Shared Function DaAlunos18AnosOuPrestesAFazer(pksAlunos As List(Of Integer), dias As Integer) As DataTable
        Return DaAlunos18AnosOuPrestes(pksAlunos, Now.AddYears(-18).AddDays(dias))
    End Function

    Private Shared Function DaAlunos18Anos(pksAlunos As List(Of Integer)) As DataTable
        Return DaAlunos18AnosOuPrestes(pksAlunos, New Date(Now.Year - 17, 1, 1))
    End Function

    ''' <summary>
    ''' Shared query behind the birth-date filters: it returns key, name, process number and birth
    ''' date for the given students born on or before ano, running one query per chunk of 2000 keys
    ''' and merging the chunks into one table.
    ''' </summary>
    Private Shared Function DaAlunos18AnosOuPrestes(pksAlunos As List(Of Integer), ano As Date) As DataTable
        Dim dt As New DataTable
        Dim utilService As New UtilService

        For Each idsAlunos In utilService.GetSplittedList(pksAlunos, 2000)
            Dim sSQL = BriteRix.DALIDENT.DB.Select(BriteRix.DALIDENT.IdentAluno.Columns.Pk_IdentAluno,
                                 BriteRix.DALIDENT.IdentAluno.Columns.Nome,
                                 BriteRix.DALIDENT.IdentAluno.Columns.NumeroProcesso,
                                 BriteRix.DALIDENT.IdentAluno.Columns.Nascimento) _
                            .From(BriteRix.DALIDENT.IdentAluno.Schema).BuildSqlStatement
            ' Student keys are written into the SQL text while the date goes in as the @ano
            ' parameter below.
            sSQL &= " Where " & BriteRix.DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " IN " & UtilService.BuildIN(idsAlunos, "")
            sSQL &= " AND " & BriteRix.DALIDENT.IdentAluno.Columns.Nascimento & "<= @ano"

            ' Runs against the Ident database, not the main one used by the DB.Select queries in
            ' the rest of the file.
            dt.Merge(MilaLia.Core.SQL.Q(BdItem.Ident, sSQL, MilaLia.Core.SQL.Parameter("ano", ano.ToSqlDate)))
        Next

        Return dt
    End Function

    ''' <summary>
    ''' Returns the matrícula's RepresentantePais flag; for an id with no row, it returns whatever
    ''' the entity's default is.
    ''' </summary>
    Public Function VerificaSeEncEdcRepresentanteDosPais(pkMatricula As Integer) As Boolean
        Dim mat = New Matricula(pkMatricula)

        Return mat.RepresentantePais
    End Function

    ''' <summary>
    ''' Sets or clears the RepresentantePais flag of one matrícula and logs the change. When setting
    ''' it, other flagged matrículas in the same turma may be cleared first.
    ''' </summary>
    Public Sub GravaRepresentantePais(pkMatricula As Integer, representante As Boolean, user As String, ip As String)
        Dim mat = New Matricula(pkMatricula)

        ' An id with no matrícula row is ignored; nothing is logged or saved.
        If mat.IsNew Then
            Return
        End If

        'Se tentar marcar ao mesmo tempo o mesmo encarrgado da matrícula em 2 matriula irmãs
        If representante Then
            'Vamos buscar as outras matriculas da mesma turma... serão irmãs
            Dim matSrv = New BriteRix.DAL.TurmaService
            ' The turma is found by matrícula through TurmaService, and every other matrícula
            ' sharing it counts as a sibling.
            Dim idTurma = matSrv.DaIDTurmaPelaMatricula(pkMatricula)

            ' Looks for other matrículas in that turma with an encarregado set and the flag
            ' already on; the current matrícula is excluded by key.
            Dim dtMatricula = DB.Select("Distinct " & Matricula.Columns.Pk_Matricula,
                            Matricula.Columns.RepresentantePais).From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
                .And(Matricula.Columns.EncarregadoEducacao).IsNotEqualTo(0) _
                .And(Matricula.Columns.RepresentantePais).IsNotEqualTo(0) _
                .And(Matricula.Columns.Pk_Matricula).IsNotEqualTo(pkMatricula) _
                .ExecuteDataSet.Tables(0)

            ' Clears the others only when at least two are found; with exactly one other flagged
            ' matrícula, that one keeps its flag. The pkMat check never matches the current key
            ' because the query already excludes it.
            If dtMatricula.Rows.Count >= 2 Then
                For Each dr As DataRow In dtMatricula.Rows
                    Dim pkMat = dr.Try(Matricula.Columns.Pk_Matricula, 0)
                    If pkMat <> pkMatricula Then
                        Dim mt = New Matricula(pkMat)

                        mt.RepresentantePais = False
                        mt.Save(BuildBySubSonic(user, ip, 50))
                    End If
                Next
            End If
        End If

        ' The sibling step above runs before this check, so it can clear other matrículas even
        ' when this one's value does not change; only the log and the save below are skipped.
        If mat.RepresentantePais = representante Then
            Return
        End If

        Dim matSrv1 = New BriteRix.DAL.MatriculaService
        Dim idAluno = matSrv1.GetIDAlunoPelaMatricula(pkMatricula)

        ' Logs the pair (old value, new value) before the entity is changed, so the tuple still
        ' holds the stored value.
        LogMatriculaService.LogRepresentantePais(AppItem.MilaLia, pkMatricula, idAluno, Tuple.Create(mat.RepresentantePais, representante), user, ip)

        mat.RepresentantePais = representante
        mat.Save(BuildBySubSonic(user, ip, 50))
    End Sub


    <Obsolete("Usar DaDadosEncarregadoEducacao com a flag de incluir o código postal", True)>
    Public Function DaDadosEncarregadoEducacao(pkEncarregadoEducacao As Integer) As DTOEncEducacao
        ' The Obsolete attribute with True turns every call into a compile error; the body only
        ' forwards to the overload without the postal-code description.
        Return DaDadosEncarregadoEducacao(pkEncarregadoEducacao, False)
    End Function

    ''' <summary>
    ''' Loads the encarregado into the DTO, with IdTipoDoc aliased from TipoDocumentoIdentificacao
    ''' so the typed read fills that property. It optionally adds CP4, CP3 and Localidade from the
    ''' postal-code table and always fills Parentesco from Tipo.
    ''' </summary>
    Public Function DaDadosEncarregadoEducacao(pkEncarregadoEducacao As Integer,
                                           IncluirDescricaoCP As Boolean) As DTOEncEducacao

        Dim dto = DB.Select("*," & EncarregadoEducacao.Columns.TipoDocumentoIdentificacao & " IdTipoDoc").From(EncarregadoEducacao.Schema) _
            .Where(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).IsEqualTo(pkEncarregadoEducacao) _
            .ExecuteSingle(Of DTOEncEducacao)()
        ' A missing record gives a blank DTO that still carries the requested key.
        If dto Is Nothing Then dto = New DTOEncEducacao()
        dto.PK_EncarregadoEducacao = pkEncarregadoEducacao

        If (IncluirDescricaoCP) Then
            ' A postal-code key of 0 skips the lookup and leaves CP4, CP3 and Localidade as they
            ' were.
            If dto.Fk_CodigoPostal <> 0 Then
                Dim scp As New DALMISI.T_Codigos_Postai(dto.Fk_CodigoPostal)
                Dim util As New UtilService
                dto.CP4 = util.TryGetValue(scp.Codigo, "")
                dto.CP3 = util.TryGetValue(scp.CP3, "")
                dto.Localidade = util.TryGetValue(scp.Localidade, "")
            End If
        End If

        ' Runs even for a blank DTO, in which case the Parentesco lookup uses Tipo 0.
        Dim paren As New DALMISI.Parentesco_Misi(dto.Tipo)
        dto.Parentesco = paren.Parentesco

        Return dto
    End Function

    ''' <summary>
    ''' Goes through the matrícula's EncarregadoEducacao key; a matrícula without one passes 0,
    ''' which gives the blank DTO.
    ''' </summary>
    Public Function DaDadosEncarregadoEducacaoPelaMatriculaSemCP(pkMatricula As Integer) As DTOEncEducacao
        Dim mat = New Matricula(pkMatricula)

        Return DaDadosEncarregadoEducacao(mat.EncarregadoEducacao, False)
    End Function

    ''' <summary>
    ''' Same as the version without postal code, but with the postal-code description filled in.
    ''' </summary>
    Public Function DaDadosEncarregadoEducacaoPelaMatricula(pkMatricula As Integer) As DTOEncEducacao
        Dim mat = New Matricula(pkMatricula)

        Return DaDadosEncarregadoEducacao(mat.EncarregadoEducacao, True)
    End Function
    ''' <summary>
    ''' Adapts the DTO to the long static V2 signature, including IgnoraSincronizacao,
    ''' CodigoEnquadramento, PlataformaConsentimento and the issuing-country key. gravaLogAlteracoes
    ''' is accepted but not passed on.
    ''' </summary>
    Public Sub GravaDadosMatriculaEncEdu(pkMatricula As Integer,
                                         encEdc As DTOEncEducacao,
                                         user As String,
                                         ip As String,
                                         Optional gravaLogAlteracoes As Boolean = False)
        Dim sData As String = ""

        ' An unset date (Nothing) and the 1 January 1900 sentinel both become "", which makes V2
        ' clear the stored birth date instead of writing a placeholder.
        If Not encEdc.DataNascimento = Nothing AndAlso Not encEdc.DataNascimento.Date = New Date(1900, 1, 1).Date Then sData = encEdc.DataNascimento.To_ddmmyyyy_ZeroPadded


        ' The user string from BuildBySubSonic goes in as UtilizadorLog for Save, while the raw
        ' user and ip are passed on for the change logs.
        GravaDadosMatriculaEncEdu_V2(
            pkMatricula,
            encEdc.Tipo,
            encEdc.Nome,
            encEdc.Residencia,
            encEdc.Fk_CodigoPostal,
            encEdc.Telefone,
            encEdc.Telemovel,
            encEdc.Fax,
            encEdc.Email,
            encEdc.Nif,
            encEdc.Fk_Nacionalidade,
            encEdc.Fk_Naturalidade,
            encEdc.Fk_Distrito,
            encEdc.Fk_Concelho,
            encEdc.Fk_Freguesia,
            encEdc.Fk_FormacaoProfissional,
            encEdc.Fk_Profissao,
            encEdc.Fk_SituacaoEmprego,
            BuildBySubSonic(user, ip, 50),
            sData,
            encEdc.DocIdent,
            encEdc.Sexo,
            encEdc.IdTipoDoc,
            encEdc.EmailInstitucional,
            encEdc.Niss,
            encEdc.Sns,
            encEdc.IgnoraSincronizacao,
            ip,
            user,
            encEdc.CodigoEnquadramento,
            encEdc.PlataformaConsentimento,
            encEdc.Fk_PaisEmissorDoc)
    End Sub
    ''' <summary>
    ''' Overload without ignoraSincronizacao; it forwards with False, so callers of this form always
    ''' clear that flag on save.
    ''' </summary>
    Public Shared Sub GravaDadosMatriculaEncEdu_V2(IDMatricula As Integer,
                                           TipoEncEdu As Integer,
                                           Nome As String,
                                           Residencia As String,
                                           IDCodPostal As Integer,
                                           Telefone As String,
                                           Telemovel As String,
                                           Fax As String,
                                           Email As String,
                                           NIF As Integer,
                                           IDNacionalidade As Integer,
                                           IDNaturalidade As Integer,
                                           IDDistrito As Integer,
                                           IDConcelho As Integer,
                                           IDFreguesia As Integer,
                                           IDFormacaoProfissional As Integer,
                                           IDProfissao As Integer,
                                           IDSituacaoEmprego As Integer,
                                           UtilizadorLog As String,
                                           DataNascimentoEE As String,
                                           DocIdentEE As String,
                                           Sexo As String,
                                           IdTipoDocIdentificacao As Integer,
                                           emailInstitucional As String,
                                           niss As String,
                                           sns As String,
                                           EnderecoIP As String,
                                           user As String,
                                           CodigoEnquadramento As String,
                                           PlataformaConsentimento As String,
                                           Optional idPaisEmissorDoc As Integer? = Nothing)

        GravaDadosMatriculaEncEdu_V2(
            IDMatricula,
            TipoEncEdu,
            Nome,
            Residencia,
            IDCodPostal,
            Telefone,
            Telemovel,
            Fax,
            Email,
            NIF,
            IDNacionalidade,
            IDNaturalidade,
            IDDistrito,
            IDConcelho,
            IDFreguesia,
            IDFormacaoProfissional,
            IDProfissao,
            IDSituacaoEmprego,
            UtilizadorLog,
            DataNascimentoEE,
            DocIdentEE,
            Sexo,
            IdTipoDocIdentificacao,
            emailInstitucional,
            niss,
            sns,
            False,
            EnderecoIP,
            user,
            CodigoEnquadramento,
            PlataformaConsentimento,
            idPaisEmissorDoc)
    End Sub
    ''' <summary>
    ''' Writes every field of the matrícula's encarregado. If the matrícula has none, or its key
    ''' loads no row, a new record is created, saved, and then linked back to the matrícula.
    ''' Otherwise the current values are logged first, so the logs see the state before any
    ''' assignment.
    ''' </summary>
    Public Shared Sub GravaDadosMatriculaEncEdu_V2(IDMatricula As Integer,
                                           TipoEncEdu As Integer,
                                           Nome As String,
                                           Residencia As String,
                                           IDCodPostal As Integer,
                                           Telefone As String,
                                           Telemovel As String,
                                           Fax As String,
                                           Email As String,
                                           NIF As Integer,
                                           IDNacionalidade As Integer,
                                           IDNaturalidade As Integer,
                                           IDDistrito As Integer,
                                           IDConcelho As Integer,
                                           IDFreguesia As Integer,
                                           IDFormacaoProfissional As Integer,
                                           IDProfissao As Integer,
                                           IDSituacaoEmprego As Integer,
                                           UtilizadorLog As String,
                                           DataNascimentoEE As String,
                                           DocIdentEE As String,
                                           Sexo As String,
                                           IdTipoDocIdentificacao As Integer,
                                           emailInstitucional As String,
                                           niss As String,
                                           sns As String,
                                           ignoraSincronizacao As Boolean,
                                           EnderecoIP As String,
                                           user As String,
                                           CodigoEnquadramento As String,
                                           PlataformaConsentimento As String,
                                           Optional idPaisEmissorDoc As Integer? = Nothing)

        Dim Novo As Boolean

        Novo = False
        Dim Matr As New Matricula(IDMatricula)
        Dim EncEdu As New EncarregadoEducacao(Matr.EncarregadoEducacao)
        ' IsNew marks the create path; Novo remembers it because EncEdu stops being new once it is
        ' saved.
        If EncEdu.IsNew Then
            Novo = True
        Else
            ' Both logs run before the fields are overwritten; moving them after the assignments
            ' would record the new values as the old ones.
            Dim LogSrv As New LogService
            LogSrv.SaveAlteracaoDadosEE(EncEdu, UtilizadorLog, EnderecoIP)
            Dim SrvMat = New BriteRix.DAL.MatriculaService
            Dim IdAluno = SrvMat.GetIDAlunoPelaMatricula(IDMatricula)
            LogMatriculaService.LogEncEduProfissional(AppItem.MilaLia, IDMatricula, IdAluno, EncEdu, TipoEncEdu, Nome, Residencia,
                                                      IDCodPostal, Telefone, Telemovel, Fax, Email, NIF, IDNacionalidade,
                                                      IDNaturalidade, IDDistrito, IDConcelho, IDFreguesia, IDFormacaoProfissional, IDProfissao,
                                                      IDSituacaoEmprego, DataNascimentoEE, DocIdentEE, Sexo, IdTipoDocIdentificacao,
                                                      emailInstitucional, niss, sns, ignoraSincronizacao, user, EnderecoIP)

        End If
        ' Keeps the document type from before the overwrite, so a change of type can be detected
        ' below.
        Dim tipoDocumentoAtual = EncEdu.TipoDocumentoIdentificacao
        EncEdu.Tipo = TipoEncEdu
        EncEdu.Nome = Nome
        EncEdu.Residencia = Residencia
        EncEdu.Fk_CodigoPostal = IDCodPostal
        EncEdu.Telefone = Telefone
        EncEdu.Telemovel = Telemovel
        EncEdu.Fax = Fax
        EncEdu.Email = Email
        EncEdu.Nif = NIF
        EncEdu.Fk_Nacionalidade = IDNacionalidade
        EncEdu.Fk_Naturalidade = IDNaturalidade
        EncEdu.Fk_Distrito = IDDistrito
        EncEdu.Fk_Concelho = IDConcelho
        EncEdu.Fk_Freguesia = IDFreguesia
        EncEdu.Fk_FormacaoProfissional = IDFormacaoProfissional
        EncEdu.Fk_Profissao = IDProfissao
        EncEdu.Fk_SituacaoEmprego = IDSituacaoEmprego
        ' A blank or unparsable date clears the column instead of failing; a valid string is
        ' converted with CDateMinha and keeps only the date part.
        If Trim(DataNascimentoEE) <> "" AndAlso IsDate(DataNascimentoEE) Then
            EncEdu.DataNascimento = UtilService.CDateMinha(DataNascimentoEE).Date
        Else
            EncEdu.DataNascimentoHasValue = False
        End If
        EncEdu.DocIdent = DocIdentEE
        EncEdu.Sexo = Sexo
        EncEdu.TipoDocumentoIdentificacao = IdTipoDocIdentificacao
        ' When the issuing-country rule applies, an explicit country wins. Without one, a changed
        ' document type resets the country to 0 and an unchanged type keeps the stored country.
        ' Aplica then runs on the updated entity.
        If PaisEmissorDocumento.SeAplica Then
            If idPaisEmissorDoc.HasValue Then
                EncEdu.Fk_PaisEmissorDoc = idPaisEmissorDoc.Value
            ElseIf EncEdu.TipoDocumentoIdentificacao <> tipoDocumentoAtual Then
                EncEdu.Fk_PaisEmissorDoc = 0
            End If
            PaisEmissorDocumento.Aplica(EncEdu)
        End If
        EncEdu.EmailInstitucional = emailInstitucional
        EncEdu.Niss = niss
        EncEdu.Sns = sns
        EncEdu.IgnoraSincronizacao = ignoraSincronizacao

        EncEdu.CodigoEnquadramento = CodigoEnquadramento
        ' An empty PlataformaConsentimento leaves the stored value alone, while every other text
        ' field is overwritten even with "".
        If Not String.IsNullOrEmpty(PlataformaConsentimento) Then
            EncEdu.PlataformaConsentimento = PlataformaConsentimento
        End If
        ' Save comes before the matrícula link, because a new record has no key until it is saved.
        EncEdu.Save(UtilizadorLog)

        If Novo Then
            Matr.EncarregadoEducacao = EncEdu.Pk_EncarregadoEducacao
            Matr.Save(UtilizadorLog)
        End If
    End Sub

    ''' <summary>
    ''' Same as GravaDadosMatriculaEncEdu but goes through the shorter static overload, so
    ''' institutional email, NISS, SNS, sync flag, enquadramento, consent platform and the explicit
    ''' issuing country are left as stored.
    ''' </summary>
    Public Sub GravaDadosMatriculaEncEdu_Profissional(pkMatricula As Integer,
                                         encEdc As DTOEncEducacao,
                                         user As String,
                                         ip As String)
        Dim sData As String = ""

        ' Same date rule as above: an unset or 1900 date is sent as "" and clears the stored birth
        ' date.
        If Not encEdc.DataNascimento = Nothing AndAlso Not encEdc.DataNascimento.Date = New Date(1900, 1, 1).Date Then sData = encEdc.DataNascimento.To_ddmmyyyy_ZeroPadded


        ' ip goes in as EnderecoIP; the raw user is not passed, so the log call inside uses
        ' UtilizadorLog as its user.
        GravaDadosMatriculaEncEdu(
            pkMatricula,
            encEdc.Tipo,
            encEdc.Nome,
            encEdc.Residencia,
            encEdc.Fk_CodigoPostal,
            encEdc.Telefone,
            encEdc.Telemovel,
            encEdc.Fax,
            encEdc.Email,
            encEdc.Nif,
            encEdc.Fk_Nacionalidade,
            encEdc.Fk_Naturalidade,
            encEdc.Fk_Distrito,
            encEdc.Fk_Concelho,
            encEdc.Fk_Freguesia,
            encEdc.Fk_FormacaoProfissional,
            encEdc.Fk_Profissao,
            encEdc.Fk_SituacaoEmprego,
            BuildBySubSonic(user, ip, 50),
            sData,
            encEdc.DocIdent,
            encEdc.Sexo,
            encEdc.IdTipoDoc,
            ip)
    End Sub

    ''' <summary>
    ''' Shorter form of the V2 write: same create-or-log-then-update flow, but it never touches
    ''' EmailInstitucional, Niss, Sns, IgnoraSincronizacao, CodigoEnquadramento or
    ''' PlataformaConsentimento, and it has no explicit issuing country.
    ''' </summary>
    Public Shared Sub GravaDadosMatriculaEncEdu(IDMatricula As Integer,
                                           TipoEncEdu As Integer,
                                           Nome As String,
                                           Residencia As String,
                                           IDCodPostal As Integer,
                                           Telefone As String,
                                           Telemovel As String,
                                           Fax As String,
                                           Email As String,
                                           NIF As Integer,
                                           IDNacionalidade As Integer,
                                           IDNaturalidade As Integer,
                                           IDDistrito As Integer,
                                           IDConcelho As Integer,
                                           IDFreguesia As Integer,
                                           IDFormacaoProfissional As Integer,
                                           IDProfissao As Integer,
                                           IDSituacaoEmprego As Integer,
                                           UtilizadorLog As String,
                                           DataNascimentoEE As String,
                                           DocIdentEE As String,
                                           Sexo As String,
                                           IdTipoDocIdentificacao As Integer,
                                           EnderecoIP As String)

        Dim Novo As Boolean

        Novo = False
        Dim Matr As New Matricula(IDMatricula)
        ' The encarregado key comes from the matrícula; 0 or a key with no row takes the create
        ' path.
        Dim EncEdu As New EncarregadoEducacao(Matr.EncarregadoEducacao)
        If EncEdu.IsNew Then
            Novo = True
        Else
            Dim LogSrv As New LogService
            LogSrv.SaveAlteracaoDadosEE(EncEdu, UtilizadorLog, EnderecoIP)
            Dim SrvMat = New BriteRix.DAL.MatriculaService
            Dim IdAluno = SrvMat.GetIDAlunoPelaMatricula(IDMatricula)
            ' The fields this overload does not handle go to the log as "", and UtilizadorLog is
            ' also passed where the user goes.
            LogMatriculaService.LogEncEduProfissional(AppItem.MilaLia, IDMatricula, IdAluno, EncEdu, TipoEncEdu, Nome, Residencia,
                                                      IDCodPostal, Telefone, Telemovel, Fax, Email, NIF, IDNacionalidade,
                                                      IDNaturalidade, IDDistrito, IDConcelho, IDFreguesia, IDFormacaoProfissional, IDProfissao,
                                                      IDSituacaoEmprego, DataNascimentoEE, DocIdentEE, Sexo, IdTipoDocIdentificacao,
                                                      "", "", "", UtilizadorLog, EnderecoIP)

        End If
        ' Captured before the overwrite so the change test below compares old and new types.
        Dim tipoDocumentoAtual = EncEdu.TipoDocumentoIdentificacao
        EncEdu.Tipo = TipoEncEdu
        EncEdu.Nome = Nome
        EncEdu.Residencia = Residencia
        EncEdu.Fk_CodigoPostal = IDCodPostal
        EncEdu.Telefone = Telefone
        EncEdu.Telemovel = Telemovel
        EncEdu.Fax = Fax
        EncEdu.Email = Email
        EncEdu.Nif = NIF
        EncEdu.Fk_Nacionalidade = IDNacionalidade
        EncEdu.Fk_Naturalidade = IDNaturalidade
        EncEdu.Fk_Distrito = IDDistrito
        EncEdu.Fk_Concelho = IDConcelho
        EncEdu.Fk_Freguesia = IDFreguesia
        EncEdu.Fk_FormacaoProfissional = IDFormacaoProfissional
        EncEdu.Fk_Profissao = IDProfissao
        EncEdu.Fk_SituacaoEmprego = IDSituacaoEmprego
        If Trim(DataNascimentoEE) <> "" AndAlso IsDate(DataNascimentoEE) Then
            EncEdu.DataNascimento = UtilService.CDateMinha(DataNascimentoEE).Date
        Else
            EncEdu.DataNascimentoHasValue = False
        End If
        EncEdu.DocIdent = DocIdentEE
        EncEdu.Sexo = Sexo
        EncEdu.TipoDocumentoIdentificacao = IdTipoDocIdentificacao
        ' Without an explicit country, the country is reset to 0 only when the document type
        ' changed; otherwise the stored value is kept before Aplica runs.
        If PaisEmissorDocumento.SeAplica Then
            If EncEdu.TipoDocumentoIdentificacao <> tipoDocumentoAtual Then
                EncEdu.Fk_PaisEmissorDoc = 0
            End If
            PaisEmissorDocumento.Aplica(EncEdu)
        End If
        ' Saved first so a new record has a key before the matrícula is pointed at it.
        EncEdu.Save(UtilizadorLog)

        If Novo Then
            Matr.EncarregadoEducacao = EncEdu.Pk_EncarregadoEducacao
            Matr.Save(UtilizadorLog)
        End If
    End Sub

    ''' <summary>
    ''' Maps each requested matrícula to its encarregado key. Every distinct input key, plus 0,
    ''' starts at 0, so a matrícula with no row or no encarregado reads as 0 rather than being
    ''' missing. For example, {5, 7} where 7 has no row gives {0: 0, 5: its encarregado, 7: 0}.
    ''' </summary>
    Public Function DaPksEncarregadosEducacaoPorMatricula(pksMatriculas As IEnumerable(Of Integer)) As Dictionary(Of Integer, Integer)
        Dim utilService As New UtilService
        Dim dt As New DataTable
        Dim dic As New Dictionary(Of Integer, Integer)
        ' The 0 key is present even when the early return below fires on an empty input.
        dic(0) = 0

        If Not pksMatriculas.HasItems Then Return dic

        ' Replaces the seed dictionary; Distinct keeps ToDictionary from throwing on repeated
        ' keys.
        dic = pksMatriculas.Union({0}).Distinct.ToDictionary(Function(k) k, Function(v) 0)

        ' One query per chunk of 2000 distinct keys, merged into a single table.
        For Each idsMatriculas In utilService.GetSplittedList(pksMatriculas.Distinct, 2000)
            dt.Merge(DB.Select(Matricula.Columns.Pk_Matricula, Matricula.Columns.EncarregadoEducacao) _
                         .From(Matricula.Schema) _
                         .Where(Matricula.Columns.Pk_Matricula).In(idsMatriculas) _
                         .ExecuteDataSet.Tables(0))
        Next

        If IsNothing(dt) OrElse dt.Rows.Count = 0 Then Return dic

        ' Overwrites the seeded 0s with the stored values.
        For Each dr As DataRow In dt.Rows
            dic(dr.Try(Matricula.Columns.Pk_Matricula, 0)) = dr.Try(Matricula.Columns.EncarregadoEducacao, 0)
        Next

        Return dic
    End Function

    ''' <summary>
    ''' Reads the encarregado key stored on one matrícula row.
    ''' </summary>
    Public Function DaIDEncarregadoEducacao(idMatricula As Integer) As Integer
        Dim encEducacao As Integer = DB.Select(Matricula.Columns.EncarregadoEducacao) _
                    .From(Matricula.Schema) _
                    .Where(Matricula.Columns.Pk_Matricula) _
                             .IsEqualTo(idMatricula) _
                             .ExecuteScalar(Of Integer)()
        Return encEducacao
    End Function

    ''' <summary>
    ''' Groups by matrícula key and returns the first group's key; if the student has several
    ''' matrículas in the year, only one of them is returned.
    ''' </summary>
    Public Function GetPKMatricula(pkAluno As Integer, anoLectivo As Integer) As Integer
        Dim pkMatricula As Integer = DB.Select(New Aggregate(Matricula.Columns.Pk_Matricula, "PK", AggregateFunction.GroupBy)) _
                    .From(Matricula.Schema) _
                    .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                    .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                    .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                    .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                             .ExecuteScalar(Of Integer)()

        Return pkMatricula
    End Function

    ''' <summary>
    ''' For each of the student's matrículas in the year, it refreshes the linked encarregado from
    ''' the data ListarDadosFiliacaoOuProprio gives for the encarregado's Tipo, and writes it back
    ''' through GravaDadosMatriculaEncEdu. Only existing encarregados of Tipo 1, 2 or 9 are touched.
    ''' </summary>
    Public Sub GravarDadosDaFiliacaoOuProprioParaEncEdc(pkAluno As Integer, anoLectivo As Integer, user As String, ip As String)
        Dim servAluno = New AlunoService
        ' An empty situations list means all situations, so matrículas in any state are included.
        Dim dic = ListarIDsMatriculas({pkAluno}, anoLectivo, New List(Of Integer))
        For Each matricula In dic.Keys
            Dim mat = New Matricula(matricula)
            Dim encEducacao As New EncarregadoEducacao(mat.EncarregadoEducacao)

            ' Matrículas without a stored encarregado are skipped; the refresh never creates one.
            If encEducacao Is Nothing OrElse encEducacao.IsNew Then Continue For
            If Not encEducacao.Tipo.IsIn({1, 2, 9}) Then Continue For


            Dim dto = servAluno.ListarDadosFiliacaoOuProprio(pkAluno, encEducacao.Tipo)
            ' For Tipo 9, the three professional fields are taken from the stored encarregado
            ' rather than from the rebuilt DTO.
            If encEducacao.Tipo = 9 Then
                dto.Fk_FormacaoProfissional = encEducacao.Fk_FormacaoProfissional
                dto.Fk_SituacaoEmprego = encEducacao.Fk_SituacaoEmprego
                dto.Fk_Profissao = encEducacao.Fk_Profissao
            End If

            ' For Tipo 1 or 2 with IgnoraSincronizacao on, the stored name and flag are kept.
            ' Without this, the save below would overwrite the name and clear the flag, because V2
            ' writes IgnoraSincronizacao from the DTO.
            If encEducacao.Tipo.IsIn({1, 2}) AndAlso encEducacao.IgnoraSincronizacao Then
                dto.IgnoraSincronizacao = encEducacao.IgnoraSincronizacao
                dto.Nome = encEducacao.Nome
            End If
            ' CodigoEnquadramento is carried over too, since V2 writes it unconditionally.
            dto.CodigoEnquadramento = encEducacao.CodigoEnquadramento
            ' Resolves to the instance GravaDadosMatriculaEncEdu with the DTO, so the write goes
            ' through V2 and is logged as a change.
            GravaDadosMatriculaEncEdu(matricula, dto, user, ip)

        Next
    End Sub

    ''' <summary>
    ''' Returns a map from matrícula key to student key for the given students and year, limited to
    ''' lines whose situation is in situacoes.
    ''' </summary>
    Public Function ListarIDsMatriculas(pksAluno As IEnumerable(Of Integer),
                                        anoLectivo As Integer,
                                        situacoes As IEnumerable(Of Integer)) As Dictionary(Of Integer, Integer)


        ' An empty filter is replaced with every situation key in the table, so the IN clause
        ' below is never empty and effectively matches all situations.
        If situacoes.Count = 0 Then
            Dim colSit = New SituacaoMatriculaCollection().Load
            situacoes = colSit.Select(Function(x) x.Pk_SituacaoMatricula)
        End If

        ' Grouping by both columns collapses the several lines of one matrícula into one row, so
        ' the dictionary gets each matrícula once.
        Dim dt = DB.Select(New Aggregate(Matricula.Columns.Pk_Matricula, "PK", AggregateFunction.GroupBy),
                New Aggregate(Matricula.Columns.Fk_Aluno, "FK", AggregateFunction.GroupBy)) _
            .From(Matricula.Schema) _
            .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .Where(Matricula.Columns.Fk_Aluno).In(pksAluno) _
            .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
            .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).In(situacoes) _
            .ExecuteDataSet.Tables(0)

        Return dt.ToDictionary(Of Integer, Integer)("PK", "FK")
    End Function


    ''' <summary>
    ''' Sets the six exit permissions from integer codes: -1 or any lower value leaves the column
    ''' null, 1 sets True, and 0 or any other positive value sets False. For example, sairAlmoco 2
    ''' stores False.
    ''' </summary>
    Public Sub GravaDadosMatriculaSaida(pkMatricula As Integer,
                                        sairLivre As Integer,
                                        sairAlmoco As Integer,
                                        sairTempo As Integer,
                                        sairAcompanhado As Integer,
                                        sairFuros As Integer,
                                        sairIntervalos As Integer,
                                        extra As String,
                                        user As String,
                                        ip As String)
        Dim Mat As New Matricula(pkMatricula)
        ' The column is first marked as having no value, so a code below 0 leaves it null and does
        ' not keep the old value.
        Mat.AutorizaSairLivreHasValue = False
        ' The right-hand side is a comparison, so the property gets the Boolean sairLivre = 1.
        If sairLivre > -1 Then Mat.AutorizaSairLivre = sairLivre = 1

        Mat.AutorizaSairAlmocoHasValue = False
        If sairAlmoco > -1 Then Mat.AutorizaSairAlmoco = sairAlmoco = 1

        Mat.AutorizaSairTempoHasValue = False
        If sairTempo > -1 Then Mat.AutorizaSairTempo = sairTempo = 1

        Mat.AutorizaSairAcompanhadoHasValue = False
        If sairAcompanhado > -1 Then Mat.AutorizaSairAcompanhado = sairAcompanhado = 1

        Mat.AutorizaSairFurosHasValue = False
        If sairFuros > -1 Then Mat.AutorizaSairFuros = sairFuros = 1

        Mat.AutorizaSairIntervaloHasValue = False
        If sairIntervalos > -1 Then Mat.AutorizaSairIntervalo = sairIntervalos = 1

        ' An empty extra keeps the stored value; nothing here can clear it.
        If extra <> "" Then Mat.Extra = extra

        ' Mid keeps the first 50 characters of user for the Save user string; no change log is
        ' written here.
        Mat.Save(Mid(user, 1, 50))
    End Sub

    ''' <summary>
    ''' Logs the old and new observations only when the text differs, but always saves.
    ''' </summary>
    Public Shared Sub GravaDadosMatriculaObservacoes(IDMatricula As Integer, Observacoes As String, UtilizadorLOG As String, user As String, ip As String)

        Dim Mat As New Matricula(IDMatricula)
        If Not Mat.Observacoes = Observacoes Then
            Dim SrvMat As New BriteRix.DAL.MatriculaService
            Dim IdAluno = SrvMat.GetIDAlunoPelaMatricula(IDMatricula)
            LogMatriculaService.LogMatriculaObservacao(AppItem.MilaLia, IDMatricula, IdAluno, Mat.Observacoes, Observacoes, user, ip)
        End If
        ' Assigned and saved even when unchanged.
        Mat.Observacoes = Observacoes
        Mat.Save(UtilizadorLOG)
    End Sub

    ''' <summary>
    ''' Writes the supplementary fields of a matrícula. Tri-state permissions and Transporte use -1
    ''' for null, 1 for True and anything else for False; empty cooperation dates clear their
    ''' columns, and dataAlteracaoASE is kept only when its year is after 1900.
    ''' </summary>
    Public Shared Sub GravaDadosMatriculaSuplementar(IDMatricula As Integer, SairLivre As Integer, SairAlmoco As Integer, SairTempo As Integer,
                                                     SairAcompanhado As Integer, SairFuro As Integer, SairIntervalo As Integer,
                                                     Trabalhador As Boolean, AlunoNEE As Boolean,
                                                     EscalaoASe As String, EscalaoEIniciativas As String, Transporte As Integer,
                                                     Zona As Integer, ContratoME As Integer, IDRegime_Patrocinio As Integer, Escola_Patrocinio As String,
                                                     Grau_Patrocinio As Integer, Capitacao_Desenvol As Double, Encaminhamento_Cooperacao As String,
                                                     Inicio_Cooperacao As String, Validade_Cooperacao As String, EscalaoAbono As Integer,
                                                     ExportarMISI As Boolean, ExportarFSE As Boolean,
                                                     UtilizadorLOG As String, extra As String, CodigoMISINEE As Integer,
                                                     CEI As Boolean, Repetente As Boolean, NumeroMatriculaPortalEsc As Integer,
                                                     dataAlteracaoASE As Date, EnderecoIP As String, user As String)

        Dim Mat As New Matricula(IDMatricula)
        ' A zero id skips the two LogService entries, which still run when the row does not exist.
        If Not IDMatricula = Nothing Then
            Dim LogSrv As New LogService
            ' The escalão log gets the stored ASE and abono values, read before they are
            ' overwritten below, next to the new ones.
            LogSrv.SaveLogAlteracaoEscalaoAse(Mat.EscalaoAse,
                                              Mat.EscalaoAbonoFamilia,
                                              EscalaoASe,
                                              EscalaoAbono,
                                              Mat, EnderecoIP, UtilizadorLOG,
                                              "7B9317EA-92C4-4720-97E0-3AFDC4920121",
                                              False)

            Dim LogSrv2 As New LogService
            LogSrv2.SetLog(Of Matricula)("3CA1299D-5CC0-4B08-B4EE-C9BBEF5F903D",
                                               Mat,
                                               UtilizadorLOG,
                                               EnderecoIP)
        End If

        ' The detailed change log is written only for an existing matrícula, again before any
        ' assignment.
        If Not Mat.IsNew Then
            Dim SrvMat As New BriteRix.DAL.MatriculaService
            Dim IdAluno = SrvMat.GetIDAlunoPelaMatricula(IDMatricula)

            LogMatriculaService.LogDadosMatriculaProfissional(AppItem.MilaLia, IDMatricula, IdAluno, Mat, SairLivre, SairAlmoco, SairTempo, SairAcompanhado, SairFuro,
                                                 SairIntervalo, Trabalhador, AlunoNEE, EscalaoASe, EscalaoEIniciativas, Transporte,
                                                 Zona, ContratoME, IDRegime_Patrocinio, Escola_Patrocinio, Grau_Patrocinio, Capitacao_Desenvol,
                                                 Encaminhamento_Cooperacao, Inicio_Cooperacao, Validade_Cooperacao, EscalaoAbono, ExportarMISI, ExportarFSE, extra,
                                                 CodigoMISINEE, CEI, Repetente, NumeroMatriculaPortalEsc, dataAlteracaoASE, user, EnderecoIP)
        End If

        Mat.NumeroALPortalMatriculas = NumeroMatriculaPortalEsc
        ' Same mapping for every tri-state below: -1 gives null, 1 gives True, any other value
        ' gives False; for example 0 and 5 both store False.
        Select Case SairLivre
            Case -1 : Mat.AutorizaSairLivreHasValue = False
            Case 1 : Mat.AutorizaSairLivre = True
            Case Else : Mat.AutorizaSairLivre = False
        End Select

        Select Case SairAlmoco
            Case -1 : Mat.AutorizaSairAlmocoHasValue = False
            Case 1 : Mat.AutorizaSairAlmoco = True
            Case Else : Mat.AutorizaSairAlmoco = False
        End Select

        Select Case SairTempo
            Case -1 : Mat.AutorizaSairTempoHasValue = False
            Case 1 : Mat.AutorizaSairTempo = True
            Case Else : Mat.AutorizaSairTempo = False
        End Select

        Select Case SairAcompanhado
            Case -1 : Mat.AutorizaSairAcompanhadoHasValue = False
            Case 1 : Mat.AutorizaSairAcompanhado = True
            Case Else : Mat.AutorizaSairAcompanhado = False
        End Select

        Select Case SairFuro
            Case -1 : Mat.AutorizaSairFurosHasValue = False
            Case 1 : Mat.AutorizaSairFuros = True
            Case Else : Mat.AutorizaSairFuros = False
        End Select

        Select Case SairIntervalo
            Case -1 : Mat.AutorizaSairIntervaloHasValue = False
            Case 1 : Mat.AutorizaSairIntervalo = True
            Case Else : Mat.AutorizaSairIntervalo = False
        End Select

        Mat.TrabalhadorEstudante = Trabalhador

        Mat.AlunoComNEE = AlunoNEE
        Mat.EscalaoAse = EscalaoASe

        ' A default date (year 1) or the 1900 sentinel leaves the stored escalão change date
        ' alone.
        If dataAlteracaoASE.Year > 1900 Then
            Mat.DataAlteracaoEscalao = dataAlteracaoASE
        End If

        Mat.EscalaoEIniciativas = EscalaoEIniciativas
        Mat.EscalaoAbonoFamilia = EscalaoAbono
        Select Case Transporte
            Case -1 : Mat.UsaTransporteHasValue = False
            Case 1 : Mat.UsaTransporte = True
            Case Else : Mat.UsaTransporte = False
        End Select
        Mat.Zona = Zona

        Mat.Fk_ContratoME = ContratoME
        Mat.IDRegime_Patrocinio = IDRegime_Patrocinio
        Mat.EscolaEnsinoRegular_Patrocinio = Escola_Patrocinio
        Mat.Grau_Patrocinio = Grau_Patrocinio
        Mat.Capitacao_Desenvolvimento = Capitacao_Desenvol
        Mat.Encaminhamento_Cooperacao = Encaminhamento_Cooperacao
        ' A blank string clears the start date; anything else goes through CDateMinha and keeps
        ' only the date part.
        If Trim(Inicio_Cooperacao) <> "" Then
            Mat.Inicio_Cooperacao = UtilService.CDateMinha(Inicio_Cooperacao).Date
        Else
            Mat.Inicio_CooperacaoHasValue = False
        End If
        If Trim(Validade_Cooperacao) <> "" Then
            Mat.Validade_Cooperacao = UtilService.CDateMinha(Validade_Cooperacao).Date
        Else
            Mat.Validade_CooperacaoHasValue = False
        End If
        Mat.ExportarMISI = ExportarMISI
        Mat.ExportarParaFSE = ExportarFSE
        Mat.Extra = extra
        Mat.CodigoMISI_Nee = CodigoMISINEE
        Mat.AlunoCEI = CEI
        Mat.AlunoRepetente = Repetente
        ' Saved with UtilizadorLOG, while the user and EnderecoIP parameters only feed the logs.
        Mat.Save(UtilizadorLOG)

    End Sub

    ''' <summary>
    ''' Writes the statistical fields and the class-role flags of a matrícula after logging the old
    ''' and new values; RepresentantePais is written but is not part of that log.
    ''' </summary>
    Public Shared Sub GravaDadosMatriculaEstatistico(IDMatricula As Integer, TemComputador As Integer, TemInternet As Integer, HorasApoio As Double,
                                                     AbandonouApoio As Boolean, Actividade As Boolean, HorasActividade As Integer,
                                                     Despacho50_2005 As Integer, RepresentantePais As Boolean, DelegadoTurma As Boolean,
                                                     SubDelegadoTurma As Boolean, UtilizadorLOG As String, user As String, ip As String)

        Dim Mat As New Matricula(IDMatricula)

        If Not Mat.IsNew Then
            Dim SrvMat As New BriteRix.DAL.MatriculaService
            Dim IdAluno = SrvMat.GetIDAlunoPelaMatricula(IDMatricula)

            ' Old TemComputador and TemInternet values are converted to -1 (null), 1 (True) or 0
            ' (False), so they compare directly with the incoming codes.
            LogMatriculaService.LogDadosMatriculaEstatisticosProfissional(AppItem.MilaLia, IDMatricula, IdAluno,
                    If(Mat.TemComputadorHasValue, If(Mat.TemComputador = True, 1, 0), -1),
                    If(Mat.TemInternetHasValue, If(Mat.TemInternet = True, 1, 0), -1),
                    Mat.HorasApoio, Mat.AbandonouApoio, Mat.ActividadeOrientacao, Mat.HorasActividade, Mat.Despacho50_2005,
                    Mat.DelegadoTurma, Mat.SubDelegadoTurma, TemComputador, TemInternet, HorasApoio, AbandonouApoio, Actividade, HorasActividade,
                    Despacho50_2005, DelegadoTurma, SubDelegadoTurma, user, ip)
        End If

        ' TemComputador and TemInternet use the same code mapping: -1 gives null, 1 gives True,
        ' any other value gives False.
        Select Case TemComputador
            Case -1 : Mat.TemComputadorHasValue = False
            Case 1 : Mat.TemComputador = True
            Case Else : Mat.TemComputador = False
        End Select
        Select Case TemInternet
            Case -1 : Mat.TemInternetHasValue = False
            Case 1 : Mat.TemInternet = True
            Case Else : Mat.TemInternet = False
        End Select
        Mat.HorasApoio = HorasApoio
        Mat.AbandonouApoio = AbandonouApoio
        Mat.ActividadeOrientacao = Actividade
        Mat.HorasActividade = HorasActividade
        Mat.Despacho50_2005 = Despacho50_2005
        ' Writes RepresentantePais directly, without the sibling clearing that
        ' GravaRepresentantePais does.
        Mat.RepresentantePais = RepresentantePais
        Mat.DelegadoTurma = DelegadoTurma
        Mat.SubDelegadoTurma = SubDelegadoTurma
        Mat.Save(UtilizadorLOG)
    End Sub

#Region "Turmas"
    ''' <summary>
    ''' Turmas of the student in the year through lines in situation 1 only, across all matrículas.
    ''' </summary>
    Public Function GetTurmasSimplesDoAluno(IDAluno As Integer, AnoLetivo As Integer) As List(Of DTOTurmaSimples)
        Dim mtSrv = New ProfissionalMatriculaService
        Return mtSrv.GetTurmasDoAluno(IDAluno, AnoLetivo, True, 0)
    End Function


    ''' <summary>
    ''' Lists the distinct turmas the student reaches through matrícula lines in the year,
    ''' optionally limited to lines in situation 1 and to one matrícula; idMatricula 0 or less means
    ''' no matrícula filter.
    ''' </summary>
    Public Function GetTurmasDoAluno(idAluno As Integer, anoLetivo As Integer, soSituacaoMatriculado As Boolean, idMatricula As Integer) As List(Of DTOTurmaSimples)
        Dim retList As New List(Of DTOTurmaSimples)

        ' Grouping by turma, ano and designação removes the repeats that come from several lines
        ' in the same turma.
        Dim sSQL As SqlQuery = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IdTurma", AggregateFunction.GroupBy),
                                         New Aggregate(Turma.Fk_AnoColumn, "IdAno", AggregateFunction.GroupBy),
                                         New Aggregate(Turma.DesignacaoColumn, "Designacao", AggregateFunction.GroupBy)) _
            .From(OfertaTurno.Schema) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
            .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
            .And(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno)

        ' SqlQuery conditions are appended to the same query object, so the optional filters must
        ' be added before it runs below.
        If soSituacaoMatriculado Then
            sSQL = sSQL.And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(1)
        End If

        If idMatricula > 0 Then
            sSQL = sSQL.And(Matricula.Columns.Pk_Matricula).IsEqualTo(idMatricula)
        End If

        For Each linha As DataRow In sSQL.ExecuteDataSet.Tables(0).Rows
            Dim idTurma = linha.Try("IdTurma", 0)
            Dim idAno = linha.Try("IdAno", 0)
            ' The name is the ano description with the non-123 form, then a space and the
            ' designação.
            Dim nomeTurma = BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(idAno, False) & " " & linha.Try(Of String)("Designacao", "")

            retList.Add(New DTOTurmaSimples With {
                        .IdTurma = idTurma,
                        .IdAno = idAno,
                        .NomeTurmaComAno = nomeTurma
            })
        Next

        Return retList
    End Function

    ''' <summary>
    ''' Returns the student's turma with the highest ano id among lines in situation 1; with no
    ''' turmas, FirstOrDefault gives the type's default value.
    ''' </summary>
    Public Function GetTurmaDeMaiorAnoDoAluno(IdAluno As Integer, AnoLetivo As Integer) As DTOTurmaSimples
        Dim dto As New DTOTurmaSimples
        Dim listaTurmas = GetTurmasSimplesDoAluno(IdAluno, AnoLetivo)
        Dim r = listaTurmas.OrderByDescending(Function(x) x.IdAno)
        If r Is Nothing Then Return dto

        Return r.OrderByDescending(Function(x) x.IdAno).FirstOrDefault()
    End Function

#End Region

    ''' <summary>
    ''' Returns at most one entry: the student's most recent matrícula in the year by DataMatricula,
    ''' with its date and the turma of highest ano reached through that matrícula's lines in any
    ''' situation.
    ''' </summary>
    Public Shared Function DaMatriculaTurmaAluno(idAluno As Integer, anoLetivo As Integer) As List(Of DTOMatriculaTurma)
        Dim retList As New List(Of DTOMatriculaTurma)
        ' Nothing for an Integer is 0, so an id of 0 gives an empty list.
        If idAluno = Nothing Then Return retList

        Dim dto As DTOAlunoTurmaMatricula = DaAlunoTurmaMatricula(idAluno, anoLetivo)
        ' FK_Matricula is 0 when no matrícula was found, and the list stays empty.
        If Not dto.FK_Matricula > 0 Then Return retList

        Dim turmaDescricao As New DTOTurmaSimples
        Dim servMat = New ProfissionalMatriculaService

        ' Filtered by the chosen matrícula and not by situation, so turmas from lines in any state
        ' count.
        Dim list = servMat.GetTurmasDoAluno(idAluno, anoLetivo, False, dto.FK_Matricula)

        If list IsNot Nothing Then
            ' If the list is empty, FirstOrDefault replaces the blank DTO created above.
            turmaDescricao = list.OrderByDescending(Function(x) x.IdAno).FirstOrDefault()
        End If
        retList.Add(New DTOMatriculaTurma With {
            .Pk_Matricula = dto.FK_Matricula,
            .DataMatricula = dto.DataMatriculaStr,
            .Pk_Turma = turmaDescricao.IdTurma,
            .TurmaDesignacao = turmaDescricao.NomeTurmaComAno,
            .AppItem = AppItem.MilaLia
        })

        Return retList
    End Function

    ''' <summary>
    ''' Picks the student's matrícula in the year with the latest DataMatricula, after grouping away
    ''' the repeats from its several lines. With no match it returns the default DTO, whose
    ''' FK_Matricula is 0.
    ''' </summary>
    Private Shared Function DaAlunoTurmaMatricula(idAluno As Integer, anoLetivo As Integer) As DTOAlunoTurmaMatricula

        ' OrderDesc on DataMatricula is what makes the first row the most recent matrícula.
        Dim retDset As DataSet = DB.Select(New Aggregate(Matricula.Pk_MatriculaColumn, "IdMatricula", AggregateFunction.GroupBy),
                                           New Aggregate(Matricula.DataMatriculaColumn, "DataMatricula", AggregateFunction.GroupBy)) _
            .From(Matricula.Schema) _
            .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
            .And(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
            .OrderDesc(Matricula.Columns.DataMatricula) _
            .ExecuteDataSet

        Dim dr As DataRow = Nothing
        Dim dtoAlunoTurmaMat As New DTOAlunoTurmaMatricula(idAluno, 0, "", 0, 0, 0, "", "", 0, "", False, False, True)

        ' With no rows, the default DTO built above is returned as is.
        If retDset.Tables(0).Rows.Count = 0 Then Return dtoAlunoTurmaMat

        dr = retDset.Tables(0).Rows(0)
        dtoAlunoTurmaMat.FK_Matricula = dr.Try("IdMatricula", 0)
        Dim dtMatricula = dr.Try("DataMatricula", New Date(1900, 1, 1))
        ' A null date falls back to 1900 and becomes "" instead of a 01/01/1900 string.
        dtoAlunoTurmaMat.DataMatriculaStr = If(dtMatricula.Year > 1900, dtMatricula.To_ddmmyyyy_ZeroPadded, "")

        Return dtoAlunoTurmaMat
    End Function

End Class

End Namespace
