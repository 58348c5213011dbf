' Reads the links between external users and student process numbers, and builds three things from
' them: per-student email lists, per-login process lists, and an access-management list. For the
' management list, current and historic enrolments load in two parallel tasks and merge into one
' list. Student identity data and school-year names are looked up next, and active permissions
' load in batched IN queries. Distinct students are then processed with Parallel.ForEach, which
' emits one row per student and permission link. Id and login lists go through GetSplittedList
' with size 2000 before each IN query, and the partial results are merged.
#Region " Imports "

Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports SubSonic
Imports TalroZo.ServiceReference1
Imports TalroZo.GLOBAL_
Imports SisoDb
Imports SisoDb.Linq
Imports RestSharp
Imports ServiceStack.Text

#End Region

Partial Public Class UtilzadoresService


#Region " Functions "
    ''' <summary>
    ''' Da os emails de encarregados de educação de multiplos processos
    ''' </summary>
    ''' <param name="processos">Lista de aluno do qual querem os emails</param>
    Public Shared Function DaEMailsUtilizadoresDosProcessos(ByVal processos As IEnumerable(Of Integer)) As Dictionary(Of Integer, IEnumerable(Of EmailsEE))
        ' Each batch query returns its own DataTable, and Merge appends its rows here. The
        ' grouping below therefore sees every batch at once.
        Dim tb As New DataTable
        Dim Util As New GLOBAL_.UtilService

        ' Runs one query per list returned by GetSplittedList with size 2000, so each IN clause
        ' stays bounded. Only links whose login and relationship description are both non-null are
        ' returned.
        For Each P In Util.GetSplittedList(Of Integer)(processos, 2000)
            tb.Merge(DB.Select(RelacaoUtilizadorExternoAluno.Columns.Processo, UtilizadorExterno.Columns.Login, Parentesco.Columns.Descricao).From(RelacaoUtilizadorExternoAluno.Schema) _
                           .InnerJoin(UtilizadorExterno.Pk_UtilizadorExternoColumn, RelacaoUtilizadorExternoAluno.Fk_UtilizadorExternoColumn) _
                           .InnerJoin(Parentesco.Pk_ParentescoColumn, RelacaoUtilizadorExternoAluno.Fk_ParentescoColumn) _
                           .Where(RelacaoUtilizadorExternoAluno.Columns.Processo).[In](P) _
                           .And(UtilizadorExterno.Columns.Login).IsNotNull _
                           .And(Parentesco.Columns.Descricao).IsNotNull _
                            .ExecuteDataSet().Tables(0))
        Next

        ' Row.Try falls back to 0 or an empty string for missing values. Rows are then grouped by
        ' process number, so each key occurs once and ToDictionary cannot hit a duplicate key.
        Dim results = From r In tb.Rows.Cast(Of DataRow)()
                Let row = New With {.processo = r.Try(RelacaoUtilizadorExternoAluno.Columns.Processo, 0), .utilizador = New EmailsEE() With {.Email = r.Try(UtilizadorExterno.Columns.Login, ""), .Parentesco = r.Try(Parentesco.Columns.Descricao, "")}}
                Group row.utilizador By processo = row.processo Into utilizadores = Group
                Select New With {processo, utilizadores}


        ' Only processes that have at least one matching link appear as keys. Callers must handle
        ' absent keys.
        Return results.ToDictionary(Function(x) x.processo, Function(v) v.utilizadores)
    End Function

    ''' <summary>
    ''' Dá a lista de processos dos utilizadores externos indicados nos logins.
    ''' </summary>
    ''' <param name="logins">lista de logones</param>
    ''' <returns>A lista de processos dos utilizaores e logines</returns>
    Public Shared Function DaProcessosPorUtilizadores(ByVal logins As IEnumerable(Of String)) As Dictionary(Of String, List(Of Integer))
        Dim r As Dictionary(Of String, List(Of Integer))
        Dim util As New GLOBAL_.UtilService

        ' An empty or missing login list returns an empty dictionary without touching the
        ' database.
        If Not logins.HasItems Then Return New Dictionary(Of String, List(Of Integer))

        ' Every requested login is pre-seeded in lowercase with an empty list. A login with no
        ' linked students still appears as a key. Logins differing only by case share one key, for
        ' example "ABC" and "abc" both map to "abc".
        r = logins.Select(Function(x) x.ToLower).Distinct.ToDictionary(Function(x) x, Function(v) New List(Of Integer))

        Dim tb As New DataTable

        ' Batches are built from the original, not lowercased, logins. DISTINCT applies within
        ' each batch query only.
        For Each L In util.GetSplittedList(Of String)(logins, 2000)
            tb.Merge(DB.Select("DISTINCT " & UtilizadorExterno.Columns.Login, RelacaoUtilizadorExternoAluno.Columns.Processo) _
                .From(UtilizadorExterno.Schema).InnerJoin(RelacaoUtilizadorExternoAluno.Fk_UtilizadorExternoColumn, UtilizadorExterno.Pk_UtilizadorExternoColumn) _
                .Where(UtilizadorExterno.Columns.Login).[In](L) _
                .ExecuteDataSet().Tables(0))
        Next

        For Each row As DataRow In tb.Rows
            ' Database logins are lowercased so they match the pre-seeded keys. A login not among
            ' the seeds gets its own entry in the following step.
            Dim login As String = row.Try(UtilizadorExterno.Columns.Login, "").ToLower
            Dim proc = row.Try(RelacaoUtilizadorExternoAluno.Columns.Processo, 0)

            ' Guards against logins from the database that do not match a seed, so r(login) never
            ' throws.
            If Not r.ContainsKey(login) Then r(login) = New List(Of Integer)
            r(login).Add(proc)
        Next

        Return r
    End Function


    ''' <summary>
    ''' Dá a lista de processos de um determinado utilizador externo
    ''' </summary>
    ''' <param name="idUser">Fkey do utilizador</param>
    Public Shared Function GetProcessosByUtilizador(ByVal idUser As Integer) As List(Of Integer)
        ' Joins the external user to its student links and keeps each process number once for the
        ' given user key.
        Dim r = DB.Select("DISTINCT " & RelacaoUtilizadorExternoAluno.Columns.Processo) _
        .From(UtilizadorExterno.Schema).InnerJoin(RelacaoUtilizadorExternoAluno.Fk_UtilizadorExternoColumn, UtilizadorExterno.Pk_UtilizadorExternoColumn) _
                .Where(UtilizadorExterno.Columns.Pk_UtilizadorExterno).IsEqualTo(idUser) _
                .ExecuteDataSet().Tables(0)

        ' Converts the single selected column of the result table into a list of integers.
        Return r.ColumnAsList(Of Integer)()
    End Function


    ''' <summary>
    ''' Dá a lista de emails de utilizadores externos (pessoas) do aluno para lista de gestao,
    ''' Começando pelo ano letivo.
    ''' </summary>
    ''' <returns>uma lista de alunos e EE</returns>
    Public Shared Function DaListaGestaoAcessosExterno(ByVal anoLectivo As Integer, ByVal AnoCurricular123 As Boolean, ByVal fkEscola As Integer?, ByVal fkCurso As Integer?, ByVal fkAno As Integer?, ByVal fkTurma As Integer?) As IEnumerable(Of AcessoExternoAluno)
        Dim util As New GLOBAL_.UtilService

        ' A ConcurrentBag is used because rows are added from Parallel.ForEach threads. It keeps
        ' no insertion order, so the returned sequence has no defined order.
        Dim Result As New Concurrent.ConcurrentBag(Of AcessoExternoAluno)

        ' A school year of 0 short-circuits to an empty result.
        If anoLectivo = 0 Then Return Result


        Dim ListaOrig As New List(Of MatriculaTurmaCursoEE)

        ' The list holds the continuation tasks. Waiting on them ensures both loads have been
        ' appended to ListaOrig, not merely fetched.
        Dim t As New List(Of Task)
        Dim c1 = New TaskFactory(Of List(Of MatriculaTurmaCursoEE))
        ' Both continuations may run at the same time, so AddRange is serialised with a lock on
        ' ListaOrig. The final order of ListaOrig depends on which load finished first.
        Dim ac = New Action(Of Task(Of List(Of MatriculaTurmaCursoEE)))(Sub(x)
                                                                            SyncLock ListaOrig
                                                                                ListaOrig.AddRange(x.Result)
                                                                            End SyncLock
                                                                        End Sub)

        ' Current enrolments and historic enrolments are loaded in parallel with the same filters.
        ' fkAno and fkTurma are not passed to either call.
        t.Add(c1.StartNew(Function() UtilService.DaListaAlunosMatriculadosECurso(anoLectivo, AnoCurricular123, fkEscola, fkCurso)).ContinueWith(ac))
        t.Add(c1.StartNew(Function() UtilService.DaListaAlunosMatriculadosHistoricoECurso(anoLectivo, AnoCurricular123, fkEscola, fkCurso)).ContinueWith(ac))
        ' If a task fails, the first inner exception of the AggregateException is rethrown instead
        ' of the wrapper.
        Try
            Task.WaitAll(t.ToArray)
        Catch ex As AggregateException
            Throw ex.InnerExceptions.FirstOrDefault
        End Try

        ' This query is deferred and not distinct. The loop below takes Distinct of it, so a
        ' student with several enrolment rows is visited once.
        Dim ProcessosComErro = From t1 In ListaOrig Select t1.FK_Aluno


        ' With no enrolments there are no students to look up, so the empty bag is returned.
        If Not ProcessosComErro.HasItems Then Return Result
        ' Returns identity data that is indexed by process number below as Alunos(processo).
        Dim Alunos = EnsinoBasico.UtilService.DaIdentAlunos(ProcessosComErro.Distinct)

        ' Only Regular-modality rows feed the year names. DefaultIfEmpty adds one blank enrolment
        ' when there are none, so HashNomeAnoEscolar always receives at least one FK_Ano.
        Dim AnoEscolar = EnsinoBasico.UtilService.HashNomeAnoEscolar(ListaOrig.Where(Function(x) x.Modalidade = ModalidadeDeEnsino.Regular).DefaultIfEmpty(New MatriculaTurmaCursoEE()).Select(Function(x) x.FK_Ano).Distinct)


        Dim listaPermissoes As New List(Of PermissoesAcessoExternoDoAluno)
        For Each procs In util.GetSplittedList(Of Integer)(Alunos.Values.Select(Function(x) x.NumeroProcesso).Distinct, 2000)
            ' Columns are aliased to the property names of PermissoesAcessoExternoDoAluno so
            ' ExecuteTypedList can fill them. Only active users with a login and a non-null
            ' relationship description are kept. Distinct process numbers go through
            ' GetSplittedList with size 2000, one query per returned list.
            listaPermissoes.AddRange(DB.Select(RelacaoUtilizadorExternoAluno.Columns.Processo & " NumeroProcesso", UtilizadorExterno.Columns.Login & " EMail", UtilizadorExterno.Columns.Pk_UtilizadorExterno & " FK_Utilizador", RelacaoUtilizadorExternoAluno.Columns.Pk_RelacaoUtilizadorExternoAluno & " FK_Ligacao", RelacaoUtilizadorExternoAluno.Columns.Fk_Parentesco, RelacaoUtilizadorExternoAluno.Columns.PodeConsultarConsulta & " PodeAcederConsulta", RelacaoUtilizadorExternoAluno.Columns.PodeConsultar & " PodeAcederApp", RelacaoUtilizadorExternoAluno.Columns.FaturacaoDisponivelConsulta & " PodeAcederFacturacaoConsulta", RelacaoUtilizadorExternoAluno.Columns.FaturacaoDisponivelApp & " PodeAcederFacturacaoApp") _
                                       .From(RelacaoUtilizadorExternoAluno.Schema) _
                                       .InnerJoin(UtilizadorExterno.Pk_UtilizadorExternoColumn, RelacaoUtilizadorExternoAluno.Fk_UtilizadorExternoColumn) _
                                       .InnerJoin(Parentesco.Pk_ParentescoColumn, RelacaoUtilizadorExternoAluno.Fk_ParentescoColumn) _
                                       .Where(RelacaoUtilizadorExternoAluno.Columns.Processo).[In](procs) _
                                       .And(UtilizadorExterno.Columns.Ativo).IsEqualTo(1) _
                                       .And(UtilizadorExterno.Columns.Login).IsNotNull _
                                       .And(Parentesco.Columns.Descricao).IsNotNull _
                                       .ExecuteTypedList(Of PermissoesAcessoExternoDoAluno))
        Next

        ' listaPermissoes is fully built before this loop and is only read inside it. Each student
        ' is visited once because of Distinct.
        Parallel.ForEach(ProcessosComErro.Distinct, Sub(processo)
                                               ' The school year is taken from the first enrolment
                                               ' row for the student in ListaOrig.
                                               Dim AnoTurmaCurso = (From a In ListaOrig Where a.FK_Aluno = processo Select a.FK_Ano).FirstOrDefault

                                               ' Among that student's rows for that year, the last
                                               ' one supplies the class name and course.
                                               Dim CursoTurma = (From a In ListaOrig Where a.FK_Aluno = processo AndAlso a.FK_Ano = AnoTurmaCurso Select a).ToList.LastOrDefault

                                               ' Permissions are matched on the enrolment's
                                               ' FK_Aluno, which equals processo. A student with no
                                               ' permission rows adds nothing to Result.
                                               Dim permissoes = (From l In listaPermissoes Where l.NumeroProcesso = CursoTurma.FK_Aluno Select l).ToList
                                               Dim turmaCursoDao = CursoTurma.NomeTurmaExtenso
                                               Dim CursoDao = Cursos.GetFromEnsinoBasicoCursoID(CursoTurma.FK_Curso)

                                               Dim UTg As Gestor_Invoices = Nothing
                                               Dim UPDPs As Gestor_Invoices = Nothing
                                               Dim UEX As Gestor_Invoices = Nothing

                                               ' Users with app access are visited first, but the
                                               ' ConcurrentBag does not preserve this order in the
                                               ' returned sequence.
                                               Dim Objsss = From rr In permissoes Order By rr.PodeAcederApp Descending


                                               For Each l In Objsss

                                                   ' For each linked user, three GestorInvoices lookups
                                                   ' are made, one each for CRCA, PDP and EX.
                                                   UTg = GestorInvoices.GetUtilizador(l.FK_Utilizador, GestorInvoices.Utilizador.CRCA)
                                                   UPDPs = GestorInvoices.GetUtilizador(l.FK_Utilizador, GestorInvoices.Utilizador.PDP)
                                                   UEX = GestorInvoices.GetUtilizador(l.FK_Utilizador, GestorInvoices.Utilizador.EX)

                                                   ' One AcessoExternoAluno is produced per student and
                                                   ' permission link. A student with two linked
                                                   ' guardians yields two rows sharing the same student
                                                   ' fields.
                                                   Result.Add(New AcessoExternoAluno With {.PK_Pessoa = l.FK_Utilizador,
                                                                                                   .GestorInvoicesUEX = UEX,
                                                                                                   .GestorInvoicesUPDPS = UPDPs,
                                                                                                   .GestorInvoicesUTg = UTg,
                                                                                                   .AnoEscolaridade = AnoEscolar(AnoTurmaCurso),
                                                                                                   .Apelido = EnsinoBasico.UtilService.GetPrimeiroUltimoNome(Alunos(processo).Nome).Item2,
                                                                                                   .Curso = CursoDao,
                                                                                                   .DataNascimento = Alunos(processo).Nascimento,
                                                                                                   .Email = l.Email,
                                                                                                   .Fk_Aluno = processo,
                                                                                                   .Nome = Alunos(processo).nome,
                                                                                                   .NomeTurma = turmaCursoDao,
                                                                                                   .NumeroProcesso = processo,
                                                                                                   .PodeAcederApp = l.PodeAcederApp,
                                                                                                   .PodeAcederConsulta = l.PodeAcederConsulta,
                                                                                                   .PodeAcederFacturacaoApp = l.PodeAcederFacturacaoApp,
                                                                                                   .PodeAcederFacturacaoConsulta = l.PodeAcederFacturacaoConsulta,
                                                                                                   .Tipo = l.Parentesco})
                                               Next l
                                           End Sub)

        ' Returned only after Parallel.ForEach completes, so every add has finished.
        Return Result
    End Function

#End Region

End Class
