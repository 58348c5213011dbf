' Keeps the history of grades recorded against module enrollment lines, checks whether a grade is
' acceptable, and moves enrollment lines from one proposal import to another. Saving a grade first
' compares it with the stored row. When the grade, its date or the observation changed, the old
' row is soft-deleted and a new row is inserted, so earlier grades stay in the table. The read
' methods skip soft-deleted rows and return the newest grade date first. They work either on one
' line or on a batch that is fetched in a single query and then grouped in memory. Grade
' validation loads the course code and module name from the database when the caller does not
' supply them, then applies a per-course or per-module grade range.
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.DALDTOsProfissional
Imports BriteRix.DAL

Namespace Profissional


    ''' <summary>
    ''' Has no fields: each method creates its own entities or runs its own queries against
    ''' BdItem.UTANGE, so calls do not depend on each other's state.
    ''' </summary>
    Public Class UtilsAvaliacoesService

        ''' <summary>
        ''' Moves the given enrollment lines of one class away from a proposal import whose
        ''' evaluation moment or intercalar flag was wrong, onto the import of that class that has
        ''' the correct moment and flag. On every mismatch it returns silently instead of throwing.
        ''' </summary>
        Public Sub ChangeMomentoAvaliacaoImportacaoProposta(PKImportacaoPropostaErrada As Integer, FKMomentoErrado As Integer, IntercalarErrada As Boolean, FKMomentoCorreto As Integer, IntercalarCorreta As Boolean,
                                                            LpksLMM As List(Of Integer), FKTurma As Integer, UtilizadorLOG As String, IP As String)

            Dim _ImportacaoProposta As New ImportacaoPropostum(PKImportacaoPropostaErrada)

            ' IsNew means no row was loaded for the given PK, so there is nothing to move.
            If _ImportacaoProposta.IsNew Then Return
            ' The caller's wrong moment and flag must match what is stored, otherwise the call is
            ' ignored. For example, if the stored moment is 3 and FKMomentoErrado is 4, nothing is
            ' changed and nothing is logged.
            If _ImportacaoProposta.Fk_MomentoProposta <> FKMomentoErrado OrElse _ImportacaoProposta.PropostaIntercalar <> IntercalarErrada Then Return

            Dim StrSQL As String = "SELECT " & ImportacaoPropostum.Pk_ImportacaoPropostaColumn.QualifiedName & " "
            StrSQL &= "FROM " & Tables.ImportacaoPropostum & " "
            StrSQL &= "WHERE (" & ImportacaoPropostum.Fk_TurmaColumn.QualifiedName & " = @IDTurma) AND (" & ImportacaoPropostum.PropostaIntercalarColumn.QualifiedName & " = @Intercalar) "
            StrSQL &= "AND (" & ImportacaoPropostum.Fk_MomentoPropostaColumn.QualifiedName & " = @IDMomento) "

            ' The Boolean is sent as 1 or 0 to compare against the stored flag column.
            Dim Dados As DataTable = SQL.Q(BdItem.UTANGE, StrSQL, SQL.Parameter("IDTurma", FKTurma), SQL.Parameter("Intercalar", If(IntercalarCorreta, 1, 0)), SQL.Parameter("IDMomento", FKMomentoCorreto))
            If Dados.Rows.Count = 0 Then Return

            ' Only the first matching row is used if several imports share class, moment and flag.
            ' A missing value becomes 0 through Try, and the next line stops on that.
            Dim FKImportacaoPropostaCorreta As Integer = Dados.Rows(0).Try(Of Integer)(ImportacaoPropostum.Columns.Pk_ImportacaoProposta, 0)
            If FKImportacaoPropostaCorreta = 0 Then Return

            'ALTERA FK_IMPORTACAOPROPOSTA DA LINHA DA MATRICULA MODULO
            StrSQL = "UPDATE M_LinhaMatriculaModulo SET Fk_ImportacaoProposta = " & FKImportacaoPropostaCorreta & " WHERE (PK_LinhaMatriculaModulo IN " & UtilService.BuildIN(LpksLMM, "") & ") AND (Fk_ImportacaoProposta = " & PKImportacaoPropostaErrada & ")"
            ' The extra condition on the wrong import PK means only lines still pointing at it are
            ' changed. Lines in LpksLMM that already point elsewhere are left untouched.
            SQL.X(BdItem.UTANGE, StrSQL, SQL.EmptyParam)


            '_____________________________________________________________________
            '### GRAVA LOG
            Dim LogService As New LogService
            ' The log is written only after the update has run, so an early return above leaves no
            ' log entry. It records class, import, moment and intercalar values as from/to pairs.
            Dim Descricao As String = "Alterou PKTurma:" & FKTurma & "; PKImportacaoDe:" & PKImportacaoPropostaErrada & " Para:" & FKImportacaoPropostaCorreta & "; Momento De:" & FKMomentoErrado & " Para:" & FKMomentoCorreto & "; "
            Descricao &= "Intercalar De:" & IntercalarErrada & " Intercalar Para:" & IntercalarCorreta

            ' The log entry is keyed by the wrong import's PK, so it can be traced from the import
            ' that was replaced.
            LogService.SaveLog("ALTEROU MOMENTO AVALIACAO IMPORTACAO PROPOSTAS",
                                IP,
                                Descricao,
                                "",
                                Nothing,
                                UtilizadorLOG,
                                PKImportacaoPropostaErrada)
        End Sub


        ''' <summary>
        ''' Creates or versions a grade history row. A DTO PK of 0, or a PK with no stored row,
        ''' simply inserts a new row with the DTO values.
        ''' </summary>
        Public Sub SaveLinhaMatriculaModuloHistorico(Dto As DTOLinhaMatricModHistorico, FKLinhaMatriculaModulo As Integer, UtilizadorLog As String)

            Dim _LMMHistorico As New LinhaMatricModuloHistorico(Dto._PKLinhaMatricModHistorico)
            If Not _LMMHistorico.IsNew Then
                'VERIFICA SE NOTA/DATA NOTA FOI ALTERADO
                Dim isAlterada As Boolean
                ' Grade dates are compared by day only. For example, 14 stored at 09:00 and 14
                ' sent at 15:00 on the same day count as equal, and then only NotaObs decides.
                ' Criteria, recovery, teacher and proposal-type are not compared, so a change to
                ' only those fields updates the existing row in place.
                If _LMMHistorico.Nota = Dto._Nota AndAlso _LMMHistorico.DataNota.Date = Dto._DataNota.Date Then
                    isAlterada = (_LMMHistorico.NotaObs <> Dto.NotaObs)
                Else
                    isAlterada = True
                End If

                ' A changed grade keeps the old row as soft-deleted history, which the read
                ' methods exclude, and the values go into a brand-new row.
                If isAlterada Then
                    'FAZ SOFT DELETE DO ANTIGO
                    DeleteLinhaMatriculaModuloHistorico(_LMMHistorico.Pk_LinhaMatricModuloHistorico, UtilizadorLog)

                    'CRIA NOVO REGISTO PARA GUARDAR ALTERACOES
                    _LMMHistorico = New LinhaMatricModuloHistorico(0)
                End If
            End If

            ' The line FK comes from the parameter, not the DTO, and is applied both to a new row
            ' and to an unchanged row being updated.
            _LMMHistorico.Fk_LinhaMatriculaModulo = FKLinhaMatriculaModulo
            _LMMHistorico.Nota = Dto._Nota
            ' Time is dropped so the stored date matches the day-only comparison above.
            _LMMHistorico.DataNota = Dto._DataNota.Date
            _LMMHistorico.NotaTipoProposta = Dto._NotaTipoProposta
            _LMMHistorico.CriteriosDeAvaliacao = Dto._CriteriosAvaliacao
            _LMMHistorico.EpocaRecuperacao = Dto._EpocaRecuperacao
            _LMMHistorico.Fk_DocenteLancouNota = Dto._FKDocenteLancouNota
            _LMMHistorico.NotaObs = Dto.NotaObs
            _LMMHistorico.Save(UtilizadorLog)
        End Sub


        ''' <summary>
        ''' For each given history PK, inserts a copy that keeps the line, grade, day and teacher,
        ''' sets the criteria flag from the parameter, and clears the proposal and recovery flags.
        ''' Source rows are neither changed nor deleted. PKs with no stored row are skipped.
        ''' </summary>
        Public Sub SaveLinhaMatriculaModuloHistorico_ImpProposta(LPKLinhaMatriculaModuloHistorico As List(Of Integer), Criterios As Boolean, UtilizadorLog As String)
            For Each PK_LMMH As Integer In LPKLinhaMatriculaModuloHistorico
                Dim _LMMHistoricoExistente As New LinhaMatricModuloHistorico(PK_LMMH)
                If _LMMHistoricoExistente.IsNew Then Continue For

                Dim _LMMHistorico As New LinhaMatricModuloHistorico(0)
                _LMMHistorico.Fk_LinhaMatriculaModulo = _LMMHistoricoExistente.Fk_LinhaMatriculaModulo
                _LMMHistorico.Nota = _LMMHistoricoExistente.Nota
                _LMMHistorico.DataNota = _LMMHistoricoExistente.DataNota.Date
                ' With the proposal flag False, the copies come back from the read methods when
                ' Propostas is False.
                _LMMHistorico.NotaTipoProposta = False
                _LMMHistorico.CriteriosDeAvaliacao = Criterios
                _LMMHistorico.EpocaRecuperacao = False
                _LMMHistorico.Fk_DocenteLancouNota = _LMMHistoricoExistente.Fk_DocenteLancouNota
                _LMMHistorico.Save(UtilizadorLog)
            Next
        End Sub


        ''' <summary>
        ''' Soft delete: the row stays in the table with DeletedOn and DeletedBy set. A PK of 0 or
        ''' an unknown PK does nothing. The read methods filter on DeletedOn IS NULL.
        ''' </summary>
        Public Sub DeleteLinhaMatriculaModuloHistorico(PKLinhaMatricModHistorico As Integer, UtilizadorLog As String)
            If PKLinhaMatricModHistorico = 0 Then Return

            Dim _LMMHistoricoExistente As New LinhaMatricModuloHistorico(PKLinhaMatricModHistorico)
            If _LMMHistoricoExistente.IsNew Then Return
            _LMMHistoricoExistente.DeletedOn = DateTime.Now
            _LMMHistoricoExistente.DeletedBy = UtilizadorLog
            _LMMHistoricoExistente.Save(UtilizadorLog)
        End Sub


        ''' <summary>
        ''' Returns non-deleted rows of one enrollment line with the requested proposal flag, newest
        ''' grade date first. When none match, it returns an empty list. Null columns become 0,
        ''' 1/1/1900, False or "".
        ''' </summary>
        Public Function GetLinhaMatriculaModuloHistorico(FKLinhaMatriculaModulo As Integer, Propostas As Boolean) As List(Of DTOLinhaMatricModHistorico)
            GetLinhaMatriculaModuloHistorico = New List(Of DTOLinhaMatricModHistorico)

            Dim StrSQL As String = "SELECT * FROM " & Tables.LinhaMatricModuloHistorico & " "
            StrSQL &= "WHERE (" & LinhaMatricModuloHistorico.Fk_LinhaMatriculaModuloColumn.QualifiedName & " = @IDLMM) AND (" & LinhaMatricModuloHistorico.DeletedOnColumn.QualifiedName & " IS NULL) "
            StrSQL &= "AND (" & LinhaMatricModuloHistorico.NotaTipoPropostaColumn.QualifiedName & " = @Proposta) "
            StrSQL &= "ORDER BY " & LinhaMatricModuloHistorico.DataNotaColumn.QualifiedName & " DESC "

            Dim Dados As DataTable = SQL.Q(BdItem.UTANGE, StrSQL, SQL.Parameter("IDLMM", FKLinhaMatriculaModulo), SQL.Parameter("Proposta", If(Propostas, 1, 0)))
            For Each R As DataRow In Dados.Rows
                Dim _PKLMMHISTORICO As Integer = R.Try(Of Integer)(LinhaMatricModuloHistorico.Columns.Pk_LinhaMatricModuloHistorico, 0)
                Dim Nota As Double = R.Try(Of Double)(LinhaMatricModuloHistorico.Columns.Nota, 0)
                Dim DataNota As Date = R.Try(Of Date)(LinhaMatricModuloHistorico.Columns.DataNota, #1/1/1900#).Date
                Dim NotaTipoProposta As Boolean = R.Try(Of Boolean)(LinhaMatricModuloHistorico.Columns.NotaTipoProposta, False)
                Dim DataInsercao As Date = R.Try(Of Date)(LinhaMatricModuloHistorico.Columns.CreatedOn, #1/1/1900 00:00#)
                Dim CriteriosAvaliacao As Boolean = R.Try(Of Boolean)(LinhaMatricModuloHistorico.Columns.CriteriosDeAvaliacao, False)
                Dim EpocaRecuperacao As Boolean = R.Try(Of Boolean)(LinhaMatricModuloHistorico.Columns.EpocaRecuperacao, False)
                Dim FKDocenteNota As Integer = R.Try(Of Integer)(LinhaMatricModuloHistorico.Columns.Fk_DocenteLancouNota, 0)
                Dim NotaObs As String = R.Try(Of String)(LinhaMatricModuloHistorico.Columns.NotaObs, "")
                GetLinhaMatriculaModuloHistorico.Add(New DTOLinhaMatricModHistorico(_PKLMMHISTORICO, Nota, DataNota, NotaTipoProposta, DataInsercao, CriteriosAvaliacao, EpocaRecuperacao, FKDocenteNota, NotaObs))
            Next
        End Function


        ''' <summary>
        ''' Batched form of the single-line read: one query with an IN list, then rows are grouped
        ''' per line in memory. An empty input returns an empty dictionary without touching the
        ''' database.
        ''' </summary>
        Public Function GetLinhaMatriculaModuloHistorico(LFKLinhaMatriculaModulo As List(Of Integer), Propostas As Boolean, EpocaRecuperacao As Boolean) As Dictionary(Of Integer, List(Of DTOLinhaMatricModHistorico))
            GetLinhaMatriculaModuloHistorico = New Dictionary(Of Integer, List(Of DTOLinhaMatricModHistorico))
            If LFKLinhaMatriculaModulo.Count = 0 Then Exit Function

            Dim StrSQL As String = "SELECT * FROM " & Tables.LinhaMatricModuloHistorico & " "
            StrSQL &= "WHERE (" & LinhaMatricModuloHistorico.Fk_LinhaMatriculaModuloColumn.QualifiedName & " IN " & UtilService.BuildIN(LFKLinhaMatriculaModulo, "") & ") AND (" & LinhaMatricModuloHistorico.DeletedOnColumn.QualifiedName & " IS NULL) "
            StrSQL &= "AND (" & LinhaMatricModuloHistorico.NotaTipoPropostaColumn.QualifiedName & " = @Proposta) "
            ' Applied only when EpocaRecuperacao is True, and ISNULL counts a null flag as not
            ' recovery. When the parameter is False, no filter is added, so recovery and
            ' non-recovery rows are both returned.
            If EpocaRecuperacao Then StrSQL &= "AND (ISNULL(" & LinhaMatricModuloHistorico.EpocaRecuperacaoColumn.QualifiedName & ", 0) <> 0) "

            Dim Dados As DataTable = SQL.Q(BdItem.UTANGE, StrSQL, SQL.Parameter("Proposta", If(Propostas, 1, 0)))
            For Each _FKLMM As Integer In LFKLinhaMatriculaModulo
                Dim L As New List(Of DTOLinhaMatricModHistorico)
                ' The SQL has no ORDER BY. DataTable.Select filters this line's rows and sorts
                ' them by DataNota descending, matching the order of the single-line read.
                For Each R As DataRow In Dados.Select("FK_LinhaMatriculaModulo = " & _FKLMM & "", "DataNota DESC")
                    Dim _PKLMMHISTORICO As Integer = R.Try(Of Integer)(LinhaMatricModuloHistorico.Columns.Pk_LinhaMatricModuloHistorico, 0)
                    Dim Nota As Double = R.Try(Of Double)(LinhaMatricModuloHistorico.Columns.Nota, 0)
                    Dim DataNota As Date = R.Try(Of Date)(LinhaMatricModuloHistorico.Columns.DataNota, #1/1/1900#).Date
                    Dim NotaTipoProposta As Boolean = R.Try(Of Boolean)(LinhaMatricModuloHistorico.Columns.NotaTipoProposta, False)
                    Dim DataInsercao As Date = R.Try(Of Date)(LinhaMatricModuloHistorico.Columns.CreatedOn, #1/1/1900 00:00#)
                    Dim CriteriosAvaliacao As Boolean = R.Try(Of Boolean)(LinhaMatricModuloHistorico.Columns.CriteriosDeAvaliacao, False)
                    Dim EpocaRecuperacao_ As Boolean = R.Try(Of Boolean)(LinhaMatricModuloHistorico.Columns.EpocaRecuperacao, False)
                    Dim FKDocenteNota As Integer = R.Try(Of Integer)(LinhaMatricModuloHistorico.Columns.Fk_DocenteLancouNota, 0)
                    Dim NotaObs As String = R.Try(Of String)(LinhaMatricModuloHistorico.Columns.NotaObs, "")
                    L.Add(New DTOLinhaMatricModHistorico(_PKLMMHISTORICO, Nota, DataNota, NotaTipoProposta, DataInsercao, CriteriosAvaliacao, EpocaRecuperacao_, FKDocenteNota, NotaObs))
                Next
                ' Lines with no rows get no key, so callers must check ContainsKey or TryGetValue.
                ' An id repeated in the input is added only once.
                If L.Count > 0 Then If Not GetLinhaMatriculaModuloHistorico.ContainsKey(_FKLMM) Then GetLinhaMatriculaModuloHistorico.Add(_FKLMM, L)
            Next
        End Function


        ''' <summary>
        ''' Follows the line through module distribution, curricular offer, curricular distribution
        ''' and matrix to the course, and joins the module, to get the course's internal code and
        ''' the module's designation.
        ''' </summary>
        Public Function GetCodInternoCurso_NomeModulo(IDLinhaMatriculaModulo As Integer) As Tuple(Of Integer, String)
            Dim Dados As DataSet = BriteRix.DAL.DB.Select(Curso.Columns.CodigoInternoCurso, ModuloCurricular.DesignacaoColumn.QualifiedName).From(LinhaMatriculaModulo.Schema) _
                .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, DistribuicaoModulo.Fk_OfertaCurricularColumn) _
                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
                .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                .Where(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo).IsEqualTo(IDLinhaMatriculaModulo) _
                .ExecuteDataSet

            If Dados.Tables(0).Rows.Count > 0 Then
                Return Tuple.Create(Dados.Tables(0).Rows(0).Try(Of Integer)(Curso.Columns.CodigoInternoCurso, 0),
                                    Dados.Tables(0).Rows(0).Try(Of String)(ModuloCurricular.Columns.Designacao, "0"))
            Else
                ' No matching line gives (0, ""), which CheckNotaAvaliacaoValida then treats as a
                ' course and module outside every exception list.
                Return Tuple.Create(Of Integer, String)(0, "")
            End If
        End Function

        ''' <summary>
        '''     Verifica se a Nota é válida (10-20), com exceção dos cursos com notas entre 0-5 e dos módulos de Português Língua Não Materna
        ''' </summary>
        ''' <param name="IDLinhaMatriculaModulo">PK Linha Matricula Modulo (usada para ir buscar à BD o CodigoInternoCurso e o NomeModulo quando CodigoInternoCurso = 0)</param>
        ''' <param name="CodigoInternoCurso">CodInternoCurso (se já estiver carregado em memória, caso contrário passar 0)</param>
        ''' <param name="NomeModulo">Nome do módulo</param>
        ''' <param name="NifEscola">Nif da Escola para saber se faz exceção</param>
        ''' <param name="Nota">Nota a verificar</param>
        ''' <returns>Item1: Nota válida; Item2: Nota abaixo de 10</returns>
        Public Function CheckNotaAvaliacaoValida(IDLinhaMatriculaModulo As Integer, CodigoInternoCurso As Integer, NomeModulo As String, NifEscola As String, Nota As Double) As Tuple(Of Boolean, Boolean)
            'Exceção para os cursos com notas entre 0-5
            Dim CursosExcecao As New List(Of Integer)({5357, 5360, 6005})

            ' The database is read only when no course code is given. When a non-zero code is
            ' passed, NomeModulo is used as given. When both ids are 0, no lookup happens and the
            ' general rules below apply.
            If CodigoInternoCurso = 0 AndAlso IDLinhaMatriculaModulo <> 0 Then
                Dim Tp_CodigoInternoCurso_NomeModulo As Tuple(Of Integer, String) = GetCodInternoCurso_NomeModulo(IDLinhaMatriculaModulo)
                CodigoInternoCurso = Tp_CodigoInternoCurso_NomeModulo.Item1
                NomeModulo = Tp_CodigoInternoCurso_NomeModulo.Item2
            End If

            Dim isExcecao_0_5 As Boolean = CursosExcecao.Contains(CodigoInternoCurso)
            'REMOVE DA EXCECAO A ESCOLA QUE NAO PODE TER NOTAS ENTRE 0 AND 5 (EXCETO CURSO 6005)
            If NifEscola = "504609980" Then If isExcecao_0_5 AndAlso CodigoInternoCurso <> 6005 Then isExcecao_0_5 = False

            ' In a 0-5 course, any grade up to 5 is valid, negatives included, and Item2 is never
            ' set. For example, 4.5 gives (True, False) and 6 gives (False, False).
            If isExcecao_0_5 Then
                If Nota > 5 Then Return Tuple.Create(False, False) Else Return Tuple.Create(True, False)
            Else
                'EXCEÇÃO PORTUGUÊS LÍNGUA NÃO MATERNA
                Dim NomeModuloExcecao As New List(Of String)
                ' List.Contains uses default string equality, so a module name must match these
                ' entries exactly, including case and accents.
                NomeModuloExcecao.Add("Português Língua Não Materna 1º Ano 1º Período")
                NomeModuloExcecao.Add("Português Língua Não Materna 1º Ano 2º Período")
                NomeModuloExcecao.Add("Português Língua Não Materna 1º Ano 3º Período")
                NomeModuloExcecao.Add("Português Língua Não Materna 2º Ano 1º Período")
                NomeModuloExcecao.Add("Português Língua Não Materna 2º Ano 2º Período")
                NomeModuloExcecao.Add("Português Língua Não Materna 2º Ano 3º Período")
                NomeModuloExcecao.Add("Português Língua Não Materna 3º Ano 1º Período")
                NomeModuloExcecao.Add("Português Língua Não Materna 3º Ano 2º Período")
                NomeModuloExcecao.Add("Português Língua Não Materna 3º Ano 3º Período")

                If NomeModuloExcecao.Contains(NomeModulo) Then
                    ' For these modules a valid grade is above 0 and up to 20, and a low grade is
                    ' not flagged. For example, 7 gives (True, False), while 0 and 20.5 give
                    ' (False, False).
                    If Nota <= 0 Or Nota > 20 Then Return Tuple.Create(False, False) Else Return Tuple.Create(True, False)
                Else
                    ' Under the general rule, a grade below 10 is still accepted but flagged in
                    ' Item2. For example, 8 gives (True, True), 15 gives (True, False) and 21
                    ' gives (False, False). Negative grades also fall into this branch.
                    If Nota < 10 Then
                        Return Tuple.Create(True, True)
                    ElseIf Nota > 20 Then
                        Return Tuple.Create(False, False)
                    Else
                        Return Tuple.Create(True, False)
                    End If
                End If
            End If
        End Function
    End Class
End Namespace
