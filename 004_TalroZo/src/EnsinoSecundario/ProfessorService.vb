Imports MilaLia
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports TalroZo.DALDTOs

Namespace EnsinoSecundario
    ''' <summary>
    ''' Serves the secondary-education teacher screens: the students of a class or discipline with
    ''' age, enrolment status and absences, the per-domain and per-parameter assessment summaries,
    ''' and the flat parameter and grade lists for term and interim reports.
    ''' </summary>
    Public Class ProfessorService

#Region " Aulas "
        Public Function DaListaAlunosProfessorInicial(pkProfessor As Integer,
                                               pkTurma As Integer,
                                               excluiNF As Boolean,
                                               trazDaTurmaSeDT As Boolean,
                                                acores As Boolean,
                                                preenchePercentagemFaltas As Boolean,
                                                vocacionalContagemPorHoras As Boolean) As List(Of DTOAlunosDaDisciplinaDoProfessor)

            ' Passes discipline 0, no offers and ignorarDisciplinaSeProfessor = True. On the
            ' teacher path, the students come from every discipline this teacher has in the class.
            Return DaListaAlunosProfessorInicial(pkProfessor, pkTurma, 0, New List(Of Integer), excluiNF, trazDaTurmaSeDT, acores, preenchePercentagemFaltas, True, vocacionalContagemPorHoras)

        End Function

        Public Function DaListaAlunosProfessorInicial(pkProfessor As Integer,
                                               pkTurma As Integer,
                                               pkDisciplina As Integer,
                                               pksOfertaTurno As IEnumerable(Of Integer),
                                               excluiNF As Boolean,
                                               trazDaTurmaSeDT As Boolean,
                                                acores As Boolean,
                                                preenchePercentagemFaltas As Boolean,
                                                vocacionalContagemPorHoras As Boolean) As List(Of DTOAlunosDaDisciplinaDoProfessor)

            ' Passes ignorarDisciplinaSeProfessor = False. On the teacher path, the list is
            ' limited to pkDisciplina; on the class-director path the discipline is not used.
            Return DaListaAlunosProfessorInicial(pkProfessor, pkTurma, pkDisciplina, pksOfertaTurno, excluiNF, trazDaTurmaSeDT, acores, preenchePercentagemFaltas, False, vocacionalContagemPorHoras)

        End Function

        ''' <summary>
        ''' Isto e o mesmo que o seguinte SQL
        ''' select * 
        ''' from ofertaProfessor 
        ''' inner join ofertaTurno on OfertaTurno.Pk_OfertaTurno = OfertaProfessor.Fk_OfertaTurno 
        ''' inner join OfertaCurricular on OfertaCurricular.pk_ofertacurricular = OfertaTurno.Fk_OfertaCurricular 
        ''' inner join LinhaMatricula on LinhaMatricula.Fk_OfertaTurno= ofertaTurno.Pk_OfertaTurno 
        ''' inner join Turma on Turma.Pk_Turma = OfertaCurricular.Fk_Turma 
        ''' INNER JOIN Matricula on LinhaMatricula.Fk_Matricula = Matricula.Pk_Matricula
        ''' INNER JOIN MatrizCurricular ON OfertaCurricular.Fk_MatrizCurricular = MatrizCurricular.Pk_MatrizCurricular
        ''' where Turma.Pk_Turma = @turma and MatrizCurricular.Fk_Disciplina = @disciplina and OfertaProfessor.Fk_Professor = @professor
        ''' {and LinhaMatricula.Fk_SituacaoMatricula <> 5} 
        ''' [ORDER BY Matricula.DataMatricula, Matricula.Fk_Aluno DESC]
        ''' 
        ''' Foi criada com o objetivo de possibilitar ao professor de TT, que também é director de turma ao poder chamar os alunos sem ser pela ofertaProfessor.
        ''' </summary>
        ''' <param name="pkProfessor"></param>
        ''' <param name="pkTurma"></param>
        ''' <param name="pkDisciplina"></param>
        ''' <param name="pksOfertaTurno"></param>
        ''' <param name="excluiNF"></param>
        ''' <param name="trazDaTurmaSeDT"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DaListaAlunosProfessorInicial(pkProfessor As Integer,
                                               pkTurma As Integer,
                                               pkDisciplina As Integer,
                                               pksOfertaTurno As IEnumerable(Of Integer),
                                               excluiNF As Boolean,
                                               trazDaTurmaSeDT As Boolean,
                                               acores As Boolean,
                                               preenchePercentagemFaltas As Boolean,
                                               ignorarDisciplinaSeProfessor As Boolean,
                                                vocacionalContagemPorHoras As Boolean) As List(Of DTOAlunosDaDisciplinaDoProfessor)

            Dim query As SubSonic.SqlQuery
            Dim listaRet As New List(Of DTOAlunosDaDisciplinaDoProfessor)
            Dim servicoMatricula As New EnsinoBasico.ProfessorServiceNovoLayout  '// O método VerificaProfDTTurma está nesta class.
            Dim matSrv As New MatriculasService
            Dim professorDirectorTurma As Boolean = False

            ' Loaded only for its AnoLectivo, which selects the year for the MT absences.
            Dim turmaFoco As New Turma(pkTurma)

            ' VerificaProfDTTurma is consulted only on request. Otherwise the teacher path is
            ' always used, even for a class director.
            If trazDaTurmaSeDT Then
                professorDirectorTurma = servicoMatricula.VerificaProfDTTurma(pkProfessor, pkTurma)  ' Verifica se o professor é director de turma

            End If

            If professorDirectorTurma Then

                ' Class-director path. It starts from Matricula and never joins OfertaProfessor,
                ' so every student in any offer of the class comes back, whoever teaches it. Every
                ' column is a GroupBy, which only collapses identical rows; a student still yields
                ' one row per OfertaTurno and LinhaMatricula.
                query = DB.Select(New SubSonic.Aggregate(Matricula.Fk_TurmaColumn, "TurmaNaMatricula", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(Turma.Fk_AnoColumn, "IDAnoEscolar", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(Turma.Pk_TurmaColumn, SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(MatrizCurricular.Fk_DisciplinaColumn, SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(Matricula.DataMatriculaColumn, SubSonic.AggregateFunction.GroupBy)).
                From(Matricula.Schema).
                InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                Where(Turma.Columns.Pk_Turma).IsEqualTo(pkTurma)


            Else

                query = DB.Select(New SubSonic.Aggregate(Matricula.Fk_TurmaColumn, "TurmaNaMatricula", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(Turma.Fk_AnoColumn, "IDAnoEscolar", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(OfertaProfessor.Fk_ProfessorColumn, SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(Turma.Pk_TurmaColumn, SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(MatrizCurricular.Fk_DisciplinaColumn, SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(Matricula.DataMatriculaColumn, SubSonic.AggregateFunction.GroupBy)).
                From(OfertaProfessor.Schema).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(Turma.Columns.Pk_Turma).IsEqualTo(pkTurma)
            End If

            ' professorDirectorTurma can only be True when trazDaTurmaSeDT is True, so this block
            ' runs exactly on the teacher path. The teacher filter must stay out of the
            ' class-director query: OfertaProfessor is joined only in the teacher query, and
            ' adding its column to the other query would name a table that is not in its FROM.
            If Not (trazDaTurmaSeDT AndAlso professorDirectorTurma) Then
                query.And(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor)
                If ignorarDisciplinaSeProfessor = False Then
                    query.And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina)
                End If
            End If

            '//Desabilitar o flag conforme o cenario
            If excluiNF = True Then
                query.And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5) '// tudo menos NF (#5)
            End If

            ' An empty list means no offer filter. The class-director path ignores the list, so it
            ' always sees every offer of the class.
            If pksOfertaTurno.Count > 0 AndAlso professorDirectorTurma = False Then
                query.And(OfertaTurno.Columns.Pk_OfertaTurno).In(pksOfertaTurno) '// so a(s) pretendida(s)
            End If

            ' The loop below drops a row only when its student equals the previous row's. Rows
            ' that share a DataMatricula and Fk_Aluno are kept adjacent by this ordering, and the
            ' row kept for each run is the first one in descending order.
            query.OrderDesc(Matricula.Columns.DataMatricula, Matricula.Columns.Fk_Aluno)

            Dim result = query.ExecuteDataSet().Tables(0)

            ' Starts at 0, so the first row is skipped only if its student id is 0.
            Dim idAluno As Integer = 0

            '// Optimizar performance

            ' Se o aluno está numa turma A e é transferido para a turma B, vai deixar de pertencer à turma B e passar 
            ' a pertencer à turma A com nova matricula. No fim do ano quero saber que turma é que ele frequentou(matricula.fk_turma)
            ' porque este é o link que nos indica a que a turma pertence esta matricula, mas não a turma (oferta)
            Dim cacheIDAlunos = TalroZo.EnsinoBasico.UtilService.DaIdentAlunos(result.Distinct("IDAluno"))
            Dim cacheSituacoes = TalroZo.EnsinoBasico.UtilService.HashSituacao(result.Distinct("IDSituacao"))
            Dim utilSrv = New TalroZo.GLOBAL_.UtilService
            Dim idMatriculas As List(Of Integer) = result.Distinct(Of Integer)("IDMatricula").ToList

            Dim dicFaltasAlunos As New Dictionary(Of Integer, Integer)
            Dim servicoFaltas = New TalroZo.EnsinoBasico.FaltasService
            Dim dicSums = servicoFaltas.DaSomaFaltasInjustificadaDisciplinarAlunos(idMatriculas, {pkTurma}.ToList, vocacionalContagemPorHoras)

            ' Keyed by student id, not by enrolment. It feeds both the maximum-percentage
            ' calculation and each student's total.
            Dim faltasMTAluno As FaltasMTInicialController.FaltasMTAluno = New FaltasMTInicialController(idMatriculas, turmaFoco.AnoLectivo).GetFaltasInjustificadasAlunos()

            '// Carregar PercentagemFaltas maximas, (definidas para cada ano) para mostrar estatisticas de faltas
            If preenchePercentagemFaltas Then
                Dim servicoMat As New TalroZo.EnsinoBasico.MatriculaService()
                ' Keyed by enrolment id. When preenchePercentagemFaltas is False the dictionary
                ' stays empty, and every student gets 0 through the Try default.
                dicFaltasAlunos = servicoMat.Get_PercentagemFaltasMaxima(pkTurma, vocacionalContagemPorHoras, faltasMTAluno)
            End If

            For Each row As DataRow In result.Rows
                ' Only the first row of each consecutive run for a student is used. The DTO
                ' therefore carries that row's IDMatricula and IDLinhaMatricula and ignores the
                ' student's other offers.
                If idAluno = CInt(row("IDAluno")) Then
                    Continue For
                End If
                idAluno = CInt(row("IDAluno"))

                Dim identificacao As IdentAluno = cacheIDAlunos(idAluno)
                Dim siglaSituacao As SituacaoMatricula = cacheSituacoes(CInt(row("IDSituacao")))

                Dim nrIdade As Integer = 0
                ' garantir q já existe nascimento.
                If IsDate(identificacao.Nascimento) Then
                    ' Age is taken at the current moment, so the same student can show a different
                    ' age depending on the day the list is loaded. Without a valid birth date it
                    ' stays 0.
                    nrIdade = utilSrv.CalculaIdade(identificacao.Nascimento.Date, Now)
                End If

                Dim idMatricula As Integer = CInt(row("IDMatricula"))
                ' The number comes from GetNumeroOrdemTurma for pkTurma, one call per student, not
                ' from the NumeroOrdem column of the query.
                Dim numOrdem As Integer = matSrv.GetNumeroOrdemTurma(idMatricula, pkTurma)
                Dim percentagemFaltasMaximas = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dicFaltasAlunos, idMatricula, 0)

                Dim faltasTotalDisciplina As Double = 0

                '// Soma de faltas, independentemente do documento, caso de outras turmas onde esta matriculado. sem limite de data, mas da mesma ofertaTurno.
                '// daListaAlunosProfessor   - tab principal faltas em aula
                faltasTotalDisciplina = dicSums(idMatricula)
                ' The total is the discipline sum for this enrolment in pkTurma plus the student's
                ' absences from FaltasMTInicialController. For example, 3 from dicSums and 2 from
                ' GetTotalFaltas gives 5. dicSums is read with the indexer, so every enrolment in
                ' idMatriculas is expected to have an entry.
                faltasTotalDisciplina += faltasMTAluno.GetTotalFaltas(idAluno)

                listaRet.Add(New DTOAlunosDaDisciplinaDoProfessor(numOrdem, idAluno, identificacao.Nome, nrIdade, siglaSituacao.Abreviatura,
                                                                  identificacao.NumeroProcesso, idMatricula, CInt(row("IDLinhaMatricula")), pkTurma, MilaLia.Core.Extensions.Data.DataRows.Try(row, "IDAnoEscolar", 0),
                                                                  percentagemFaltasMaximas, siglaSituacao.Pk_SituacaoMatricula, faltasTotalDisciplina))
            Next
            Return listaRet

        End Function

        ''' <summary>
        ''' Obtem as faltas para a data e conforme a turma e, consoante necessário, ofertaTurno.
        ''' </summary>
        ''' <param name="pkTurma"></param>
        ''' <param name="IDProfessor"></param>
        ''' <param name="DicsIDsTurmaEIdsOfertaTurno">  As turmas que estão na vista (vista faltas geral, o professor visualizo varias turmas) onde o professor lecciona, conforme horario elaborado. </param>
        ''' <param name="IDDisciplina"></param>
        ''' <param name="DiaFalta"></param>
        ''' <param name="horainicio"></param>
        ''' <param name="horatermo"></param>
        ''' <param name="idsOfertaTurnoProfessor">  Não é o que se pode pensar. Não é a lista de ofertas onde o professor está associado no separador Áreas/Estabelecimentos/Turmas/Disciplinas/Seccções.
        ''' Esta lista é para conter ofertas onde o professor tenha faltas lançadas sem delas ter presença esporádica. 
        ''' ofertas por seccao - não estão atribuidas ao professor nas Áreas/Estabelecimentos/Turmas/Disciplinas/Seccções.
        ''' Outro caso: Apoio a NEE. aulas conjuntas. Prof já não tem a turma associada a oferta seccao (associado numa outra secção)
        ''' Foi deduzida esta solução como a mais apropriada. Saber quais as ofertas simultâneas do aluno numa turma e que neste momento o professor não está associado a qualquer uma delas:
        ''' Ofertas por secção; Ofertas simultâneas entre turmas não geminadas.
        ''' </param>
        ''' <param name="aulasConjunta">  Flag desligada para ontem usamos horario do professor e hoje, com pojecto de dicente de uma secção lançamos parao professor de AE de outras secções.</param>
        ''' <returns></returns>
        Public Function DaListaAlunosProfessor(pkTurma As Integer, IDProfessor As Integer, DicsIDsTurmaEIdsOfertaTurno As Dictionary(Of Integer, Integer), IDDisciplina As Integer, DiaFalta As Date, horainicio As String, horatermo As String, idsOfertaTurnoProfessor As List(Of Integer), aulasConjunta As Boolean, idOfertaTurno As Integer) As List(Of DTOFaltasAlunoAula)

            Dim listaRet As New List(Of DTOFaltasAlunoAula)
            Dim faltasSrv As New EnsinoBasico.FaltasService
            Dim utilSrv As New GLOBAL_.UtilService


            ' The select is turned into text with BuildSqlStatement, and WHERE, the filters and
            ' ORDER BY are appended as strings. The built select must therefore end without its
            ' own WHERE or ORDER BY.
            Dim sqlTexto As String


            '//                          IMPORTANTE!!
            ' caso seja necessário adaptar a query afim de obter o anoLectivo Pk_Turma(aaaas), 
            ' esta deve ser alterada também no método que carrega as faltas para validar a alteraçao do documento nesta aula.
            sqlTexto = DB.Select("DISTINCT " + Matricula.Columns.NumeroOrdemTurma + " AS NumeroOrdem", Matricula.Columns.Fk_Aluno + " AS IDAluno",
                LinhaMatricula.Columns.Fk_SituacaoMatricula + " AS IDSituacao", Matricula.Columns.Pk_Matricula + " AS IDMatricula",
                LinhaMatricula.Columns.Pk_LinhaMatricula + " AS IDLinhaMatricula", OfertaProfessor.Columns.Fk_Professor, Turma.Pk_TurmaColumn.QualifiedName + " AS Pk_Turma", Turma.Columns.AnoLectivo + " AS AnoLectivo",
                Matricula.Fk_TurmaColumn.QualifiedName + " AS TurmaNaMatricula ", MatrizCurricular.Columns.Fk_Disciplina, OfertaTurno.Columns.Pk_OfertaTurno, Matricula.Columns.DataSituacaoDaMatricula + " DataSituacaoDaMatricula").From(OfertaProfessor.Schema).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement

            ' Nota: Condiçao não aplicavel a politécnico. Exemplo onde não funciona: Aluno em regime de apoio a NEE.
            ' exemplo: turma PC01( ofertaTurno09H- 13uPC) ; turma 10ENUMUC (oferatTurno 10H-14h) -> ofertaCurricular Tecnologias da informaçao e comunicacao;
            ' aluno numa turma e a frequentar a ofertaTurno na outra.


            ' MOTIVO:  O professor apresentou situação e contudo as faltas tem de ser lançadas na disciplina (no seu horeário) a pedido de direccao de turma.
            ' Aqui consideramos as Turmas, onde o professor está associado e a Disciplina. é indiferente haver mais que uma associação na secção no Àrea/Estabelecimentos/Turmas/Disciplinas/Seccções
            ' esta condição foi arquitectada para a sec n lecionada em mais que uma turma, por um professor. pode haver faltas lançadas para anterior que o aluno frequentou  
            ' Vamos assumir que em ES nao temos parte letiva lecionada em ofertas diferentes da mesma turma.  Em ES a Director de Turma não falta o que vai haver
            'outra condiçao de professor: estar sustituto do prof apresentou situação,   Regime Apoio a NEE; Também os casos de alunos ligados por naosei que serviço, estão sempre a entrar e sair do seu horário.
            sqlTexto += " WHERE " + OfertaProfessor.Columns.Fk_Professor & " = @IDProfessor"
            ' Class ids are written into the SQL text by BuildIN rather than passed as parameters.
            ' Professor, discipline and offer go through @IDProfessor, @IDDisciplina and
            ' @idOfertaTurno.
            sqlTexto += " AND " + Turma.Columns.Pk_Turma & " IN " & GLOBAL_.UtilService.BuildIN(DicsIDsTurmaEIdsOfertaTurno.Keys, "")
            sqlTexto += " AND " + MatrizCurricular.Columns.Fk_Disciplina & " = @IDDisciplina"


            '            2-       "Não frequenta" - Escola.
            '(SituacaoMatricula.Pk_SituacaoMatricula = 5)

            sqlTexto += " AND " + LinhaMatricula.Columns.Fk_SituacaoMatricula + " <> 5"

            '//  no final a consulta deve ser da ofertaTurno para onde o frame da aula está aberto. idOfertaTurno
            If idOfertaTurno <> 0 Then
                If Not aulasConjunta Then
                    'una sec 
                    sqlTexto += " AND " + OfertaTurno.Columns.Pk_OfertaTurno & " = @idOfertaTurno"
                Else

                    '//teste com frame aberto ofertaTurno 8 aulas conjuntas  MAT,  quando o documento é aberto com aulas conjuntas, há um hash table que começa com o ofertaTurno em foco, list.keys e 0 ?
                    '   o aluno que é dividido em secções fica da secçao 1 do 10-MAT
                    If Not DicsIDsTurmaEIdsOfertaTurno.ContainsValue(0) AndAlso DicsIDsTurmaEIdsOfertaTurno.Count <> 0 Then
                        ' This parenthesis is closed at the end of the next line, so the OR stays
                        ' inside this AND. If the two pieces are separated, the OR escapes the
                        ' teacher, class, discipline and situation filters. With aulasConjunta and
                        ' no class mapped to offer 0, a row passes if its offer is one of the
                        ' dictionary values or one of idsOfertaTurnoProfessor.
                        sqlTexto += " AND (" + OfertaTurno.Columns.Pk_OfertaTurno & " IN " & GLOBAL_.UtilService.BuildIN(DicsIDsTurmaEIdsOfertaTurno.Values, "")
                        'Sem horàrios simples e sem secções: professores os mais perniciosos.
                        sqlTexto += " OR " + OfertaTurno.Columns.Pk_OfertaTurno & " IN " & GLOBAL_.UtilService.BuildIN(idsOfertaTurnoProfessor, "") & ")"
                    End If
                End If

            End If

            ' Sorting by student alone puts every row of a student next to the others, which the
            ' duplicate skip in the loop depends on. The order among one student's rows is left to
            ' the database.
            sqlTexto += " ORDER BY " + Matricula.Columns.Fk_Aluno & " ASC"

            ' @idOfertaTurno is always supplied, even when no branch above refers to it.
            Dim result = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlTexto, SQL.Parameter(Of Integer)("IDProfessor", IDProfessor),
                              SQL.Parameter(Of Integer)("IDDisciplina", IDDisciplina), SQL.Parameter(Of Integer)("idOfertaTurno", idOfertaTurno))

            Dim idAluno As Integer = 0

            '// Optimizar performance
            Dim cacheIDAlunos = TalroZo.EnsinoBasico.UtilService.DaIdentAlunos(result.Distinct("IDAluno"))
            ' The ids passed here all come from the IDSituacao column, which is the key later used
            ' to read cacheSituacoes.
            Dim IDsMatriculas = result.Distinct("IDSituacao").Concat(result.Distinct("IDSituacao"))
            Dim cacheSituacoes = TalroZo.EnsinoBasico.UtilService.HashSituacao(IDsMatriculas.ToList)
            ' Keyed by enrolment id and limited to the day, discipline and hour window. The loop
            ' reads it with the indexer for every enrolment in the result.
            Dim cacheFaltas = faltasSrv.DaListaFaltasDia(result.Distinct("IDMatricula").ToList, DiaFalta, IDDisciplina, horainicio, horatermo)
            Dim utils As New TalroZo.GLOBAL_.UtilService

            For Each row As DataRow In result.Rows

                If idAluno = CInt(row("IDAluno")) Then 'skip current row if row is DUPLICADO (same id). senao temos faltas duplicadas
                    Continue For
                End If

                Dim identificacao As IdentAluno = cacheIDAlunos(CInt(row("IDAluno")))
                Dim situacao As SituacaoMatricula = cacheSituacoes(CInt(row("IDSituacao")))

                Dim nrIdade As Integer = 0
                ' garantir q já existe nascimento.
                If IsDate(identificacao.Nascimento) Then
                    ' Age is taken at the date built as 01-09 of the row's AnoLectivo, parsed by
                    ' CDate under the current culture, rather than at today as in
                    ' DaListaAlunosProfessorInicial. It therefore stays the same for the whole
                    ' school year.
                    nrIdade = utilSrv.CalculaIdade(identificacao.Nascimento.Date, CDate("01-09-" & CInt(row("AnoLectivo"))))
                End If

                Dim faltas = cacheFaltas(CInt(row("IDMatricula")))
                Dim pkTipoFalta As Integer = 0
                Dim PK_MatriculaFalta As Integer = 0
                Dim FK_MatrizModuloVocacional As Integer = 0

                ' Only the first absence returned for the day and time window is shown. With none,
                ' the DTO carries 0 for the absence key, the absence type and the vocational
                ' module.
                If faltas.Count > 0 Then

                    pkTipoFalta = faltas.First.FK_TipoFalta
                    PK_MatriculaFalta = faltas.First.PK_MatriculaFalta
                    FK_MatrizModuloVocacional = faltas.First.FK_MatrizModuloVocacional

                End If

                '// este num ordem não vem de falta por outros podem ter faltado á AE e inclusive UMA turma com varias ofertaTurno.
                Dim numOrdem As Integer = utils.TryGetValue(Of Integer)(row.Item("NumeroOrdem"), 0)

                Dim idTurmaNaMatricula As Integer = CInt(row("TurmaNaMatricula"))
                Dim idMatricula As Integer = CInt(row("IDMatricula"))

                'Por enquanto o preRequisito é que a MatriculaSecundarioExtra contenha valores, quando o estudante nao pertence a mesma turma da matricula.
                If Not pkTurma = idTurmaNaMatricula Then
                    Dim matSecExt = DB.Select().From(MatriculaSecundarioExtra.Schema).
                    Where(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).And(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(idMatricula).ExecuteSingle(Of MatriculaSecundarioExtra)()
                    If matSecExt IsNot Nothing Then
                        numOrdem = matSecExt.Numeracao
                    End If

                End If

                ' The situation abbreviation fills two DTO fields. A null DataSituacaoDaMatricula
                ' becomes 1900-01-01.
                listaRet.Add(New DTOFaltasAlunoAula(PK_MatriculaFalta, CInt(row("IDMatricula")), pkTipoFalta, DiaFalta, IDDisciplina, CInt(row("IDLinhaMatricula")), numOrdem,
                                                    CInt(row("IDAluno")), identificacao.Nome, nrIdade, situacao.Abreviatura, identificacao.NumeroProcesso,
                                                    CInt(row("Pk_Turma")), CInt(row("IDSituacao")), situacao.Abreviatura, MilaLia.Core.Extensions.Data.DataRows.Try(Of DateTime)(row, "DataSituacaoDaMatricula", New DateTime(1900, 1, 1)), horainicio, horatermo,
                                                    FK_MatrizModuloVocacional))

                ' idAluno is updated only after the row is added, unlike
                ' DaListaAlunosProfessorInicial. A Continue For added between the skip check and
                ' this line would leave it unchanged, and the next row of the same student would
                ' not be skipped.
                idAluno = CInt(row("IDAluno"))
            Next

            Return listaRet

        End Function


#End Region

#Region "Notas/Sintese de Avaliação"
        ''' <summary>
        ''' Devolve a lista de Areas/SubAreas, pela linha de matricula nota que é enviada por parâmetro, com as respectivas sínteses de avaliação
        ''' </summary>
        ''' <param name="pkLinhaMatriculaNota"></param>
        ''' <param name="periodo"></param>
        ''' <param name="anoLectivo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DaListaParametrosDominiosAvaliacaoSinteses(pkLinhaMatriculaNota As Integer, periodo As Integer, anoLectivo As Integer, idAno As Integer) As List(Of DTOSintesesParametrosDominiosAvaliacao)

            Dim listaPaisRet As New List(Of DTOParametroCurriculoDisciplina)
            Dim listaRet As New List(Of DTOSintesesParametrosDominiosAvaliacao)

            Dim utilSrv = New GLOBAL_.UtilService
            Dim servicoMatricula = New EnsinoBasico.MatriculaService

            '// Obter o grupo de disciplinas e o tipo de disciplina da linhaMatriculaNota
            Dim idMatrizCurricular As Integer = servicoMatricula.DaIDMatrizCurricularPelaLinhaMatriculaNota(pkLinhaMatriculaNota)

            Dim mtzCurr As New MatrizCurricular(idMatrizCurricular)
            ' Fk_TipoDisciplina from this correspondence, together with the discipline and option
            ' group of the curricular matrix, selects which domains and parameters apply.
            Dim correspondencia As New CorrespondenciaTipoDisciplinasSecundario(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, idMatrizCurricular)

            Dim areasDisciplina = DaListaDominiosDisciplina(anoLectivo, mtzCurr.Fk_Disciplina, mtzCurr.Fk_GrupoOpcaoDisciplinar, correspondencia.Fk_TipoDisciplina, idAno)
            ' These domain ids limit both the domain grades and the parameters below. Domains with
            ' no available parameter for idAno are never listed, so their grades are not loaded.
            Dim pks As List(Of Integer) = areasDisciplina.Select(Function(x) x.Pk_AreaParametroCurriculoDisciplina).ToList

            Dim tabelaDominiosNotas As DataTable = DB.Select(ProfessorSintesesDominiosAvaliacao.Columns.Pk_ProfessorSinteseDominioAvaliacao + " AS PK", ProfessorSintesesDominiosAvaliacao.Columns.NotaDescricao + " Avaliacao",
                ProfessorSintesesDominiosAvaliacao.Columns.Nota + " Valor", ProfessorSintesesDominiosAvaliacao.Columns.NotaPositiva + " Positiva", ProfessorSintesesDominiosAvaliacao.Columns.Sintese + " AS Sintese",
                ProfessorSintesesDominiosAvaliacao.Columns.Fk_AreaParametroCurriculoDisciplina + " AS Fk_Area").From(ProfessorSintesesDominiosAvaliacao.Schema).
                Where(ProfessorSintesesDominiosAvaliacao.Columns.Fk_LinhaMatriculaNota).IsEqualTo(pkLinhaMatriculaNota).
                And(ProfessorSintesesDominiosAvaliacao.Columns.Periodo).IsEqualTo(periodo).And(ProfessorSintesesDominiosAvaliacao.Columns.Fk_AreaParametroCurriculoDisciplina).In(pks).
                And(ProfessorSintesesDominiosAvaliacao.Columns.AppItem).IsEqualTo(AppItem.Secundario).ExecuteDataSet.Tables(0)

            '// Obter os parametros para uma disciplina/curso/tipoDisciplina....# Usado em matrizCurricularCorrespondenciaTipoDisciplina
            Dim tabelaParametros As DataTable = DB.Select(ParametroSecundario.Columns.Pk_ParametroSecundario, ParametroSecundario.Columns.Fk_AreaParametro, ParametroSecundario.Columns.Parametro,
                ParametroSecundario.Columns.Ordem).From(ParametroSecundario.Schema).InnerJoin(ParametroSecundarioAnoEscolar.Fk_ParametroColumn, ParametroSecundario.Pk_ParametroSecundarioColumn).
                Where(ParametroSecundario.Columns.Fk_Disciplina).IsEqualTo(mtzCurr.Fk_Disciplina).And(ParametroSecundario.Columns.Fk_GrupoOpcaoDisciplinar).
                IsEqualTo(mtzCurr.Fk_GrupoOpcaoDisciplinar).And(ParametroSecundario.Columns.Fk_TipoDisciplina).IsEqualTo(correspondencia.Fk_TipoDisciplina).And(ParametroSecundario.Columns.Fk_AreaParametro).In(pks).
                And(ParametroSecundario.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(ParametroSecundarioAnoEscolar.Columns.Fk_AnoEscolar).IsEqualTo(idAno).And(ParametroSecundarioAnoEscolar.Columns.Disponivel).IsNotEqualTo(0).
            OrderAsc(ParametroSecundario.Columns.Ordem).ExecuteDataSet.Tables(0)

            '// Carrega as notas/síntese
            Dim TabelaNotas As DataTable = DB.Select(ProfessorSintesesAvaliacao.Columns.Pk_ProfessorSinteseAvaliacao + " AS " & "PK",
           ProfessorSintesesAvaliacao.Columns.NotaDescricao + " Avaliacao",
           ProfessorSintesesAvaliacao.Columns.Nota + " Valor",
           ProfessorSintesesAvaliacao.Columns.NotaPositiva + " Positiva",
           ProfessorSintesesAvaliacao.Columns.Sintese + " AS " & "Sintese",
           ProfessorSintesesAvaliacao.Columns.Fk_ParametroCurriculoDisciplina + " AS FK_Parametro").
           From(ProfessorSintesesAvaliacao.Schema).
           Where(ProfessorSintesesAvaliacao.Columns.Fk_LinhaMatriculaNota).IsEqualTo(pkLinhaMatriculaNota).
           And(ProfessorSintesesAvaliacao.Columns.Periodo).IsEqualTo(periodo).And(ProfessorSintesesAvaliacao.Columns.Fk_ParametroCurriculoDisciplina).
               In(tabelaParametros.Distinct(ParametroSecundario.Columns.Pk_ParametroSecundario)).And(ProfessorSintesesAvaliacao.Columns.AppItem).IsEqualTo(AppItem.Secundario).OrderDesc(ProfessorSintesesAvaliacao.Columns.NotaDescricao).
           ExecuteDataSet.Tables(0)

            ' Output is one flat list. Each domain gives a header row (flag True, order 0),
            ' followed by its parameter rows (flag False, label prefixed with "  » ", order from
            ' Ordem). Domains follow DaListaDominiosDisciplina, sorted by OrdemArea.
            For Each area In areasDisciplina

                Dim pkNota As Integer = 0
                Dim descricaoNota As String = ""
                Dim valorNota As String = ""
                Dim positiva As Boolean = False
                Dim sintese As String = ""

                ' Only the first domain grade found for the area is used. Without one, the header
                ' keeps 0, empty strings and False.
                Dim nota = tabelaDominiosNotas.Select("Fk_Area = " & area.Pk_AreaParametroCurriculoDisciplina)
                If nota.Length > 0 Then
                    descricaoNota = MilaLia.Core.Extensions.Data.DataRows.Try(nota(0), "Avaliacao")
                    valorNota = MilaLia.Core.Extensions.Data.DataRows.Try(nota(0), "Valor")
                    positiva = MilaLia.Core.Extensions.Data.DataRows.Try(Of Boolean)(nota(0), "Positiva", False)
                    sintese = MilaLia.Core.Extensions.Data.DataRows.Try(nota(0), "Sintese")
                    pkNota = MilaLia.Core.Extensions.Data.DataRows.Try(nota(0), "PK", 0)
                End If

                ' An empty area description is shown as "Sem Domínio", while the raw description
                ' is still passed in its own field. The blank area that
                ' HashAreaParametroCurriculoDisciplina adds under key 0 arrives here that way.
                Dim descricao As String = If(area.DescricaoArea = "", "Sem Domínio", area.DescricaoArea)
                Dim elmt As New DTOSintesesParametrosDominiosAvaliacao(pkNota, pkLinhaMatriculaNota, area.Pk_AreaParametroCurriculoDisciplina, descricao, descricaoNota, True,
                                                                  area.DescricaoArea, valorNota, positiva, descricaoNota, 0)
                elmt.Sintese = sintese
                listaRet.Add(elmt)

                '// Iterar por parametros da area

                Dim pars As DataRow() = tabelaParametros.Select(ParametroSecundario.Columns.Fk_AreaParametro & " = " & area.Pk_AreaParametroCurriculoDisciplina)
                For Each param As DataRow In pars
                    '//Obter a nota do parametro, da mesma forma que foi feito para as areas e subareas, usando a tabela carregada para o efeito
                    Dim pkNotaParam As Integer = 0
                    Dim descricaoNotaParam As String = ""
                    Dim valorNotaParam As String = ""
                    Dim positivaParam As Boolean = False
                    Dim sinteseParam As String = ""

                    ' TabelaNotas is ordered by NotaDescricao descending. When a parameter has
                    ' several grades for this line and period, the one kept is the first in that
                    ' order.
                    Dim notas = TabelaNotas.Select("FK_Parametro = " & CInt(param.Item(ParametroSecundario.Columns.Pk_ParametroSecundario)))
                    If notas.Length > 0 Then
                        pkNotaParam = utilSrv.TryGetValue(Of Integer)(notas(0).Item("PK"), 0)
                        descricaoNotaParam = MilaLia.Core.Extensions.Data.DataRows.Try(notas(0), "Avaliacao")
                        valorNotaParam = MilaLia.Core.Extensions.Data.DataRows.Try(notas(0), "Valor")
                        positivaParam = MilaLia.Core.Extensions.Data.DataRows.Try(Of Boolean)(notas(0), "Positiva", False)
                        sinteseParam = MilaLia.Core.Extensions.Data.DataRows.Try(notas(0), "Sintese")
                    End If

                    Dim parRet As New DTOSintesesParametrosDominiosAvaliacao(pkNotaParam, pkLinhaMatriculaNota, MilaLia.Core.Extensions.Data.DataRows.Try(param, ParametroSecundario.Columns.Pk_ParametroSecundario, 0), "  » " & MilaLia.Core.Extensions.Data.DataRows.Try(param, ParametroSecundario.Columns.Parametro),
                                                         descricaoNotaParam, False, area.DescricaoArea, valorNotaParam, positivaParam, descricaoNota, MilaLia.Core.Extensions.Data.DataRows.Try(param, ParametroSecundario.Columns.Ordem, 0))
                    parRet.Sintese = sinteseParam
                    listaRet.Add(parRet)

                Next

            Next

            Return listaRet

        End Function
        ''' <summary>
        ''' Devolve a lista de Areas/SubAreas, pela linha de matricula nota que é enviada por parâmetro, com as respectivas sínteses de avaliação
        ''' </summary>
        ''' <param name="pkLinhaMatriculaNotaInt"></param>
        ''' <param name="periodo"></param>
        ''' <param name="anoLectivo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DaListaParametrosDominiosAvaliacaoSintesesIntercalares(pkLinhaMatriculaNotaInt As Integer, periodo As Integer, anoLectivo As Integer, idAno As Integer) As List(Of DTOSintesesParametrosDominiosAvaliacao)

            ' Same process as DaListaParametrosDominiosAvaliacaoSinteses, but it reads the interim
            ' tables keyed by Fk_LinhaMatriculaNotasIntercalares. Changes to one usually need the
            ' same change in the other.
            Dim listaPaisRet As New List(Of DTOParametroCurriculoDisciplina)
            Dim listaRet As New List(Of DTOSintesesParametrosDominiosAvaliacao)

            Dim utilSrv = New GLOBAL_.UtilService
            Dim servicoMatricula = New EnsinoBasico.MatriculaService

            '// Obter o grupo de disciplinas e o tipo de disciplina da linhaMatriculaNota
            Dim idMatrizCurricular As Integer = servicoMatricula.DaIDMatrizCurricularPelaLinhaMatriculaNotaIntercalar(pkLinhaMatriculaNotaInt)

            Dim mtzCurr As New MatrizCurricular(idMatrizCurricular)
            Dim correspondencia As New CorrespondenciaTipoDisciplinasSecundario(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, idMatrizCurricular)

            Dim areasDisciplina = DaListaDominiosDisciplina(anoLectivo, mtzCurr.Fk_Disciplina, mtzCurr.Fk_GrupoOpcaoDisciplinar, correspondencia.Fk_TipoDisciplina, idAno)
            Dim pks As List(Of Integer) = areasDisciplina.Select(Function(x) x.Pk_AreaParametroCurriculoDisciplina).ToList

            Dim tabelaDominiosNotas As DataTable = DB.Select(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Pk_ProfessorSinteseDominioAvaliacaoIntercalar + " AS PK", ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.NotaDescricao + " AS Avaliacao",
                ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Nota + " AS Valor", ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.NotaPositiva + " AS Positiva", ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Sintese + " AS Sintese",
                ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Fk_AreaParametroCurriculoDisciplina + " AS Fk_Area").From(ProfessorSintesesDominiosAvaliacaoIntercalar.Schema).
                Where(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Fk_LinhaMatriculaNotasIntercalares).IsEqualTo(pkLinhaMatriculaNotaInt).
                And(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Periodo).IsEqualTo(periodo).And(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Fk_AreaParametroCurriculoDisciplina).In(pks).
                And(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.AppItem).IsEqualTo(AppItem.Secundario).ExecuteDataSet.Tables(0)

            '// Obter os parametros para uma disciplina/curso/tipoDisciplina....# Usado em matrizCurricularCorrespondenciaTipoDisciplina
            Dim tabelaParametros As DataTable = DB.Select(ParametroSecundario.Columns.Pk_ParametroSecundario, ParametroSecundario.Columns.Fk_AreaParametro, ParametroSecundario.Columns.Parametro,
                ParametroSecundario.Columns.Ordem).From(ParametroSecundario.Schema).InnerJoin(ParametroSecundarioAnoEscolar.Fk_ParametroColumn, ParametroSecundario.Pk_ParametroSecundarioColumn).
                Where(ParametroSecundario.Columns.Fk_Disciplina).IsEqualTo(mtzCurr.Fk_Disciplina).And(ParametroSecundario.Columns.Fk_GrupoOpcaoDisciplinar).
                IsEqualTo(mtzCurr.Fk_GrupoOpcaoDisciplinar).And(ParametroSecundario.Columns.Fk_TipoDisciplina).IsEqualTo(correspondencia.Fk_TipoDisciplina).And(ParametroSecundario.Columns.Fk_AreaParametro).In(pks).
                And(ParametroSecundario.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(ParametroSecundarioAnoEscolar.Columns.Fk_AnoEscolar).IsEqualTo(idAno).And(ParametroSecundarioAnoEscolar.Columns.Disponivel).IsNotEqualTo(0).
            OrderAsc(ParametroSecundario.Columns.Ordem).ExecuteDataSet.Tables(0)

            '// Carrega as notas/síntese
            Dim TabelaNotas As DataTable = DB.Select(ProfessorSintesesAvaliacaoIntercalar.Columns.Pk_ProfessorSinteseAvaliacaoIntercalar + " AS " & "PK",
           ProfessorSintesesAvaliacaoIntercalar.Columns.NotaDescricao + " AS " & "Avaliacao",
           ProfessorSintesesAvaliacaoIntercalar.Columns.Nota + " AS " & "Valor",
           ProfessorSintesesAvaliacaoIntercalar.Columns.NotaPositiva + " AS " & "Positiva",
           ProfessorSintesesAvaliacaoIntercalar.Columns.Sintese + " AS Sintese",
           ProfessorSintesesAvaliacaoIntercalar.Columns.Fk_ParametroCurriculoDisciplina + " AS FK_Parametro").
           From(ProfessorSintesesAvaliacaoIntercalar.Schema).
           Where(ProfessorSintesesAvaliacaoIntercalar.Columns.Fk_LinhaMatriculaNotasIntercalares).IsEqualTo(pkLinhaMatriculaNotaInt).
           And(ProfessorSintesesAvaliacaoIntercalar.Columns.Periodo).IsEqualTo(periodo).And(ProfessorSintesesAvaliacaoIntercalar.Columns.Fk_ParametroCurriculoDisciplina).
               In(tabelaParametros.Distinct(ParametroSecundario.Columns.Pk_ParametroSecundario)).And(ProfessorSintesesAvaliacaoIntercalar.Columns.AppItem).IsEqualTo(AppItem.Secundario).OrderDesc(ProfessorSintesesAvaliacaoIntercalar.Columns.NotaDescricao).
           ExecuteDataSet.Tables(0)

            For Each area In areasDisciplina

                Dim pkNota As Integer = 0
                Dim descricaoNota As String = ""
                Dim valorNota As String = ""
                Dim positiva As Boolean = False
                Dim sintese As String = ""

                Dim nota = tabelaDominiosNotas.Select("Fk_Area = " & area.Pk_AreaParametroCurriculoDisciplina)
                If nota.Length > 0 Then
                    descricaoNota = MilaLia.Core.Extensions.Data.DataRows.Try(nota(0), "Avaliacao")
                    valorNota = MilaLia.Core.Extensions.Data.DataRows.Try(nota(0), "Valor")
                    positiva = MilaLia.Core.Extensions.Data.DataRows.Try(Of Boolean)(nota(0), "Positiva", False)
                    sintese = MilaLia.Core.Extensions.Data.DataRows.Try(nota(0), "Sintese")
                    pkNota = MilaLia.Core.Extensions.Data.DataRows.Try(nota(0), "PK", 0)
                End If

                Dim descricao As String = If(area.DescricaoArea = "", "Sem Domínio", area.DescricaoArea)
                Dim elmt As New DTOSintesesParametrosDominiosAvaliacao(pkNota, pkLinhaMatriculaNotaInt, area.Pk_AreaParametroCurriculoDisciplina, descricao, descricaoNota,
                                                                        True, area.DescricaoArea, valorNota, positiva, descricaoNota, 0)
                elmt.Sintese = sintese
                listaRet.Add(elmt)

                '// Iterar por parametros da area

                Dim pars As DataRow() = tabelaParametros.Select(ParametroSecundario.Columns.Fk_AreaParametro & " = " & area.Pk_AreaParametroCurriculoDisciplina)
                For Each param As DataRow In pars
                    '//Obter a nota do parametro, da mesma forma que foi feito para as areas e subareas, usando a tabela carregada para o efeito
                    Dim pkNotaParam As Integer = 0
                    Dim descricaoNotaParam As String = ""
                    Dim valorNotaParam As String = ""
                    Dim positivaParam As Boolean = False
                    Dim sinteseParam As String = ""

                    Dim notas = TabelaNotas.Select("FK_Parametro = " & CInt(param.Item(ParametroSecundario.Columns.Pk_ParametroSecundario)))
                    If notas.Length > 0 Then
                        pkNotaParam = utilSrv.TryGetValue(Of Integer)(notas(0).Item("PK"), 0)
                        descricaoNotaParam = MilaLia.Core.Extensions.Data.DataRows.Try(notas(0), "Avaliacao")
                        valorNotaParam = MilaLia.Core.Extensions.Data.DataRows.Try(notas(0), "Valor")
                        positivaParam = MilaLia.Core.Extensions.Data.DataRows.Try(Of Boolean)(notas(0), "Positiva", False)
                        sinteseParam = MilaLia.Core.Extensions.Data.DataRows.Try(notas(0), "Sintese")
                    End If

                    Dim parRet As New DTOSintesesParametrosDominiosAvaliacao(pkNotaParam, pkLinhaMatriculaNotaInt, MilaLia.Core.Extensions.Data.DataRows.Try(param, ParametroSecundario.Columns.Pk_ParametroSecundario, 0), "  » " & MilaLia.Core.Extensions.Data.DataRows.Try(param, ParametroSecundario.Columns.Parametro),
                                                         descricaoNotaParam, False, area.DescricaoArea, valorNotaParam, positivaParam, descricaoNota, MilaLia.Core.Extensions.Data.DataRows.Try(param, ParametroSecundario.Columns.Ordem, 0))
                    parRet.Sintese = sinteseParam
                    listaRet.Add(parRet)

                Next

            Next

            Return listaRet

        End Function
#End Region

#Region "Relatorio Secundário"

        ''' <summary>
        ''' Returns one entry per domain that has at least one parameter available (Disponivel
        ''' &lt;&gt; 0) for this school year, discipline, option group, subject type and idAno.
        ''' </summary>
        Public Function DaListaDominiosDisciplina(anoLectivo As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer, idAno As Integer) As List(Of DTOAreasParametrosCurriculos)

            Dim listaRet As New List(Of DTOAreasParametrosCurriculos)

            '// Primeiro obtemos as areas/subareas para aquele curso/disciplina/Tipo. Veremos se avançamos para a obtençao de parâmetros
            Dim tabelaDominios As DataTable = DB.Select(New SubSonic.Aggregate(ParametroSecundario.Fk_AreaParametroColumn, "Fk_AreaParametroCurriculoDisciplina", SubSonic.AggregateFunction.GroupBy)).
                From(ParametroSecundario.Schema).InnerJoin(ParametroSecundarioAnoEscolar.Fk_ParametroColumn, ParametroSecundario.Pk_ParametroSecundarioColumn).
                Where(ParametroSecundario.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).
                And(ParametroSecundario.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(idGrupo).
                And(ParametroSecundario.Columns.Fk_TipoDisciplina).IsEqualTo(idTipo).And(ParametroSecundario.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                And(ParametroSecundarioAnoEscolar.Columns.Fk_AnoEscolar).IsEqualTo(idAno).And(ParametroSecundarioAnoEscolar.Columns.Disponivel).IsNotEqualTo(0).
               OrderAsc(ParametroSecundario.Columns.Fk_AreaParametro).ExecuteDataSet.Tables(0)

            '// A tabela retornada tem estrutura da ParametroCurriculoDisciplina,logo entendo que posso usar esta hash table.
            Dim hashAreas As Dictionary(Of Integer, AreaParametroCurriculoDisciplina) = HashAreaParametroCurriculoDisciplina(tabelaDominios.Distinct(Of Integer)("Fk_AreaParametroCurriculoDisciplina").ToList)

            For Each row As DataRow In tabelaDominios.Rows
                Dim descricaoArea As String = ""
                Dim codigoArea As String = ""
                Dim abreviaturaArea As String = ""
                Dim nivelEnsino As Integer = 0
                Dim anoLectivoAreaParametro As Integer = 0
                Dim ordemArea As Integer = 0
                Dim idParam As Integer = CInt(row("FK_AreaParametroCurriculoDisciplina"))
                ' An id with no AreaParametroCurriculoDisciplina row keeps empty strings and
                ' zeros. Id 0 is always found, as the blank entry added by
                ' HashAreaParametroCurriculoDisciplina.
                If hashAreas.ContainsKey(idParam) Then
                    With hashAreas(idParam)
                        descricaoArea = .DescricaoArea
                        codigoArea = .Codigo
                        abreviaturaArea = .AbreviaturaArea
                        nivelEnsino = .Fk_NivelEnsino
                        anoLectivoAreaParametro = .AnoLectivoAreaParametro
                        ordemArea = .OrdemArea
                    End With
                End If

                listaRet.Add(New DTOAreasParametrosCurriculos().NewDTO(idParam, codigoArea, abreviaturaArea, descricaoArea, nivelEnsino, anoLectivoAreaParametro, ordemArea, AppItem.Secundario))

            Next
            ' OrderBy is stable, so domains with equal OrdemArea keep the ascending
            ' Fk_AreaParametro order from the query. For example, areas 7 and 3, both with order
            ' 1, come out 3 then 7.
            Return listaRet.OrderBy(Function(x) x.OrdemArea).ToList


        End Function

        ''' <summary>
        ''' Builds a lookup from area id to area row for the given ids. Ids not found in the table
        ''' are absent, except 0.
        ''' </summary>
        Public Shared Function HashAreaParametroCurriculoDisciplina(pks As List(Of Integer)) As Dictionary(Of Integer, AreaParametroCurriculoDisciplina)
            Dim tabela As AreaParametroCurriculoDisciplinaCollection = DB.Select().From(AreaParametroCurriculoDisciplina.Schema).
                Where(AreaParametroCurriculoDisciplina.Columns.Pk_AreaParametroCurriculoDisciplina).In(pks).
                ExecuteAsCollection(Of AreaParametroCurriculoDisciplinaCollection)
            Dim hash As Dictionary(Of Integer, AreaParametroCurriculoDisciplina) = tabela.ToDictionary(Function(x) x.Pk_AreaParametroCurriculoDisciplina)

            ' Key 0 always maps to a blank area, so parameters with no domain can be looked up
            ' without a missing-key error. This replaces any loaded row whose key is 0.
            hash(0) = New AreaParametroCurriculoDisciplina

            Return hash

        End Function

        ''' <summary>
        ''' Builds the term report rows: one per (note line, parameter) with the parameter grade and
        ''' its domain grade. The order is the order of the given note lines, then OrdemArea, then
        ''' Ordem.
        ''' </summary>
        Public Function DaListaParametrosParaRelatoriosSecundario(pksLinhasMatriculaNotas As List(Of Integer), periodo As Integer) As List(Of DTOParametroCurriculoDisciplinaAvaliacao)

            '// a ordenação destes selects é muito importante,. terá efeito na ordenação da grelha!!!!!!!!!

            '// obtem no objecto ParametroSecundario 
            '// Carregar Avaliações atribuídas - com a ordem por AreaParametroCurriculoDisciplina.OrdemArea, ParametroSecundario.Ordem                                    
            Dim tabelaNotas As DataTable = DB.Select(Group(AreaParametroCurriculoDisciplina.CodigoColumn, "Codigo"), Group(ProfessorSintesesAvaliacao.Fk_LinhaMatriculaNotaColumn, "Fk_LinhaMatriculaNota"), Group(AreaParametroCurriculoDisciplina.DescricaoAreaColumn, "DescricaoArea"),
                                                     Group(ProfessorSintesesAvaliacao.NotaDescricaoColumn, "Descricao"), Group(ProfessorSintesesAvaliacao.NotaColumn, "Valor"),
                                                     Group(ParametroSecundario.ParametroColumn, "Parametro"), Group(ParametroSecundario.Pk_ParametroSecundarioColumn, "Pk_ParametroCurriculoDisciplina"),
                                                     Group(AreaParametroCurriculoDisciplina.Pk_AreaParametroCurriculoDisciplinaColumn, "PK_Area"), Group(ParametroSecundario.OrdemColumn, "Ordem"), Group(AreaParametroCurriculoDisciplina.OrdemAreaColumn, "")).
                From(ProfessorSintesesAvaliacao.Schema).InnerJoin(ParametroSecundario.Pk_ParametroSecundarioColumn, ProfessorSintesesAvaliacao.Fk_ParametroCurriculoDisciplinaColumn).
                LeftOuterJoin(AreaParametroCurriculoDisciplina.Pk_AreaParametroCurriculoDisciplinaColumn, ParametroSecundario.Fk_AreaParametroColumn).
                Where(ProfessorSintesesAvaliacao.Columns.Periodo).IsEqualTo(periodo).
                And(ProfessorSintesesAvaliacao.Columns.Fk_LinhaMatriculaNota).In(pksLinhasMatriculaNotas).
                OrderAsc(AreaParametroCurriculoDisciplina.Columns.OrdemArea, ParametroSecundario.Columns.Ordem).ExecuteDataSet.Tables(0)

            '// obtem no objecto ProfessorSintesesDominiosAvaliacao
            Dim tabelaDominiosNotas As DataTable = DB.Select(Group(ProfessorSintesesDominiosAvaliacao.Fk_AreaParametroCurriculoDisciplinaColumn, "FK_Area"), Group(ProfessorSintesesDominiosAvaliacao.NotaDescricaoColumn, "Nota"),
                 Group(ProfessorSintesesDominiosAvaliacao.Fk_LinhaMatriculaNotaColumn, "FK_LinhaMatriculaNota")).From(ProfessorSintesesDominiosAvaliacao.Schema).
                 Where(ProfessorSintesesDominiosAvaliacao.Columns.Fk_LinhaMatriculaNota).In(pksLinhasMatriculaNotas).
                 And(ProfessorSintesesDominiosAvaliacao.Columns.Periodo).IsEqualTo(periodo).And(ProfessorSintesesDominiosAvaliacao.Columns.AppItem).IsEqualTo(AppItem.Secundario).
                 ExecuteDataSet.Tables(0)

            Dim detectorDuplicadoFK_LinhaMatNota As New Dictionary(Of Integer, List(Of Integer))
            Dim listaRet As New List(Of DTOParametroCurriculoDisciplinaAvaliacao)

            ' Output is grouped by note line in the order of the caller's list. If an id appears
            ' twice, the second pass finds every parameter already recorded and adds nothing.
            For Each pks As Integer In pksLinhasMatriculaNotas

                For Each row As DataRow In tabelaNotas.Select("Fk_LinhaMatriculaNota = " & pks)

                    Dim paramID As Integer = CInt(row("Pk_ParametroCurriculoDisciplina"))

                    ' Grouping includes the grade columns, so a parameter with two different
                    ' grades on one line gives two rows. Only the first in OrdemArea/Ordem order
                    ' is kept; for example, rows "Bom" and "14" for parameter 9 yield only the
                    ' first.
                    If detectorDuplicadoFK_LinhaMatNota.ContainsKey(pks) Then
                        'duplicatedParam contains FK_LinhaMatNota
                        If detectorDuplicadoFK_LinhaMatNota(pks).Contains(paramID) Then
                            'skip current row if duplictedParam conatins a row in this FK_LinhaMatNota
                            Continue For
                        Else
                            detectorDuplicadoFK_LinhaMatNota(pks).Add(paramID)
                        End If
                    Else
                        detectorDuplicadoFK_LinhaMatNota(pks) = {paramID}.ToList
                    End If

                    Dim descricaoAvaliacao = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, "Descricao", "")
                    Dim valorAvaliacao = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, "Valor", "")
                    ' When the description is blank or only spaces, the numeric value is shown
                    ' instead. For example, Descricao "  " and Valor "14" gives "14".
                    Dim avaliacao As String = If(Trim(descricaoAvaliacao) = "", valorAvaliacao, descricaoAvaliacao)
                    ' The area comes from an outer join, so a parameter without an area gives 0
                    ' here. The domain lookup then searches FK_Area = 0.
                    Dim areaReferencia As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(row, "PK_Area", 0)

                    Dim sinteseDominioAvaliacao As String = ""
                    ' Only the first domain grade found for the area and line is used.
                    Dim filtroDominio = tabelaDominiosNotas.Select("FK_Area = " & areaReferencia & " AND FK_LinhaMatriculaNota = " & pks)
                    If filtroDominio.Length > 0 Then
                        sinteseDominioAvaliacao = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(filtroDominio(0), "Nota", "")
                    End If
                    ' "--" is treated as no grade and printed blank, after trimming. For example,
                    ' " -- " becomes "".
                    If sinteseDominioAvaliacao.Trim = "--" Then
                        sinteseDominioAvaliacao = ""
                    End If

                    If avaliacao.Trim = "--" Then
                        avaliacao = ""
                    End If

                    listaRet.Add(New DTOParametroCurriculoDisciplinaAvaliacao(pks, MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, "DescricaoArea", ""),
                                                                              MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, "Parametro", ""),
                                                                              avaliacao, sinteseDominioAvaliacao))

                Next
            Next

            Return listaRet

        End Function

        ''' <summary>
        ''' Same row building as DaListaParametrosParaRelatoriosSecundario, but it reads the interim
        ''' tables. The grades are also limited to parameters linked to idAno and to
        ''' AppItem.Secundario.
        ''' </summary>
        Public Function DaListaParametrosIntercalaresParaRelatoriosSecundario(pksLinhasMatriculaNotas As List(Of Integer), periodo As Integer, idAno As Integer) As List(Of DTOParametroCurriculoDisciplinaAvaliacao)

            '// a ordenação destes selects é muito importante,. terá efeito na ordenação da grelha!!!!!!!!!

            '// obtem no objecto ParametroSecundario 
            '// Carregar Avaliações atribuídas - com a ordem por AreaParametroCurriculoDisciplina.OrdemArea, ParametroSecundario.Ordem                                    
            Dim tabelaNotas As DataTable = DB.Select(Group(ProfessorSintesesAvaliacaoIntercalar.Fk_LinhaMatriculaNotasIntercalaresColumn, "Fk_LinhaMatriculaNota"), Group(AreaParametroCurriculoDisciplina.DescricaoAreaColumn, "DescricaoArea"),
                                                     Group(ProfessorSintesesAvaliacaoIntercalar.NotaDescricaoColumn, "Descricao"), Group(ProfessorSintesesAvaliacaoIntercalar.NotaColumn, "Valor"),
                                                     Group(ParametroSecundario.ParametroColumn, "Parametro"), Group(ParametroSecundario.Pk_ParametroSecundarioColumn, "Pk_ParametroCurriculoDisciplina"),
                                                     Group(AreaParametroCurriculoDisciplina.Pk_AreaParametroCurriculoDisciplinaColumn, "PK_Area"), Group(ParametroSecundario.OrdemColumn, ""), Group(AreaParametroCurriculoDisciplina.OrdemAreaColumn, "")).
                From(ProfessorSintesesAvaliacaoIntercalar.Schema).
                InnerJoin(ParametroSecundario.Pk_ParametroSecundarioColumn, ProfessorSintesesAvaliacaoIntercalar.Fk_ParametroCurriculoDisciplinaColumn).
                InnerJoin(ParametroSecundarioAnoEscolar.Fk_ParametroColumn, ParametroSecundario.Pk_ParametroSecundarioColumn).
                LeftOuterJoin(AreaParametroCurriculoDisciplina.Pk_AreaParametroCurriculoDisciplinaColumn, ParametroSecundario.Fk_AreaParametroColumn).
                Where(ProfessorSintesesAvaliacaoIntercalar.Columns.Periodo).IsEqualTo(periodo).
                And(ProfessorSintesesAvaliacaoIntercalar.Columns.Fk_LinhaMatriculaNotasIntercalares).In(pksLinhasMatriculaNotas).
                And(ParametroSecundarioAnoEscolar.Columns.Fk_AnoEscolar).IsEqualTo(idAno).
                And(ProfessorSintesesAvaliacaoIntercalar.Columns.AppItem).IsEqualTo(AppItem.Secundario).
                OrderAsc(AreaParametroCurriculoDisciplina.Columns.OrdemArea, ParametroSecundario.Columns.Ordem).ExecuteDataSet.Tables(0)
            '// obtem no objecto ProfessorSintesesDominiosAvaliacao
            Dim tabelaDominiosNotas As DataTable = DB.Select(Group(ProfessorSintesesDominiosAvaliacaoIntercalar.Fk_AreaParametroCurriculoDisciplinaColumn, "FK_Area"), Group(ProfessorSintesesDominiosAvaliacaoIntercalar.NotaDescricaoColumn, "Nota"),
                 Group(ProfessorSintesesDominiosAvaliacaoIntercalar.Fk_LinhaMatriculaNotasIntercalaresColumn, "FK_LinhaMatriculaNota")).From(ProfessorSintesesDominiosAvaliacaoIntercalar.Schema).
                 Where(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Fk_LinhaMatriculaNotasIntercalares).In(pksLinhasMatriculaNotas).
                 And(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Periodo).IsEqualTo(periodo).And(ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.AppItem).IsEqualTo(AppItem.Secundario).
                 ExecuteDataSet.Tables(0)

            Dim detectorDuplicadoFK_LinhaMatNota As New Dictionary(Of Integer, List(Of Integer))
            Dim listaRet As New List(Of DTOParametroCurriculoDisciplinaAvaliacao)

            For Each pks As Integer In pksLinhasMatriculaNotas

                For Each row As DataRow In tabelaNotas.Select("Fk_LinhaMatriculaNota = " & pks)

                    Dim paramID As Integer = CInt(row("Pk_ParametroCurriculoDisciplina"))

                    ' Keeps only the first row per (note line, parameter), as in the term report.
                    ' Rows repeated through the ParametroSecundarioAnoEscolar join with different
                    ' grades are reduced the same way.
                    If detectorDuplicadoFK_LinhaMatNota.ContainsKey(pks) Then
                        'duplicatedParam contains FK_LinhaMatNota
                        If detectorDuplicadoFK_LinhaMatNota(pks).Contains(paramID) Then
                            'skip current row if duplictedParam conatins a row in this FK_LinhaMatNota
                            Continue For
                        Else
                            detectorDuplicadoFK_LinhaMatNota(pks).Add(paramID)
                        End If
                    Else
                        detectorDuplicadoFK_LinhaMatNota(pks) = {paramID}.ToList
                    End If

                    Dim descricaoAvaliacao = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, "Descricao", "")
                    Dim valorAvaliacao = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, "Valor", "")
                    ' When the description is blank, the numeric value is shown. "--" in either
                    ' field is later printed blank.
                    Dim avaliacao As String = If(Trim(descricaoAvaliacao) = "", valorAvaliacao, descricaoAvaliacao)
                    Dim areaReferencia As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(row, "PK_Area", 0)

                    Dim sinteseDominioAvaliacao As String = ""
                    Dim filtroDominio = tabelaDominiosNotas.Select("FK_Area = " & areaReferencia & " AND FK_LinhaMatriculaNota = " & pks)
                    If filtroDominio.Length > 0 Then
                        sinteseDominioAvaliacao = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(filtroDominio(0), "Nota", "")
                    End If
                    If sinteseDominioAvaliacao.Trim = "--" Then
                        sinteseDominioAvaliacao = ""
                    End If

                    If avaliacao.Trim = "--" Then
                        avaliacao = ""
                    End If

                    listaRet.Add(New DTOParametroCurriculoDisciplinaAvaliacao(pks, MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, "DescricaoArea", ""),
                                                                              MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, "Parametro", ""),
                                                                              avaliacao, sinteseDominioAvaliacao))

                Next
            Next

            Return listaRet

        End Function

#End Region

    End Class

End Namespace
