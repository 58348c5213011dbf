' Builds export tables of exam results, one DataTable per class, for the students registered in a
' given phase. Listar reads the matching inscriptions and collects each student's identification,
' name, class and situation. It then fetches all exam records for those students in one call. Each
' student becomes one row: three identity cells followed by four cells per discipline, in the
' positional order of dDisciplinas. Rows are grouped by class id, and each class's table is
' created when its first student is reached.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs.ProvasEquivFreq
Imports SubSonic.Extensions
Imports TalroZo.EnsinoBasico.ProvasEquivFreq

Namespace EnsinoBasico.Impressao
    Public Class EA031E

        Public Function Listar(dDisciplinas As Dictionary(Of Integer, DTODisciplinaProvaEquiv), PK_Turmas As List(Of Integer), FK_NivelEnsino As NivelEnsino, Fase As Integer, AnoLectivo As Integer, FK_Escola As Integer) As Dictionary(Of Integer, DataTable)
            ' The join can repeat an inscription for each matching registration row; the DISTINCT
            ' prefix applies to the whole select list and collapses those duplicates.
            Dim tDados As DataTable = GalmelioDal.DALENSINOBASICO.DB.Select("DISTINCT " & InscricaoProvasEquivFreq.Columns.Pk_InscricaoProvasEquivFreq, InscricaoProvasEquivFreq.Columns.Fk_Aluno,
                                                InscricaoProvasEquivFreq.Columns.NumeroIdentificacao, InscricaoProvasEquivFreq.Columns.Fk_Turma, InscricaoProvasEquivFreq.Columns.Situacao) _
                    .From(InscricaoProvasEquivFreq.Schema) _
                    .InnerJoin(RegistoProvasEquivFreq.Fk_InscricaoProvasEquivFreqColumn, InscricaoProvasEquivFreq.Pk_InscricaoProvasEquivFreqColumn) _
                    .Where(InscricaoProvasEquivFreq.Columns.Fk_Turma).In(PK_Turmas) _
                    .And(InscricaoProvasEquivFreq.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                    .And(InscricaoProvasEquivFreq.Columns.Fk_NivelEnsino).IsEqualTo(FK_NivelEnsino) _
                    .And(InscricaoProvasEquivFreq.Columns.Fk_Escola).IsEqualTo(FK_Escola) _
                    .And(InscricaoProvasEquivFreq.Columns.Apagada).IsEqualTo(False) _
                    .And(RegistoProvasEquivFreq.Columns.Fase).IsEqualTo(Fase) _
                    .And(RegistoProvasEquivFreq.Columns.Inscrito).IsEqualTo(True) _
                    .ExecuteDataSet().Tables(0)

            ' Unique student ids, so identities are fetched once per student.
            Dim dsAlunosUnicos As List(Of Integer) = tDados.Distinct(InscricaoProvasEquivFreq.Columns.Fk_Aluno)

            Dim dDadosAluno As Dictionary(Of Integer, IdentAluno) = UtilService.DaIdentAlunos(dsAlunosUnicos)

            Dim dictIdentificacao As New Dictionary(Of Integer, Tuple(Of String, String, Integer, String))
            'Key = FK_Aluno, Value=(1.NumIdentificacao, 2.Nome, 3. Fk_Turma e 4. Situacao)
            For Each DrDadosAluno As DataRow In tDados.Rows
                Dim fkAluno As Integer = DrDadosAluno.Try(Of Integer)(InscricaoProvasEquivFreq.Columns.Fk_Aluno, 0)
                ' Assignment by key, so when a student appears in several rows the last row read
                ' supplies the identification, class and situation.
                dictIdentificacao(fkAluno) = Tuple.Create(DrDadosAluno.Try(Of String)(InscricaoProvasEquivFreq.Columns.NumeroIdentificacao, ""),
                                                          dDadosAluno(fkAluno).Nome, DrDadosAluno.Try(Of Integer)(InscricaoProvasEquivFreq.Columns.Fk_Turma, 0),
                                                          DrDadosAluno.Try(Of String)(InscricaoProvasEquivFreq.Columns.Situacao, ""))
            Next

            ' Records are fetched without a phase filter; the requested phase is chosen per
            ' discipline below.
            Dim dDadosProvas As Dictionary(Of Integer, List(Of DTORegistoProvaDisciplinaAluno)) = ProvasEquivFreqService.DaListaRegistosDeProvasPorAluno(dictIdentificacao.Keys.ToList(), FK_NivelEnsino, AnoLectivo, FK_Escola)

            Dim dDadosExportar As New Dictionary(Of Integer, DataTable)

            For Each item In dictIdentificacao.Keys
                Dim DadosLinha As New List(Of String)

                Dim dadosAluno As List(Of DTORegistoProvaDisciplinaAluno) = dDadosProvas(item)

                Dim FK_Turma As Integer = dictIdentificacao(item).Item3

                'Adicona os dados do aluno
                DadosLinha.Add(dictIdentificacao(item).Item1.ToString)
                DadosLinha.Add(dictIdentificacao(item).Item2)
                DadosLinha.Add(dictIdentificacao(item).Item4)

                ' Disciplines are walked by position through TryGetIndex, matching the column
                ' numbering used when the table is built, so PE1..CF1 hold the first key's
                ' results.
                For i As Integer = 1 To dDisciplinas.Count
                    Dim fk_disciplina As Integer = dDisciplinas.TryGetIndex(i - 1).Key
                    Dim disciplina_aluno As DTODisciplinaProvaEquiv = dDisciplinas(fk_disciplina)
                    Dim RegistoAluno As DTORegistoProvaDisciplinaAluno = dadosAluno.FirstOrDefault(Function(x) x.FK_Disciplina = fk_disciplina)

                    Dim strPE As String
                    Dim strPO As String
                    Dim strPP As String
                    Dim strCF As String
                    Dim Registo As DTORegistoProvaDisciplinaAlunoClassificacaoFase

                    If Not IsNothing(RegistoAluno) AndAlso RegistoAluno.FK_Disciplina = fk_disciplina Then

                        ' A record in the requested phase is used directly. Otherwise the last
                        ' enrolled phase is used with its exam marks replaced by "--". A student
                        ' never enrolled gets a fresh record whose CF comes from NotaFinal(False,
                        ' False).
                        If RegistoAluno.Classificacoes(Fase).Inscrito Then
                            Registo = RegistoAluno.Classificacoes(Fase)
                        Else
                            Dim ultimaFaseInscrito As Integer = RegistoAluno.UltimaFaseInscrito()
                            If ultimaFaseInscrito > 0 Then
                                Registo = RegistoAluno.Classificacoes(ultimaFaseInscrito)
                                Registo.PE = "--"
                                Registo.PO = "--"
                                Registo.PP = "--"
                            Else
                                Registo = New DTORegistoProvaDisciplinaAlunoClassificacaoFase()
                                Registo.PE = "--"
                                Registo.PO = "--"
                                Registo.PP = "--"
                                Registo.CF = RegistoAluno.NotaFinal(False, False)
                                Registo.Faltou = False
                            End If
                        End If

                        ' An exam type that the discipline lacks always shows "--", whatever the
                        ' record holds.
                        strPE = If(disciplina_aluno.TemPE, Registo.PE, "--")
                        strPO = If(disciplina_aluno.TemPO, Registo.PO, "--")
                        strPP = If(disciplina_aluno.TemPP, Registo.PP, "--")
                        strCF = Registo.PrettyCF(RegistoAluno.UsaMencoes, True)
                        ' For an absence, blank marks become "F" and CF is forced to "F"; for
                        ' example, PE blank and PO "12" become "F" and "12".
                        If Registo.Faltou Then
                            strPE = If(String.IsNullOrWhiteSpace(strPE), "F", strPE)
                            strPO = If(String.IsNullOrWhiteSpace(strPO), "F", strPO)
                            strPP = If(String.IsNullOrWhiteSpace(strPP), "F", strPP)
                            strCF = "F"
                        End If

                    Else
                        strPE = "--"
                        strPO = "--"
                        strPP = "--"
                        strCF = "--"
                    End If

                    ' Final normalisation, so no cell is left blank; any empty value becomes "--".
                    strPE = If(Not String.IsNullOrWhiteSpace(strPE), strPE, "--")
                    strPO = If(Not String.IsNullOrWhiteSpace(strPO), strPO, "--")
                    strPP = If(Not String.IsNullOrWhiteSpace(strPP), strPP, "--")
                    strCF = If(Not String.IsNullOrWhiteSpace(strCF), strCF, "--")

                    DadosLinha.Add(strPE)
                    DadosLinha.Add(strPO)
                    DadosLinha.Add(strPP)
                    DadosLinha.Add(strCF)

                Next

                ' The table for a class is built on first use with 3 + 4 × n columns; for example,
                ' two disciplines give 11 columns.
                If Not dDadosExportar.ContainsKey(FK_Turma) Then
                    'Monta o dataTable com as provas
                    Dim Dt As New DataTable()
                    With Dt.Columns
                        .Add("NumIdentificacao", GetType(String))
                        .Add("Nome", GetType(String))
                        .Add("Situacao", GetType(String))
                        For i As Integer = 1 To dDisciplinas.Count
                            .Add("PE" & i, GetType(String))
                            .Add("PO" & i, GetType(String))
                            .Add("PP" & i, GetType(String))
                            .Add("CF" & i, GetType(String))
                        Next
                    End With
                    Dt.AcceptChanges()

                    dDadosExportar(FK_Turma) = Dt
                End If

                ' Values are added by position, which works because DadosLinha was built in the
                ' same order and count as the columns.
                dDadosExportar(FK_Turma).Rows.Add(DadosLinha.ToArray())
            Next

            Return dDadosExportar
        End Function

    End Class
End Namespace
