' Marks every enrolment of a class with one flag, stores counts of planned and given lessons per
' student and period, reads and writes the starting numbers of lesson summaries, reads the
' per-period deadline dates, and builds a student list for assessment proposals. The lesson-count
' methods share one pattern: a single query fetches the stored rows for all listed students in the
' given period, each student is matched against that result to reuse its primary key or use 0 for
' a new record, and the whole collection is written in one batch. The non-intercalar count methods
' also register a LogService entry per record and pass an audit string built from user and ip. The
' intercalar count methods skip logging and pass the user name cut to 50 characters.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico

    Partial Public Class TurmaServiceNovoLayout

#Region "Artistico"
        ''' <summary>
        ''' Loads every enrolment whose Fk_Turma equals pkTurma, sets EnsinoArtisticoIntegrado to
        ''' True on each and saves them together. The flag is only ever set, never cleared, and a
        ''' class with no enrolments produces an empty batch.
        ''' </summary>
        Public Sub GravaArtisticoParaTodaTurma(ByVal pkTurma As Integer)
            Dim mcolMatriculas As New InovarDal.DALENSINOBASICO.MatriculaCollection

            ' The freshly built collection is used only to run the filtered load. The loaded items
            ' are copied into mcolMatriculas, which is the collection that gets saved.
            For Each objMatricula In (New InovarDal.DALENSINOBASICO.MatriculaCollection).Where(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma, pkTurma).Load()
                objMatricula.EnsinoArtisticoIntegrado = True
                mcolMatriculas.Add(objMatricula)
            Next

            ' No audit argument is passed here, unlike the AEC variant below.
            mcolMatriculas.BatchSave()
        End Sub
#End Region

#Region "PCA"
        ''' <summary>
        ''' Same load-set-save pattern as the artistic method, but it sets CurriculoAlternativo to
        ''' True for every enrolment of the class.
        ''' </summary>
        Public Sub GravaPCAParaTodaTurma(ByVal pkTurma As Integer)
            Dim mcolMatriculas As New InovarDal.DALENSINOBASICO.MatriculaCollection

            For Each objMatricula In (New InovarDal.DALENSINOBASICO.MatriculaCollection).Where(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma, pkTurma).Load()
                objMatricula.CurriculoAlternativo = True
                mcolMatriculas.Add(objMatricula)
            Next

            mcolMatriculas.BatchSave()
        End Sub
#End Region

#Region "Aec"
        ''' <summary>
        ''' Same pattern again, setting Aec to True. user and ip are used only to build the audit
        ''' string handed to BatchSave.
        ''' </summary>
        Public Sub GravaAECParaTodaTurma(ByVal pkTurma As Integer, ByVal user As String, ByVal ip As String)
            Dim mcolMatriculas As New InovarDal.DALENSINOBASICO.MatriculaCollection

            For Each objMatricula In (New InovarDal.DALENSINOBASICO.MatriculaCollection).Where(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma, pkTurma).Load()
                objMatricula.Aec = True
                mcolMatriculas.Add(objMatricula)
            Next

            ' The third argument, 50, is passed to BuildBySubSonic together with user and ip, and
            ' its result goes to the batch save.
            mcolMatriculas.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))
        End Sub
#End Region

#Region "Aulas Previstas e Dadas"

        ''' <summary>
        ''' Upserts one PrevistasDadasPrePriCiclo record per student for the given period, keyed by
        ''' FK_Matricula. AulasPrevistas and AulasDadas are copied straight from the DTO.
        ''' </summary>
        Public Sub GravaAulasPrevistasEDadasPrePriCiclo(ByVal lAlunos As List(Of DALDTOs.DTOAlunoESintese), ByVal periodo As Integer, ByVal user As String, ByVal ip As String)
            Dim logService As New LogService(user, ip)

            ' A single IN query covers all students, so the database is hit once rather than once
            ' per student. The later matching runs in memory against this result.
            Dim ja_existentes = DALENSINOBASICO.DB.Select() _
                    .From(PrevistasDadasPrePriCiclo.Schema) _
                    .Where(PrevistasDadasPrePriCiclo.Columns.Fk_Matricula).In(lAlunos.Select(Function(x) x.FK_Matricula)) _
                    .And(PrevistasDadasPrePriCiclo.Columns.Periodo).IsEqualTo(periodo) _
                    .ExecuteAsCollection(Of PrevistasDadasPrePriCicloCollection)

            Dim colNew As New PrevistasDadasPrePriCicloCollection

            For Each aluno In lAlunos

                Dim pkExistente = 0
                ' The match is found by FK_Matricula alone. This is enough because the query
                ' already limited the rows to this period. If several stored rows match, the key
                ' of the first one is reused.
                Dim jaExistente = From itm In ja_existentes Where itm.Fk_Matricula = aluno.FK_Matricula

                If jaExistente.Count > 0 Then
                    pkExistente = jaExistente(0).Pk_PrevistasDadasPrePriCiclo
                End If

                ' A key of 0 yields a new record, so the batch inserts it. An existing key loads
                ' the stored row, so the batch updates it.
                Dim objNew As New PrevistasDadasPrePriCiclo(pkExistente)
                ' The log is registered before any field is overwritten, so LogService receives
                ' the object while it still holds its loaded values.
                logService.SetLog("6382880F-CD77-42ED-8001-376B1FFF226A", objNew)
                objNew.AulasPrevistas = aluno.AulasPrevistas
                objNew.AulasDadas = aluno.AulasDadas
                objNew.Fk_Matricula = aluno.FK_Matricula
                objNew.Periodo = periodo

                colNew.Add(objNew)
            Next

            colNew.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))
        End Sub

        ''' <summary>
        ''' Intercalar counterpart of the method above, writing PrevistasDadasPrePriCicloIntercalare
        ''' records. It has no ip parameter and no LogService call.
        ''' </summary>
        Public Sub GravaAulasPrevistasEDadasPrePriCicloIntercalar(ByVal lAlunos As List(Of DALDTOs.DTOAlunoESintese), ByVal periodo As Integer, ByVal user As String)
            Dim ja_existentes = DALENSINOBASICO.DB.Select() _
                    .From(PrevistasDadasPrePriCicloIntercalare.Schema) _
                    .Where(PrevistasDadasPrePriCicloIntercalare.Columns.Fk_Matricula).In(lAlunos.Select(Function(x) x.FK_Matricula)) _
                    .And(PrevistasDadasPrePriCicloIntercalare.Columns.Periodo).IsEqualTo(periodo) _
                    .ExecuteAsCollection(Of PrevistasDadasPrePriCicloIntercalareCollection)

            Dim colNew As New PrevistasDadasPrePriCicloIntercalareCollection

            For Each aluno In lAlunos

                Dim pkExistente = 0
                Dim jaExistente = From itm In ja_existentes Where itm.Fk_Matricula = aluno.FK_Matricula

                If jaExistente.Count > 0 Then
                    pkExistente = jaExistente(0).Pk_PrevistasDadasPrePriCicloIntercalares
                End If

                Dim objNew As New PrevistasDadasPrePriCicloIntercalare(pkExistente)
                objNew.AulasPrevistas = aluno.AulasPrevistas
                objNew.AulasDadas = aluno.AulasDadas
                objNew.Fk_Matricula = aluno.FK_Matricula
                objNew.Periodo = periodo

                colNew.Add(objNew)
            Next

            ' The audit value is just the user name truncated with Left. For example, a
            ' 60-character name is saved as its first 50 characters, while a shorter name is kept
            ' whole.
            colNew.BatchSave(Left(user, 50))
        End Sub

        ''' <summary>
        ''' Same upsert, but for the PrevistasDada table, and it matches students by
        ''' FK_LinhaMatricula instead of FK_Matricula. lAlunos is passed ByRef, yet it is only read
        ''' here.
        ''' </summary>
        Public Sub GravaAulasPrevistasEDadas(ByRef lAlunos As List(Of DALDTOs.DTOAlunoESintese), ByVal periodo As Integer, ByVal user As String, ByVal ip As String)
            Dim logService As New LogService(user, ip)

            Dim ja_existentes = DALENSINOBASICO.DB.Select() _
                    .From(PrevistasDada.Schema) _
                    .Where(PrevistasDada.Columns.Fk_LinhaMatricula).In(lAlunos.Select(Function(x) x.FK_LinhaMatricula)) _
                    .And(PrevistasDada.Columns.Periodo).IsEqualTo(periodo) _
                    .ExecuteAsCollection(Of PrevistasDadaCollection)

            Dim colNew As New PrevistasDadaCollection

            For Each aluno In lAlunos

                Dim pkExistente = 0
                Dim jaExistente = From itm In ja_existentes Where itm.Fk_LinhaMatricula = aluno.FK_LinhaMatricula

                If jaExistente.Count > 0 Then
                    pkExistente = jaExistente(0).Pk_PrevistasDadasSegTerCiclo
                End If

                Dim objNew As New PrevistasDada(pkExistente)
                ' When the loaded record already exists and its Periodo differs from the requested
                ' one, the method returns immediately. Nothing is then saved, including records
                ' already added to colNew for earlier students.
                If Not objNew.IsNew AndAlso objNew.Periodo <> periodo Then Return
                logService.SetLog("D3013F68-6BCC-42D8-9204-E49AB0E91750", objNew)
                objNew.AulasPrevistas = aluno.AulasPrevistas
                objNew.AulasDadas = aluno.AulasDadas
                objNew.Fk_LinhaMatricula = aluno.FK_LinhaMatricula
                objNew.Periodo = periodo

                colNew.Add(objNew)
            Next

            colNew.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))
        End Sub

        ''' <summary>
        ''' Intercalar counterpart for PrevistasDadasIntercalare, keyed by FK_LinhaMatricula. It
        ''' uses the same truncated-user audit value and does no logging.
        ''' </summary>
        Public Sub GravaAulasPrevistasEDadasIntercalar(ByRef lAlunos As List(Of DALDTOs.DTOAlunoESintese), ByVal periodo As Integer, ByVal user As String)
            Dim ja_existentes = DALENSINOBASICO.DB.Select() _
                    .From(PrevistasDadasIntercalare.Schema) _
                    .Where(PrevistasDadasIntercalare.Columns.Fk_LinhaMatricula).In(lAlunos.Select(Function(x) x.FK_LinhaMatricula)) _
                    .And(PrevistasDadasIntercalare.Columns.Periodo).IsEqualTo(periodo) _
                    .ExecuteAsCollection(Of PrevistasDadasIntercalareCollection)

            Dim colNew As New PrevistasDadasIntercalareCollection

            For Each aluno In lAlunos

                Dim pkExistente = 0
                Dim jaExistente = From itm In ja_existentes Where itm.Fk_LinhaMatricula = aluno.FK_LinhaMatricula

                If jaExistente.Count > 0 Then
                    pkExistente = jaExistente(0).Pk_PrevistasDadasSegTerCicloIntercalares
                End If

                Dim objNew As New PrevistasDadasIntercalare(pkExistente)
                objNew.AulasPrevistas = aluno.AulasPrevistas
                objNew.AulasDadas = aluno.AulasDadas
                objNew.Fk_LinhaMatricula = aluno.FK_LinhaMatricula
                objNew.Periodo = periodo

                colNew.Add(objNew)
            Next

            colNew.BatchSave(Left(user, 50))
        End Sub

