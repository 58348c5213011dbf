' Supports enrolment work: it builds a student's class label for a school year, finds the schools
' on either side of a transfer, records and undoes transfers, and lists a class's students with
' their grades for the three periods. Recording a transfer changes the enrolment's situation only
' when the situation date falls between 1 August of the school year and the class's configured end
' of the third period; the transfer row itself is then written. Undoing a transfer logs the
' deletion, sets the situation back to 1 and deletes the transfer row. Both stop before saving
' when MatriculaService reports a matching enrolment already exists. The grade listing builds a
' grouped query, appends HAVING filters, runs it with parameters, then adds identity and situation
' names per row and sorts.
Imports System.Data.SqlClient
Imports i9.Services.CredentialManager
Imports i9.Services.SafeNet
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DataStructRegular
Imports MilaLia.Avaliacoes
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Module
Imports MilaLia.Core.SQL
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico.EscolasComDadosAbertos
Imports TalroZo.EnsinoBasico.Log
Imports TalroZo.EnsinoBasico.MatriculaNova
Imports TalroZo.EnsinoBasico.PFs
Imports TalroZo.EnsinoBasico.PreMatriculaNova
Imports TalroZo.EnsinoBasico.Serialization
Imports TalroZo.EnsinoBasico.XsdCodEmrc
Imports TalroZo.i9Messages.Exceptions
Imports TalroZo.Inqueritos
Imports TalroZo.ServicosComuns
Imports TalroZo.UtilService
Imports Newtonsoft.Json
Imports SubSonic
Imports ICSharpCode.SharpZipLib.Zip
Imports InovarDal.SubSonicHelper.ConnString
Imports System.ComponentModel.DataAnnotations

