' Reads the students of one school year from two enrolment databases and turns them into
' DadosAluno rows for the warehouse load. Each query joins the identity table IdentAluno to an
' enrolment chain (Matricula, LinhaMatricula, OfertaTurno, OfertaCurricular, MatrizCurricular,
' Disciplina, DistribuicaoCurricular, Turma, Curso) in a database found through GetBdName. The
' join yields one row per student, enrolment and discipline line. Both methods filter on the
' instance's Year and on three Fk_Ano values, and return an empty collection when their flag or
' source is off. DaAlunosProfissional also stores the distinct enrolment keys in the shared
' PK_MatriculasProfissional field.
Imports InovarDal.DALIDENT
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Partial Public Class DataWareHouseLoader

    ''' <summary>
    ''' Returns one flat list for the source read by this method, one DadosAluno per distinct
    ''' combination of student, enrolment, discipline line and turma. Nothing is grouped, so a
    ''' student with several disciplines appears several times.
    ''' </summary>
    Private Function DaAlunosREC() As List(Of LoaderHelperDataStructs.DadosAluno)
        ' A new empty list is returned instead of Nothing when loading is switched off or
        ' HaveRecorrente reports no source, so callers can iterate the result without a null
        ' check.
        If Not carregaRecorrente OrElse Not HaveRecorrente() Then Return New List(Of LoaderHelperDataStructs.DadosAluno)

        ' The identity database name is used to prefix the student's Nome column, so the reference
        ' stays tied to IdentAluno while the joined tables are also in scope.
        Dim dbi = MilaLia.Core.SQL.GetBdName(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident)
        Dim dbiDbo = dbi & ".dbo"

        ' GetBdName resolves the database for the BdItem cast from 14. Every enrolment table and
        ' column below is prefixed with this name, which lets the query reach it across databases
        ' from the identity connection.
        Dim dbi2 = MilaLia.Core.SQL.GetBdName(CType(14, BdItem))
        Dim db2Dbo = dbi2 & ".dbo"

        ' The school record loaded with the value 1 supplies one id and one name, and these are
        ' written as constants into every row, unlike the professional query, which reads the
        ' school from each turma.
        Dim escola = New InovarDal.DALIDENT.Escola(1)
        Dim idEscola = escola.Pk_Escola
        Dim nomeEscola = escola.NomeEscola

        ' ISNULL takes the type of its first argument, so each fallback ('' or 0) is converted to
        ' that column's type rather than changing it. The school name is embedded as a literal
        ' with each apostrophe doubled, so a name with one quote still yields a valid string.
        ' PK_SituacaoMatricula 1 and TipoEnsino 2 are fixed constants. DistribuicaoCurricular is
        ' joined on the matrix key without selecting any of its columns, so several distribution
        ' rows for one matrix give identical rows, and DISTINCT collapses them. Only turmas of
        ' @Year whose Fk_Ano is in the list built by BuildIN are kept.
        Dim query = "SELECT DISTINCT " _
               & InovarDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " PK_Aluno, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.NumeroProcesso & ", 0) Processo, " _
               & "ISNULL(" & dbi & "." & InovarDal.DALIDENT.IdentAluno.NomeColumn.QualifiedName & ", '') Aluno, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Sexo & ", '') Genero, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Nascimento & ", '') DataNascimento, " _
               & "ISNULL(" & IdentAluno.Columns.Codigo_Nivel_Pai & ", 0) FormacaoAcademicaPai, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Codigo_Nivel_Mae & ", 0) FormacaoAcademicaMae, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Codigo_Prof_Mae & ", '') ProfissaoMae, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Codigo_Prof_Pai & ", '') ProfissaoPai, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_Nacionalidade_Pai & ", 0) IDNacionalidadePai, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_Nacionalidade_Mae & ", 0) IDNacionalidadeMae, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_Nacionalidade & ", 0) IDNacionalidade, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_NaturalidadePais & ", 0) IDNaturalidade , " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_Freguesia_Residencia & ", 0) IDFregesiaResidencia, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Residencia & ", 0) Residencia , " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_Naturalidade & ", 0) IDFregesiaNaturalidade , " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.NFiscal & ", 0) NIF, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Mae & ", '') Mae, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Pai & ", '') Pai, " _
               & "ISNULL(" & dbi2 & "." & BriteRix.DAL.Matricula.EncarregadoEducacaoColumn.QualifiedName & ", '') IDEncarregadoEducacao , " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_Naturalidade_Pai & ", '') IDNaturalidadePai, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_Naturalidade_Mae & ", '') IDNaturalidadeMae, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_Codigo_Postal & ", '') IDCodigoPostal, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.CP4Mae & ", '') CP4Mae, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.CP3Mae & ", '') CP3Mae, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.CPLocalidadeMae & ", '') CPLocalidadeMae, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.CP4Pai & ", '') CP4Pai, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.CP3Pai & ", '') CP3Pai, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.CPLocalidadePai & ", '') CPLocalidadePai, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.DataNascimento_Pai & ", '') DataNascimento_Pai, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.DataNascimento_Mae & ", '') DataNascimento_Mae, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.NElementosAgregado & ", '') NElementosAgregado, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.OutroDocIdent & ", '') OutroDocIdent, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_TipoDocIdent & ", 0) Id_TipoDocIdent, " _
               & idEscola & " PK_Escola, " _
               & dbi2 & "." & InovarRecorrenteDAL.DAL.Curso.NomeColumn.QualifiedName & "   Curriculo, " _
               & dbi2 & "." & InovarRecorrenteDAL.DAL.Curso.Pk_CursoColumn.QualifiedName & "   IDCurriculo , " _
               & " '" & Replace(nomeEscola, "'", "''") & "'  Escola, " _
               & dbi2 & "." & InovarRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn.QualifiedName & " PK_Matricula, " _
               & dbi2 & "." & InovarRecorrenteDAL.DAL.Matricula.TemComputadorColumn.QualifiedName & " TemComputador, " _
               & dbi2 & "." & InovarRecorrenteDAL.DAL.Matricula.TemInternetColumn.QualifiedName & " TemInternet, " _
               & " isnull(" & dbi2 & "." & InovarRecorrenteDAL.DAL.Matricula.EscalaoAseColumn.QualifiedName & ", '') EscalaoAse , " _
               & dbi2 & "." & InovarRecorrenteDAL.DAL.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " PK_GrupoOpcaoDisciplinar, " _
               & " 1  PK_SituacaoMatricula, " _
               & dbi2 & "." & InovarRecorrenteDAL.DAL.Matricula.DataMatriculaColumn.QualifiedName & " DataSituacao, " _
               & "ISNULL(" & dbi2 & "." & InovarRecorrenteDAL.DAL.Matricula.NumeroOrdemTurmaColumn.QualifiedName & ", 0) OrdemNaTurma, " _
               & dbi2 & "." & InovarRecorrenteDAL.DAL.Matricula.DataMatriculaColumn.QualifiedName & " DataMatricula, " _
               & "ISNULL(" & dbi2 & "." & InovarRecorrenteDAL.DAL.Turma.Fk_AnoColumn.QualifiedName & ", 0) FK_Nivel , " _
               & dbi2 & "." & InovarRecorrenteDAL.DAL.Disciplina.Pk_DisciplinaColumn.QualifiedName & " PK_Disciplina, " _
               & "ISNULL(" & dbi2 & "." & InovarRecorrenteDAL.DAL.Disciplina.NomeExtensoColumn.QualifiedName & ", '') Disciplina, " _
               & "ISNULL(" & dbi2 & "." & InovarRecorrenteDAL.DAL.Disciplina.SiglaColumn.QualifiedName & ", '') SiglaDisciplina, " _
               & dbi2 & "." & InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn.QualifiedName & " PK_Turma, " _
               & "ISNULL(" & dbi2 & "." & InovarRecorrenteDAL.DAL.Turma.DesignacaoColumn.QualifiedName & ", '') Turma, " _
               & dbi2 & "." & InovarRecorrenteDAL.DAL.Turma.Fk_AnoColumn.QualifiedName & " FK_AnoTurma , " _
               & "ISNULL(" & dbi2 & "." & InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " , 0) Fk_SituacaoMatriculaDisciplina," _
               & "ISNULL(" & dbi2 & "." & InovarRecorrenteDAL.DAL.LinhaMatricula.DataSituacaoColumn.QualifiedName & " , 0) DataStituacaoDisciplina ," _
               & " cast(2 as int) TipoEnsino , " _
               & dbi2 & "." & InovarRecorrenteDAL.DAL.MatrizCurricular.OrdemColumn.QualifiedName & " OrdemDisciplina, " _
               & " ISNULL( " & dbi2 & "." & InovarRecorrenteDAL.DAL.Matricula.ReduzTurmaColumn.QualifiedName & " , 0) ReduzTurma, " _
               & " ISNULL(" & InovarRecorrenteDAL.DAL.Matricula.Columns.UsaTransporte & ", 0) UsaTransporte, " _
               & " ISNULL(" & InovarRecorrenteDAL.DAL.Matricula.Columns.EscalaoAbonoFamilia & ", 0) EscalaoAbonoFamilia, " _
               & " ISNULL(" & InovarRecorrenteDAL.DAL.Matricula.Columns.Aec & ", 0) AEC, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_SituacaoEmp_Pai & ", '') Id_SituacaoEmp_Pai, " _
               & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_SituacaoEmp_Mae & ", '') Id_SituacaoEmp_Mae " _
               & " from " & InovarDal.DALIDENT.Tables.IdentAluno _
               & " join " & db2Dbo & "." & InovarRecorrenteDAL.DAL.Tables.Matricula _
               & " on " & InovarDal.DALIDENT.IdentAluno.Pk_IdentAlunoColumn.QualifiedName & " = " & dbi2 & "." & InovarRecorrenteDAL.DAL.Matricula.Fk_AlunoColumn.QualifiedName _
               & " join " & db2Dbo & "." & InovarRecorrenteDAL.DAL.Tables.LinhaMatricula _
               & " on " & dbi2 & "." & InovarRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn.QualifiedName & " = " & dbi2 & "." & InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn.QualifiedName _
               & " join " & db2Dbo & "." & InovarRecorrenteDAL.DAL.Tables.OfertaTurno _
               & " on " & dbi2 & "." & InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & dbi2 & "." & InovarRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName _
               & " join " & db2Dbo & "." & InovarRecorrenteDAL.DAL.Tables.OfertaCurricular _
               & " on " & dbi2 & "." & InovarRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & dbi2 & "." & InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName _
               & " join " & db2Dbo & "." & InovarRecorrenteDAL.DAL.Tables.MatrizCurricular _
               & " on " & dbi2 & "." & InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & dbi2 & "." & InovarRecorrenteDAL.DAL.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName _
               & " join " & db2Dbo & "." & InovarRecorrenteDAL.DAL.Tables.Disciplina _
               & " on " & dbi2 & "." & InovarRecorrenteDAL.DAL.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " = " & dbi2 & "." & InovarRecorrenteDAL.DAL.Disciplina.Pk_DisciplinaColumn.QualifiedName _
               & " join " & db2Dbo & "." & InovarRecorrenteDAL.DAL.Tables.DistribuicaoCurricular _
               & " on " & dbi2 & "." & InovarRecorrenteDAL.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & dbi2 & "." & InovarRecorrenteDAL.DAL.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName _
               & " join " & db2Dbo & "." & InovarRecorrenteDAL.DAL.Tables.Turma _
               & " on " & dbi2 & "." & InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & dbi2 & "." & InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn.QualifiedName _
               & " join " & db2Dbo & "." & InovarRecorrenteDAL.DAL.Tables.Curso _
               & " on " & dbi2 & "." & InovarRecorrenteDAL.DAL.MatrizCurricular.Fk_CursoColumn.QualifiedName & " = " & dbi2 & "." & InovarRecorrenteDAL.DAL.Curso.Pk_CursoColumn.QualifiedName _
               & " where " & dbi2 & "." & InovarRecorrenteDAL.DAL.Turma.AnoLectivoColumn.QualifiedName & " = @Year and " & dbi2 & "." & InovarRecorrenteDAL.DAL.Turma.Fk_AnoColumn.QualifiedName & " IN  " _
               & GLOBAL_.UtilService.BuildIN({14, 15, 16}, "")


        ' Year is the only value sent as a real parameter. The rest of the text comes from column
        ' metadata, database names and the quote-doubled school name.
        Using dt = Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, query,
                          Parameter("Year", Year))

            Dim u = New GLOBAL_.UtilService()
            ' The SELECT aliases (PK_Aluno, Processo, Curriculo and so on) are the column names
            ' the rows carry into ToTypedList. Renaming an alias changes what reaches the matching
            ' DadosAluno member. The list is fully built before the Using block disposes the
            ' table.
            Return GLOBAL_.UtilService.ToTypedList(Of LoaderHelperDataStructs.DadosAluno)(dt)
        End Using
    End Function

    ''' <summary>
    ''' Reads the same student and enrolment fields from the database cast from 1 and groups the
    ''' rows by process number. Each key holds every discipline line of the student or students
    ''' sharing that number. As a side effect it also sets PK_MatriculasProfissional for the rest of
    ''' the loader.
    ''' </summary>
    Private Function DaAlunosProfissional() As Dictionary(Of Integer, List(Of LoaderHelperDataStructs.DadosAluno))
        ' An empty dictionary is returned when the professional load is disabled or the
        ' haveProfissional field is false, and in that case PK_MatriculasProfissional is left
        ' untouched.
        If Not carregaProfissional OrElse Not haveProfissional Then Return New Dictionary(Of Integer, List(Of LoaderHelperDataStructs.DadosAluno))

        ' As in DaAlunosREC, the identity database name is used only to qualify the student's Nome
        ' column.
        Dim dbi = MilaLia.Core.SQL.GetBdName(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident)
        Dim dbiDbo = dbi & ".dbo"

        ' All enrolment tables here are prefixed with the database resolved for the BdItem cast
        ' from 1, instead of the one used for the recurrent query.
        Dim db3 = MilaLia.Core.SQL.GetBdName(CType(1, BdItem))
        Dim db3Dbo = db3 & ".dbo"

        ' This query differs from the recurrent one in several ways. PK_Escola comes from each
        ' turma's Fk_EscolaAgrupamento rather than a constant. NEE and CEI are added, and AEC is
        ' absent. Transita is 1 when fk_averbamento is null or one of 0, 1 or 3, and 0 otherwise.
        ' ReduzTurma is 1 only when CodigoMISI_Nee equals 1. The join order runs OfertaCurricular
        ' to DistribuicaoCurricular to MatrizCurricular, so the offer's distribution picks the
        ' matrix. Enrolment lines whose situation is 5 are left out.
        Dim qProf = "SELECT DISTINCT " _
       & InovarDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " PK_Aluno, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.NumeroProcesso & ", 0) Processo, " _
       & "ISNULL(" & dbi & "." & InovarDal.DALIDENT.IdentAluno.NomeColumn.QualifiedName & ", '') Aluno, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Sexo & ", '') Genero, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Nascimento & ", '') DataNascimento, " _
       & "ISNULL(" & IdentAluno.Columns.Codigo_Nivel_Pai & ", 0) FormacaoAcademicaPai, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Codigo_Nivel_Mae & ", 0) FormacaoAcademicaMae, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Codigo_Prof_Mae & ", '') ProfissaoMae, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Codigo_Prof_Pai & ", '') ProfissaoPai, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_Nacionalidade_Pai & ", 0) IDNacionalidadePai, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_Nacionalidade_Mae & ", 0) IDNacionalidadeMae, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_Nacionalidade & ", 0) IDNacionalidade, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_NaturalidadePais & ", 0) IDNaturalidade , " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_Freguesia_Residencia & ", 0) IDFregesiaResidencia, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Residencia & ", 0) Residencia , " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_Naturalidade & ", 0) IDFregesiaNaturalidade , " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.NFiscal & ", 0) NIF, " _
       & "ISNULL(" & BriteRix.DAL.Matricula.Columns.AlunoComNEE & ", 0) NEE, " _
       & "ISNULL(" & BriteRix.DAL.Matricula.Columns.AlunoCEI & ", 0) CEI , " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Mae & ", '') Mae, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Pai & ", '') Pai, " _
       & "ISNULL(" & db3 & "." & BriteRix.DAL.Matricula.EncarregadoEducacaoColumn.QualifiedName & ", '') IDEncarregadoEducacao , " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_Naturalidade_Pai & ", '') IDNaturalidadePai, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_Naturalidade_Mae & ", '') IDNaturalidadeMae, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_Codigo_Postal & ", '') IDCodigoPostal, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.CP4Mae & ", '') CP4Mae, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.CP3Mae & ", '') CP3Mae, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.CPLocalidadeMae & ", '') CPLocalidadeMae, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.CP4Pai & ", '') CP4Pai, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.CP3Pai & ", '') CP3Pai, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.CPLocalidadePai & ", '') CPLocalidadePai, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.DataNascimento_Pai & ", '') DataNascimento_Pai, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.DataNascimento_Mae & ", '') DataNascimento_Mae, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.NElementosAgregado & ", '') NElementosAgregado, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.OutroDocIdent & ", '') OutroDocIdent, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_TipoDocIdent & ", 0) Id_TipoDocIdent, " _
       & db3 & "." & BriteRix.DAL.Turma.Fk_EscolaAgrupamentoColumn.QualifiedName & " PK_Escola, " _
       & db3 & "." & BriteRix.DAL.Curso.NomeColumn.QualifiedName & "   Curriculo, " _
       & db3 & "." & BriteRix.DAL.Curso.Pk_CursoColumn.QualifiedName & "   IDCurriculo , " _
       & db3 & "." & BriteRix.DAL.Matricula.Pk_MatriculaColumn.QualifiedName & " PK_Matricula, " _
       & db3 & "." & BriteRix.DAL.Matricula.TemComputadorColumn.QualifiedName & " TemComputador, " _
       & db3 & "." & BriteRix.DAL.Matricula.TemInternetColumn.QualifiedName & " TemInternet, " _
       & " isnull(" & db3 & "." & BriteRix.DAL.Matricula.EscalaoAseColumn.QualifiedName & ", '') EscalaoAse , " _
       & db3 & "." & BriteRix.DAL.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " PK_GrupoOpcaoDisciplinar, " _
       & " 1 PK_SituacaoMatricula, " _
       & db3 & "." & BriteRix.DAL.Matricula.DataMatriculaColumn.QualifiedName & " DataSituacao, " _
       & "ISNULL(" & db3 & "." & BriteRix.DAL.Matricula.NumeroOrdemTurmaColumn.QualifiedName & ", " _
       & "0) OrdemNaTurma, " _
       & db3 & "." & BriteRix.DAL.Matricula.DataMatriculaColumn.QualifiedName & " DataMatricula, " _
       & "ISNULL(" & db3 & "." & BriteRix.DAL.Turma.Fk_AnoColumn.QualifiedName & ", 0) FK_Nivel , " _
       & db3 & "." & BriteRix.DAL.Disciplina.Pk_DisciplinaColumn.QualifiedName & " PK_Disciplina, " _
       & "ISNULL(" & db3 & "." & BriteRix.DAL.Disciplina.NomeExtensoColumn.QualifiedName & ", '') Disciplina, " _
       & "ISNULL(" & db3 & "." & BriteRix.DAL.Disciplina.SiglaColumn.QualifiedName & ", '') SiglaDisciplina, " _
       & db3 & "." & BriteRix.DAL.Turma.Pk_TurmaColumn.QualifiedName & " PK_Turma, " _
       & "ISNULL(" & db3 & "." & BriteRix.DAL.Turma.DesignacaoColumn.QualifiedName & ", '') Turma, " _
       & db3 & "." & BriteRix.DAL.Turma.Fk_AnoColumn.QualifiedName & " FK_AnoTurma , " _
       & "CAST(CASE WHEN IsNull(fk_averbamento,0) in (0,1,3) THEN 1 ELSE 0 END as bit) as Transita, " _
       & "ISNULL(" & db3 & "." & BriteRix.DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " , 0) Fk_SituacaoMatriculaDisciplina," _
       & "ISNULL(" & db3 & "." & BriteRix.DAL.LinhaMatricula.DataSituacaoColumn.QualifiedName & " , 0) DataStituacaoDisciplina ," _
       & " cast(2 as int) TipoEnsino , " _
       & db3 & "." & BriteRix.DAL.MatrizCurricular.OrdemColumn.QualifiedName & " OrdemDisciplina, " _
       & "CASE WHEN (ISNULL(" & BriteRix.DAL.Matricula.Columns.CodigoMISI_Nee & ", 0) = 1) THEN 1 ELSE 0 END AS ReduzTurma, " _
       & " ISNULL(" & BriteRix.DAL.Matricula.Columns.UsaTransporte & ", 0) UsaTransporte, " _
       & " ISNULL(" & BriteRix.DAL.Matricula.Columns.EscalaoAbonoFamilia & ", 0) EscalaoAbonoFamilia, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_SituacaoEmp_Pai & ", '') Id_SituacaoEmp_Pai, " _
       & "ISNULL(" & InovarDal.DALIDENT.IdentAluno.Columns.Id_SituacaoEmp_Mae & ", '') Id_SituacaoEmp_Mae " _
       & " from " & InovarDal.DALIDENT.Tables.IdentAluno _
       & " join " & db3Dbo & "." & BriteRix.DAL.Tables.Matricula _
       & " on " & InovarDal.DALIDENT.IdentAluno.Pk_IdentAlunoColumn.QualifiedName & " = " & db3 & "." & BriteRix.DAL.Matricula.Fk_AlunoColumn.QualifiedName _
       & " join " & db3Dbo & "." & BriteRix.DAL.Tables.LinhaMatricula _
       & " on " & db3 & "." & BriteRix.DAL.Matricula.Pk_MatriculaColumn.QualifiedName & " = " & db3 & "." & BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn.QualifiedName _
       & " join " & db3Dbo & "." & BriteRix.DAL.Tables.OfertaTurno _
       & " on " & db3 & "." & BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & db3 & "." & BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName _
       & " join " & db3Dbo & "." & BriteRix.DAL.Tables.OfertaCurricular _
       & " on " & db3 & "." & BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & db3 & "." & BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName _
       & " join " & db3Dbo & "." & BriteRix.DAL.Tables.DistribuicaoCurricular _
       & " on " & db3 & "." & BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn.QualifiedName & " = " & db3 & "." & BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn.QualifiedName _
       & " join " & db3Dbo & "." & BriteRix.DAL.Tables.MatrizCurricular _
       & " on " & db3 & "." & BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & db3 & "." & BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName _
       & " join " & db3Dbo & "." & BriteRix.DAL.Tables.Disciplina _
       & " on " & db3 & "." & BriteRix.DAL.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " = " & db3 & "." & BriteRix.DAL.Disciplina.Pk_DisciplinaColumn.QualifiedName _
       & " join " & db3Dbo & "." & BriteRix.DAL.Tables.Turma _
       & " on " & db3 & "." & BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & db3 & "." & BriteRix.DAL.Turma.Pk_TurmaColumn.QualifiedName _
       & " join " & db3Dbo & "." & BriteRix.DAL.Tables.Curso _
       & " on " & db3 & "." & BriteRix.DAL.MatrizCurricular.Fk_CursoColumn.QualifiedName & " = " & db3 & "." & BriteRix.DAL.Curso.Pk_CursoColumn.QualifiedName _
       & " where " & db3 & "." & BriteRix.DAL.Turma.AnoLectivoColumn.QualifiedName & " = @Year AND " & db3 & "." & BriteRix.DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " <> 5  and " & db3 & "." & BriteRix.DAL.Turma.Fk_AnoColumn.QualifiedName & " IN  " _
       & GLOBAL_.UtilService.BuildIN({14, 15, 16}, "")


        qProf.EscapeToSql()
        ' The query runs on the identity connection. Unprefixed names such as the IdentAluno table
        ' resolve in that database, and the enrolment tables are reached through the db3 prefix.
        Using dt = Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, qProf, Parameter("Year", Year))
            Dim u = New GLOBAL_.UtilService()
            ' The distinct enrolment keys of this result are stored on the instance through
            ' GetSplittedList with 2000 as its second argument. Their value depends on this method
            ' having run for the current Year.
            PK_MatriculasProfissional = u.GetSplittedList(Of Integer)(dt.Distinct("PK_Matricula"), 2000)
            Dim alunos = GLOBAL_.UtilService.ToTypedList(Of LoaderHelperDataStructs.DadosAluno)(dt)
            ' Keys are taken from the distinct Processo values first, so ToDictionary never meets
            ' a duplicate key and every list starts empty. For example, rows with Processo 7, 7
            ' and 9 give keys 7 and 9. Students whose process number is null were mapped to 0 by
            ' ISNULL and share key 0.
            Dim result = alunos.Select(Function(x) x.Processo).Distinct().ToDictionary(Function(k) k,
                                                                    Function(v) New List(Of LoaderHelperDataStructs.DadosAluno)())
            For Each aluno In alunos
                ' Every Processo is already a key, so the indexer cannot miss. Continuing the
                ' example, key 7 ends with two rows and key 9 with one, in the order the table
                ' returned them.
                result(aluno.Processo).Add(aluno)
            Next
            ' The grouped dictionary is complete before the table is disposed, so disposal at End
            ' Using does not affect the returned lists.
            Return result
        End Using
    End Function


End Class
