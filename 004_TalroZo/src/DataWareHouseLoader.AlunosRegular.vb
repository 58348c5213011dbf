' Loads, for the loader's school year, every regular-education student's enrollment and subject
' rows into a dictionary keyed by process number. It first reads prior assessments from the
' reports database into a lookup keyed by class and enrollment. It then splits the regular levels
' into a 14/15/16 group and a group of the rest, and runs one large joined query per group on the
' Basico connection. Each row's Transita flag is adjusted in code before it is added to the
' dictionary. Finally the combined rows feed PK_Alunos and PK_Matriculas, so those are only filled
' after this function runs.
Imports InovarDal
Imports MilaLia.Core.Extensions.Collections

Partial Public Class DataWareHouseLoader

    ''' <summary>
    ''' Each value list holds one DadosAluno per row returned, which is one per enrollment-subject
    ''' combination, so a student with several subjects or enrollments appears many times under the
    ''' same key.
    ''' </summary>
    Private Function DaAlunos() As Dictionary(Of Integer, List(Of LoaderHelperDataStructs.DadosAluno))
        Dim DictAlunos As New Dictionary(Of Integer, List(Of LoaderHelperDataStructs.DadosAluno))
        ' The database name behind the Ident connection lets the query, which runs on the Basico
        ' connection, reach IdentAluno in that other database as name.dbo.table.
        Dim basicoBdName = MilaLia.Core.SQL.GetBdName(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident)
        Dim basicoPrefix = basicoBdName & ".dbo"

        ' Only classes of the current Year that have both an enrollment and an assessment record
        ' come back, which later decide whether a 14/15/16 student passes.
        Dim dtPrevias = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.InovarRelatorios_Profissional, "select a.FK_Turma,a.FK_Matricula,a.FK_AvaliacaoMatricula from M_Turma  join M_Matricula on PK_Turma = FK_Turma  join M_AvaliacaoMatriculaTurma a on PK_Turma = a.FK_Turma and PK_Matricula = a.FK_Matricula where AnoLectivo = @Year",
                                                      MilaLia.Core.SQL.Parameter(Of Integer)("Year", Year))
        ' Keys are "FK_Turma#FK_Matricula", such as "120#4531", matching the key built from
        ' PK_Turma and PK_Matricula in the student loop; a missing key yields an empty group, not
        ' an error.
        Dim lookupPrevias = (From y In dtPrevias
                             Select FK_Turma = MilaLia.Core.Extensions.Data.DataRows.Try(y, "FK_Turma", 0),
                                 FK_Matricula = MilaLia.Core.Extensions.Data.DataRows.Try(y, "FK_Matricula", 0),
                                 FK_AvaliacaoMatricula = MilaLia.Core.Extensions.Data.DataRows.Try(y, "FK_AvaliacaoMatricula", 0)).ToLookup(Function(x) x.FK_Turma & "#" & x.FK_Matricula)

        ' No liceu poderao transitar se
        ' 1 - A matricula tiver regime normal e transita de ano
        ' 1.1 - Nao havendo previas, ou havendo previas resolvidas (AvaliacaoMatricula 1 ou 3)
        Dim niveisLiceu = {14, 15, 16}.ToList

        ' For example niveisRegular {5,14,15} gives [[14,15],[5]], while {5,6} gives the single
        ' group [[5,6]]; the two kinds of level are queried with different filters.
        Dim grupos_niveis As New List(Of List(Of Integer))
        If niveisRegular.Any(Function(x) niveisLiceu.Contains(x)) Then
            ' The Select is an identity projection; Distinct drops repeated levels.
            Dim regular = niveisRegular.Where(Function(x) x.IsIn({14, 15, 16})).Select(Function(x) x).Distinct
            grupos_niveis.Add(regular.ToList())
            ' Except also removes duplicates, and the second group is added only when it has at
            ' least one level, so no query runs with an empty IN list from here.
            Dim otutros_niveis = niveisRegular.Except(regular)
            If otutros_niveis.Any Then grupos_niveis.Add(otutros_niveis.ToList)
        Else
            grupos_niveis.Add(niveisRegular.ToList)
        End If

        ' Each group runs its own query, and all results land in the same DictAlunos, so a student
        ' found by both queries is added twice.
        For Each gnivel In grupos_niveis
            ' DISTINCT collapses identical rows; rows still differ per subject because discipline
            ' columns are selected.
            Dim str_True = "SELECT DISTINCT " & DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " PK_Aluno, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.NumeroProcesso & ", 0) Processo, "
            ' The name column is qualified with the database name, because Curso also contributes
            ' a Nome column to the same join.
            str_True += "ISNULL(" & basicoBdName & "." & DALIDENT.IdentAluno.NomeColumn.QualifiedName & ", '') Aluno, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Sexo & ", '') Genero, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Nascimento & ", '') DataNascimento, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Codigo_Nivel_Pai & ", 0) FormacaoAcademicaPai, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Codigo_Nivel_Mae & ", 0) FormacaoAcademicaMae, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Codigo_Prof_Mae & ", '') ProfissaoMae, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Codigo_Prof_Pai & ", '') ProfissaoPai, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Nacionalidade_Pai & ", 0) IDNacionalidadePai, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Nacionalidade_Mae & ", 0) IDNacionalidadeMae, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Nacionalidade & ", 0) IDNacionalidade, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_NaturalidadePais & ", 0) IDNaturalidade , "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Freguesia_Residencia & ", 0) IDFregesiaResidencia, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Residencia & ", 0) Residencia , "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Naturalidade & ", 0) IDFregesiaNaturalidade , "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.NFiscal & ", 0) NIF, "
            str_True += "ISNULL(" & DALENSINOBASICO.Matricula.Columns.AlunoComNEE & ", 0) NEE, "
            str_True += "ISNULL(" & DALENSINOBASICO.Matricula.Columns.Cei & ", 0) CEI , "
            str_True += "ISNULL(" & DALENSINOBASICO.Matricula.Columns.ExportaAlunoMISI & ", 0) MISI , "
            str_True += "ISNULL(" & DALENSINOBASICO.Matricula.Columns.AlunoPIEF & ", 0) PIEF , "
            str_True += "ISNULL(" & DALENSINOBASICO.Matricula.Columns.CurriculoAlternativo & ", 0) PCA , "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Mae & ", '') Mae, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Pai & ", '') Pai, "
            str_True += "ISNULL(" & DALENSINOBASICO.Matricula.Columns.Fk_EncarregadoEducacao & ", '') IDEncarregadoEducacao , "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Naturalidade_Pai & ", '') IDNaturalidadePai, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Naturalidade_Mae & ", '') IDNaturalidadeMae, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Codigo_Postal & ", '') IDCodigoPostal, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.CP4Mae & ", '') CP4Mae, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.CP3Mae & ", '') CP3Mae, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.CPLocalidadeMae & ", '') CPLocalidadeMae, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.CP4Pai & ", '') CP4Pai, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.CP3Pai & ", '') CP3Pai, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.CPLocalidadePai & ", '') CPLocalidadePai, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.DataNascimento_Pai & ", '') DataNascimento_Pai, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.DataNascimento_Mae & ", '') DataNascimento_Mae, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.NElementosAgregado & ", '') NElementosAgregado, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.OutroDocIdent & ", '') OutroDocIdent, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_TipoDocIdent & ", 0) Id_TipoDocIdent, "

            ' LinhaCompCurricular is LEFT JOINed, so a missing match gives null, which becomes 0
            ' and the flag false; any matching line makes it true.
            str_True += " case when(ISNULL( " & DALENSINOBASICO.LinhaCompCurricular.Columns.Fk_LinhaMatricula & " , 0) = 0 ) then  cast(0 as bit) else cast(1 as bit) end  as ComplementoCurricular  , "

            str_True += DALENSINOBASICO.Turma.Fk_EscolaColumn.QualifiedName & " PK_Escola, "
            str_True += DALENSINOBASICO.Curso.NomeColumn.QualifiedName & "   Curriculo, "
            str_True += DALENSINOBASICO.Curso.Columns.Pk_Curso & "   IDCurriculo , "
            str_True += DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " PK_Matricula, "
            str_True += DALENSINOBASICO.Matricula.Columns.TemComputador & " TemComputador, "
            str_True += DALENSINOBASICO.Matricula.Columns.TemInternet & " TemInternet, "
            str_True += " isnull(" & DALENSINOBASICO.Matricula.Columns.EscalaoAse & ", '') EscalaoAse , "

            str_True += DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " PK_GrupoOpcaoDisciplinar, "
            str_True += "ISNULL(" & DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & ", 0) PK_SituacaoMatricula, "
            str_True += DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula & " DataSituacao, "
            str_True += "ISNULL(" & DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma & ", 0) OrdemNaTurma, "
            str_True += DALENSINOBASICO.Matricula.Columns.DataMatricula & " DataMatricula, "
            str_True += "ISNULL(" & DALENSINOBASICO.Matricula.Columns.Fk_Nivel & ", 0) FK_Nivel , "
            str_True += DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " PK_Disciplina, "
            str_True += "ISNULL(" & DALENSINOBASICO.Disciplina.Columns.NomeExtenso & ", '') Disciplina, "
            str_True += "ISNULL(" & DALENSINOBASICO.Disciplina.SiglaColumn.QualifiedName & ", '') SiglaDisciplina, "
            str_True += DALENSINOBASICO.Turma.Columns.Pk_Turma & " PK_Turma, "
            str_True += "ISNULL(" & DALENSINOBASICO.Turma.Columns.Designacao & ", '') Turma, "
            str_True += DALENSINOBASICO.Turma.Columns.Fk_Ano & " FK_AnoTurma , "
            ' Every row from this query gets TipoEnsino 1.
            str_True += " cast(1 as int) TipoEnsino , "
            ' No liceu, os alunos 14/15/16 transitam sempre
            str_True += " Case when( " & DALENSINOBASICO.Matricula.Columns.Fk_Nivel & " = 14 or  " & DALENSINOBASICO.Matricula.Columns.Fk_Nivel & " = 15 or " & DALENSINOBASICO.Matricula.Columns.Fk_Nivel & " = 16 ) then  cast(1 as bit) else ISNULL( " & DALENSINOBASICO.LinhaMatricula.Columns.TransitaAno & ", 0) end AS Transita , "
            str_True += "ISNULL(" & DALENSINOBASICO.LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " , 0) Fk_SituacaoMatriculaDisciplina,"
            ' ISNULL returns the first argument's type, so a null date here becomes the value 0
            ' converted to that column type rather than null.
            str_True += "ISNULL(" & DALENSINOBASICO.LinhaMatricula.DataSituacaoColumn.QualifiedName & " , 0) DataStituacaoDisciplina ,"
            str_True += DALENSINOBASICO.MatrizCurricular.OrdemColumn.QualifiedName & " OrdemDisciplina, "
            str_True += " ISNULL(" & DALENSINOBASICO.Matricula.Columns.ReduzTurma & ", 0) ReduzTurma, "
            str_True += " ISNULL(" & DALENSINOBASICO.Matricula.Columns.UsaTransporte & ", 0) UsaTransporte, "
            str_True += " ISNULL(" & DALENSINOBASICO.Matricula.Columns.EscalaoAbonoFamilia & ", 0) EscalaoAbonoFamilia, "
            str_True += " ISNULL(" & DALENSINOBASICO.Matricula.Columns.AlunoComEnsinoArticulado & ", 0) EnsinoArticulado, "
            str_True += " ISNULL(" & DALENSINOBASICO.Matricula.Columns.Aec & ", 0) AEC, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_SituacaoEmp_Pai & ", '') Id_SituacaoEmp_Pai, "
            str_True += "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_SituacaoEmp_Mae & ", '') Id_SituacaoEmp_Mae "
            ' IdentAluno is read through the other database's prefix while all other tables come
            ' from the connection's own database.
            str_True += " FROM " & basicoPrefix & "." & DALIDENT.Tables.IdentAluno & " "
            str_True += "JOIN " & DALENSINOBASICO.Tables.Matricula & " ON " & DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " = " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " "
            str_True += "JOIN " & DALENSINOBASICO.Tables.LinhaMatricula & " ON " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " = " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " "
            str_True += "JOIN " & DALENSINOBASICO.Tables.OfertaTurno & " ON " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno & " = " & DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " "
            str_True += "JOIN " & DALENSINOBASICO.Tables.OfertaCurricular & " ON " & DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular & " = " & DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular & " "
            str_True += "JOIN " & DALENSINOBASICO.Tables.MatrizCurricular & " ON " & DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " "
            str_True += "JOIN " & DALENSINOBASICO.Tables.Disciplina & " ON " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = " & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " "
            ' The class comes from OfertaCurricular, so the Turma filters below apply to the class
            ' the subject is offered in.
            str_True += "JOIN " & DALENSINOBASICO.Tables.Turma & " ON " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & DALENSINOBASICO.Turma.Columns.Pk_Turma & " "
            str_True += "join " & DALENSINOBASICO.Tables.Curso & " on " & DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn.QualifiedName & " = " & DALENSINOBASICO.Curso.Pk_CursoColumn.QualifiedName & " "

            str_True += "LEFT JOIN  " & DALENSINOBASICO.Tables.LinhaCompCurricular & " ON " & DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " =  " & DALENSINOBASICO.LinhaCompCurricular.Fk_LinhaMatriculaColumn.QualifiedName & " "

            ' @Year is bound from the loader's Year when the query runs.
            str_True += "WHERE " & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @Year"

            ' The 14/15/16 group is filtered by the class year Fk_Ano; the other group excludes
            ' class years 39, 40 and 41 and filters on the enrollment's own level instead.
            If gnivel.Any(Function(x) niveisLiceu.Contains(x)) Then
                str_True += " AND " & DALENSINOBASICO.Turma.Columns.Fk_Ano & " IN " & GLOBAL_.UtilService.BuildIN(gnivel, "")
            Else
                str_True += " AND " & DALENSINOBASICO.Turma.Columns.Fk_Ano & " NOT IN (39,40,41) AND " & DALENSINOBASICO.Matricula.Columns.Fk_Nivel & " IN " & GLOBAL_.UtilService.BuildIN(gnivel, "")
            End If

            ' Results come from the Basico connection, unlike the assessment query, which used the
            ' reports database.
            Dim results = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, str_True,
                                               MilaLia.Core.SQL.Parameter(Of Integer)("Year", Year))

            ' Converte para lista de Data Classes
            Dim _alunos = GLOBAL_.UtilService.ToTypedList(Of LoaderHelperDataStructs.DadosAluno)(results)

            ' Each row is adjusted before grouping; rows of other levels keep the TransitaAno
            ' value from SQL.
            For Each aluno In _alunos
                ' Levels 1 to 4 always pass, whatever TransitaAno says.
                If aluno.FK_Nivel.IsIn({1, 2, 3, 4}) Then
                    aluno.Transita = True
                ElseIf aluno.FK_Nivel.IsIn({14, 15, 16}) Then
                    ' No ORDER BY was used, so when several assessments share a class and
                    ' enrollment, which one First returns is not fixed.
                    Dim previas = lookupPrevias(aluno.PK_Turma & "#" & aluno.PK_Matricula)

                    ' With no assessment the SQL value stays, which is true for these levels; with
                    ' one, only codes 1 or 3 pass, so code 2 sets Transita to false.
                    If previas.Any Then
                        aluno.Transita = previas.First.FK_AvaliacaoMatricula.IsIn({1, 3})
                    End If
                End If

                ' Processo was turned to 0 by ISNULL when missing, so all students without a
                ' process number share the key 0.
                If Not DictAlunos.ContainsKey(CInt(aluno.Processo)) Then DictAlunos(CInt(aluno.Processo)) = New List(Of LoaderHelperDataStructs.DadosAluno)
                DictAlunos(CInt(aluno.Processo)).Add(aluno)
            Next
        Next
        Dim oUtilService As New GLOBAL_.UtilService()

        ' The rows of all groups are flattened and reduced to one DadosAluno per PK_Aluno, then
        ' given to GetSplittedList with 2000; PK_Matriculas does the same per PK_Matricula, so
        ' both hold row objects rather than bare keys.
        PK_Alunos = oUtilService.GetSplittedList(DictAlunos.SelectMany(Function(x) x.Value).Distinct(Function(c) c.PK_Aluno).ToList, 2000)
        PK_Matriculas = oUtilService.GetSplittedList(DictAlunos.SelectMany(Function(x) x.Value).Distinct(Function(c) c.PK_Matricula).ToList, 2000)

        Return DictAlunos
    End Function
End Class
