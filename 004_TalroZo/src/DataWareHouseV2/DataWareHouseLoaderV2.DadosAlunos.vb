' Loads student rows for the current school year, each row carrying the student's identity data
' plus one enrolment, class and subject line, into LoaderHelperDataStructs.DadosAluno records.
' Both methods build one SQL string that runs on the Ident connection. It joins the Ident
' IdentAluno table to enrolment tables in a second database, reached through names prefixed with
' that database's name. The SQL string is built from DAL column names, with only the year passed
' as the @Year parameter, and the result table is turned into typed objects by
' GLOBAL_.UtilService. DaAlunosREC returns a flat list. DaAlunosProfissional groups its rows by
' Processo and also fills the shared PK_MatriculasProfissional field with the distinct enrolment
' keys it found.
Imports System.Runtime.CompilerServices
Imports MilaLia.Core
Imports InovarDal
Imports InovarDal.SubSonicHelper
Imports BriteRix
Imports DALIDENT = InovarDal.DALIDENT
Imports MilaLia.Avaliacoes
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared


Namespace DataWareHouseV2
    Partial Public Class DataWareHouseLoaderV2

#Region " Dados Alunos "


        ''' <summary>
        ''' Returns one DadosAluno per distinct row of the join IdentAluno, Matricula,
        ''' LinhaMatricula, OfertaTurno, OfertaCurricular, MatrizCurricular, Disciplina,
        ''' DistribuicaoCurricular, Turma and Curso, so a student with several subject lines appears
        ''' several times. Only classes whose AnoLectivo equals Me.Year and whose Fk_Ano is in the
        ''' set 14, 15, 16 are kept, and every LinhaMatricula situation is included.
        ''' PK_SituacaoMatricula is the constant 1 and TipoEnsino the constant 2 on every row;
        ''' ReduzTurma and AEC are read here but not in DaAlunosProfissional.
        ''' </summary>
        Private Function DaAlunosREC() As List(Of LoaderHelperDataStructs.DadosAluno)

            ' OrElse short-circuits, so HaveRecorrente() is not called at all when
            ' carregaRecorrente is False; either condition failing skips the database entirely.
            If (Not Me.carregaRecorrente OrElse Not HaveRecorrente()) Then
                ' A new empty list rather than Nothing is returned, so callers can enumerate or
                ' merge the result without a null check.
                Return New List(Of LoaderHelperDataStructs.DadosAluno)
            End If


            '********************************************
            'VARIAVEIS PARA A QUERY, NAO MEXER
            '********************************************
            Dim ServerName As String = SQL.GetBdName(ConnString.SubsonicProviderHelpers.Ident)
            Dim DbOwnerIdent As String = ServerName & ".dbo"

            ' The second database is chosen by the BdItem value 14. Its name prefixes every
            ' enrolment-side column in the SELECT, ON and WHERE clauses, because the query is sent
            ' over the Ident connection and can only reach these tables by multi-part names.
            Dim ServerNameRec As String = SQL.GetBdName(CType(14, BdItem))
            ' Used only in the FROM/JOIN list, giving table references of the form
            ' database.dbo.Table; column references use ServerNameRec without the schema part.
            Dim DbOwnerRec As String = ServerNameRec & ".dbo"


            '********************************************
            'Alterar SEGUNDO a Query
            '********************************************
            Dim model As New DALIDENT.Escola(1)
            ' The school key is taken once from the Escola model built with 1 and written into the
            ' SQL as a literal number. Every row of this query therefore gets the same PK_Escola,
            ' whereas DaAlunosProfissional reads it per row from the class.
            Dim PK_Escola As Integer = model.Pk_Escola
            ' The name is embedded as a quoted SQL literal, and Replace doubles each single quote
            ' first. A name A'B becomes 'A''B', which keeps the string literal closed at the right
            ' place and the rest of the SELECT list intact.
            Dim Escola As String = model.NomeEscola
            '********************************************
            'QUERY
            '********************************************
            'Nota: o tipo de aee do aluno nao e guardado na BD, por isso para verificar os alunos com aee 
            'sera necessario carregar esta informacao por outro mecanismo, talvez ler o ficheiro
            'o NumeroOrdemTurma so esta gravado em 2 escolas.
            Dim strSQL As String = "SELECT DISTINCT " & _
                                  DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " PK_Aluno, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.NumeroProcesso & ", 0) Processo, " & _
                                  "ISNULL(" & ServerName & "." & DALIDENT.IdentAluno.NomeColumn.QualifiedName & ", '') Aluno, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Sexo & ", '') Genero, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Nascimento & ", '') DataNascimento, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Codigo_Nivel_Pai & ", 0) FormacaoAcademicaPai, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Codigo_Nivel_Mae & ", 0) FormacaoAcademicaMae, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Codigo_Prof_Mae & ", '') ProfissaoMae, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Codigo_Prof_Pai & ", '') ProfissaoPai, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Nacionalidade_Pai & ", 0) IDNacionalidadePai, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Nacionalidade_Mae & ", 0) IDNacionalidadeMae, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Nacionalidade & ", 0) IDNacionalidade, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_NaturalidadePais & ", 0) IDNaturalidade , " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Freguesia_Residencia & ", 0) IDFregesiaResidencia, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Residencia & ", 0) Residencia , " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Naturalidade & ", 0) IDFregesiaNaturalidade , " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.NFiscal & ", 0) NIF, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Mae & ", '') Mae, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Pai & ", '') Pai, " & _
                                  "ISNULL(" & ServerNameRec & "." & DAL.Matricula.EncarregadoEducacaoColumn.QualifiedName & ", '') IDEncarregadoEducacao , " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Naturalidade_Pai & ", '') IDNaturalidadePai, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Naturalidade_Mae & ", '') IDNaturalidadeMae, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Codigo_Postal & ", '') IDCodigoPostal, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.CP4Mae & ", '') CP4Mae, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.CP3Mae & ", '') CP3Mae, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.CPLocalidadeMae & ", '') CPLocalidadeMae, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.CP4Pai & ", '') CP4Pai, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.CP3Pai & ", '') CP3Pai, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.CPLocalidadePai & ", '') CPLocalidadePai, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.DataNascimento_Pai & ", '') DataNascimento_Pai, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.DataNascimento_Mae & ", '') DataNascimento_Mae, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.NElementosAgregado & ", '') NElementosAgregado, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.OutroDocIdent & ", '') OutroDocIdent, " & _
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_TipoDocIdent & ", 0) Id_TipoDocIdent, " & _
                                  PK_Escola & " PK_Escola, " & _
                                  ServerNameRec & "." & InovarRecorrenteDAL.DAL.Curso.NomeColumn.QualifiedName & "   Curriculo, " & _
                                  ServerNameRec & "." & InovarRecorrenteDAL.DAL.Curso.Pk_CursoColumn.QualifiedName & "   IDCurriculo , " & _
                                   " '" & Replace(Escola, "'", "''") & "'  Escola, " & _
                                   ServerNameRec & "." & InovarRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn.QualifiedName & " PK_Matricula, " & _
                                   ServerNameRec & "." & InovarRecorrenteDAL.DAL.Matricula.TemComputadorColumn.QualifiedName & " TemComputador, " & _
                                   ServerNameRec & "." & InovarRecorrenteDAL.DAL.Matricula.TemInternetColumn.QualifiedName & " TemInternet,  " & "isnull(" & ServerNameRec & "." & InovarRecorrenteDAL.DAL.Matricula.EscalaoAseColumn.QualifiedName & ", '') EscalaoAse , " & _
                                   ServerNameRec & "." & InovarRecorrenteDAL.DAL.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " PK_GrupoOpcaoDisciplinar, " & _
                                   " 1  PK_SituacaoMatricula, " & _
                                   ServerNameRec & "." & InovarRecorrenteDAL.DAL.Matricula.DataMatriculaColumn.QualifiedName & " DataSituacao, " & _
                                   "ISNULL(" & ServerNameRec & "." & InovarRecorrenteDAL.DAL.Matricula.NumeroOrdemTurmaColumn.QualifiedName & ", 0) OrdemNaTurma, " & _
                                   ServerNameRec & "." & InovarRecorrenteDAL.DAL.Matricula.DataMatriculaColumn.QualifiedName & " DataMatricula, " & _
                                   "ISNULL(" & ServerNameRec & "." & InovarRecorrenteDAL.DAL.Turma.Fk_AnoColumn.QualifiedName & ", 0) FK_Nivel , " & _
                                    ServerNameRec & "." & InovarRecorrenteDAL.DAL.Disciplina.Pk_DisciplinaColumn.QualifiedName & " PK_Disciplina, " & _
                                   "ISNULL(" & ServerNameRec & "." & InovarRecorrenteDAL.DAL.Disciplina.NomeExtensoColumn.QualifiedName & ", '') Disciplina, " & _
                                   "ISNULL(" & ServerNameRec & "." & InovarRecorrenteDAL.DAL.Disciplina.SiglaColumn.QualifiedName & ", '') SiglaDisciplina, " & _
                                    ServerNameRec & "." & InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn.QualifiedName & " PK_Turma, " & _
                                   "ISNULL(" & ServerNameRec & "." & InovarRecorrenteDAL.DAL.Turma.DesignacaoColumn.QualifiedName & ", '') Turma, " & _
                                   ServerNameRec & "." & InovarRecorrenteDAL.DAL.Turma.Fk_AnoColumn.QualifiedName & " FK_AnoTurma , " & _
                                   "ISNULL(" & ServerNameRec & "." & InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " , 0) Fk_SituacaoMatriculaDisciplina," & _
                                    "ISNULL(" & ServerNameRec & "." & InovarRecorrenteDAL.DAL.LinhaMatricula.DataSituacaoColumn.QualifiedName & " , 0) DataStituacaoDisciplina , " & _
                                    "cast(2 as int) TipoEnsino , " & _
                                    ServerNameRec & "." & InovarRecorrenteDAL.DAL.MatrizCurricular.OrdemColumn.QualifiedName & " OrdemDisciplina, " & _
                                    " ISNULL( " & ServerNameRec & "." & InovarRecorrenteDAL.DAL.Matricula.ReduzTurmaColumn.QualifiedName & " , 0) ReduzTurma, " & _
                                    " ISNULL(" & InovarRecorrenteDAL.DAL.Matricula.Columns.UsaTransporte & ", 0) UsaTransporte, " & _
                                    " ISNULL(" & InovarRecorrenteDAL.DAL.Matricula.Columns.EscalaoAbonoFamilia & ", 0) EscalaoAbonoFamilia, " & _
                                      " ISNULL(" & InovarRecorrenteDAL.DAL.Matricula.Columns.Aec & ", 0) AEC, " & _
                                       "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_SituacaoEmp_Pai & ", '') Id_SituacaoEmp_Pai, " & _
                                     "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_SituacaoEmp_Mae & ", '') Id_SituacaoEmp_Mae " & _
                                      " from " & _
                                  DALIDENT.Tables.IdentAluno & " join " & DbOwnerRec & "." & InovarRecorrenteDAL.DAL.Tables.Matricula & " on " & _
                                  DALIDENT.IdentAluno.Pk_IdentAlunoColumn.QualifiedName & " = " & ServerNameRec & "." & InovarRecorrenteDAL.DAL.Matricula.Fk_AlunoColumn.QualifiedName & " join " & DbOwnerRec & "." & InovarRecorrenteDAL.DAL.Tables.LinhaMatricula & " on " & _
                                  ServerNameRec & "." & InovarRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn.QualifiedName & " = " & ServerNameRec & "." & InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " join " & DbOwnerRec & "." & InovarRecorrenteDAL.DAL.Tables.OfertaTurno & " on " & _
                                  ServerNameRec & "." & InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & ServerNameRec & "." & InovarRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " join " & DbOwnerRec & "." & InovarRecorrenteDAL.DAL.Tables.OfertaCurricular & " on " & _
                                  ServerNameRec & "." & InovarRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & ServerNameRec & "." & InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " join " & DbOwnerRec & "." & InovarRecorrenteDAL.DAL.Tables.MatrizCurricular & " on " & _
                                  ServerNameRec & "." & InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & ServerNameRec & "." & InovarRecorrenteDAL.DAL.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " join " & DbOwnerRec & "." & InovarRecorrenteDAL.DAL.Tables.Disciplina & " on " & _
                                  ServerNameRec & "." & InovarRecorrenteDAL.DAL.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " = " & ServerNameRec & "." & InovarRecorrenteDAL.DAL.Disciplina.Pk_DisciplinaColumn.QualifiedName & " join " & DbOwnerRec & "." & InovarRecorrenteDAL.DAL.Tables.DistribuicaoCurricular & " on " & _
                                  ServerNameRec & "." & InovarRecorrenteDAL.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & ServerNameRec & "." & InovarRecorrenteDAL.DAL.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " join " & DbOwnerRec & "." & InovarRecorrenteDAL.DAL.Tables.Turma & " on " & _
                                  ServerNameRec & "." & InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & ServerNameRec & "." & InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn.QualifiedName & " join " & DbOwnerRec & "." & InovarRecorrenteDAL.DAL.Tables.Curso & " on " & _
                                  ServerNameRec & "." & InovarRecorrenteDAL.DAL.MatrizCurricular.Fk_CursoColumn.QualifiedName & " = " & ServerNameRec & "." & InovarRecorrenteDAL.DAL.Curso.Pk_CursoColumn.QualifiedName & _
                                  " where " & ServerNameRec & "." & InovarRecorrenteDAL.DAL.Turma.AnoLectivoColumn.QualifiedName & " = @Year and " & ServerNameRec & "." & InovarRecorrenteDAL.DAL.Turma.Fk_AnoColumn.QualifiedName & " IN  " & GLOBAL_.UtilService.BuildIN(New Integer() {14, 15, 16}, "")

            '***********************************************
            'Carregar alunos do recorrente
            '***********************************************

            Using rec As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Ident, strSQL,
                        SQL.Parameter("Year", Me.Year))

                ' ToTypedList is an instance method, so a UtilService is created just for this
                ' conversion.
                Dim util As New GLOBAL_.UtilService
                ' The DataTable's column aliases (PK_Aluno, Processo, Curriculo, etc.) are what
                ' this conversion receives. Renaming an alias in the SELECT changes what reaches
                ' the DadosAluno objects.
                Dim l As List(Of LoaderHelperDataStructs.DadosAluno) = util.ToTypedList(Of LoaderHelperDataStructs.DadosAluno)(rec)
                ' The list is fully built before Return, so it stays usable after the Using block
                ' disposes the DataTable.
                Return l
            End Using
        End Function


        ''' <summary>
        ''' Returns the same kind of student, enrolment and subject rows as DaAlunosREC, but from
        ''' the database chosen by BdItem 1, and keyed by student process number (Processo).
        ''' Differences in the query: lines with Fk_SituacaoMatricula 5 are excluded, and PK_Escola
        ''' comes per row from Turma.Fk_EscolaAgrupamento. NEE and CEI come from the enrolment, and
        ''' Transita is a bit that is 1 when fk_averbamento is null, 0, 1 or 3 and 0 otherwise. The
        ''' join path runs OfertaCurricular to DistribuicaoCurricular to MatrizCurricular instead of
        ''' linking OfertaCurricular to MatrizCurricular directly. As a side effect it sets
        ''' PK_MatriculasProfissional.
        ''' </summary>
        Private Function DaAlunosProfissional() As Dictionary(Of Integer, List(Of LoaderHelperDataStructs.DadosAluno))

            ' As in DaAlunosREC, OrElse skips the availability check when loading is switched off.
            ' On this early return PK_MatriculasProfissional is not assigned, so it keeps whatever
            ' value it held before.
            If (Not Me.carregaProfissional OrElse Not haveProfissional) Then
                ' An empty dictionary, not Nothing, so callers can look up or enumerate keys
                ' without a null check.
                Return New Dictionary(Of Integer, List(Of LoaderHelperDataStructs.DadosAluno))
            End If

            '********************************************
            'VARIAVEIS PARA A QUERY, NAO MEXER
            '********************************************
            Dim ServerName As String = SQL.GetBdName(ConnString.SubsonicProviderHelpers.Ident)
            Dim DbOwnerIdent As String = ServerName & ".dbo"

            ' The BdItem value here is 1, so the enrolment tables come from a different database
            ' than in DaAlunosREC, although the query text reuses the same ServerNameRec and
            ' DbOwnerRec prefixing scheme.
            Dim ServerNameRec As String = SQL.GetBdName(CType(1, BdItem))
            ' As in DaAlunosREC, this prefix is used only for the table references in the JOIN
            ' list; changing either prefix without the other would make column references and
            ' tables point at different databases.
            Dim DbOwnerRec As String = ServerNameRec & ".dbo"

            '********************************************
            'Alterar SEGUNDO a Query
            '********************************************
            '********************************************
            'QUERY
            '********************************************
            'Nota: o tipo de aee do aluno nao e guardado na BD, por isso para verificar os alunos com aee 
            'sera necessario carregar esta informacao por outro mecanismo, talvez ler o ficheiro
            'o NumeroOrdemTurma so esta gravado em 2 escolas.

            '28 agosto: so ir buscar os alunos das matriculas activas

            '2013-11-19 mudar a query, parece que pode dar problemas, apresentando alunos que nao estao la. Temos de verificar melhor
            Dim strSQL As String = "SELECT DISTINCT " &
                                  DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " PK_Aluno, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.NumeroProcesso & ", 0) Processo, " &
                                  "ISNULL(" & ServerName & "." & DALIDENT.IdentAluno.NomeColumn.QualifiedName & ", '') Aluno, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Sexo & ", '') Genero, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Nascimento & ", '') DataNascimento, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Codigo_Nivel_Pai & ", 0) FormacaoAcademicaPai, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Codigo_Nivel_Mae & ", 0) FormacaoAcademicaMae, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Codigo_Prof_Mae & ", '') ProfissaoMae, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Codigo_Prof_Pai & ", '') ProfissaoPai, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Nacionalidade_Pai & ", 0) IDNacionalidadePai, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Nacionalidade_Mae & ", 0) IDNacionalidadeMae, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Nacionalidade & ", 0) IDNacionalidade, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_NaturalidadePais & ", 0) IDNaturalidade , " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Freguesia_Residencia & ", 0) IDFregesiaResidencia, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Residencia & ", 0) Residencia , " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Naturalidade & ", 0) IDFregesiaNaturalidade , " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.NFiscal & ", 0) NIF, " &
                                  "ISNULL(" & DAL.Matricula.Columns.AlunoComNEE & ", 0) NEE, " &
                                  "ISNULL(" & DAL.Matricula.Columns.AlunoCEI & ", 0) CEI , " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Mae & ", '') Mae, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Pai & ", '') Pai, " &
                                  "ISNULL(" & ServerNameRec & "." & DAL.Matricula.EncarregadoEducacaoColumn.QualifiedName & ", '') IDEncarregadoEducacao , " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Naturalidade_Pai & ", '') IDNaturalidadePai, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Naturalidade_Mae & ", '') IDNaturalidadeMae, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_Codigo_Postal & ", '') IDCodigoPostal, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.CP4Mae & ", '') CP4Mae, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.CP3Mae & ", '') CP3Mae, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.CPLocalidadeMae & ", '') CPLocalidadeMae, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.CP4Pai & ", '') CP4Pai, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.CP3Pai & ", '') CP3Pai, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.CPLocalidadePai & ", '') CPLocalidadePai, " &
                                    "ISNULL(" & DALIDENT.IdentAluno.Columns.DataNascimento_Pai & ", '') DataNascimento_Pai, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.DataNascimento_Mae & ", '') DataNascimento_Mae, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.NElementosAgregado & ", '') NElementosAgregado, " &
                                  "ISNULL(" & DALIDENT.IdentAluno.Columns.OutroDocIdent & ", '') OutroDocIdent, " &
                                   "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_TipoDocIdent & ", 0) Id_TipoDocIdent, " &
                                   ServerNameRec & "." & DAL.Turma.Fk_EscolaAgrupamentoColumn.QualifiedName & " PK_Escola, " &
                                  ServerNameRec & "." & DAL.Curso.NomeColumn.QualifiedName & "   Curriculo, " &
                                  ServerNameRec & "." & DAL.Curso.Pk_CursoColumn.QualifiedName & "   IDCurriculo , " &
                                   ServerNameRec & "." & DAL.Matricula.Pk_MatriculaColumn.QualifiedName & " PK_Matricula, " &
                                   ServerNameRec & "." & DAL.Matricula.TemComputadorColumn.QualifiedName & " TemComputador, " &
                                   ServerNameRec & "." & DAL.Matricula.TemInternetColumn.QualifiedName & " TemInternet,  " &
                                     "isnull(" & ServerNameRec & "." & DAL.Matricula.EscalaoAseColumn.QualifiedName & ", '') EscalaoAse , " &
                                     ServerNameRec & "." & DAL.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " PK_GrupoOpcaoDisciplinar,  " &
                                      "1 PK_SituacaoMatricula, " &
                                   ServerNameRec & "." & DAL.Matricula.DataMatriculaColumn.QualifiedName & " DataSituacao, " &
                                   "ISNULL(" & ServerNameRec & "." & DAL.Matricula.NumeroOrdemTurmaColumn.QualifiedName & ", 0) OrdemNaTurma, " &
                                   ServerNameRec & "." & DAL.Matricula.DataMatriculaColumn.QualifiedName & " DataMatricula, " &
                                   "ISNULL(" & ServerNameRec & "." & DAL.Turma.Fk_AnoColumn.QualifiedName & ", 0) FK_Nivel , " &
                                   ServerNameRec & "." & DAL.Disciplina.Pk_DisciplinaColumn.QualifiedName & " PK_Disciplina, " &
                                   "ISNULL(" & ServerNameRec & "." & DAL.Disciplina.NomeExtensoColumn.QualifiedName & ", '') Disciplina, " &
                                   "ISNULL(" & ServerNameRec & "." & DAL.Disciplina.SiglaColumn.QualifiedName & ", '') SiglaDisciplina, " &
                                   ServerNameRec & "." & DAL.Turma.Pk_TurmaColumn.QualifiedName & " PK_Turma, " &
                                   "ISNULL(" & ServerNameRec & "." & DAL.Turma.DesignacaoColumn.QualifiedName & ", '') Turma, " &
                                   ServerNameRec & "." & DAL.Turma.Fk_AnoColumn.QualifiedName & " FK_AnoTurma , " &
                                   "CAST(CASE WHEN IsNull(fk_averbamento,0) in (0,1,3) THEN 1 ELSE 0 END as bit) as Transita, " &
                                   "ISNULL(" & ServerNameRec & "." & DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " , 0) Fk_SituacaoMatriculaDisciplina," &
                                    "ISNULL(" & ServerNameRec & "." & DAL.LinhaMatricula.DataSituacaoColumn.QualifiedName & " , 0) DataStituacaoDisciplina , " &
                                  "cast(2 as int) TipoEnsino , " &
                                    ServerNameRec & "." & DAL.MatrizCurricular.OrdemColumn.QualifiedName & " OrdemDisciplina, " &
                                       "ISNULL(" & DAL.Matricula.Columns.UsaTransporte & ", 0) UsaTransporte, " &
                                    " ISNULL(" & DAL.Matricula.Columns.EscalaoAbonoFamilia & ", 0) EscalaoAbonoFamilia, " &
                                      "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_SituacaoEmp_Pai & ", '') Id_SituacaoEmp_Pai, " &
                                     "ISNULL(" & DALIDENT.IdentAluno.Columns.Id_SituacaoEmp_Mae & ", '') Id_SituacaoEmp_Mae " &
                                      " from " &
                                  DALIDENT.Tables.IdentAluno & " join " & DbOwnerRec & "." & DAL.Tables.Matricula & " on " &
                                  DALIDENT.IdentAluno.Pk_IdentAlunoColumn.QualifiedName & " = " & ServerNameRec & "." & DAL.Matricula.Fk_AlunoColumn.QualifiedName & " join " & DbOwnerRec & "." & DAL.Tables.LinhaMatricula & " on " &
                                  ServerNameRec & "." & DAL.Matricula.Pk_MatriculaColumn.QualifiedName & " = " & ServerNameRec & "." & DAL.LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " join " & DbOwnerRec & "." & DAL.Tables.OfertaTurno & " on " &
                                  ServerNameRec & "." & DAL.LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & ServerNameRec & "." & DAL.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " join " & DbOwnerRec & "." & DAL.Tables.OfertaCurricular & " on " &
                                  ServerNameRec & "." & DAL.OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & ServerNameRec & "." & DAL.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " join " & DbOwnerRec & "." & DAL.Tables.DistribuicaoCurricular & " on " &
                                  ServerNameRec & "." & DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn.QualifiedName & " = " & ServerNameRec & "." & DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn.QualifiedName & " join " & DbOwnerRec & "." & DAL.Tables.MatrizCurricular & " on " &
                                  ServerNameRec & "." & DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & ServerNameRec & "." & DAL.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " join " & DbOwnerRec & "." & DAL.Tables.Disciplina & " on " &
                                  ServerNameRec & "." & DAL.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " = " & ServerNameRec & "." & DAL.Disciplina.Pk_DisciplinaColumn.QualifiedName & " join " & DbOwnerRec & "." & DAL.Tables.Turma & " on " &
                                  ServerNameRec & "." & DAL.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & ServerNameRec & "." & DAL.Turma.Pk_TurmaColumn.QualifiedName & " join " & DbOwnerRec & "." & DAL.Tables.Curso & " on " &
                                  ServerNameRec & "." & DAL.MatrizCurricular.Fk_CursoColumn.QualifiedName & " = " & ServerNameRec & "." & DAL.Curso.Pk_CursoColumn.QualifiedName &
                                  " where " & ServerNameRec & "." & DAL.Turma.AnoLectivoColumn.QualifiedName & " = @Year AND " & ServerNameRec & "." & DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " <> 5 " & " and " & ServerNameRec & "." & DAL.Turma.Fk_AnoColumn.QualifiedName & " IN  " & GLOBAL_.UtilService.BuildIN(New Integer() {14, 15, 16}, "")
            strSQL.EscapeToSql()

            '***********************************************
            'Carregar alunos do recorrente
            '***********************************************

            Using rec As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Ident, strSQL,
                        SQL.Parameter("Year", Me.Year))


                ' One UtilService serves both the key splitting and the typed-list conversion
                ' below.
                Dim util As New GLOBAL_.UtilService
                ' The distinct PK_Matricula values of the whole result table are passed, with 2000
                ' as the size argument, to GetSplittedList, and the groups are stored in the class
                ' field PK_MatriculasProfissional. Code that reads that field depends on this
                ' method having run first and having passed the early-return check.
                PK_MatriculasProfissional = util.GetSplittedList(rec.Distinct("PK_Matricula"), 2000)
                ' Each row becomes a DadosAluno with the property values from the aliased columns.
                ' Rows keep the order of the DataTable, which the SQL does not fix because there
                ' is no ORDER BY.
                Dim l = util.ToTypedList(Of LoaderHelperDataStructs.DadosAluno)(rec)
                ' Keys are taken from the distinct Processo values before ToDictionary, because
                ' duplicate keys would make ToDictionary throw when a student has more than one
                ' row. Each key starts with its own empty list. Example: rows with Processo 10,
                ' 10, 12 give the keys 10 and 12, each mapped to a new empty list. An empty result
                ' table gives an empty dictionary.
                Dim result = l.Select(Function(x) x.Processo).Distinct.ToDictionary(Function(k) k, Function(v) New List(Of LoaderHelperDataStructs.DadosAluno))

                ' Every row's Processo was added as a key above, so the indexer lookup cannot
                ' miss. Continuing the example, key 10 ends up with two rows and key 12 with one,
                ' in the order they appear in l.
                For Each s In l
                    result(s.Processo).Add(s)
                Next

                ' Returned inside the Using block; the dictionary and its lists already hold the
                ' typed objects, so disposing the DataTable afterwards does not affect them.
                Return result
            End Using

        End Function
#End Region


    End Class
End Namespace
