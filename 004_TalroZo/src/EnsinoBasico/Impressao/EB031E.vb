' Builds one string table per class (turma) of students registered for a given phase of the
' ProvasEquivFreq exams, with one row per student and four cells per subject: PE, PO, PP and CF.
' Listar first reads the enrolments that have a registration in the requested phase and then
' resolves the student names. Next it fetches each student's per-subject exam records from
' ProvasEquivFreqService. Last, it walks the subjects in dDisciplinas order to fill the cells.
' Column positions follow that order, so a reader of the tables must take PE1 to CF n in the same
' sequence as dDisciplinas.
Imports Telerik.Reporting.Processing
Imports InovarDal
Imports SubSonic.Sugar
Imports TalroZo.DALDTOs.ProvasEquivFreq
Imports TalroZo.EnsinoBasico.ProvasEquivFreq
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico.Impressao
    Public Class EB031E

        Public Function Listar(ByVal dDisciplinas As Dictionary(Of Integer, DTODisciplinaProvaEquiv), ByVal PK_Turmas As IEnumerable(Of Integer), ByVal FK_NivelEnsino As TalroZo.GLOBAL_.NivelEnsino, ByVal Fase As Integer, ByVal AnoLectivo As Integer, FK_Escola As Integer, formatoNome As TalroZo.FormatoNomeAluno) As Dictionary(Of Integer, DataTable)
            ' Joins enrolments to their per-phase registrations, so only students marked Inscrito
            ' in the requested Fase come back, and only when they are not deleted and match the
            ' given classes, year, level and school. DISTINCT keeps one row per selected column
            ' set even when several registrations of one enrolment match.
            Dim AlunosTB = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.InscricaoProvasEquivFreq.Columns.Pk_InscricaoProvasEquivFreq,
                                     DALENSINOBASICO.InscricaoProvasEquivFreq.Columns.Fk_Aluno,
                                      DALENSINOBASICO.InscricaoProvasEquivFreq.Columns.NumeroIdentificacao,
                                      DALENSINOBASICO.InscricaoProvasEquivFreq.Columns.Fk_Turma,
                                      DALENSINOBASICO.InscricaoProvasEquivFreq.Columns.Situacao) _
                                   .From(DALENSINOBASICO.InscricaoProvasEquivFreq.Schema) _
                                   .InnerJoin(DALENSINOBASICO.RegistoProvasEquivFreq.Fk_InscricaoProvasEquivFreqColumn, DALENSINOBASICO.InscricaoProvasEquivFreq.Pk_InscricaoProvasEquivFreqColumn) _
                                  .Where(DALENSINOBASICO.InscricaoProvasEquivFreq.Columns.Fk_Turma).In(PK_Turmas) _
                                  .And(DALENSINOBASICO.InscricaoProvasEquivFreq.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                                  .And(DALENSINOBASICO.InscricaoProvasEquivFreq.Columns.Fk_NivelEnsino).IsEqualTo(FK_NivelEnsino) _
                                  .And(DALENSINOBASICO.InscricaoProvasEquivFreq.Columns.Fk_Escola).IsEqualTo(FK_Escola) _
                                  .And(DALENSINOBASICO.InscricaoProvasEquivFreq.Columns.Apagada).IsEqualTo(False) _
                                  .And(DALENSINOBASICO.RegistoProvasEquivFreq.Columns.Fase).IsEqualTo(Fase) _
                                  .And(DALENSINOBASICO.RegistoProvasEquivFreq.Columns.Inscrito).IsEqualTo(True) _
                                  .ExecuteDataSet().Tables(0)

            ' Names are looked up once for the distinct student ids. The tuple below indexes this
            ' result by each student id from the query.
            Dim dAlunos = UtilService.DaIdentAlunos(AlunosTB.Distinct(DALENSINOBASICO.InscricaoProvasEquivFreq.Columns.Fk_Aluno))

            ' Each tuple holds the identification number, raw name, class id and situation. It is
            ' keyed by student, so a student with two enrolment rows keeps the values of the last
            ' row read.
            Dim dDadosAlunos As New Dictionary(Of Integer, Tuple(Of String, String, Integer, String))

            For Each x As DataRow In AlunosTB.Rows
                Dim idAluno = x.Try(DALENSINOBASICO.InscricaoProvasEquivFreq.Columns.Fk_Aluno, 0)
                dDadosAlunos(idAluno) = Tuple.Create(Of String, String, Integer, String)(x.Try(DALENSINOBASICO.InscricaoProvasEquivFreq.Columns.NumeroIdentificacao, ""), dAlunos(idAluno).Nome, x.Try(DALENSINOBASICO.InscricaoProvasEquivFreq.Columns.Fk_Turma, 0), x.Try(DALENSINOBASICO.InscricaoProvasEquivFreq.Columns.Situacao, ""))
            Next

            ' Per-subject exam records for each student, indexed below by every key of
            ' dDadosAlunos.
            Dim dRegistoProvasAluno = ProvasEquivFreqService.DaListaRegistosDeProvasPorAluno(dDadosAlunos.Keys.ToList(), FK_NivelEnsino, AnoLectivo, FK_Escola)

            ' Esta informação já está completa com as disciplinas e os dados de registo da disciplina
            Dim data As New Dictionary(Of Integer, DataTable)
            Dim result As DataTable
            For Each idAluno In dDadosAlunos.Keys
                ' Row values go in column order: three student cells, then four cells per subject.
                ' For example, 5 subjects give 3 + 20 = 23 values, matching the table built below.
                Dim wLine As New List(Of String)
                Dim regDisciplinaAluno = dRegistoProvasAluno(idAluno)
                Dim idTurma = dDadosAlunos(idAluno).Item3
                wLine.Add(dDadosAlunos(idAluno).Item1.ToString())
                wLine.Add(GLOBAL_.AlunoService.GetNomeAlunoFormatado(dDadosAlunos(idAluno).Item2, formatoNome))
                wLine.Add(dDadosAlunos(idAluno).Item4)

                For i As Integer = 1 To dDisciplinas.Count
                    ' Subjects are taken by position, so the i-th dictionary entry fills columns
                    ' PE i to CF i.
                    Dim idDisciplina = dDisciplinas.TryGetIndex(i - 1).Key
                    Dim disciplina = dDisciplinas(idDisciplina)
                    Dim idDisciplinaGlobal = disciplina.FK_Disciplina
                    ' A record matches only when both the global subject id and the subject code
                    ' agree with the report's subject.
                    Dim regDisciplina = regDisciplinaAluno.FirstOrDefault(Function(x As DTORegistoProvaDisciplinaAluno) x.FK_Disciplina = disciplina.FK_Disciplina AndAlso x.CodigoDisciplina = disciplina.Codigo)

                    ' Se o aluno frequentou alguma fase e a disciplina foi lecionada ao aluno, não estão inscritos em Cidadania e TIC, Estudo Acompanhado


                    If ProvasEquivFreqService.GetIdsDisciplinaTIC().Contains(idDisciplinaGlobal) Then
                        ' For TIC subjects with no record, the four cells of that subject are
                        ' filled with "--".
                        If IsNothing(regDisciplina) Then
                            wLine.Add("--")
                            wLine.Add("--")
                            wLine.Add("--")
                            wLine.Add("--")
                            Continue For
                        End If
                    End If

                    ' The phase is chosen in this order. If the student is registered in the
                    ' requested phase, that phase is used. Otherwise the last registered phase is
                    ' used with its exam marks set to "--". If there is no registered phase at
                    ' all, a new entry is used that carries only the final grade from NotaFinal.
                    Dim regFase As DTORegistoProvaDisciplinaAlunoClassificacaoFase
                    If Not IsNothing(regDisciplina) AndAlso regDisciplina.FK_Disciplina = idDisciplinaGlobal Then
                        If regDisciplina.Classificacoes(Fase).Inscrito Then
                            regFase = regDisciplina.Classificacoes(Fase)
                        Else
                            ' Se o aluno não estava a fazer esta fase vai mostrar a última que estava a fazer...
                            Dim ultimaFaseInscrito = regDisciplina.UltimaFaseInscrito()
                            If ultimaFaseInscrito > 0 Then
                                regFase = regDisciplina.Classificacoes(ultimaFaseInscrito)
                                ' These assignments change the object held in Classificacoes, so
                                ' that phase's exam marks read as "--" from here on for this
                                ' record.
                                regFase.PE = "--"
                                regFase.PO = "--"
                                regFase.PP = "--"
                            Else
                                regFase = New DTORegistoProvaDisciplinaAlunoClassificacaoFase()
                                regFase.PE = "--"
                                regFase.PO = "--"
                                regFase.PP = "--"
                                regFase.CF = regDisciplina.NotaFinal(False, False)
                                regFase.Faltou = False
                            End If
                        End If

                        ' An exam the subject does not have is shown as "--" whatever mark is
                        ' stored.
                        Dim pe = If(disciplina.TemPE, regFase.PE, "--")
                        Dim po = If(disciplina.TemPO, regFase.PO, "--")
                        Dim pp = If(disciplina.TemPP, regFase.PP, "--")
                        Dim facr = regFase.PrettyCF(regDisciplina.UsaMencoes, True)
                        ' On an absence, each exam cell still blank becomes "F", and the final
                        ' classification is always "F". For example, PE "12" and PO "" become PE
                        ' "12" and PO "F".
                        If regFase.Faltou Then

                            pe = If(String.IsNullOrWhiteSpace(pe), "F", pe)
                            po = If(String.IsNullOrWhiteSpace(po), "F", po)
                            pp = If(String.IsNullOrWhiteSpace(pp), "F", pp)
                            facr = "F"
                        End If

                        ' Any cell still blank here is written as "--", so every subject yields
                        ' exactly four cells.
                        wLine.Add(If(Not String.IsNullOrWhiteSpace(pe), pe, "--"))
                        wLine.Add(If(Not String.IsNullOrWhiteSpace(po), po, "--"))
                        wLine.Add(If(Not String.IsNullOrWhiteSpace(pp), pp, "--"))
                        wLine.Add(If(Not String.IsNullOrWhiteSpace(facr), facr, "--"))
                    Else
                        ' Se o aluno não estava a fazer nenhuma fase, não foi avaliado, fica tudo a -
                        wLine.Add("--")
                        wLine.Add("--")
                        wLine.Add("--")
                        wLine.Add("--")
                    End If
                Next

                ' A class's table is created at its first student. Column suffixes count from 1 to
                ' match the positional subject loop.
                If Not data.ContainsKey(idTurma) Then
                    result = New DataTable()
                    Dim columns = result.Columns
                    columns.Add("NumIdentificacao", GetType(String))
                    columns.Add("Nome", GetType(String))
                    columns.Add("Situacao", GetType(String))
                    For i As Integer = 1 To dDisciplinas.Count
                        columns.Add("PE" & i, GetType(String))
                        columns.Add("PO" & i, GetType(String))
                        columns.Add("PP" & i, GetType(String))
                        columns.Add("CF" & i, GetType(String))
                    Next
                    result.AcceptChanges()
                    data(idTurma) = result
                End If
                ' Values fill columns by position. Fewer values than columns leave the trailing
                ' cells empty, and more values make Rows.Add fail.
                data(idTurma).Rows.Add(wLine.ToArray())
            Next

            Return data
        End Function
    End Class
End Namespace
