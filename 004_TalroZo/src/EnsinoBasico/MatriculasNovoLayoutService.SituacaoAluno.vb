' Reads and updates a student's enrolment (Matricula) and its subject lines in the basic-education
' database, using raw SQL run through SQL.X and SQL.Q on the Basico connection. TrataSituacaoAluno
' acts only on an enrolment whose situation is 1 or 6. It logs any change of the situation text,
' maps idSituacao to a situation key, a transit flag and a date, and writes them in one
' two-statement batch. It then updates the PIEF conclusion date through the loaded entity.
' DaListaDisciplinasAlunoTurmaComNotas merges two result sets into one DTO list: the enrolment's
' curricular subject lines with their period grades, and the curriculum additions for the same
' student and class. Both sets share a single lookup of situation descriptions.
Imports Newtonsoft.Json
Imports SubSonic
Imports InovarDal
Imports TalroZo.ModalidadesHelper
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports InovarDal.DALMISI
Imports InovarDal.DALENSINOBASICO
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports System.Linq.Enumerable


Namespace EnsinoBasico
Partial Public Class MatriculasNovoLayoutService

#Region "Situacao Aluno"

    ''' <summary>
    ''' Does nothing unless the stored situation is 1 or 6. Handled codes are 0, 1 and 6. Any other
    ''' idSituacao keeps the defaults below: situation 1, a null transit flag and a null date.
    ''' </summary>
    Public Sub TrataSituacaoAluno(idSituacao As Integer, pkMatricula As Integer, situacao As String, user As String, ip As String)
        ' The entity is loaded once, before the SQL update. Its fields therefore hold the
        ' pre-update values when the PIEF step below runs and calls Save.
        Dim matricula As New GalmelioDal.DALENSINOBASICO.Matricula(pkMatricula)

        ' This guard repeats the IN (1, 6) condition that the Matricula UPDATE checks again on the
        ' database side.
        If {1, 6}.Contains(matricula.Fk_SituacaoDaMatricula) Then

            Dim _util = New UtilService()
            ' The same userLog string stamps ModifiedBy in both UPDATE statements and is passed to
            ' Save. All three writes therefore carry one author value.
            Dim userLog As String = UtilService.BuildBySubSonic(user, ip, 50)
            ' A null TransitaExtenso becomes "". Passing any non-empty situation text then counts
            ' as a change and gets logged.
            Dim transitaExtenso As String = _util.TryGetValue(matricula.TransitaExtenso, "")


            If Not transitaExtenso = situacao Then
                ' Records the enrolment key, the old text, the new text, the user and the IP under
                ' a fixed identifier string.
                Log.TrataSituacaoAluno.SaveLog("A7548434-BF42-4E26-AEC0-3CCFA437F498", matricula.Pk_Matricula, transitaExtenso, situacao, user, ip)
            End If

            ' Worked cases: idSituacao 0 gives sit 1, trns False, dat NULL. Idsituacao 1 gives sit
            ' 1, trns True, dat NULL. Idsituacao 6 gives sit 6, trns Nothing, and dat set to the
            ' current date and time.
            Dim sitFK = 1
            Dim dataSituacaoMat As DateTime? = Nothing
            Dim trnsSit As Boolean? = Nothing
            Select Case idSituacao
                Case 0
                    sitFK = 1
                    trnsSit = False
                Case 1
                    sitFK = 1
                    trnsSit = True
                Case 6
                    sitFK = 6
                    dataSituacaoMat = Now()
            End Select


            Dim srvMatriculas As New MatriculaService

            ' When this check returns True, the method exits with no UPDATE and no PIEF change.
            If srvMatriculas.VerificaSeMatriculaJaExisteAntesUpsert(matricula.Pk_Matricula, matricula.Fk_Aluno, matricula.Fk_Turma, sitFK) Then
                Exit Sub
            End If

            ' Two statements run in one batch. The first sets TransitaAno on every LinhaMatricula
            ' row of the enrolment, whatever the enrolment's situation.
            Dim UpdateSql As String = "UPDATE " + GalmelioDal.DALENSINOBASICO.Tables.LinhaMatricula +
                        " SET " + GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.TransitaAno + " = @trns"
            UpdateSql += " , " + GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.ModifiedOn + " = GETDATE()"
            UpdateSql += ", " + GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.ModifiedBy + " = @userLog "
            UpdateSql += " WHERE " + GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula + " = @pkMatricula;"
            ' The second statement sets the situation, date, text and audit columns on the
            ' Matricula row. Its WHERE clause also requires the situation to still be 1 or 6.
            UpdateSql += "UPDATE " + GalmelioDal.DALENSINOBASICO.Tables.Matricula +
                        " SET " + GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula + " = @sit"
            UpdateSql += " , " + GalmelioDal.DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula + " = @dat"
            UpdateSql += " , " + GalmelioDal.DALENSINOBASICO.Matricula.Columns.TransitaExtenso + " = @situacao"
            UpdateSql += " , " + GalmelioDal.DALENSINOBASICO.Matricula.Columns.ModifiedOn + " = GETDATE()"
            UpdateSql += ", " + GalmelioDal.DALENSINOBASICO.Matricula.Columns.ModifiedBy + " = @userLog "
            UpdateSql += " WHERE " + GalmelioDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula + " = @pkMatricula "
            ' If another writer moved the enrolment out of 1/6 after the entity was loaded, the
            ' Matricula row is left unchanged. The LinhaMatricula rows are still updated.
            UpdateSql += " AND " + GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula + " IN (1, 6); "

            ' dat is built as a plain SqlParameter with DBNull.Value. Codes 0 and 1 therefore
            ' clear DataSituacaoDaMatricula to NULL instead of keeping the old date.
            Dim dataParam = New SqlParameter("dat", DBNull.Value)
            If dataSituacaoMat.HasValue Then dataParam.Value = dataSituacaoMat.Value

            ' SQL.X takes the first parameter separately and the rest as an array. @userLog
            ' appears in both statements but is supplied only once.
            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, UpdateSql,
                      SQL.Parameter("userLog", userLog),
                      New SqlParameter() {
                            SQL.Parameter("trns", trnsSit),
                            SQL.Parameter("pkMatricula", pkMatricula),
                            SQL.Parameter("sit", sitFK),
                            SQL.Parameter("situacao", situacao),
                            dataParam
                            })

            ' Only PIEF enrolments reach this step. trnsSit is nullable: when it is Nothing (code
            ' 6), both conditions are false and neither branch runs.
            If matricula.AlunoPIEF Then
                ' With code 1, the conclusion date is set to today only when EData returns False
                ' for the current value, so an existing date is kept. With code 0, the date is
                ' cleared.
                If trnsSit AndAlso Not _util.EData(matricula.DataConclusaoPIEF) Then
                    matricula.DataConclusaoPIEF = Now().Date
                ElseIf Not trnsSit Then
                    matricula.DataConclusaoPIEFHasValue = False
                End If
                ' Save is reached for every PIEF enrolment in this block, including code 6, where
                ' no field was changed above.
                matricula.Save(userLog)
            End If

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Returns one DTO per subject row. soMatriculado limits curricular lines to line situations 1
    ''' or 8 within an enrolment in situation 1 or 6. A pk_turma of 0 means no class filter. The
    ''' year filter is on by default.
    ''' </summary>
    Public Function DaListaDisciplinasAlunoTurmaComNotas(pkMatricula As Integer, soMatriculado As Boolean, Optional pk_turma As Integer = 0, Optional apenasDisciplinasDoAnoDaMatricula As Boolean = True) As List(Of DTODisciplinasAlunoComNotas)
        Dim listaDisciplinas = New List(Of DTODisciplinasAlunoComNotas)

        ' Loaded only to supply Fk_Aluno and Fk_Turma to the second query. No other field of it is
        ' read.
        Dim mat = New GalmelioDal.DALENSINOBASICO.Matricula(pkMatricula)


        'SEARCH ALL COMPONENTES DA MATRICULA

        Dim listColumns = String.Join(", ", New String() {
                                    DALENSINOBASICO.Disciplina.Columns.NomeExtenso,
                                    DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_TipoAvaliacao,
                                    DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1P,
                                    DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea1Periodo,
                                    DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2P,
                                    DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea2Periodo,
                                    DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3P,
                                    DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea3Periodo,
                                    DALENSINOBASICO.LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota,
                                    DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula,
                                    DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina,
                                    "MC." + DALENSINOBASICO.MatrizCurricular.Columns.Ordem,
                                    DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula,
                                    DALENSINOBASICO.Matricula.Columns.AlunoComNEE,
                                    DALENSINOBASICO.Matricula.Columns.Fk_Nivel,
                                    DALENSINOBASICO.Matricula.Columns.AlunoPIEF,
                                    DALENSINOBASICO.Matricula.Columns.CurriculoAlternativo,
                                    DALENSINOBASICO.Matricula.Columns.Cei,
                                    DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1PDescricao,
                                    DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1PPositiva,
                                    DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2PDescricao,
                                    DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2PPositiva,
                                    DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3PDescricao,
                                    DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3PPositiva,
                                    DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1PFantasia,
                                    DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2PFantasia,
                                    DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3PFantasia,
                                    "MC." + DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                    DALENSINOBASICO.LinhaMatricula.Columns.Grau
                                    })

        ' Every join is inner except the one to LinhaMatriculaNota. A subject line with no grade
        ' row still appears, with null grade and alinea columns. The TipoAvaliacao > 0 condition
        ' drops distribution rows whose type is 0.
        Dim qStr As String = "SELECT " & listColumns _
                                    & " FROM " & DALENSINOBASICO.Tables.Disciplina _
                                    & " JOIN " & DALENSINOBASICO.Tables.MatrizCurricular & " MC ON " & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " = " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina _
                                    & " JOIN " & DALENSINOBASICO.Tables.OfertaCurricular & " OfertaC ON " & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular _
                                    & " JOIN " & DALENSINOBASICO.Tables.OfertaTurno & " ON " & DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular & " = " & DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular _
                                    & " JOIN " & DALENSINOBASICO.Tables.LinhaMatricula & " ON " & DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " = " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno _
                                    & " LEFT OUTER JOIN " & DALENSINOBASICO.Tables.LinhaMatriculaNota & " ON " & DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_LinhaMatricula _
                                    & " JOIN " & DALENSINOBASICO.Tables.Matricula & " M ON " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " = " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula _
                                    & " JOIN " & DALENSINOBASICO.Tables.DistribuicaoCurricular & " DC ON " & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " = DC." & DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_MatrizCurricular _
                                    & " WHERE " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " = @pkMatricula" _
                                    & " AND DC." & DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_TipoAvaliacao & " > 0 "

        ' Keeps only distribution rows for the enrolment's own level. For example, Fk_Nivel 7
        ' keeps rows with Fk_Ano 7.
        If apenasDisciplinasDoAnoDaMatricula Then qStr += " AND M." + DALENSINOBASICO.Matricula.Columns.Fk_Nivel + " = DC." & DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_Ano

        ' This filter applies only to the curricular query. The additions query below has no
        ' situation filter.
        If soMatriculado Then qStr += " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN (1, 8) AND " & DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " IN (1, 6)"
        If pk_turma > 0 Then qStr += " AND OfertaC." + DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma & " = @pk_turma"

        ' Grouping by every selected column collapses identical rows that the joins can repeat.
        ' MC.Ordem then fixes the order of the curricular part of the result.
        qStr += " GROUP BY " & listColumns & " ORDER BY MC." & DALENSINOBASICO.MatrizCurricular.Columns.Ordem

        Dim _util = New UtilService()
        Dim data = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, qStr, SQL.Parameter("pkMatricula", pkMatricula), New SqlParameter() {
                                                SQL.Parameter("pk_turma", pk_turma)
                                                  })

        'SEARCH NAS DISCIPLINAS ADICIONADAS
        qStr = DALENSINOBASICO.DB.Select(New String() {
                                        DALENSINOBASICO.Disciplina.Columns.NomeExtenso,
                                        DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina,
                                        DALENSINOBASICO.Matricula.Columns.Fk_Nivel,
                                        DALENSINOBASICO.Matricula.Columns.AlunoComNEE,
                                        DALENSINOBASICO.Matricula.Columns.AlunoPIEF,
                                        DALENSINOBASICO.Matricula.Columns.CurriculoAlternativo,
                                        DALENSINOBASICO.Matricula.Columns.Cei,
                                        DALENSINOBASICO.Tables.AdicaoCurriculoAluno + ".*"
                                        }) _
                .From(DALENSINOBASICO.Disciplina.Schema) _
                .InnerJoin(DALENSINOBASICO.AdicaoCurriculoAluno.Fk_DisciplinaColumn, DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn) _
                .InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.AdicaoCurriculoAluno.Fk_MatriculaColumn) _
                .BuildSqlStatement()
        ' The WHERE clause is appended after BuildSqlStatement. It matches by student and class
        ' rather than by pkMatricula, so additions on any enrolment of that student in that class
        ' are returned.
        qStr += " WHERE " + DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName + " = @Fk_Aluno"
        qStr += " AND " + DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName + " = @Fk_Turma"
        Dim dataAdd = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, qStr, SQL.Parameter("Fk_Aluno", mat.Fk_Aluno), New SqlParameter() {
                                                SQL.Parameter("Fk_Turma", mat.Fk_Turma)
                                                  })


        ' Gathers the distinct situation keys from both tables so that HashSituacao builds a
        ' single key-to-description map used by both loops.
        Dim listIds = data.Distinct(DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).Concat(dataAdd.Distinct(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_SituacaoMatricula))
        Dim hashSituacao = UtilService.HashSituacao(listIds.ToList())

        ' Curricular rows come first in the result, in MC.Ordem order.
        For Each row As DataRow In data.Rows
            Dim nota1P As String = row.Try(DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1P)
            Dim nota2P As String = row.Try(DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2P)
            Dim nota3P As String = row.Try(DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3P)
            ' A null situation becomes 0. If 0 is not in the map, the description stays "".
            Dim fk_SitMat As Integer = _util.TryGetValue(row(DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula), 0)
            Dim Situacao As String = ""
            If hashSituacao.ContainsKey(fk_SitMat) Then
                Situacao = hashSituacao.Item(fk_SitMat).Descricao
            End If
            Dim disciplina As String = row.Try(DALENSINOBASICO.Disciplina.Columns.NomeExtenso)
            ' The option-group key defaults to 0 when null. Its text from
            ' ConstroiGrupoOpcaoDisciplinar is appended to the name here, but not in the additions
            ' loop.
            Dim grupoOpcao As Integer = row.Try(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
            disciplina &= UtilService.ConstroiGrupoOpcaoDisciplinar(grupoOpcao, False)

            ' False marks the row as a curricular line. The grade-row key and line key fall back
            ' to 0 when the left join found no grade row. Pk_Disciplina comes through an inner
            ' join, so CInt always has a value.
            Dim dDisc = New DTODisciplinasAlunoComNotas(CInt(row(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina)),
                                                        disciplina,
                                                        _util.TryGetValue(row(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_TipoAvaliacao), 0),
                                                        nota1P,
                                                        _util.TryGetValue(row(DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea1Periodo), 0),
                                                        nota2P,
                                                        _util.TryGetValue(row(DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea2Periodo), 0),
                                                        nota3P,
                                                        _util.TryGetValue(row(DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea3Periodo), 0),
                                                        _util.TryGetValue(row(DALENSINOBASICO.LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota), 0),
                                                        _util.TryGetValue(row(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula), 0),
                                                        fk_SitMat,
                                                        Situacao,
                                                        False,
                                                        row.Try(DALENSINOBASICO.Matricula.Columns.AlunoComNEE, False),
                                                        row.Try(DALENSINOBASICO.Matricula.Columns.Fk_Nivel, 0),
                                                        row.Try(DALENSINOBASICO.Matricula.Columns.AlunoPIEF, False),
                                                        row.Try(DALENSINOBASICO.Matricula.Columns.CurriculoAlternativo, False),
                                                        row.Try(DALENSINOBASICO.Matricula.Columns.Cei, False),
                                                        row.Try(DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1PDescricao),
                                                        row.Try(DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2PDescricao),
                                                        row.Try(DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3PDescricao),
                                                        row.Try(DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1PPositiva, False),
                                                        row.Try(DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2PPositiva, False),
                                                        row.Try(DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3PPositiva, False),
                                                        row.Try(DALENSINOBASICO.LinhaMatricula.Columns.Grau, 0))

            ' The Fantasia grade texts are not constructor arguments and are assigned afterwards.
            dDisc.Nota1PFantasia = row.Try(DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1PFantasia)
            dDisc.Nota2PFantasia = row.Try(DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2PFantasia)
            dDisc.Nota3PFantasia = row.Try(DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3PFantasia)

            listaDisciplinas.Add(dDisc)
        Next

        ' Additions rows are appended after all curricular rows, in whatever order the query
        ' returns them, since it has no ORDER BY.
        For Each row As DataRow In dataAdd.Rows

            Dim nota1P As String = row.Try(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota1P)
            Dim nota2P As String = row.Try(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota2P)
            Dim nota3P As String = row.Try(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota3P)
            Dim fk_SitMat As Integer = _util.TryGetValue(row(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_SituacaoMatricula), 0)
            Dim Situacao As String = ""
            If hashSituacao.ContainsKey(fk_SitMat) Then
                Situacao = hashSituacao.Item(fk_SitMat).Descricao
            End If

            ' In the slot where the curricular loop puts the grade-row key, this passes
            ' Pk_AdicaoCurriculoAluno. The line key is 0, True marks the row as an addition, and
            ' the last argument (Grau) is 0.
            Dim dDisc = New DTODisciplinasAlunoComNotas(CInt(row(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina)),
                                                        CStr(row(DALENSINOBASICO.Disciplina.Columns.NomeExtenso)),
                                                        _util.TryGetValue(row(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_TipoAvaliacao), 0),
                                                        nota1P,
                                                        _util.TryGetValue(row(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea1Periodo), 0),
                                                        nota2P,
                                                        _util.TryGetValue(row(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea2Periodo), 0),
                                                        nota3P,
                                                        _util.TryGetValue(row(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea3Periodo), 0),
                                                        _util.TryGetValue(row(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Pk_AdicaoCurriculoAluno), 0),
                                                        0,
                                                        fk_SitMat,
                                                        Situacao,
                                                        True,
                                                        row.Try(DALENSINOBASICO.Matricula.Columns.AlunoComNEE, False),
                                                        row.Try(DALENSINOBASICO.Matricula.Columns.Fk_Nivel, 0),
                                                        row.Try(DALENSINOBASICO.Matricula.Columns.AlunoPIEF, False),
                                                        row.Try(DALENSINOBASICO.Matricula.Columns.CurriculoAlternativo, False),
                                                        row.Try(DALENSINOBASICO.Matricula.Columns.Cei, False),
                                                        row.Try(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota1PDescricao),
                                                        row.Try(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota2PDescricao),
                                                        row.Try(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota3PDescricao),
                                                        row.Try(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota1PPositiva, False),
                                                        row.Try(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota2PPositiva, False),
                                                        row.Try(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota3PPositiva, False), 0)


            ' As in the first loop, the Fantasia texts are set after construction, here from the
            ' addition row's own columns.
            dDisc.Nota1PFantasia = row.Try(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota1PFantasia)
            dDisc.Nota2PFantasia = row.Try(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota2PFantasia)
            dDisc.Nota3PFantasia = row.Try(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota3PFantasia)

            listaDisciplinas.Add(dDisc)
        Next

        ' The list is empty when neither query returns rows. Callers can tell the two sources
        ' apart by the boolean flag and the zero line key on additions.
        Return listaDisciplinas
    End Function

End Class
End Namespace