#End Region

#Region "Numeração Sumários"

        ''' <summary>
        ''' Reads the Fk_Ano column of the class row whose Pk_Turma equals pkTurma.
        ''' </summary>
        Public Function DaPKAnoTurma(pkTurma As Integer) As Integer
            Return DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Fk_Ano) _
            .From(DALENSINOBASICO.Turma.Schema) _
            .Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(pkTurma) _
            .ExecuteScalar(Of Integer)()
        End Function

        ''' <summary>
        ''' Builds one DTO per offer turn of the class. Each DTO carries the turn key, a display
        ''' name for the subject and the stored starting summary number.
        ''' </summary>
        Public Function DaListaDisciplinasTurmaComNumeracaoIniciacaoSumarios(ByVal pkTurma As Integer) As List(Of DALDTOs.DTONumeroIniciacaoSumario)
            Dim ltDTO As New List(Of DALDTOs.DTONumeroIniciacaoSumario)

            ' Every selected column is a GroupBy aggregate, so identical joined rows collapse into
            ' one. The joins run curricular offer to matrix to subject, and curricular offer to
            ' offer turn. Offers with zero weekly hours are excluded, and rows come out in matrix
            ' Ordem.
            Dim dtResults = DALENSINOBASICO.DB.Select(New SubSonic.Aggregate(DALENSINOBASICO.Disciplina.NomeExtensoColumn, "NomeExtenso", SubSonic.AggregateFunction.GroupBy),
                                              New SubSonic.Aggregate(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, "Pk_OfertaTurno", SubSonic.AggregateFunction.GroupBy),
                                              New SubSonic.Aggregate(DALENSINOBASICO.OfertaTurno.NumeroInicialSumarioColumn, "NumeroInicialSumario", SubSonic.AggregateFunction.GroupBy),
                                              New SubSonic.Aggregate(DALENSINOBASICO.OfertaTurno.NumeroColumn, "Numero", SubSonic.AggregateFunction.GroupBy),
                                              New SubSonic.Aggregate(DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "Fk_GrupoOpcaoDisciplinar", SubSonic.AggregateFunction.GroupBy),
                                              New SubSonic.Aggregate(DALENSINOBASICO.MatrizCurricular.OrdemColumn, SubSonic.AggregateFunction.GroupBy),
                                              New SubSonic.Aggregate(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, "Pk_OfertaCurricular", SubSonic.AggregateFunction.GroupBy)) _
             .From(DALENSINOBASICO.OfertaCurricular.Schema) _
             .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
             .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
             .InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn) _
             .Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
             .And(DALENSINOBASICO.OfertaCurricular.Columns.CargaHorariaSemanal).IsNotEqualTo(0) _
             .OrderAsc(DALENSINOBASICO.MatrizCurricular.Columns.Ordem).ExecuteDataSet().Tables(0)
            Dim utilGlobal As New GLOBAL_.UtilService
            For Each dRow As DataRow In dtResults.Rows
                ' The display name is the subject's full name plus the suffix from
                ' ConstroiGrupoOpcaoDisciplinar. A missing group id is passed as 0.
                Dim nomeDisciplina As String = CStr(dRow.Item("NomeExtenso")) & UtilService.ConstroiGrupoOpcaoDisciplinar(DataRows.Try(dRow, "Fk_GrupoOpcaoDisciplinar", 0), False)

                ' Counts the rows in the same result that share this curricular offer. For
                ' example, if offer 17 has turns numbered 1 and 2, the names become "Name (T1)"
                ' and "Name (T2)". An offer with a single turn keeps the plain name.
                If dtResults.Select("Pk_OfertaCurricular = " & DataRows.Try(dRow, "Pk_OfertaCurricular", 0)).Length > 1 Then
                    nomeDisciplina &= " (T" & DataRows.Try(dRow, "Numero", 0) & ")"
                End If

                ' The turn key falls back to 0 when absent. The starting number is read through
                ' TryGetValue with 1 as its fallback argument.
                Dim oDTO = New DALDTOs.DTONumeroIniciacaoSumario(DataRows.Try(dRow, "Pk_OfertaTurno", 0), nomeDisciplina, utilGlobal.TryGetValue(Of Integer)(dRow("NumeroInicialSumario"), 1))

                ltDTO.Add(oDTO)
            Next


            Return ltDTO
        End Function
        ''' <summary>
        ''' Writes back the starting numbers edited on the DTOs from the listing method, one
        ''' OfertaTurno per DTO, in a single batch.
        ''' </summary>
        Public Sub GravaNumeracaoSumarios(lNumeracao As List(Of DALDTOs.DTONumeroIniciacaoSumario))
            Dim colOT = New InovarDal.DALENSINOBASICO.OfertaTurnoCollection
            For Each dto As DALDTOs.DTONumeroIniciacaoSumario In lNumeracao
                ' Loading by PK_OfertaTurno keeps the record's other columns as stored, so only
                ' NumeroInicialSumario changes when the batch is saved.
                Dim objOT = New InovarDal.DALENSINOBASICO.OfertaTurno(dto.PK_OfertaTurno)

                objOT.NumeroInicialSumario = dto.NumeroSumario

                colOT.Add(objOT)
            Next

            colOT.BatchSave()
        End Sub

#End Region

#Region "Datas Bloqueamento Propostas Avaliação"

        ''' <summary>
        ''' Obtem as datas limite de apresentação das propostas de avaliação para cada período.
        ''' </summary>
        ''' <returns>DATES(1,2,3), A última é a mais tardia para o terceiro período</returns>
        Public Function DaDatasBloqueamentoPropostasAvaliacao(ByVal pkTurma As Integer) As Dictionary(Of Integer, Nullable(Of Date))
            ' Loads the deadline row for the class through the column-value constructor, matching
            ' on Fk_Turma.
            Dim objDatas As New InovarDal.DALENSINOBASICO.DatasBloqueamentoPropostasAvaliacao(InovarDal.DALENSINOBASICO.DatasBloqueamentoPropostasAvaliacao.Columns.Fk_Turma, pkTurma)

            Dim resultado As New Dictionary(Of Integer, Nullable(Of Date))

            ' Keys 1 to 3 are always present, even if the corresponding dates are unset. Callers
            ' can therefore index any period directly and test the value for Nothing instead of
            ' checking whether the key exists.
            resultado(1) = Nothing
            resultado(2) = Nothing
            resultado(3) = Nothing

            If objDatas.Data1PeriodoHasValue Then
                resultado(1) = objDatas.Data1Periodo
            End If

            If objDatas.Data2PeriodoHasValue Then
                resultado(2) = objDatas.Data2Periodo
            End If

            If objDatas.Data3PeriodoHasValue Then
                resultado(3) = objDatas.Data3Periodo
            End If

            Return resultado
        End Function

        ''' <summary>
        ''' Obtem as datas limite de apresentação das propostas de avaliação para cada período.
        ''' </summary>
        ''' <returns>DATES(1,2,3), A última é a mais tardia para o terceiro período</returns>
        Public Function DaDatasBloqueamentoPropostasAvaliacaoIntercalar(ByVal pkTurma As Integer) As Dictionary(Of Integer, Nullable(Of Date))
            ' Identical logic to the method above, reading from the intercalar deadline table
            ' instead.
            Dim objDatas As New InovarDal.DALENSINOBASICO.DatasBloqueamentoPropostasAvaliacaoIntercalar(InovarDal.DALENSINOBASICO.DatasBloqueamentoPropostasAvaliacaoIntercalar.Columns.Fk_Turma, pkTurma)

            Dim resultado As New Dictionary(Of Integer, Nullable(Of Date))

            resultado(1) = Nothing
            resultado(2) = Nothing
            resultado(3) = Nothing

            If objDatas.Data1PeriodoHasValue Then
                resultado(1) = objDatas.Data1Periodo
            End If

            If objDatas.Data2PeriodoHasValue Then
                resultado(2) = objDatas.Data2Periodo
            End If

            If objDatas.Data3PeriodoHasValue Then
                resultado(3) = objDatas.Data3Periodo
            End If

            Return resultado
        End Function

#End Region

#Region "Propostas de Avaliação"

        ''' <summary>
        ''' Fetches the students of the class for the given subject and turns through
        ''' MatriculasNovoLayoutService, with its last argument set to True. It then hands them to
        ''' the list-based overload, wrapping pkTurma in a one-element list of classes.
        ''' </summary>
        Public Function DaListaDeAlunosComPropostasAvaliacao(ByVal pkTurma As Integer, ByVal pksOfertaTurno As IEnumerable(Of Integer), ByVal pkDisciplina As Integer) As List(Of DALDTOs.DTOAlunoPropostaAvaliacao)
            Dim mService As New MatriculasNovoLayoutService

            Dim lAlunos = mService.DaListaAlunosDaTurmaEDisciplina(pkTurma, pkDisciplina, pksOfertaTurno, True)

            Return DaListaDeAlunosComPropostasAvaliacao(lAlunos, New List(Of Integer) From {pkTurma}, pkDisciplina, pksOfertaTurno)
        End Function

#End Region

    End Class

End Namespace
