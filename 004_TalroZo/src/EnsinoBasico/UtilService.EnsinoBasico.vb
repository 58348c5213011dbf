' Works out the final status text for a student enrolment and builds the list of status options
' that can be offered for it. DaEstadoMatricula routes on the NEE/PIEF/curriculum flags and the
' year id. It hands off to the new-layout service, to the grade rules in
' VerificaAlunoAdmitidoExame and VerificaAlunoTransita, to the CEF check, or to the stored
' averbamento text. PreencheSituacao builds a DataTable of options whose Transita codes match what
' DaIDTransitaPeloTexto returns for the same texts. The other helpers classify year ids, read the
' enrolment's averbamento line, and rewrite Admitido a Exame texts for year ids 8, 10 and 13 into
' Admitido P. Final or a configured text. No fields are read or written here; each call builds the
' service and entity objects it needs.
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace EnsinoBasico

    Partial Public Class UtilService

        ''' <summary>
        ''' Verifica em Ensino Basico e Secundario os estados
        ''' contemplando o Averbamento a Específico e outras excepções Profissional/Geral/Aprendizagem/Recorrente
        ''' </summary>
        Public Function DaEstadoMatricula(idMatricula As Integer, periodo As Integer, idNivel As Integer, transitaExtenso As String, nee As Boolean, pief As Boolean,
            curriculoAlternativo As Boolean, idTurma As Integer, anoLetivo As Integer, escolaAcores As Boolean, notas As List(Of DTOAvaliacaoAlunoBasico)) As String

            ' The condition reduces to nee OrElse pief OrElse curriculoAlternativo, so any one of
            ' the three flags sends the enrolment to the new-layout mention and skips every grade
            ' rule below.
            If Not (Not nee AndAlso Not pief) OrElse curriculoAlternativo Then
                'LOGICA NOVO LAYOUT
                Return New MatriculasNovoLayoutService().ListarMencaoByIdMatricula(idMatricula, idTurma)
            End If

            ' Year ids 8, 10 and 13 are judged from grades. Inside this block the checks run in a
            ' fixed order and the first match returns, so the year-range rule wins over the 2015
            ' rule and both win over the exam check.
            If New Integer() {8, 10, 13}.Contains(idNivel) Then
                If anoLetivo.IsIn(2019, 2020, 2021) Then
                    ' AndAlso short-circuits, so VerificaAlunoTransita (which queries the database
                    ' and removes items from notas) only runs in period 3. Any earlier period
                    ' yields Não Aprovado without looking at grades.
                    Return If(periodo = 3 AndAlso VerificaAlunoTransita(idMatricula, escolaAcores, True, notas), "Aprovado", "Não Aprovado")
                End If

                If New Integer() {8, 10}.Contains(idNivel) AndAlso anoLetivo >= 2015 Then
                    ' Only reached outside 2019–2021. For example, year id 10 in 2016 lands here,
                    ' while year id 13 in 2016 skips to the exam check.
                    Return If(periodo = 3 AndAlso VerificaAlunoTransita(idMatricula, escolaAcores, True, notas), "Aprovado", "Não Aprovado") 'Já tem media final
                End If

                If New MatriculasNovoLayoutService().VerificaAlunoFezExames(idMatricula) Then
                    ' Here exams count (ignoraExames False), so a grade of 1 in subject 4 or 5
                    ' makes the result Não Aprovado.
                    Return If(periodo = 3 AndAlso VerificaAlunoTransita(idMatricula, escolaAcores, False, notas), "Aprovado", "Não Aprovado") 'Já tem media final
                End If

                ' The default label is replaced by Pendente for year ids 8 and 10 from 2013 on;
                ' year id 13 always keeps Admitido a Exame.
                Dim admitidoExame As String = "Admitido a Exame"
                If New Integer() {8, 10}.Contains(idNivel) AndAlso anoLetivo >= 2013 Then
                    admitidoExame = "Pendente"
                End If

                ' Uses the list overload, so the grades already passed in are checked without
                ' another database read; before period 3 the result is always Não Aprovado.
                Return If(VerificaAlunoAdmitidoExame(idMatricula, periodo, notas), admitidoExame, "Não Aprovado")
            End If

            ' Listed year ids bypass grades entirely and take their text from
            ' VerificaSeAlunoCEFTransita.
            If New Integer() {18, 19, 20, 21, 22, 23, 42, 43, 44, 45, 47}.Contains(idNivel) Then 'Prof/Geral/Aprend.
                Return VerificaSeAlunoCEFTransita(idMatricula, idNivel)
            End If

            'Averbamento da matricula
            Dim averbamentoEstado As String = New TalroZo.GLOBAL_.UtilService().TryGetValue(Of String)(transitaExtenso, "")
            ' When the conversion of transitaExtenso gives a non-empty text, that text is returned
            ' unchanged. An empty result falls through to Não Transita.
            If averbamentoEstado <> "" Then Return averbamentoEstado

            'Caso não tenha averbamento
            Return "Não Transita"
        End Function

        ''' <summary>
        ''' Year ids 18, 21 and 42 return Transita without any lookup; the other CEF ids ask the
        ''' new-layout service for the mention.
        ''' </summary>
        Private Function VerificaSeAlunoCEFTransita(pkMatricula As Integer, nivel As Integer) As String
            Return If(New Integer() {18, 21, 42}.Contains(nivel),
                "Transita", ' Estes níveis transitam sempre
                New MatriculasNovoLayoutService().DaMencaoCEF(pkMatricula))
        End Function

        ''' <summary>
        ''' Metodo que verifica se um aluno é admitido a exame.
        ''' </summary>
        ''' <param name="pkMatricula">Id da Matricula</param>
        ''' <param name="periodo">Período de avaliação</param>
        ''' <returns>bool - admitido</returns>
        Public Function VerificaAlunoAdmitidoExame(pkMatricula As Integer, periodo As Integer, acores As Boolean) As Boolean
            ' Checking the period first avoids loading the grade list when the answer is already
            ' False.
            If periodo < 3 Then
                Return False
            End If

            ' Passing a list as the third argument selects the list overload below rather than
            ' recursing into this one.
            Dim listaNotas As List(Of DTOAvaliacaoAlunoBasico) = New MatriculasNovoLayoutService().DaListaDisciplinasAlunoComNotas(pkMatricula, acores)
            Return VerificaAlunoAdmitidoExame(pkMatricula, periodo, listaNotas)
        End Function

        ''' <summary>
        ''' Versão otimizada; Metodo que verifica se um aluno é admitido a exame, a partir da lista de notas.
        ''' </summary>
        ''' <param name="pkMatricula">Id da Matricula</param>
        ''' <param name="periodo">Período de avaliação</param>
        ''' <returns>bool - admitido</returns>
        Public Function VerificaAlunoAdmitidoExame(pkMatricula As Integer, periodo As Integer, notas As List(Of DTOAvaliacaoAlunoBasico)) As Boolean
            ' Exam admission is only decided in period 3 or later; earlier periods always answer
            ' False.
            If periodo < 3 Then Return False

            ' Holds the subject id of every grade not marked Nota_Positiva, one entry per grade,
            ' so a subject can appear more than once.
            Dim negativasPedidas As New List(Of Integer)() 'Disciplinas com nota negativa
            Dim temNotaMinimaPortugues As Boolean = False
            Dim temNotaMinimaMat As Boolean = False

            For Each nota As DTOAvaliacaoAlunoBasico In notas
                ' Grades are compared as the string 1, so a value such as 01 or a padded text does
                ' not count as the minimum grade.
                If New Integer() {4, 168, 379}.Contains(nota.FK_Disciplina) AndAlso nota.Nota = "1" Then
                    temNotaMinimaPortugues = True
                End If

                If nota.FK_Disciplina = 5 AndAlso nota.Nota = "1" Then temNotaMinimaMat = True

                If Not nota.Nota_Positiva Then negativasPedidas.Add(nota.FK_Disciplina)
            Next

            ' Counts how many of the two minimum-grade flags are set, giving 0, 1 or 2.
            Dim notaMinimaPortEMat As Integer = New Boolean() {temNotaMinimaPortugues, temNotaMinimaMat}.Count(Function(x) x)
            ' Except removes subjects 4, 5, 168 and 379 and also collapses duplicates, so two
            ' negative grades in the same other subject count once.
            Dim numNegativas As Integer = negativasPedidas.Except(New Integer() {4, 5, 168, 379}).Count()

            ' A minimum grade in both the temNotaMinimaPortugues group and subject 5 refuses
            ' admission however the other subjects went.
            If notaMinimaPortEMat = 2 Then
                Return False
            End If
            ' For example, a 1 in subject 4 plus negatives in two other subjects gives 1 + 2 = 3,
            ' so the student is refused; with only one other negative the sum is 2 and the student
            ' is admitted.
            If numNegativas + notaMinimaPortEMat >= 3 Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Esta funcao nao tem em conta os exames quando o param ignoraExames é true
        ''' Tentar evitar o uso desta funcao.
        ''' Verifica se aluno transita ou nao, não tendo em conta se tem todas as notas lançadas ou não.
        ''' </summary>
        ''' <param name="pkMatricula"></param>
        ''' <param name="acores"></param>
        ''' <param name="ignoraExames"></param>
        Public Function VerificaAlunoTransita(pkMatricula As Integer, acores As Boolean, Optional ignoraExames As Boolean = False) As Boolean
            ' Loads the grades for the enrolment and hands them to the list overload, which may
            ' remove items from that list.
            Dim listaNotas As List(Of DTOAvaliacaoAlunoBasico) = New MatriculasNovoLayoutService().DaListaDisciplinasAlunoComNotas(pkMatricula, acores)

            Return VerificaAlunoTransita(pkMatricula, acores, ignoraExames, listaNotas)
        End Function

        ''' <summary>
        ''' Esta funcao nao tem em conta os exames quando o param ignoraExames é true
        ''' Tentar evitar o uso desta funcao.
        ''' Verifica se aluno transita ou nao, não tendo em conta se tem todas as notas lançadas ou não.
        ''' </summary>
        ''' <param name="pkMatricula"></param>
        ''' <param name="acores"></param>
        ''' <param name="ignoraExames"></param>
        Public Function VerificaAlunoTransita(pkMatricula As Integer, acores As Boolean, ignoraExames As Boolean, notas As List(Of DTOAvaliacaoAlunoBasico)) As Boolean
            ' mapaNiveis is indexed below by PriCiclo, SegCiclo and TerCiclo, so the returned map
            ' must contain all three keys or the lookups throw KeyNotFoundException.
            Dim servicoTurma As New TurmaServiceNovoLayout()
            Dim mapaNiveis As Dictionary(Of NivelEnsino, Boolean) = servicoTurma.VerificaNivelPelaMatricula(pkMatricula)

            ' The enrolment's class supplies the school year that drives the 2013 and 2020 rules
            ' below.
            Dim mat As New Matricula(pkMatricula)
            Dim t As New Turma(mat.Fk_Turma)

            'Disciplinas com exame do aluno no ano letivo da turma
            Dim dt As DataTable = DB.Select("DISTINCT " & RegistoExame.Columns.NotaExame1Fase & " Fk_NotaExame",
                                            RegistoExame.Columns.Fk_Disciplina & " Fk_Disciplina",
                                            RegistoExame.Columns.AlunoExterno & " AlunoExterno",
                                            RegistoExame.Columns.NotaExame2Fase & " NotaExame2Fase") _
                .From(RegistoExame.Schema) _
                .InnerJoin(Matricula.Fk_AlunoColumn, RegistoExame.Fk_AlunoColumn) _
                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                .Where(Matricula.Columns.Pk_Matricula).IsEqualTo(pkMatricula) _
                .And(RegistoExame.Columns.AnoLectivo).IsEqualTo(t.AnoLectivo) _
                .And(Turma.Columns.AnoLectivo).IsEqualTo(t.AnoLectivo) _
                .ExecuteDataSet().Tables(0)

            'Mapa das disciplinas com exame e se o aluno é externo
            Dim mapPkDisciplinaDt As New Dictionary(Of Integer, Boolean)()
            For Each row As DataRow In dt.Rows
                mapPkDisciplinaDt(row.Try("Fk_Disciplina", 0)) = row.Try(Of Boolean)("AlunoExterno", False)
            Next

            If Not ignoraExames Then
                ' Only an exact 1 in subject 4 triggers this early exit; subjects 168 and 379 are
                ' handled later through Nota_Final_Positiva.
                If notas.Exists(Function(x) x.FK_Disciplina = 4 AndAlso x.Nota = "1") Then
                    Return False 'Negativa a Português
                End If

                If notas.Exists(Function(x) x.FK_Disciplina = 5 AndAlso x.Nota = "1") Then
                    Return False 'Negativa a Matemática
                End If
            End If

            ' From 2020 on, some subjects are dropped per cycle before negatives are counted.
            ' RemoveAll edits the caller's list in place, so later use of that list sees them
            ' gone.
            If t.AnoLectivo >= 2020 Then
                If mapaNiveis(NivelEnsino.PriCiclo) Then
                    notas.RemoveAll(Function(x) x.FK_Disciplina.IsIn(381, 12, 1006, 220))
                End If
                If mapaNiveis(NivelEnsino.SegCiclo) Then
                    notas.RemoveAll(Function(x) x.FK_Disciplina.IsIn(381, 12))
                End If
                If mapaNiveis(NivelEnsino.TerCiclo) Then
                    notas.RemoveAll(Function(x) x.FK_Disciplina.IsIn(12))
                End If
            End If

            'Contagem de negativas
            Dim notasNegativas As IEnumerable(Of DTOAvaliacaoAlunoBasico) = notas.Where(Function(d) Not d.Nota_Final_Positiva)

            ' This query is deferred; each Contains or Count below enumerates the filtered grades
            ' again.
            Dim fksDisciplinasNegativas As IEnumerable(Of Integer) = notasNegativas.Select(Function(d) d.FK_Disciplina)

            Dim portuguesNegativa As Boolean =
                fksDisciplinasNegativas.Contains(4) OrElse
                fksDisciplinasNegativas.Contains(168) OrElse
                fksDisciplinasNegativas.Contains(379)

            ' Only subject 5 counts as a Mathematics negative, while Portuguese accepts any of
            ' three ids.
            Dim matematicaNegativa As Boolean = fksDisciplinasNegativas.Contains(5)

            '2013 Em diante tem em conta os Açores para transição
            If t.AnoLectivo >= 2013 AndAlso acores AndAlso mat.Fk_Nivel = 8 Then
                ' Reached only for year id 8 at an Azores school from 2013. A negative in both
                ' Portuguese and Mathematics fails at once.
                If portuguesNegativa AndAlso matematicaNegativa Then
                    Return False
                End If

                If matematicaNegativa OrElse portuguesNegativa Then
                    Dim notasFiltradas As IEnumerable(Of DTOAvaliacaoAlunoBasico) = notas _
                        .Where(Function(x) Not x.FK_Disciplina.IsIn(4, 5, 168, 379))

                    ' With only one of Portuguese or Mathematics negative, subjects other than 4,
                    ' 5, 168 and 379 may have at most one negative. For example, Mathematics plus one
                    ' other negative transits, but Mathematics plus two others does not.
                    Return notasFiltradas.Where(Function(x) Not x.Nota_Final_Positiva).Count() <= 1
                End If
                ' With neither Portuguese nor Mathematics negative, this branch passes the student
                ' no matter how many other negatives there are.
                Return True
            End If
            If portuguesNegativa AndAlso matematicaNegativa Then
                Return False 'o aluno tem negativa a Português e a Matemática
            End If
            ' Count() counts grade entries, not distinct subjects. For example, a first-cycle
            ' student with a negative in subject 5 and two others has 3, which is more than 2, so
            ' the student fails.
            If (mapaNiveis(NivelEnsino.PriCiclo) AndAlso (portuguesNegativa OrElse matematicaNegativa)) AndAlso fksDisciplinasNegativas.Count() > 2 Then
                Return False
            End If
            ' In the second and third cycles the limit applies whatever the subjects are; three
            ' negatives fail, while two pass unless they are Portuguese and Mathematics together.
            If (mapaNiveis(NivelEnsino.SegCiclo) OrElse mapaNiveis(NivelEnsino.TerCiclo)) AndAlso fksDisciplinasNegativas.Count() > 2 Then
                Return False 'mais de 2 negativas
            End If
            Return True
        End Function

        ''' <summary>
        ''' Loads the enrolment, the UNECA check and the class year, then builds the option table
        ''' with the overload below.
        ''' </summary>
        Public Function PreencheSituacao(pkMatricula As Integer, escolaAcores As Boolean) As DataTable
            Dim mat As New Matricula(pkMatricula)
            Dim uneca As Boolean = New MatriculaService().Check_IfUneca(pkMatricula)
            Dim t As New Turma(mat.Fk_Turma)

            Return PreencheSituacao(mat.Fk_Nivel, mat.AlunoComNEE, mat.AlunoPIEF, uneca, escolaAcores, t.AnoLectivo)
        End Function

        ''' <summary>
        ''' Year ids for which PreencheSituacao offers Aprovado/Não Aprovado and
        ''' DaTextoTransicaoRegistosManuais produces Aprovado texts.
        ''' </summary>
        Public Function IsLastYearOfCicle(anoId As Integer) As Boolean
            Return anoId.IsIn(8, 10, 13, 19, 20, 22, 23,
                43, 44, 45, 24, 25, 26, 31, 47, 48, 49, 51, 53, 56, 57, 59, 62)
        End Function

        ''' <summary>
        ''' Checked before IsLastYearOfCicle in PreencheSituacao; these ids get both the Transita
        ''' and the Aprovado option pairs.
        ''' </summary>
        Public Function IsNotLastYearOfSeveralYearsCicle(anoId As Integer) As Boolean
            Return New Integer() {50, 52, 54, 55, 58, 60, 61}.Contains(anoId)
        End Function

        ''' <summary>
        ''' Devolve uma datatable de estados relativos à matricula
        ''' </summary>
        ''' <param name="pkAno">chave primária do ano</param>
        ''' <param name="nee">alunocomnee</param>
        ''' <param name="pief">alunopief</param>
        ''' <param name="uneca">resultado de Check_IfUneca</param>
        ''' <param name="escolaAcores">true caso seja escola dos Açores</param>
        ''' <param name="anoLetivo">ano letivo da Matricula</param>
        ''' <returns>A DT</returns>
        Public Function PreencheSituacao(pkAno As Integer, nee As Boolean, pief As Boolean, uneca As Boolean, escolaAcores As Boolean, anoLetivo As Integer) As DataTable
            ' The Transita column carries the same codes DaIDTransitaPeloTexto returns for each
            ' TransitaDescricao: 1, 0, 6, or -1 for none.
            Dim dt As New DataTable()
            dt.Columns.Add("Transita", GetType(Integer))
            dt.Columns.Add("Descricao", GetType(String))
            dt.Columns.Add("TransitaDescricao", GetType(String))
            dt.AcceptChanges()

            ' The first row is always the blank -1 choice, so a lookup of an unset value still
            ' finds a row.
            dt.Rows.Add(-1, " ", " ")

            ' Azores schools with UNECA get a fixed list of four pairs and skip every year-based
            ' rule below.
            If escolaAcores AndAlso uneca Then
                dt.Rows.Add(1, "A - Apto", "Apto")
                dt.Rows.Add(0, "NA - Não Apto", "Não Apto")

                dt.Rows.Add(1, "D - Desenvolveu", "Desenvolveu")
                dt.Rows.Add(0, "ND - Não Desenvolveu", "Não Desenvolveu")

                dt.Rows.Add(1, "T - Transita", "Transita")
                dt.Rows.Add(0, "NT - Não Transita", "Não Transita")

                dt.Rows.Add(1, "A - Aprovado", "Aprovado")
                dt.Rows.Add(0, "NA - Não Aprovado", "Não Aprovado")

                dt.AcceptChanges()
                Return dt
            End If

            ' These two sets only decide which extra rows are appended; an id in neither set gets
            ' just the cycle rows.
            Dim isProfGeralAprend As Boolean = New Integer() {18, 19, 20, 21, 22, 23, 42, 43, 44, 45}.Contains(pkAno)
            Dim isCFTProfGeralAprend As Boolean = New Integer() {48, 49, 50, 51, 52, 53, 54, 55, 56, 57, 58, 59, 60, 61, 62}.Contains(pkAno)

            ' NEE or PIEF enrolments get their own list and return early, always ending with the
            ' Aprovado, Transita and Em Proc. Avaliação rows.
            If nee OrElse pief Then
                If New Integer() {8, 10, 13}.Contains(pkAno) Then
                    ' For year ids 8 and 10 from 2015 on the helper adds nothing, so only the
                    ' common rows below follow.
                    PreencheSituacao4_6_9_ano(dt, pkAno, anoLetivo)
                ElseIf isProfGeralAprend Then
                    dt.Rows.Add(0, "CE - Certificado Escolar", "Certificado Escolar")
                    dt.Rows.Add(0, "AE - Admitido a Estágio", "Admitido a Estágio")
                    dt.Rows.Add(0, "NAE - Não Admitido a Estágio", "Não Admitido a Estágio")
                ElseIf isCFTProfGeralAprend Then
                    dt.Rows.Add(0, "AE - Admitido a Estágio", "Admitido a Estágio")
                    dt.Rows.Add(0, "NAE - Não Admitido a Estágio", "Não Admitido a Estágio")
                    dt.Rows.Add(1, "Concluiu", "Concluiu")
                    dt.Rows.Add(0, "Não concluiu", "Não concluiu")
                End If

                dt.Rows.Add(1, "A - Aprovado", "Aprovado")
                dt.Rows.Add(0, "NA - Não Aprovado", "Não Aprovado")

                dt.Rows.Add(1, "T - Transita", "Transita")
                dt.Rows.Add(0, "NT - Não Transita", "Não Transita")

                dt.Rows.Add(0, "PA - Em Proc. Avaliação", "Em Proc. Avaliação")

                dt.AcceptChanges()
                Return dt
            End If

            'vamos popular a tabela de situação com as opções possíveis para o nivel de ensino.
            If IsNotLastYearOfSeveralYearsCicle(pkAno) Then
                ' Year ids such as 50 get both pairs, since they are ids that are not the last
                ' year of their cycle.
                dt.Rows.Add(1, "T - Transita", "Transita")
                dt.Rows.Add(0, "NT - Não Transita", "Não Transita")
                dt.Rows.Add(1, "A - Aprovado", "Aprovado")
                dt.Rows.Add(0, "NA - Não Aprovado", "Não Aprovado")
            ElseIf IsLastYearOfCicle(pkAno) Then
                ' Adds the exam rows when the helper's year rules allow them, then the Aprovado
                ' pair that every last-year id receives.
                PreencheSituacao4_6_9_ano(dt, pkAno, anoLetivo)
                dt.Rows.Add(1, "A - Aprovado", "Aprovado")
                dt.Rows.Add(0, "NA - Não Aprovado", "Não Aprovado")
            Else
                ' Any id in neither list, including 18, 21 and 42, falls back to the Transita pair
                ' only.
                dt.Rows.Add(1, "T - Transita", "Transita")
                dt.Rows.Add(0, "NT - Não Transita", "Não Transita")
            End If

            If isProfGeralAprend Then
                ' These rows come after the cycle rows, so an id such as 19 lists Aprovado before
                ' Certificado Escolar.
                dt.Rows.Add(0, "CE - Certificado Escolar", "Certificado Escolar")
                dt.Rows.Add(0, "AE - Admitido a Estágio", "Admitido a Estágio")
                dt.Rows.Add(0, "NAE - Não Admitido a Estágio", "Não Admitido a Estágio")
            End If

            If New Integer() {24, 25, 26, 31}.Contains(pkAno) Then
                ' Ids 24, 25, 26 and 31 are also last-year ids, so they end up with Aprovado,
                ' Desenvolveu and Transita pairs together.
                dt.Rows.Add(1, "D - Desenvolveu", "Desenvolveu")
                dt.Rows.Add(0, "ND - Não Desenvolveu", "Não Desenvolveu")
                dt.Rows.Add(1, "T - Transita", "Transita")
                dt.Rows.Add(0, "NT - Não Transita", "Não Transita")
            End If
            If isCFTProfGeralAprend Then
                ' CFT ids add the internship and conclusion rows after whichever cycle rows they
                ' received above.
                dt.Rows.Add(0, "AE - Admitido a Estágio", "Admitido a Estágio")
                dt.Rows.Add(0, "NAE - Não Admitido a Estágio", "Não Admitido a Estágio")
                dt.Rows.Add(1, "Concluiu", "Concluiu")
                dt.Rows.Add(0, "Não concluiu", "Não concluiu")
            End If

            dt.AcceptChanges()
            Return dt
        End Function

        Private Sub PreencheSituacao4_6_9_ano(dt As DataTable, pkAno As Integer, anoLetivo As Integer)
            ' Id 13 always gets Admitido a Exame; ids 8 and 10 get it plus Pendente only before
            ' 2015.
            If anoLetivo < 2015 OrElse pkAno = 13 Then
                If New Integer() {8, 10, 13}.Contains(pkAno) Then
                    dt.Rows.Add(6, "AE - Admitido a Exame", "Admitido a Exame")
                    If New Integer() {8, 10}.Contains(pkAno) Then
                        dt.Rows.Add(0, "P - Pendente", "Pendente")
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Texts match exactly as written, including the lowercase c in Não concluiu; any other
        ''' text, including an empty one, returns -1.
        ''' </summary>
        Public Function DaIDTransitaPeloTexto(sit As String) As Integer
            Select Case sit
                'Ensino Basico
                Case "Admitido a Exame"
                    ' The only code other than 1, 0 and -1, matching the row
                    ' PreencheSituacao4_6_9_ano adds.
                    Return 6

                Case "Aprovado"
                    Return 1

                Case "Não Aprovado"
                    Return 0

                Case "Transita"
                    Return 1

                Case "Não Transita"
                    Return 0

                Case "Em Proc. Avaliação"
                    Return 0

                Case "Certificado Escolar"
                    Return 0

                Case "Admitido a Estágio"
                    Return 0

                Case "Não Admitido a Estágio"
                    Return 0

                Case "Desenvolveu"
                    Return 1

                Case "Não Desenvolveu"
                    Return 0

                Case "Apto"
                    Return 1

                Case "Não Apto"
                    Return 0

                Case "Pendente"
                    Return 0

                Case "Concluiu"
                    Return 1

                Case "Não concluiu"
                    Return 0

                Case Else
                    Return -1
            End Select
        End Function

        ''' <summary>
        ''' Returns 0 when the enrolment has no alinea set, so callers can test for 0 instead of a
        ''' null.
        ''' </summary>
        Public Function GetFKAlineaAverbamento(IDMatricula As Integer) As Integer
            Dim alinea As Integer = 0
            Dim matricula As New Matricula(IDMatricula)
            If matricula.Fk_AlineaAverbamentoHasValue Then
                alinea = matricula.Fk_AlineaAverbamento
            End If
            Return alinea
        End Function

        ''' <summary>
        ''' Returns AvaliaçãoAlinea based on its pk.
        ''' </summary>
        ''' <param name="idAlineaAverbamento">The AlineaAverbamento's pk.</param>
        ''' <returns>A Dto created from an object of type AvaliaçãoAlinea with the text (Description) and the valor cod which will be used as a replacement for the estado text.</returns>
        Public Shared Function GetAvaliacaoAlinea(idAlineaAverbamento As Integer) As DTOTipoAvaliacao
            ' Reads the value and description of the alinea row straight into a DTOTipoAvaliacao.
            Dim avaliacao As DTOTipoAvaliacao =
                        DB.Select(TabelaAvaliacaoAlinea.Columns.Valor,
                                  TabelaAvaliacaoAlinea.Columns.Descricao) _
                          .From(TabelaAvaliacaoAlinea.Schema) _
                          .Where(TabelaAvaliacaoAlinea.Columns.Pk_TabelaAvaliacaoAlinea) _
                          .IsEqualTo(idAlineaAverbamento) _
                          .ExecuteSingle(Of DTOTipoAvaliacao)()

            ' When no row matches the id, an empty DTO is returned, so callers never receive
            ' Nothing.
            If avaliacao Is Nothing Then
                avaliacao = New DTOTipoAvaliacao()
            End If

            Return avaliacao
        End Function

        Public Function DaTextoTransicaoRegistosManuais(transita As Boolean, fkAno As Integer) As String
            If IsLastYearOfCicle(fkAno) Then
                ' Last-year ids yield Aprovado or Não Aprovado; every other id yields Transita or
                ' Não Transita.
                Return If(transita, "", "Não ") & "Aprovado"
            End If

            Return If(transita, "", "Não ") & "Transita"
        End Function

        Public Function AlteraAverbamentoFinaisCiclosAdmitidoExameParaAdmitidoProvaFinal(dt As DataTable, coluna As String, pkTurma As Integer, ByRef legendanotas As List(Of String)) As DataTable
            Dim t As New Turma(pkTurma)

            ' Only classes with year id 8, 10 or 13 are rewritten; any other class gets the table
            ' back untouched.
            If Not New Integer() {8, 10, 13}.Contains(t.Fk_Ano) Then
                Return dt
            End If

            Dim averbamento As String = "Admitido P. Final"
            If t.Fk_Ano = 13 Then
                ' Year id 13 takes its replacement text from the configuration row loaded with
                ' Fk_Escola 1.
                Dim config As New Configuracao(Configuracao.Columns.Fk_Escola, 1)
                averbamento = config.AverbamentoFinalNovoAno
            End If

            For Each row As DataRow In dt.Rows
                ' The cell is trimmed before matching, so padding around Admitido a Exame does not
                ' prevent the replacement.
                Dim traco As String = Trim(row.Try(coluna))
                If traco = "Admitido a Exame" Then
                    row(coluna) = averbamento
                End If

                ' A case-sensitive substring match, so any cell whose trimmed text contains AE
                ' anywhere is also overwritten.
                If traco.Contains("AE") Then
                    row(coluna) = averbamento
                End If
            Next
            dt.AcceptChanges()

            ' The legend is only rewritten when the default text was used. The ByRef parameter
            ' receives a new list, and the caller's original list object is not changed.
            If averbamento = "Admitido P. Final" Then
                legendanotas = legendanotas.Select(Function(x) _
                    Replace(Replace(x, "AE", "APF"), "Admitido a Exame", "Admitido P. Final")).ToList()
            End If

            Return dt
        End Function

        ''' <summary>
        ''' Applies the same rule as the table version to one text; averbamentoActual must not be
        ''' Nothing because Contains is called on it.
        ''' </summary>
        Public Function GetAverbamentoFinaisCiclosAdmitidoExameParaAdmitidoProvaFinal(averbamentoActual As String, pkTurma As Integer) As String
            Dim averbamentoAtualizado As String = averbamentoActual

            Dim t As New Turma(pkTurma)

            If Not New Integer() {8, 10, 13}.Contains(t.Fk_Ano) Then
                Return averbamentoAtualizado
            End If

            Dim averbamento As String = "Admitido P. Final"
            If t.Fk_Ano = 13 Then
                Dim config As New Configuracao(Configuracao.Columns.Fk_Escola, 1)
                averbamento = config.AverbamentoFinalNovoAno
            End If

            If averbamentoActual = "Admitido a Exame" Then
                averbamentoAtualizado = averbamento
            End If

            ' This substring check runs after the exact match, so a text containing AE is replaced
            ' even when it is not Admitido a Exame.
            If averbamentoActual.Contains("AE") Then
                averbamentoAtualizado = averbamento
            End If

            Return averbamentoAtualizado
        End Function

        Public Function VerificarSeTransita(transitaExtenso As String) As Boolean
            ' Exactly these four texts count as passing; they are the ones DaIDTransitaPeloTexto
            ' maps to 1 apart from Concluiu.
            Return transitaExtenso.IsIn("Aprovado", "Transita", "Desenvolveu", "Apto")
        End Function

    End Class

End Namespace
