' Builds, per school year, the regular-education student data for the warehouse loader, keyed by
' process number. DaAlunos first loads evaluation links per class and enrolment, then splits the
' configured levels into at most two groups and runs one large cross-database query per group. It
' adjusts the Transita flag per row and groups the rows by Processo. As a side effect it fills the
' PK_Alunos and PK_Matriculas batches, so code reading those fields depends on this method having
' run for the current Year.
Imports Inovar.DALTENO.services.Log
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core.Extensions.Relatorios
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports SubSonic
Imports System.Collections.Generic
Imports System.Linq
Imports InovarDal
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.LoaderHelperDataStructs

Namespace DataWareHouseV2
Partial Public Class DataWareHouseLoaderV2



#Region "Cache Variables Module4"

#End Region


    ''' <summary>
    ''' Returns every student row for Year, grouped by Processo, and fills PK_Alunos and
    ''' PK_Matriculas from the same rows. A student appears once per discipline of each enrolment,
    ''' because the query joins down to Disciplina.
    ''' </summary>
    Private Function DaAlunos() As Dictionary(Of Integer, List(Of DadosAluno))

        ' Keyed by Processo, which the query defaults to 0 with ISNULL. All students without a
        ' process number therefore share the list under key 0.
        Dim result As New Dictionary(Of Integer, List(Of DadosAluno))

        ' IdentAluno lives in the Ident database, while the main query runs on the Basico
        ' connection. Its table and name column are prefixed with this database name (bdName.dbo)
        ' so the join can cross databases.
        Dim bdName = SQL.GetBdName(ConnString.SubsonicProviderHelpers.Ident)
        Dim FullTableName = bdName & ".dbo"

        ' Loads the evaluation attached to each class/enrolment pair of the year. It is used
        ' further down only to decide Transita for levels 14, 15 and 16.
        Dim _avmats As DataTable = SQL.Q(BdItem.DbBasico, "select a.FK_Turma,a.FK_Matricula,a.FK_AvaliacaoMatricula from M_Turma  join M_Matricula on PK_Turma = FK_Turma  join M_AvaliacaoMatriculaTurma a on PK_Turma = a.FK_Turma and PK_Matricula = a.FK_Matricula where AnoLectivo = @Year", SQL.Parameter("Year", Year))

        ' The lookup key joins turma and matricula with "#", so turma 12 and matricula 345 give
        ' "12#345". A lookup tolerates several evaluations for one key and yields an empty
        ' sequence for a missing key instead of throwing. Each column is read through Try with 0
        ' given as the default.
        Dim _avmatslookup = (From a In _avmats
                             Select FK_Turma = a.Try("FK_Turma", 0), FK_Matricula = a.Try("FK_Matricula", 0), FK_AvaliacaoMatricula = a.Try("FK_AvaliacaoMatricula", 0)).ToLookup(Function(x) x.FK_Turma & "#" & x.FK_Matricula)

        ' Levels that the query below filters through the class year column (Turma.Fk_Ano) rather
        ' than the enrolment level.
        Dim leveisTabelaTurma As List(Of Integer) = {14, 15, 16}.ToList

        ' Each inner list becomes one query, so the two filtering styles below are never mixed in
        ' a single WHERE clause.
        Dim searchList As New List(Of List(Of Integer))
        ' When niveisRegular holds any of 14, 15 or 16, they are split from the rest. For example,
        ' {2, 14, 5, 15} gives l1 = {14, 15} and l2 = {2, 5}, so two queries run. With no such
        ' level, one list containing all levels is used.
        If Me.niveisRegular.Any(Function(x)
                                    Return leveisTabelaTurma.Contains(x)
                                End Function) Then
            Dim l1 As List(Of Integer) = (From x In Me.niveisRegular Where x.IsIn(14, 15, 16) Select x).Distinct.ToList
            searchList.Add(l1)
            ' Except also removes duplicates, and l2 is added only when it has levels, so no query
            ' runs for an empty remainder.
            Dim l2 As List(Of Integer) = Me.niveisRegular.Except(l1).ToList
            If l2.Any Then
                searchList.Add(l2)
            End If
        Else
            searchList.Add(Me.niveisRegular.ToList)
        End If

        For Each nivl In searchList
            ' SELECT DISTINCT collapses repeated rows. Nullable columns get ISNULL defaults so the
            ' typed conversion below gets values. ComplementoCurricular is true only when the LEFT
            ' JOIN finds a LinhaCompCurricular row for the discipline line. TipoEnsino is the
            ' constant 1 for every row. In SQL, Transita is forced true for Fk_Nivel 14, 15 or 16
            ' and otherwise comes from LinhaMatricula.TransitaAno, but the loop below may
            ' overwrite it. The WHERE clause only restricts the class year, and the level filter
            ' is appended afterwards.
            Dim query = "SELECT DISTINCT " &
                                        IdentAluno.Columns.Pk_IdentAluno & " PK_Aluno, " &
                                        "ISNULL(" & IdentAluno.Columns.NumeroProcesso & ", 0) Processo, " &
                                        "ISNULL(" & bdName & "." & IdentAluno.NomeColumn.QualifiedName & ", '') Aluno, " &
                                        "ISNULL(" & IdentAluno.Columns.Sexo & ", '') Genero, " &
                                        "ISNULL(" & IdentAluno.Columns.Nascimento & ", '') DataNascimento, " &
                                        "ISNULL(" & IdentAluno.Columns.Codigo_Nivel_Pai & ", 0) FormacaoAcademicaPai, " &
                                        "ISNULL(" & IdentAluno.Columns.Codigo_Nivel_Mae & ", 0) FormacaoAcademicaMae, " &
                                        "ISNULL(" & IdentAluno.Columns.Codigo_Prof_Mae & ", '') ProfissaoMae, " &
                                        "ISNULL(" & IdentAluno.Columns.Codigo_Prof_Pai & ", '') ProfissaoPai, " &
                                        "ISNULL(" & IdentAluno.Columns.Id_Nacionalidade_Pai & ", 0) IDNacionalidadePai, " &
                                        "ISNULL(" & IdentAluno.Columns.Id_Nacionalidade_Mae & ", 0) IDNacionalidadeMae, " &
                                        "ISNULL(" & IdentAluno.Columns.Id_Nacionalidade & ", 0) IDNacionalidade, " &
                                        "ISNULL(" & IdentAluno.Columns.Id_NaturalidadePais & ", 0) IDNaturalidade , " &
                                        "ISNULL(" & IdentAluno.Columns.Id_Freguesia_Residencia & ", 0) IDFregesiaResidencia, " &
                                        "ISNULL(" & IdentAluno.Columns.Residencia & ", 0) Residencia , " &
                                        "ISNULL(" & IdentAluno.Columns.Id_Naturalidade & ", 0) IDFregesiaNaturalidade , " &
                                        "ISNULL(" & IdentAluno.Columns.NFiscal & ", 0) NIF, " &
                                        "ISNULL(" & Matricula.Columns.AlunoComNEE & ", 0) NEE, " &
                                        "ISNULL(" & Matricula.Columns.Cei & ", 0) CEI , " &
                                        "ISNULL(" & Matricula.Columns.ExportaAlunoMISI & ", 0) MISI , " &
                                        "ISNULL(" & Matricula.Columns.AlunoPIEF & ", 0) PIEF , " &
                                        "ISNULL(" & Matricula.Columns.CurriculoAlternativo & ", 0) PCA , " &
                                        "ISNULL(" & IdentAluno.Columns.Mae & ", '') Mae, " &
                                        "ISNULL(" & IdentAluno.Columns.Pai & ", '') Pai, " &
                                        "ISNULL(" & Matricula.Columns.Fk_EncarregadoEducacao & ", '') IDEncarregadoEducacao , " &
                                        "ISNULL(" & IdentAluno.Columns.Id_Naturalidade_Pai & ", '') IDNaturalidadePai, " &
                                        "ISNULL(" & IdentAluno.Columns.Id_Naturalidade_Mae & ", '') IDNaturalidadeMae, " &
                                        "ISNULL(" & IdentAluno.Columns.Id_Codigo_Postal & ", '') IDCodigoPostal, " &
                                        "ISNULL(" & IdentAluno.Columns.CP4Mae & ", '') CP4Mae, " &
                                        "ISNULL(" & IdentAluno.Columns.CP3Mae & ", '') CP3Mae, " &
                                        "ISNULL(" & IdentAluno.Columns.CPLocalidadeMae & ", '') CPLocalidadeMae, " &
                                        "ISNULL(" & IdentAluno.Columns.CP4Pai & ", '') CP4Pai, " &
                                        "ISNULL(" & IdentAluno.Columns.CP3Pai & ", '') CP3Pai, " &
                                        "ISNULL(" & IdentAluno.Columns.CPLocalidadePai & ", '') CPLocalidadePai, " &
                                        "ISNULL(" & IdentAluno.Columns.DataNascimento_Pai & ", '') DataNascimento_Pai, " &
                                        "ISNULL(" & IdentAluno.Columns.DataNascimento_Mae & ", '') DataNascimento_Mae, " &
                                        "ISNULL(" & IdentAluno.Columns.NElementosAgregado & ", '') NElementosAgregado, " &
                                        "ISNULL(" & IdentAluno.Columns.OutroDocIdent & ", '') OutroDocIdent, " &
                                        "ISNULL(" & IdentAluno.Columns.Id_TipoDocIdent & ", 0) Id_TipoDocIdent,  " &
                                      $"case when(ISNULL( {LinhaCompCurricular.Columns.Fk_LinhaMatricula} , 0) = 0 ) then  cast(0 as bit) else cast(1 as bit) end  as ComplementoCurricular  , " &
                                        Turma.Fk_EscolaColumn.QualifiedName & " PK_Escola, " &
                                      $"{Curso.NomeColumn.QualifiedName }   Curriculo, " &
                                      $"{Curso.Columns.Pk_Curso}   IDCurriculo ," &
                                       $" {Matricula.Columns.Pk_Matricula} PK_Matricula, " &
                                        Matricula.Columns.TemComputador & " TemComputador, " &
                                        Matricula.Columns.TemInternet & " TemInternet,  " &
                                        "isnull(" & Matricula.Columns.EscalaoAse & ", '') EscalaoAse , " &
                                        MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " PK_GrupoOpcaoDisciplinar, " &
                                        "ISNULL(" & Matricula.Columns.Fk_SituacaoDaMatricula & ", 0) PK_SituacaoMatricula, " &
                                        Matricula.Columns.DataSituacaoDaMatricula & " DataSituacao, " &
                                        "ISNULL(" & Matricula.Columns.NumeroOrdemTurma & ", 0) OrdemNaTurma, " &
                                      Matricula.Columns.DataMatricula & " DataMatricula, " &
                                      $"ISNULL({Matricula.Columns.Fk_Nivel}, 0) FK_Nivel , " &
                                        Disciplina.Columns.Pk_Disciplina & " PK_Disciplina, " &
                                      $"ISNULL({Disciplina.Columns.NomeExtenso}, '') Disciplina, " &
                                      $"ISNULL({Disciplina.SiglaColumn.QualifiedName}, '') SiglaDisciplina, " &
                                      $"{Turma.Columns.Pk_Turma} PK_Turma, " &
                                      $"ISNULL({Turma.Columns.Designacao}, '') Turma, " &
                                        Turma.Columns.Fk_Ano & $" FK_AnoTurma , " &
                                        " cast(1 as int) TipoEnsino , " &
                                        " Case when( " & Matricula.Columns.Fk_Nivel & " = 14 or  " & Matricula.Columns.Fk_Nivel & " = 15 or " & Matricula.Columns.Fk_Nivel & " = 16 ) then  cast(1 as bit) else ISNULL( " & LinhaMatricula.Columns.TransitaAno & ", 0) end AS Transita , " & ' FIX: Added condition to handle CEF and ProfQualificante
                                      $"ISNULL({LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName} , 0) Fk_SituacaoMatriculaDisciplina," &
                                      $"ISNULL({LinhaMatricula.DataSituacaoColumn.QualifiedName} , 0) DataStituacaoDisciplina ," &
                                      $"{MatrizCurricular.OrdemColumn.QualifiedName} OrdemDisciplina, " &
                                        " ISNULL(" & Matricula.Columns.ReduzTurma & ", 0) ReduzTurma, " &
                                        " ISNULL(" & Matricula.Columns.UsaTransporte & ", 0) UsaTransporte, " &
                                        " ISNULL(" & Matricula.Columns.EscalaoAbonoFamilia & ", 0) EscalaoAbonoFamilia, " &
                                        " ISNULL(" & Matricula.Columns.AlunoComEnsinoArticulado & ", 0) EnsinoArticulado, " &
                                        " ISNULL(" & Matricula.Columns.Aec & ", 0) AEC, " &
                                        "ISNULL(" & IdentAluno.Columns.Id_SituacaoEmp_Pai & ", '') Id_SituacaoEmp_Pai, " &
                                        "ISNULL(" & IdentAluno.Columns.Id_SituacaoEmp_Mae & ", '') Id_SituacaoEmp_Mae " &
                             " FROM " & FullTableName & "." & DALIDENT.Tables.IdentAluno &
                             " JOIN " & DALENSINOBASICO.Tables.Matricula & " ON " & IdentAluno.Columns.Pk_IdentAluno & " = " & Matricula.Columns.Fk_Aluno &
                             " JOIN " & DALENSINOBASICO.Tables.LinhaMatricula & " ON " & Matricula.Columns.Pk_Matricula & " = " & LinhaMatricula.Columns.Fk_Matricula &
                             " JOIN " & DALENSINOBASICO.Tables.OfertaTurno & " ON " & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & OfertaTurno.Columns.Pk_OfertaTurno &
                             " JOIN " & DALENSINOBASICO.Tables.OfertaCurricular & " ON " & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular &
                             " JOIN " & DALENSINOBASICO.Tables.MatrizCurricular & " ON " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular &
                             " JOIN " & DALENSINOBASICO.Tables.Disciplina & " ON " & MatrizCurricular.Columns.Fk_Disciplina & " = " & Disciplina.Columns.Pk_Disciplina &
                             " JOIN " & DALENSINOBASICO.Tables.Turma & " ON " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & Turma.Columns.Pk_Turma &
                             " join " & DALENSINOBASICO.Tables.Curso & " on " & MatrizCurricular.Fk_CursoColumn.QualifiedName & " = " & Curso.Pk_CursoColumn.QualifiedName &
                             " LEFT JOIN  " & DALENSINOBASICO.Tables.LinhaCompCurricular & " ON " & LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " =  " & LinhaCompCurricular.Fk_LinhaMatriculaColumn.QualifiedName &
                             " WHERE " & Turma.Columns.AnoLectivo & " = @Year"

            ' Only the l1 group can contain 14, 15 or 16, so this test tells the two groups apart.
            ' That group compares the level numbers against Turma.Fk_Ano. Every other group
            ' filters on Matricula.Fk_Nivel and excludes class years 39, 40 and 41.
            If nivl.Any(Function(x) leveisTabelaTurma.Contains(x)) Then
                query &= $" AND {Turma.Columns.Fk_Ano} IN {GLOBAL_.UtilService.BuildIN(nivl, "")}"
            Else
                query &= $" AND {Turma.Columns.Fk_Ano} NOT IN (39,40,41) AND {Matricula.Columns.Fk_Nivel} IN {GLOBAL_.UtilService.BuildIN(nivl, "")}"
            End If

            ' Year is bound as a parameter, just as in the evaluation query, so the two data sets
            ' cover the same school year.
            Dim dataAlunos As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("Year", Year))
            ' The typed rows supply the FK_Nivel, PK_Turma, PK_Matricula, Processo and Transita
            ' values that the loop below uses.
            Dim dataw As List(Of DadosAluno) = GLOBAL_.UtilService.ToTypedList(Of DadosAluno)(dataAlunos)
            For Each d In dataw
                ' Levels 1 to 4 are marked as transitioning regardless of what the query returned.
                If d.FK_Nivel.IsIn(1, 2, 3, 4) Then
                    d.Transita = True
                ElseIf d.FK_Nivel.IsIn(14, 15, 16) Then
                    ' For levels 14 to 16, the first evaluation found decides Transita: it is true
                    ' only when FK_AvaliacaoMatricula is 1 or 3. For example, evaluation 2 for key
                    ' "12#345" sets Transita to False. With no evaluation row the SQL value, true,
                    ' is kept. Other levels keep LinhaMatricula.TransitaAno.
                    Dim linahsDaTurmaMatricula = _avmatslookup(d.PK_Turma & "#" & d.PK_Matricula)
                    If linahsDaTurmaMatricula.Any Then
                        d.Transita = linahsDaTurmaMatricula.First().FK_AvaliacaoMatricula.IsIn(1, 3)
                    End If
                End If

                ' Rows from both queries accumulate into the same per-Processo list, so one
                ' student can hold rows from several groups.
                If Not result.ContainsKey(d.Processo) Then
                    result(d.Processo) = New List(Of DadosAluno)
                End If

                result(d.Processo).Add(d)
            Next

        Next

        ' Distinct by key keeps one row per PK_Aluno, and then one per PK_Matricula, before
        ' GetSplittedList is called with 2000 as the batch size. These fields are overwritten on
        ' every call, not appended to.
        Dim utilitiesServices = New GLOBAL_.UtilService
        PK_Alunos = utilitiesServices.GetSplittedList(result.SelectMany(Function(c) c.Value).Distinct(Function(c) c.PK_Aluno).ToList, 2000)
        PK_Matriculas = utilitiesServices.GetSplittedList(result.SelectMany(Function(c) c.Value).Distinct(Function(c) c.PK_Matricula).ToList, 2000)

        ' The dictionary is empty when neither query returns rows. PK_Alunos and PK_Matriculas are
        ' still reassigned in that case.
        Return result
    End Function


End Class
End Namespace
