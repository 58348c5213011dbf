' Reads, moves, deletes and records student absences for class sessions and for individual-support
' summaries. DaFaltasDaTurma builds a filtered SQL query over a class's absences and passes the
' resulting table to DaFaltasDaMatricula. DaFaltasDaMatricula groups rows that share an enrolment
' line, start time and date into one FaltaMatricula. The two Grava methods shift each absence
' found to a new date and times, logging each record before saving it, while
' ApagarFaltaDoMomentoELinhaMatricula deletes matches through FaltasServiceNovoLayout. The summary
' methods list or set absences for one summary, expanding joint-lesson summaries, and resolve
' process numbers and absence letters with batched lookups.
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports TalroZo.GLOBAL_.Extensoes
Imports TipoFaltum = InovarDal.DALMISI.TipoFaltum
Imports IdentAluno = InovarDal.DALIDENT.IdentAluno
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Web
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Utils

Namespace EnsinoBasico
    Partial Public Class FaltasService

#Region "shared"
        ''' <summary>
        ''' Returns absences dated between dataInicio and dataFim (time parts dropped) for pkTurma,
        ''' newest first. With apenasTurmaPrincipal the filter is the curricular offer's turma.
        ''' Otherwise the filter is the set of enrolments holding any line in that turma's offers,
        ''' so those students' absences in offers of other turmas are included too. idsMatriculas
        ''' and idTipoFalta narrow the result further.
        ''' </summary>
        Public Function DaFaltasDaTurma(dataInicio As Date,
                                        dataFim As Date,
                                        pkTurma As Integer,
                                        apenasTurmaPrincipal As Boolean,
                                        idTipoFalta As Integer?,
                                        idsMatriculas As List(Of Integer)) As List(Of FaltaMatricula)

            ' Filled here from idsMatriculas or a turma lookup, but in the non-principal branch
            ' below it is reassigned before it is read for the IN filter.
            Dim lstMAtriculas As New List(Of Integer)

            If idsMatriculas IsNot Nothing AndAlso idsMatriculas.Any Then
                lstMAtriculas = idsMatriculas
            ElseIf apenasTurmaPrincipal = False Then
                lstMAtriculas = DataTables.Distinct(DB _
                        .Select _
                        .From(OfertaCurricular.Schema) _
                        .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                        .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                        .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteDataSet.Tables(0))
            End If

            ' The base SELECT and joins come from SubSonic and the WHERE clause is appended as raw
            ' text. Only the two dates go in as parameters; the later filters are concatenated
            ' integers.
            Dim query As String = _
                   DB.Select(Tables.MatriculaFaltum & ".*",
                               Disciplina.Columns.NomeExtenso,
                               Disciplina.Columns.Pk_Disciplina,
                               LinhaMatricula.Columns.Fk_Matricula,
                               Matricula.Fk_TurmaColumn.QualifiedName,
                               Matricula.Columns.Fk_Aluno) _
                    .From(MatriculaFaltum.Schema) _
                    .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, MatriculaFaltum.Fk_LinhaMatriculaColumn) _
                    .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                    .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                    .BuildSqlStatement _
             & " WHERE (" & MatriculaFaltum.Columns.DataFalta & " Between @dataInicio And @dataFim )"

            ' Principal mode matches the turma on the curricular offer itself, so only disciplines
            ' offered to pkTurma appear.
            If apenasTurmaPrincipal Then
                query &= _
                     " AND " & OfertaCurricular.Schema.QualifiedName & "." & OfertaCurricular.Columns.Fk_Turma & "=" & _
                     pkTurma.ToString

            Else
                ' Collects the Fk_Matricula of every enrolment line attached to this turma's
                ' offers. BuildIN turns that list into the text after IN.
                lstMAtriculas = DataTables.Distinct(DB _
                       .Select(LinhaMatricula.Columns.Fk_Matricula) _
                       .From(OfertaCurricular.Schema) _
                       .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                       .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                       .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteDataSet.Tables(0), LinhaMatricula.Columns.Fk_Matricula)
                query &= " AND " & Matricula.Columns.Pk_Matricula & " IN " & GLOBAL_.UtilService.BuildIN(lstMAtriculas, "")

            End If

            ' When this filter and the turma list both apply, the two IN clauses intersect: turma
            ' enrolments {10, 11, 12} with idsMatriculas {11, 99} leave only 11.
            If idsMatriculas IsNot Nothing AndAlso idsMatriculas.Any Then
                query &= " AND " & Matricula.Columns.Pk_Matricula & " IN " & GLOBAL_.UtilService.BuildIN(idsMatriculas, "")
            End If


            ' Without a value, absences of every type are returned.
            If idTipoFalta.HasValue Then
                query &= " AND " & MatriculaFaltum.Columns.Fk_TipoFalta & "=" & idTipoFalta.Value.ToString
            End If


            ' Newest date and start time first. DaFaltasDaMatricula keeps this order because it
            ' emits each group at the position of the group's first row.
            query &= " ORDER BY " & MatriculaFaltum.Columns.DataFalta & " desc," & MatriculaFaltum.Columns.HoraInicio & " desc;"

            ' Both bounds are truncated to midnight, so a one-day range passes the same date twice
            ' and the inclusive Between matches that date.
            Return DaFaltasDaMatricula(SQL.Q(BdItem.Galmelio, query,
                                             SQL.Parameter("dataInicio", dataInicio.Date),
                                             SQL.Parameter("dataFim", dataFim.Date)))
        End Function

        ''' <summary>
        ''' Turns a flat absence table into one FaltaMatricula per enrolment line, start time and
        ''' date, each carrying every absence row of that moment as a Falta. The Using block
        ''' disposes the caller's table, so it must not be reused afterwards.
        ''' </summary>
        Private Function DaFaltasDaMatricula(source As DataTable) As List(Of FaltaMatricula)
            Dim lst As New List(Of FaltaMatricula)
            Dim cursosSvc As New Vocacional.CursoService

            Using dt = source
                ' Primary keys already placed in a group; a row whose key is here was absorbed by
                ' an earlier row and is skipped.
                Dim faltasJaTrabalhadas As New List(Of Integer)
                ' Fk_Aluno and Fk_Turma are read only when the source has those columns; otherwise
                ' IdAluno and IdTurma stay 0.
                Dim temColunaAluno As Boolean = dt.Columns.Contains(Matricula.Columns.Fk_Aluno)
                Dim temColunaTurma As Boolean = dt.Columns.Contains(Matricula.Columns.Fk_Turma)
                For Each row As DataRow In dt.Rows
                    Dim pkFalta = row.Try(MatriculaFaltum.Columns.Pk_MatriculaFalta, 0)
                    If faltasJaTrabalhadas.Contains(pkFalta) Then Continue For
                    ' A missing date falls back to 1 January 1900, so such rows also group
                    ' together under that date.
                    Dim dataFalta = row.Try(MatriculaFaltum.Columns.DataFalta, New Date(1900, 1, 1))
                    Dim horaInicio = row.Try(MatriculaFaltum.Columns.HoraInicio)
                    Dim horaTermo = row.Try(MatriculaFaltum.Columns.HoraTermo)
                    Dim pkLinhaMatricula = row.Try(MatriculaFaltum.Columns.Fk_LinhaMatricula, 0)

                    Dim lstFaltas As New List(Of FaltaMatricula.Falta)

                    ' DataTable.Select filter for rows of the same enrolment line and start time,
                    ' where a null HoraInicio compares as an empty string; horaInicio is embedded
                    ' as quoted text.
                    Dim sql As String = String.Join(" AND ",
                        MatriculaFaltum.Columns.Fk_LinhaMatricula & " = " & pkLinhaMatricula,
                        "ISNULL(" & MatriculaFaltum.Columns.HoraInicio & ", '') = '" & horaInicio & "'")

                    For Each rowOutras As DataRow In dt.Select(sql)
                        If dataFalta <> rowOutras.Try(MatriculaFaltum.Columns.DataFalta, New Date(1900, 1, 1)) Then Continue For
                        Dim pkFaltaOutras = rowOutras.Try(MatriculaFaltum.Columns.Pk_MatriculaFalta, 0)
                        lstFaltas.Add(New FaltaMatricula.Falta With {
                            .Id = pkFaltaOutras,
                            .Id_TipoFalta = rowOutras.Try(MatriculaFaltum.Columns.Fk_TipoFalta, 0),
                            .Id_MotivoJustificacaoFalta = rowOutras.Try(Of Integer?)(MatriculaFaltum.Columns.Fk_MotivoJustificacaoFalta, 0)
                        })
                        ' The current row is marked here as well whenever it matches its own
                        ' filter.
                        faltasJaTrabalhadas.Add(pkFaltaOutras)
                    Next

                    ' A positive vocational module key appends the module's display number to the
                    ' discipline name and fills Modulo. A discipline named "Inglês" with module
                    ' number 3 becomes "Inglês, N.º Mód.3"; zero leaves both as they are.
                    Dim pkOfertaModuloVocacional = row.Try(MatriculaFaltum.Columns.Fk_MatrizModuloVocacional, 0)
                    Dim numeroModuloVoc = ""
                    Dim descModuloVoc = ""
                    If pkOfertaModuloVocacional > 0 Then
                        ' One CursoService lookup per group with a module; the service instance is
                        ' shared across the whole table.
                        Dim ModuloVoc = cursosSvc.ListarModulo(pkOfertaModuloVocacional)
                        numeroModuloVoc &= ", N.º Mód." & ModuloVoc.NumeroParaMostrar
                        descModuloVoc = ModuloVoc.Descricao
                    End If

                    Dim idAluno = 0
                    Dim idTurma = 0
                    If temColunaAluno Then idAluno = row.Try(Matricula.Columns.Fk_Aluno, 0)
                    If temColunaTurma Then idTurma = row.Try(Matricula.Columns.Fk_Turma, 0)

                    lst.Add(New FaltaMatricula With {
                        .Data = dataFalta,
                        .Disciplina = row.Try(Disciplina.Columns.NomeExtenso) & numeroModuloVoc,
                        .Faltas = lstFaltas,
                        .HoraInicio = horaInicio,
                        .HoraTermo = horaTermo,
                        .Id_Disciplina = row.Try(Disciplina.Columns.Pk_Disciplina, 0),
                        .Id_LinhaMatricula = pkLinhaMatricula,
                        .Id_Matricula = row.Try(LinhaMatricula.Columns.Fk_Matricula, 0),
                        .Id_MatrizModuloVocacional = pkOfertaModuloVocacional,
                        .Modulo = descModuloVoc,
                        .IdTurma = idTurma,
                        .IdAluno = idAluno
                    })
                Next
            End Using
            Return lst
        End Function

        ''' <summary>
        ''' Deletes each absence on the enrolment line that matches date, start time and type
        ''' exactly. Deletion goes one record at a time through FaltasServiceNovoLayout.ApagarFalta,
        ''' passing user and ip; no match means no call.
        ''' </summary>
        Public Sub ApagarFaltaDoMomentoELinhaMatricula(pkLinhaMatricula As Integer,
                                                      data As Date,
                                                      horaInicio As String,
                                                      pkTipoFalta As Integer,
                                                      user As String,
                                                      ip As String)
            Using dt = SQL.Q(BdItem.Galmelio, DB _
                          .Select(MatriculaFaltum.Columns.Pk_MatriculaFalta & " PK") _
                          .From(MatriculaFaltum.Schema) _
                          .BuildSqlStatement _
                  & " WHERE " & _
                    MatriculaFaltum.Columns.Fk_LinhaMatricula & " = @pkLinhaMatricula " & _
                          " AND " & _
                    MatriculaFaltum.Columns.DataFalta & " = @data " & _
                          " AND " & _
                    MatriculaFaltum.Columns.HoraInicio & " = @horaInicio " & _
                          " AND " & _
                    MatriculaFaltum.Columns.Fk_TipoFalta & " = @pkTipoFalta ",
                         SQL.Parameter("pkLinhaMatricula", pkLinhaMatricula),
                         SQL.Parameter("data", data.Date),
                         SQL.Parameter("horaInicio", horaInicio),
                         SQL.Parameter("pkTipoFalta", pkTipoFalta)
                    )

                Dim Svc As New FaltasServiceNovoLayout

                For Each row As DataRow In dt.Rows
                    Svc.ApagarFalta(row.Try("PK", 0), user, ip)

                Next
            End Using
        End Sub
        ''' <summary>
        ''' Moves the absences of an offer-shift session from the source date and times to the
        ''' destination ones. A row must match the source date, start time and end time, and belong
        ''' to one of the enrolment lines MatriculaService lists for pkOfertaTurno.
        ''' </summary>
        Public Sub GravaMomentoDasFaltas(pkOfertaTurno As Integer,
                                         dataFonte As Date,
                                         horaInicoFonte As String,
                                         horaTermoFonte As String,
                                         dataDestino As Date,
                                         horaInicioDestino As String,
                                         horaTermoDestino As String,
                                         user As String,
                                         ip As String)
            Dim logSvc As New LogService(user, ip)
            Dim mtrSvc As New MatriculaService

            ' Date and times are parameters; the enrolment-line list is concatenated into the IN
            ' clause.
            Using dt = SQL.Q(BdItem.Galmelio, _
                                  DB.Select(MatriculaFaltum.Columns.Pk_MatriculaFalta & " PK") _
                                  .From(MatriculaFaltum.Schema) _
                                  .BuildSqlStatement _
                          & " WHERE " _
                          & MatriculaFaltum.Columns.DataFalta & " = @dataFonte " _
                          & " AND " _
                          & MatriculaFaltum.Columns.HoraInicio & " = @horaInicoFonte " _
                          & " AND " _
                          & MatriculaFaltum.Columns.HoraTermo & " = @horaTermoFonte " _
                          & " AND " _
                          & MatriculaFaltum.Columns.Fk_LinhaMatricula & " IN " & GLOBAL_.UtilService.BuildIN(mtrSvc.ListaLinhasMatriculasDaOfertaTurno(pkOfertaTurno), ""),
                          SQL.Parameter("dataFonte", dataFonte.Date),
                          SQL.Parameter("horaInicoFonte", horaInicoFonte),
                          SQL.Parameter("horaTermoFonte", horaTermoFonte))

                ' Distinct keys, so each record is loaded and saved once.
                For Each pk In DataTables.Distinct(dt, "PK")
                    Dim faltaaGravar As New MatriculaFaltum(pk)
                    ' A key whose record no longer exists loads as new and is skipped, so Save
                    ' never inserts it.
                    If faltaaGravar.IsNew Then Continue For
                    ' Logged before the three fields are overwritten, so the log call receives the
                    ' record still at its source moment.
                    logSvc.SetLog(Of MatriculaFaltum)("52E7F923-6186-4DC8-80CD-DBE18886A438", faltaaGravar)
                    faltaaGravar.DataFalta = dataDestino
                    faltaaGravar.HoraInicio = horaInicioDestino
                    faltaaGravar.HoraTermo = horaTermoDestino
                    faltaaGravar.Save(UtilService.BuildBySubSonic(user, ip, 50))
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Same move as GravaMomentoDasFaltas for individual-support absences. Rows are selected
        ''' only by summary key, so every absence of that summary gets the destination date and
        ''' times whatever its current moment.
        ''' </summary>
        Public Sub GravaMomentoDasFaltasApoioIndividual(pkSumarioApoio As Integer,
                                                        dataDestino As Date,
                                                        horaInicioDestino As String,
                                                        horaTermoDestino As String,
                                                        user As String,
                                                        ip As String)
            Dim logSvc As New LogService(user, ip)

            Using dt = SQL.Q(BdItem.Galmelio, _
                                  DB.Select(SumarioFaltaApoioIndividual.Columns.Pk_SumarioFaltaApoioIndividual & " PK") _
                                  .From(SumarioFaltaApoioIndividual.Schema) _
                                  .BuildSqlStatement _
                          & " WHERE " _
                          & SumarioFaltaApoioIndividual.Columns.Fk_SumarioApoio & " = @pkSumarioApoio ", _
                                  SQL.Parameter("pkSumarioApoio", pkSumarioApoio))


                For Each pk In DataTables.Distinct(dt, "PK")
                    Dim faltaaGravar As New SumarioFaltaApoioIndividual(pk)
                    If faltaaGravar.IsNew Then Continue For
                    logSvc.SetLog(Of SumarioFaltaApoioIndividual)("70358FEB-B622-4205-B574-C3AC1D0D234D", faltaaGravar)
                    faltaaGravar.DataFalta = dataDestino
                    faltaaGravar.HoraInicio = horaInicioDestino
                    faltaaGravar.HoraTermo = horaTermoDestino
                    faltaaGravar.Save(UtilService.BuildBySubSonic(user, ip, 50))
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Lists the absences recorded at a summary's date, start time and offer-shift, optionally
        ''' for one student. A summary with a SumarioAulasConjuntas value is expanded to every
        ''' summary sharing that value. Results are appended summary by summary, so one student can
        ''' appear once per summary.
        ''' </summary>
        Public Function GetFaltasDoSumario(sumarioId As Integer, Optional alunoId As Integer = 0) As List(Of FaltaAlunoSumario)
            Dim lst = New List(Of FaltaAlunoSumario)
            Dim sumario = New ProfessorSumario(sumarioId)

            Dim lstSumarios = New ProfessorSumarioCollection
            ' aulas conjuntas
            If sumario.SumarioAulasConjuntas.NullOrEmpty Then
                lstSumarios.Add(sumario)
            Else
                ' Replaces the empty collection with the summaries loaded for this joint-lesson
                ' value; the single summary above is used only when the value is null or empty.
                lstSumarios = lstSumarios.Where(ProfessorSumario.Columns.SumarioAulasConjuntas, sumario.SumarioAulasConjuntas).Load()
            End If

            For Each itm In lstSumarios
                Dim query As String = DB.Select(MatriculaFaltum.Pk_MatriculaFaltaColumn.QualifiedName & " FaltaId",
                                                Matricula.Fk_AlunoColumn.QualifiedName & " AlunoId",
                                                MatriculaFaltum.Fk_TipoFaltaColumn.QualifiedName & " TipoFaltaId") _
                           .From(MatriculaFaltum.Schema) _
                           .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, MatriculaFaltum.Fk_LinhaMatriculaColumn) _
                           .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                           .BuildSqlStatement _
                           & " WHERE " & MatriculaFaltum.DataFaltaColumn.QualifiedName & " = @DataSumario " _
                           & " AND " & MatriculaFaltum.HoraInicioColumn.QualifiedName & " = @HoraInicio " _
                           & " AND " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = @Fk_OfertaTurno "

                If alunoId > 0 Then
                    query &= " AND " & Matricula.Fk_AlunoColumn.QualifiedName & " = @alunoId "
                End If

                ' alunoId is always passed; when it is 0 the query has no @alunoId reference and
                ' the parameter goes unused.
                Dim dt = SQL.Q(BdItem.Galmelio,
                               query,
                               SQL.Parameter("DataSumario", itm.DataSumario.Date),
                               SQL.Parameter("HoraInicio", itm.HoraInicio),
                               SQL.Parameter("Fk_OfertaTurno", itm.Fk_OfertaTurno),
                               SQL.Parameter("alunoId", alunoId)
                               )

                ' Student identities and absence types are fetched once per summary for the
                ' distinct keys, then looked up per row. A missing key yields a fresh IdentAluno
                ' or TipoFaltum, so Processo and TipoFalta take those objects' default values.
                Dim identAlunos = UtilService.DaIdentAlunos(DataTables.Distinct(dt, "AlunoId"))
                Dim tiposFalta = UtilService.HashTipoFalta(DataTables.Distinct(dt, "TipoFaltaId"))

                For Each dw As DataRow In dt.Rows
                    Dim alunoIdent = identAlunos.Try(dw.Try("AlunoId", 0), New IdentAluno)
                    Dim tipoFalta = tiposFalta.Try(dw.Try("TipoFaltaId", 0), New TipoFaltum)
                    lst.Add(New FaltaAlunoSumario() With {
                            .AlunoId = dw.Try("AlunoId", 0),
                            .FaltaId = dw.Try("FaltaId", 0),
                            .Processo = alunoIdent.NumeroProcesso,
                            .TipoFaltaId = dw.Try("TipoFaltaId", 0),
                            .TipoFalta = tipoFalta.Letra
                    })
                Next
            Next

            Return lst
        End Function
        ''' <summary>
        ''' Lists absences of one individual-support summary directly from their own table by
        ''' summary key. It applies the same optional student filter and batched lookups as
        ''' GetFaltasDoSumario, with no joint-lesson expansion.
        ''' </summary>
        Public Function GetFaltasDoSumarioApoio(sumarioId As Integer, Optional alunoId As Integer = 0) As List(Of FaltaAlunoSumario)
            Dim lst = New List(Of FaltaAlunoSumario)

            Dim query As String = DB.Select(SumarioFaltaApoioIndividual.Pk_SumarioFaltaApoioIndividualColumn.QualifiedName & " FaltaId",
                                            SumarioFaltaApoioIndividual.Fk_AlunoColumn.QualifiedName & " AlunoId",
                                            SumarioFaltaApoioIndividual.Fk_TipoFaltaColumn.QualifiedName & " TipoFaltaId") _
                               .From(SumarioFaltaApoioIndividual.Schema) _
                               .BuildSqlStatement _
                               & " WHERE " & SumarioFaltaApoioIndividual.Fk_SumarioApoioColumn.QualifiedName & " = @sumarioId "

            If alunoId > 0 Then
                query &= " AND " & SumarioFaltaApoioIndividual.Fk_AlunoColumn.QualifiedName & " = @alunoId "
            End If

            Dim dt = SQL.Q(BdItem.Galmelio,
                           query,
                           SQL.Parameter("sumarioId", sumarioId),
                           SQL.Parameter("alunoId", alunoId)
                           )

            Dim identAlunos = UtilService.DaIdentAlunos(DataTables.Distinct(dt, "AlunoId"))
            Dim tiposFalta = UtilService.HashTipoFalta(DataTables.Distinct(dt, "TipoFaltaId"))

            For Each dw As DataRow In dt.Rows
                Dim alunoIdent = identAlunos.Try(dw.Try("AlunoId", 0), New IdentAluno)
                Dim tipoFalta = tiposFalta.Try(dw.Try("TipoFaltaId", 0), New TipoFaltum)
                lst.Add(New FaltaAlunoSumario() With {
                        .AlunoId = dw.Try("AlunoId", 0),
                        .FaltaId = dw.Try("FaltaId", 0),
                        .Processo = alunoIdent.NumeroProcesso,
                        .TipoFaltaId = dw.Try("TipoFaltaId", 0),
                        .TipoFalta = tipoFalta.Letra
                })
            Next

            Return lst
        End Function


        ''' <summary>
        ''' Records an absence of the given type by resolving the student's enrolment line from the
        ''' summary. The option group comes from the summary's offer-shift, the enrolment from
        ''' student and turma, and the line from enrolment, discipline and group.
        ''' GravaFaltaOuApagaSemTipoDefinido then writes it with the summary's date and times; its
        ''' LastError is copied into _LastError and its id is returned.
        ''' </summary>
        Public Function SetFaltaAoAlunoDoSumario(alunoId As Integer, sumarioId As Integer, tipoFaltaId As Integer, user As String, ip As String, VeSeAlunoJaTemSumario As Boolean) As Integer
            Dim mtrSvc As New MatriculaService
            Dim crcSvc As New CurriculosService
            Dim faltaSvc As New FaltasServiceNovoLayout

            Dim sumario = New ProfessorSumario(sumarioId)
            Dim grupoOpcao = crcSvc.GetFKGrupoOpcaoDisciplinar(sumario.Fk_OfertaTurno)
            Dim matriculaId = mtrSvc.DaIDMatriculaAluno(alunoId, sumario.Fk_Turma)
            Dim pkLinhaMatricula = mtrSvc.DaIDLinhaMatriculaAlunoPelaMatriculaDisciplina(matriculaId, sumario.Fk_Disciplina, grupoOpcao)

            Dim idFalta = faltaSvc.GravaFaltaOuApagaSemTipoDefinido(0, sumario.DataSumario, sumario.HoraInicio, sumario.HoraTermo, tipoFaltaId, pkLinhaMatricula, 0, user, ip, VeSeAlunoJaTemSumario)
            _LastError = faltaSvc.LastError
            Return idFalta
        End Function

        ''' <summary>
        ''' Builds a single DTO for the student with a zero key and the summary's discipline, date
        ''' and times, then saves it through ProfessorServiceNovoLayout. The return value is read
        ''' from that DTO's PK_SumarioFaltaApoio after the call, so it is whatever the save routine
        ''' left there.
        ''' </summary>
        Public Function SetFaltaAoAlunoDoSumarioApoio(alunoId As Integer, sumarioId As Integer, tipoFaltaId As Integer, user As String, ip As String) As Integer
            Dim prfNovoSvc As New ProfessorServiceNovoLayout
            Dim sumarioApoio = New SumarioApoioIndividual(sumarioId)

            Dim fltSumarioDto = New BriteRix.DALDTOs.DTOSumarioFaltaApoio(0, alunoId, "", tipoFaltaId, sumarioApoio.Fk_Disciplina, sumarioApoio.DataSumario, sumarioId, 0, "", sumarioApoio.HoraInicio, sumarioApoio.HoraTermo, False)

            prfNovoSvc.GravaListaAlunosEmApoioIndividualParaFalta({fltSumarioDto}.ToList, user, ip)

            Return fltSumarioDto.PK_SumarioFaltaApoio
        End Function

#End Region

    End Class

End Namespace