Namespace EnsinoBasico

    Partial Public Class MatriculasNovoLayoutService

        ''' <summary>
        ''' Returns a label such as " (2023/2024 - &lt;year abbreviation&gt; &lt;class
        ''' designation&gt;)" built from the student's enrolment in a class of the given school
        ''' year, or an empty string when there is none.
        ''' </summary>
        Public Shared Function DaNomeTurma(pkAluno As Integer, anoLectivo As Integer) As String

            ' Sorting by DataMatricula descending makes row 0 the latest enrolment when the
            ' student has several in that year.
            Dim dt As DataTable = DB.Select(Matricula.Columns.Fk_Turma, Matricula.Columns.Fk_Nivel) _
                            .From(Turma.Schema) _
                            .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                            .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                            .And(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                            .OrderDesc(Matricula.Columns.DataMatricula) _
                            .ExecuteDataSet().Tables(0)

            If (dt.Rows.Count = 0) Then
                Return ""
            End If

            Dim row As DataRow = dt.Rows(0)

            ' A null Fk_Turma falls back to 0, which is passed to the Turma constructor as the
            ' key.
            Dim turmaAluno = New Turma(DataRows.Try(row, Matricula.Columns.Fk_Turma, 0))


            ' Because + binds tighter than &, anoLectivo + 1 is added before concatenation, so
            ' 2023 gives "2023/2024" rather than "20231".
            Return (" (" & anoLectivo & "/" & anoLectivo + 1 & " - " & New DALIDENT.NomeAnoEscolar(DataRows.Try(row, Matricula.Columns.Fk_Nivel, 0)).NomeAbreviadoParaTurma & " " & turmaAluno.Designacao & ")")


        End Function

        Public Function DaEscolaAntesEDepoisDaTransferencia(fkMatricula As Integer) As List(Of String)
            ' Wraps the single key in a new list, so the removal of zeros in the other overload
            ' does not touch any list the caller holds.
            Return DaEscolaAntesEDepoisDaTransferencia(New List(Of Integer) From {fkMatricula})
        End Function

        ''' <summary>
        ''' Returns two entries: index 0 is the name of the school that owns the enrolment's class,
        ''' index 1 is the school name stored on the transfer record. Both stay "" when no given
        ''' enrolment has a non-empty transfer name.
        ''' </summary>
        Public Function DaEscolaAntesEDepoisDaTransferencia(fksMatricula As List(Of Integer)) As List(Of String)

            ' Pre-filled with two empty strings so callers can always index 0 and 1.
            Dim listToReturn As List(Of String) = New List(Of String) From {"", ""}

            ' Zero keys are dropped from the caller's own list before they are used in the IN
            ' clause.
            fksMatricula.RemoveAll(Function(x) x = 0)

            ' The left join keeps enrolments without a transfer; ISNULL turns their missing name
            ' into '' so the filter below can discard them.
            Using dt As DataTable = DB.Select("ISNULL(" & MatriculaTransferida.Columns.NomeEscola & ", '') NomeEscola", Turma.Columns.Fk_Escola & " Fk_Escola") _
                .From(Matricula.Schema) _
                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                .LeftOuterJoin(MatriculaTransferida.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                .Where(Matricula.Columns.Pk_Matricula).In(fksMatricula) _
                .OrderDesc(Turma.Columns.AnoLectivo) _
                .ExecuteDataSet().Tables(0)

                ' Only rows with a transfer name are kept; with the ordering by AnoLectivo
                ' descending, dr(0) is the transfer in the most recent school year.
                Dim dr() = dt.Select("NomeEscola <> ''")
                If (dr.Length = 0) Then
                    Return listToReturn
                End If

                Dim escola As New DALIDENT.EscolasAgrupamento(dr(0)("Fk_Escola"))

                listToReturn(0) = escola.NomeEscola
                listToReturn(1) = DataRows.Try(dr(0), "NomeEscola")
            End Using

            Return listToReturn

        End Function

        ''' <summary>
        ''' Writes a transfer for an enrolment. It first decides whether the enrolment's situation
        ''' must change, then creates or updates the MatriculaTransferida row with the school code,
        ''' type and name from the DTO.
        ''' </summary>
        Public Sub GravaTransferenciaAluno(transferencia As DALDTOs.DTOMatriculaMovida, user As String, ip As String, anoLetivo As Integer)

            Dim logService As New LogService(user, ip)

            ' The situation is only changed when DataSituacao lies in the school-year window
            ' computed by VerificaSeMudaSituacaoMatricula.
            Dim devemosMudarSituacao As Boolean = VerificaSeMudaSituacaoMatricula(transferencia.FK_Matricula, transferencia.DataSituacao, anoLetivo)

            If (devemosMudarSituacao) Then

                Dim matriculaAluno = New Matricula(transferencia.FK_Matricula)

                ' A key that loads no enrolment ends the method, so no transfer row is written
                ' either.
                If (matriculaAluno.IsNew) Then
                    Return
                End If

                ' The log is taken before any field changes, so it holds the enrolment as it was.
                logService.SetLog(Of DALENSINOBASICO.Matricula)("DCAF1091-BF46-4089-A08D-5260FCD84D6C", matriculaAluno)

                ' Situation 3 is the value written for a transfer; ApagaTransferencia writes 1
                ' back.
                matriculaAluno.Fk_SituacaoDaMatricula = 3

                ' When the value is not recognised as a date, the situation date is cleared
                ' instead of set.
                If IsDate(transferencia.DataSituacao) Then
                    matriculaAluno.DataSituacaoDaMatricula = transferencia.DataSituacao
                Else
                    matriculaAluno.DataSituacaoDaMatriculaHasValue = False
                End If

                Dim matriculaService As New MatriculaService
                ' An early return here skips both the enrolment save and the transfer row below.
                If matriculaService.VerificaSeMatriculaJaExisteAntesUpsert(transferencia.FK_Matricula, matriculaAluno.Fk_Aluno, matriculaAluno.Fk_Turma, matriculaAluno.Fk_SituacaoDaMatricula) Then
                    Return
                End If

                matriculaAluno.Save(UtilService.BuildBySubSonic(user, ip, 50))

            End If

            ' Loads the transfer by its key; the fields are then overwritten from the DTO and
            ' saved in either case.
            Dim registoTransferencia As New MatriculaTransferida(transferencia.PK_MatriculaTransferida)

            logService.SetLog(Of DALENSINOBASICO.MatriculaTransferida)("03CA2981-346F-4CEC-831F-F693F7C6616A", registoTransferencia)

            registoTransferencia.CodigoEscola = transferencia.CodEscolaMISI
            registoTransferencia.Fk_Matricula = transferencia.FK_Matricula
            registoTransferencia.Fk_TipologiaEscolaMISI = transferencia.TipoEscola
            registoTransferencia.NomeEscola = transferencia.NomeEscola

            ' This save also runs when the date was outside the window and the enrolment was left
            ' unchanged.
            registoTransferencia.Save(UtilService.BuildBySubSonic(user, ip, 50))

        End Sub

        ''' <summary>
        ''' True when the date lies between 1 August of anoLetivo and the Fim3P date stored in the
        ''' class's evaluation configuration. Example: anoLetivo 2023, date 10 March 2024 and Fim3P
        ''' 20 June 2024 gives True; 1 July 2024 gives False.
        ''' </summary>
        Private Function VerificaSeMudaSituacaoMatricula(idMatricula As Integer, data As Date, anoLetivo As Integer) As Boolean

            Dim matriculaAluno = New Matricula(idMatricula)

            ' The end of the window depends on the enrolment's class, so the enrolment is loaded
            ' here only to read Fk_Turma.
            Dim cfg = New DadosExtraTurmaService().Get(Of DataStructRegular.ConfigTurmaAvaliacao)(matriculaAluno.Fk_Turma)

            Dim dataIni As New Date(anoLetivo, 8, 1)

            Return data.IsBetween(dataIni, cfg.Fim3P)

        End Function

        ''' <summary>
        ''' Undoes a transfer. It logs the student, class and school details, sets the enrolment
        ''' back to situation 1 without a date, saves it and deletes the transfer row.
        ''' </summary>
        Public Sub ApagaTransferencia(pkMatriculaTransferencia As Integer, user As String, ip As String)

            ' The log DTO is filled from the records before anything is changed, since the
            ' transfer row is gone afterwards.
            Dim logService As New Log.MatriculaTransferidaApagada
            Dim logDto As New Log.MatriculaTransferidaApagada.DTO

            Dim registoTransferencia As New MatriculaTransferida(pkMatriculaTransferencia)

            Dim matriculaAluno As New Matricula(registoTransferencia.Fk_Matricula)

            Dim aluno As New DALIDENT.IdentAluno(matriculaAluno.Fk_Aluno)

            logDto.NomeAluno = aluno.Nome
            logDto.NumeroProcesso = aluno.NumeroProcesso

            Dim turmaAluno As New Turma(matriculaAluno.Fk_Turma)
            Dim ano As New DALIDENT.NomeAnoEscolar(turmaAluno.Fk_Ano)

            logDto.AnoTurma = ano.NomeAbreviadoParaTurma
            logDto.DesignacaoTurma = turmaAluno.Designacao

            logDto.AnoLetivo = turmaAluno.AnoLectivo

            logDto.CodigoEscola = registoTransferencia.CodigoEscola

            logDto.NomeEscola = registoTransferencia.NomeEscola

            logService.SetLog(logDto, user, ip)

            ' Restores situation 1 and clears its date, reversing what GravaTransferenciaAluno
            ' writes.
            matriculaAluno.Fk_SituacaoDaMatricula = 1

            matriculaAluno.DataSituacaoDaMatriculaHasValue = False

            Dim matriculaService As New MatriculaService
            ' Returning here leaves both the enrolment and the transfer row untouched.
            If matriculaService.VerificaSeMatriculaJaExisteAntesUpsert(matriculaAluno.Pk_Matricula, matriculaAluno.Fk_Aluno, matriculaAluno.Fk_Turma, matriculaAluno.Fk_SituacaoDaMatricula) Then
                Return
            End If

            matriculaAluno.Save(UtilService.BuildBySubSonic(user, ip, 50))

            ' The transfer row is deleted only after the enrolment save has run.
            MatriculaTransferida.Delete(pkMatriculaTransferencia)

        End Sub

        ''' <summary>
        ''' Lists the students of a class for one discipline with their period grades, descriptions,
        ''' pass flags and enrolment flags. When ordemProcesso is set the list is sorted with
        ''' ComparadorDTOAlunosComNotas, otherwise with ComparadorDTOAlunosComNotas_Ordem.
        ''' </summary>
        Public Function DaListaAlunosTurmaDisciplinaComNotas(pkTurma As Integer, pkDisciplina As Integer, pkOfertaTurno As Integer, ordemProcesso As Boolean, ordemAlfabetica As Boolean, soMatriculado As Boolean) As List(Of DTOAlunosComNotas)


            Dim query As String

            Dim dt As DataTable
            Dim consulta As New List(Of DTOAlunosComNotas)

            ' Every column except Fk_TipoAvaliacao is grouped, and that one takes its maximum, so
            ' rows repeated by the DistribuicaoCurricular join collapse into one. Columns grouped
            ' with an empty alias are there only so the HAVING clause below can filter on them.
            With DB.Select(Matricula.Fk_AlunoColumn.Group("Fk_Aluno"),
                           DistribuicaoCurricular.Fk_TipoAvaliacaoColumn.Max("Fk_TipoAvaliacao"),
                           LinhaMatriculaNota.Nota1PColumn.Group("Avaliacao1P"),
                           LinhaMatriculaNota.Nota1PDescricaoColumn.Group("Avaliacao1PDescricao"),
                           LinhaMatriculaNota.Nota1PPositivaColumn.Group("Avaliacao1PPositiva"),
                           LinhaMatriculaNota.Fk_Alinea1PeriodoColumn.Group("Fk_Alinea1P"),
                           LinhaMatriculaNota.Nota2PColumn.Group("Avaliacao2P"),
                           LinhaMatriculaNota.Nota2PDescricaoColumn.Group("Avaliacao2PDescricao"),
                           LinhaMatriculaNota.Nota2PPositivaColumn.Group("Avaliacao2PPositiva"),
                           LinhaMatriculaNota.Fk_Alinea2PeriodoColumn.Group("Fk_Alinea2P"),
                           LinhaMatriculaNota.Nota3PColumn.Group("Avaliacao3P"),
                           LinhaMatriculaNota.Nota3PDescricaoColumn.Group("Avaliacao3PDescricao"),
                           LinhaMatriculaNota.Nota3PPositivaColumn.Group("Avaliacao3PPositiva"),
                           LinhaMatriculaNota.Fk_Alinea3PeriodoColumn.Group("Fk_Alinea3P"),
                           LinhaMatriculaNota.Pk_LinhaMatriculaNotaColumn.Group("Pk_LinhaMatriculaNota"),
                           LinhaMatricula.Pk_LinhaMatriculaColumn.Group("Pk_LinhaMatricula"),
                           Matricula.NumeroOrdemTurmaColumn.Group("NumeroOrdemTurma"),
                           LinhaMatricula.Fk_SituacaoMatriculaColumn.Group("Fk_SituacaoMatricula"),
                           Turma.Pk_TurmaColumn.Group(""),
                           Matricula.AlunoComNEEColumn.Group("NEE"),
                           MatrizCurricular.Fk_DisciplinaColumn.Group(""),
                           OfertaTurno.Pk_OfertaTurnoColumn.Group(""),
                           Matricula.Fk_SituacaoDaMatriculaColumn.Group(""),
                           DistribuicaoCurricular.Fk_AnoColumn.Group(""),
                           Matricula.Fk_NivelColumn.Group("FK_Nivel"),
                           Matricula.AlunoPIEFColumn.Group("PIEF"),
                           Matricula.CurriculoAlternativoColumn.Group("CurriculoAlternativo"),
                           Matricula.CeiColumn.Group("CEI"),
                           LinhaMatriculaNota.Nota1PFantasiaColumn.Group("Nota1PFantasia"),
                           LinhaMatriculaNota.Nota2PFantasiaColumn.Group("Nota2PFantasia"),
                           LinhaMatriculaNota.Nota3PFantasiaColumn.Group("Nota3PFantasia")
                           ).From(Matricula.Schema) _
                            .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                            .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                            .LeftOuterJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
                            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                            .InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn)

                ' Filters are added as a HAVING clause after the built statement. The Fk_Nivel =
                ' DistribuicaoCurricular.Fk_Ano condition keeps only the distribution row for the
                ' enrolment's own level.
                query = .BuildSqlStatement & " HAVING " & Turma.Columns.Pk_Turma & " = @pkTurma " & " AND " & MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina " & " AND " & Matricula.Columns.Fk_Nivel & " = " & DistribuicaoCurricular.Fk_AnoColumn.QualifiedName

                ' A value of 0 or less means all turn offers. The parameter is still passed below
                ' and is then simply unused by the SQL.
                If (pkOfertaTurno > 0) Then
                    query &= " AND " & OfertaTurno.Columns.Pk_OfertaTurno & " = @pkOfertaTurno "
                End If

                ' With soMatriculado, only lines in situation 1 and enrolments in situation 1 or 6
                ' remain.
                If (soMatriculado) Then
                    query &= " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " = 1 AND " & Matricula.Columns.Fk_SituacaoDaMatricula & " IN (1, 6)"
                End If


                dt = Q(SubsonicProviderHelpers.Basico, query, Parameter(Of Integer)("pkTurma", pkTurma), Parameter(Of Integer)("pkDisciplina", pkDisciplina), Parameter(Of Integer)("pkOfertaTurno", pkOfertaTurno))

                ' Identities and situation descriptions are fetched once for the distinct keys,
                ' rather than once per row.
                Dim identAlunos = UtilService.DaIdentAlunos(dt.Distinct("Fk_Aluno"))

                Dim dictSituacoes = UtilService.HashSituacao(dt.Distinct("Fk_SituacaoMatricula"))

                For Each row As DataRow In dt.Rows

                    Dim avaliacao1p As String = DataRows.Try(row, "Avaliacao1P")
                    Dim avaliacao2p As String = DataRows.Try(row, "Avaliacao2P")
                    Dim avaliacao3p As String = DataRows.Try(row, "Avaliacao3P")

                    Dim numeroProcesso As Integer = 0
                    Dim nomeAluno As String = ""

                    Dim pkAluno As Integer = DataRows.Try(row, "Fk_Aluno", 0)

                    ' A student without an identity entry keeps process number 0 and an empty
                    ' name.
                    If identAlunos.ContainsKey(pkAluno) Then
                        With identAlunos(pkAluno)
                            numeroProcesso = .NumeroProcesso
                            nomeAluno = .Nome
                        End With

                    End If

                    ' A null line situation is treated as 1.
                    Dim situacao As Integer = DataRows.Try(row, "Fk_SituacaoMatricula", 1)
                    Dim situacaoNome = ""

                    If dictSituacoes.ContainsKey(situacao) Then
                        situacaoNome = dictSituacoes(situacao).Descricao
                    End If

                    Dim dto = New DTOAlunosComNotas(
                        row("Fk_Aluno"),
                        nomeAluno,
                        row("Fk_TipoAvaliacao"),
                        avaliacao1p,
                        DataRows.Try(row, "Fk_Alinea1P", 0),
                        avaliacao2p,
                        DataRows.Try(row, "Fk_Alinea2P", 0),
                        avaliacao3p,
                        DataRows.Try(row, "Fk_Alinea3P", 0),
                        DataRows.Try(row, "Pk_LinhaMatriculaNota", 0),
                        DataRows.Try(row, "Pk_LinhaMatricula", 0),
                        DataRows.Try(row, "NumeroOrdemTurma", 0),
                        numeroProcesso,
                        situacao,
                        situacaoNome,
                        DataRows.Try(Of Boolean)(row, "NEE", False),
                        DataRows.Try(row, "FK_Nivel", 0),
                        DataRows.Try(Of Boolean)(row, "PIEF", False),
                        DataRows.Try(Of Boolean)(row, "CurriculoAlternativo", False),
                        DataRows.Try(Of Boolean)(row, "CEI", False),
                        DataRows.Try(row, "Avaliacao1PDescricao"),
                        DataRows.Try(row, "Avaliacao2PDescricao"),
                        DataRows.Try(row, "Avaliacao3PDescricao"),
                        DataRows.Try(Of Boolean)(row, "Avaliacao1PPositiva", False),
                        DataRows.Try(Of Boolean)(row, "Avaliacao2PPositiva", False),
                        DataRows.Try(Of Boolean)(row, "Avaliacao3PPositiva", False),
                        0)

                    ' The Fantasia values are not constructor arguments, so they are set after
                    ' construction.
                    dto.Nota1PFantasia = DataRows.Try(row, "Nota1PFantasia")
                    dto.Nota2PFantasia = DataRows.Try(row, "Nota2PFantasia")
                    dto.Nota3PFantasia = DataRows.Try(row, "Nota3PFantasia")

                    consulta.Add(dto)

                Next
            End With

            ' Sorting happens after all rows are built, so the SQL order does not matter.
            If (ordemProcesso) Then
                consulta.Sort(New ComparadorDTOAlunosComNotas)
            Else
                consulta.Sort(New ComparadorDTOAlunosComNotas_Ordem)
            End If

            Return consulta


        End Function

    End Class

End Namespace
