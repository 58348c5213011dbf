' Builds the DataTable behind a per-student report of grades, descriptive parameters and
' attendance for one enrolment in one class, with exam results added in the EX variants.
' ListarArtistico and ListarEXArtistico only choose a Basico or a Secundario worker by
' isSecundario. Each worker creates its columns and loads the student's disciplines, their
' synthesis grades and, when asked, their parameter lists. It then walks the disciplines, writing
' one row per usable parameter or one plain row. Non-numeric grades are gathered on the way and
' written, deduplicated, into an Alinea column on the first row after the loop, so that column
' exists only when at least one row was produced.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.EnsinoBasico
Imports TalroZo.Enumerados

Imports TalroZo.GLOBAL_
Imports NivelEnsino = TalroZo.EnsinoBasico.NivelEnsino
Namespace Artistico.Impressao
    ''' <summary>
    ''' Service que será utilizado pelo template MELMETOR - Listagem das Avaliações, Faltas e Parecer de um aluno num dado período ou para o ano
    ''' de forma a disponibilizar os dados necessários à apresentação na listagem final do aluno
    ''' </summary>
    ''' <remarks>
    ''' Classe Auxiliar retirada da aplicação de Relatórios
    ''' </remarks>
    Public Class MELMETOR

        ''' <summary>
        ''' Returns the listing for one period. Both workers take the same arguments in the same
        ''' order, so the only effect of isSecundario is which worker runs.
        ''' </summary>
        Public Function ListarArtistico(isSecundario As Boolean, pkTurma As Integer, pkMatricula As Integer, periodo As Integer, totalAulasFaltasPorPeriodo As Boolean, listaDatasPeriodo As List(Of DateTime), usaSumarios As Boolean, comParametros As Boolean, todasAsDisciplinas As Boolean) As DataTable
            If (isSecundario) Then
                Return Listar_SecundarioArtistico(pkTurma, pkMatricula, periodo, totalAulasFaltasPorPeriodo, listaDatasPeriodo, usaSumarios, comParametros, todasAsDisciplinas)
            Else
                Return Listar_BasicoArtistico(pkTurma, pkMatricula, periodo, totalAulasFaltasPorPeriodo, listaDatasPeriodo, usaSumarios, comParametros, todasAsDisciplinas)
            End If
        End Function

        ''' <summary>
        ''' Returns the year-end listing with exam columns. It takes no period because both workers
        ''' read grades, parameters and attendance for period 3, and it passes acores and
        ''' carregaParametros in its own argument order.
        ''' </summary>
        Public Function ListarEXArtistico(isSecundario As Boolean, pkTurma As Integer, pkMatricula As Integer, totalAulasFaltasPorPeriodo As Boolean, listaDatasPeriodo As List(Of DateTime), usaSumarios As Boolean, acores As Boolean, todasAsDisciplinas As Boolean, carregaParametros As Boolean) As DataTable
            If (isSecundario) Then
                Return ListarEX_SecundarioArtistico(pkTurma, pkMatricula, totalAulasFaltasPorPeriodo, listaDatasPeriodo, usaSumarios, acores, todasAsDisciplinas, carregaParametros)
            Else
                Return ListarEX_BasicoArtistico(pkTurma, pkMatricula, totalAulasFaltasPorPeriodo, listaDatasPeriodo, usaSumarios, acores, todasAsDisciplinas, carregaParametros)
            End If
        End Function

        ''' <summary>
        ''' Year-end listing for the Basico path. The discipline list comes from
        ''' DaListaDisciplinasAluno with todasAsDisciplinas passed through, and attendance comes
        ''' from one class-wide query that is then filtered per discipline.
        ''' </summary>
        Public Function ListarEX_BasicoArtistico(pkTurma As Integer, pkMatricula As Integer, totalAulasFaltasPorPeriodo As Boolean, listaDatasPeriodo As List(Of DateTime), usaSumarios As Boolean, acores As Boolean, todasAsDisciplinas As Boolean, carregaParametros As Boolean) As DataTable

            Dim dtResultado As New DataTable
            Dim listaPeriodos = New List(Of Integer)
            Dim lstAlineas = New List(Of String)


            Dim FaltasService = New FaltasServiceNovoLayout()
            Dim MatriculasService = New MatriculasNovoLayoutService()
            Dim TurmaService = New TurmaServiceNovoLayout()
            Dim UtilService = New UtilService()


            ' Every Rows.Add call below fills columns by position in this order. Inserting or
            ' moving a column shifts values into the wrong columns, and the Integer columns throw
            ' if they receive text that cannot be converted.
            dtResultado.Columns.Add("Disciplina", GetType(String))
            dtResultado.Columns.Add("Avaliacao_Qualitativa", GetType(String))
            dtResultado.Columns.Add("Dominio", GetType(String))
            dtResultado.Columns.Add("Parametro", GetType(String))
            dtResultado.Columns.Add("Classificacao", GetType(String))
            dtResultado.Columns.Add("SinteseDescritiva", GetType(String))
            dtResultado.Columns.Add("A_Previstas", GetType(Integer))
            dtResultado.Columns.Add("A_Dadas", GetType(Integer))
            dtResultado.Columns.Add("A_Assistidas", GetType(Integer))
            dtResultado.Columns.Add("F_Justificadas", GetType(Integer))
            dtResultado.Columns.Add("F_InJustificadas", GetType(Integer))
            dtResultado.Columns.Add("F_Total", GetType(Integer))
            dtResultado.Columns.Add("NotaPeriodo", GetType(String))
            dtResultado.Columns.Add("NotaExame", GetType(String))
            dtResultado.Columns.Add("Grau", GetType(String))
            dtResultado.AcceptChanges()

            ' Se total de faltas por período, apenas o último período vai ser carregado, mas considerando todas as aulas dadas até ao final
            ' desse período
            If (totalAulasFaltasPorPeriodo = True) Then
                ' In this mode the list holds only period 3; otherwise it holds 1, 2 and 3.
                listaPeriodos.Add(3)
            Else
                For p = 1 To 3 ' Pois para novo layout apenas round 3
                    listaPeriodos.Add(p)
                Next
            End If

            ' Buscar as datas da primeira aula dada e do último dia do período lectivo filtrado
            Dim dataInicioAula As DateTime = listaDatasPeriodo.Item(0)
            ' listaDatasPeriodo is read by position, with indexes 4 and 5 as the bounds of period
            ' 3. A list with fewer than six dates throws ArgumentOutOfRangeException here, before
            ' the discipline, grade and exam queries run.
            Dim dataFimPeriodo As DateTime
            If totalAulasFaltasPorPeriodo Then
                dataInicioAula = listaDatasPeriodo.Item(4)
                dataFimPeriodo = listaDatasPeriodo.Item(5)

            Else

                dataFimPeriodo = listaDatasPeriodo.Item(5)
            End If


            ' The rows returned here drive the main loop, so a discipline missing from this result
            ' gets no row at all.
            Dim dtInfoAluno = TurmaService.DaListaDisciplinasAluno(pkTurma, pkMatricula, True, todasAsDisciplinas)

            Dim listaDtoDisciplinaAluno As List(Of DALDTOs.DTODisciplinaAluno) = dtInfoAluno

            ' Each discipline is keyed by its primary key together with its option group. Grades
            ' are requested for period 3 whatever totalAulasFaltasPorPeriodo says.
            Dim pks As IEnumerable(Of Tuple(Of Integer, Integer)) = listaDtoDisciplinaAluno.Select(Function(x) Tuple.Create(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar))
            Dim notas = MatriculasService.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkMatricula, pks, 3, True)

            Dim DTOParCur As List(Of DALDTOs.DTOParametroCurriculoDisciplinaAvaliacao) = Nothing
            Dim DTOParCurProf As List(Of DALDTOs.DTOParametroCurriculoDisciplinaAvaliacao) = Nothing
            ' Both parameter lists are loaded only under this flag and stay Nothing otherwise. The
            ' loop reads them only inside the same flag, so the two checks must stay in step.
            If carregaParametros Then

                ' Both lists are keyed by the grade-line keys of the synthesis grades, so each
                ' parameter can later be matched to a discipline through PK_LinhaMatriculaNota.
                ' One list comes from the enrolment service and the other from the
                ' secondary-school teacher service, and the loop picks between them by class year.
                DTOParCur = MatriculasService.DaListaParametrosParaRelatorios(notas.Select(Function(x) x.PK_LinhaMatriculaNota).ToList, 3)

                Dim Pservice = New EnsinoSecundario.ProfessorService

                DTOParCurProf = Pservice.DaListaParametrosParaRelatoriosSecundario(notas.Select(Function(x) x.PK_LinhaMatriculaNota).ToList, 3)
            End If

            ' The class is loaded from the enrolment's own Fk_Turma, not from pkTurma. Its school
            ' year and class year are therefore taken from that record even when pkTurma names
            ' another class.
            Dim matricula As New Matricula(pkMatricula)
            Dim turma As New Turma(matricula.Fk_Turma)

            Dim NivelEnsino As Integer = New CurriculosService().DaIDNivelEnsinoPelaTurma(turma.Pk_Turma)
            ' One query fetches every exam record of the student for the class's school year. The
            ' columns are aliased to fixed names, so the DataTable.Select filter and the Try reads
            ' in the loop can rely on those names.
            Dim DtExames As DataTable = DB.Select(RegistoExame.Columns.Fk_Disciplina + " Fk_Disciplina",
                                                  RegistoExame.Columns.NotaExame1Fase + " NotaExame1Fase",
                                                  RegistoExame.Columns.AlunoExterno + " Externo",
                                                  RegistoExame.Columns.NotaExame2Fase + " NotaExame2Fase").From(RegistoExame.Schema).Where(RegistoExame.Columns.Fk_Aluno).IsEqualTo(matricula.Fk_Aluno).And(RegistoExame.Columns.AnoLectivo).IsEqualTo(turma.AnoLectivo).ExecuteDataSet().Tables(0)

            ' Attendance for the whole class is fetched once for period 3 and then searched for
            ' each discipline. The Secundario variant instead runs one query per discipline.
            Dim pdas As List(Of DALDTOs.DTOPDAFaltasAluno) = New PDAsService().DaPDAsEFaltasTurma(pkTurma, 3, True, True)

            Dim ExamesService As New ExamesService

            For Each dtoDisciplinaAluno As DALDTOs.DTODisciplinaAluno In dtInfoAluno
                ' The match needs the enrolment, the discipline and the option group. When nothing
                ' matches, an empty DTO takes its place so the discipline still gets a row.
                Dim dtFaltas = pdas.Find(Function(x) x.PK_Matricula = pkMatricula AndAlso x.PK_Disciplina = dtoDisciplinaAluno.Pk_Disciplina AndAlso x.PK_GrupoOpcaoDisciplinar = dtoDisciplinaAluno.Fk_GrupoOpcaoDisciplinar)
                If (dtFaltas Is Nothing) Then
                    dtFaltas = New DALDTOs.DTOPDAFaltasAluno()
                End If


                ' Only the discipline key is compared, so the first synthesis entry for that
                ' discipline is used whatever its option group. The code below expects every
                ' listed discipline to have an entry here.
                Dim notaSintese = notas.Find(Function(x) x.PK_Disciplina = dtoDisciplinaAluno.Pk_Disciplina)

                Dim temParametro = False

                ' A value of "--" is replaced by the description text; any other value, empty
                ' included, is kept. NotaPeriodo starts as this same text and is overwritten only
                ' when an exam record exists.
                Dim NomeExtensoDisc As String = If(notaSintese.Valor = "--", notaSintese.Descricao, notaSintese.Valor)
                Dim NotaPeriodo As String = NomeExtensoDisc
                Dim NotaExame As String = ""
                'valor notaSintese vazio pode ocorrer caso a avaliacao tenha sido desativada
                If notaSintese.Valor <> "" Then
                    ' The filter is a DataTable expression built from the integer key, for example
                    ' "Fk_Disciplina = 42". If the student has several records for one discipline,
                    ' only the first matching row is used.
                    Dim linhasExame = DtExames.Select("Fk_Disciplina = " & dtoDisciplinaAluno.Pk_Disciplina)
                    If linhasExame.Length > 0 Then

                        ' "-1" is the fallback for both sittings, and it is also one of the codes
                        ' that the service results are blanked on below.
                        Dim Nota1 = linhasExame(0).Try(Of String)("NotaExame1Fase", "-1")
                        Dim Nota2 = linhasExame(0).Try(Of String)("NotaExame2Fase", "-1")

                        Dim Externo = linhasExame(0).Try(Of Boolean)("Externo", False)
                        ' The NotaExame column gets the sittings score from
                        ' GetScoreByCallsAndDiscipline. NotaPeriodo is replaced by the final score
                        ' from GetFinalScoreByMatricula, which also receives acores, the enrolment
                        ' and the option group.
                        NotaExame = ExamesService.GetScoreByCallsAndDiscipline(linhasExame(0).Try(Of String)("NotaExame1Fase", "-1"), Nota2, NivelEnsino, turma.AnoLectivo, dtoDisciplinaAluno.Pk_Disciplina, Externo)

                        NotaPeriodo = ExamesService.GetFinalScoreByMatricula(Nota1, Nota2, acores, NivelEnsino, Externo, turma.AnoLectivo, pkMatricula, dtoDisciplinaAluno.Pk_Disciplina, dtoDisciplinaAluno.Fk_GrupoOpcaoDisciplinar)
                        ' Service results of "-1" or "-2" are blanked here, so the row receives
                        ' FillEmpty("", "--") for them rather than the raw code.
                        If {"-2", "-1"}.Contains(NotaExame) Then
                            NotaExame = ""
                        End If
                        If {"-2", "-1"}.Contains(NotaPeriodo) Then
                            NotaPeriodo = ""
                        End If
                    End If

                End If

                ' IsNumeric is False for empty text, so the Trim check below is what keeps blank
                ' values out. A value of "--" is neither numeric nor blank and is collected, as
                ' "-- » " followed by its description.
                If Not IsNumeric(notaSintese.Valor) Then

                    ' Apenas acumular nas alíneas as que não são as do tipo “Ver Parecer”
                    If (Trim(notaSintese.Valor) <> "") Then
                        lstAlineas.Add(notaSintese.Valor & " » " & notaSintese.Descricao)
                    End If
                End If

                ' Disciplinary absences are added into the unjustified count on the DTO itself
                ' before the counts are copied, so F_InJustificadas includes them while
                ' FaltasTotais stays as read. This DTO belongs to the class-wide pdas list, so the
                ' sum remains in that list too.
                dtFaltas.FaltasInjustificadas += dtFaltas.FaltasDisciplinares


                Dim faltasJustificadas = dtFaltas.FaltasJustificadas
                Dim faltasInjustificadas = dtFaltas.FaltasInjustificadas
                Dim faltasTotais = dtFaltas.FaltasTotais
                Dim apreviadas = dtFaltas.AulasPrevistas
                Dim aDadas = dtFaltas.AulasDadas
                Dim aAssistidas = dtFaltas.AulasAssistidas
                Dim grau As String = dtoDisciplinaAluno.Grau

                ''novo layout vai ter sempre parametros, verifica se ja usava
                If carregaParametros Then
                    ' Class years 14, 15 and 16 take the teacher-service list; every other year
                    ' takes the enrolment-service list.
                    If {14, 15, 16}.Contains(turma.Fk_Ano) Then

                        For Each dtoParametro In DTOParCurProf.FindAll(Function(x) x.PK_LinhaMatriculaNota = notaSintese.PK_LinhaMatriculaNota)
                            ' A parameter with neither a grade nor an area grade is skipped and
                            ' does not set temParametro. If every parameter of the discipline is
                            ' skipped, the plain row below is written instead.
                            If dtoParametro.Nota = "" AndAlso dtoParametro.NotaArea = "" Then
                                Continue For
                            End If

                            ' The area "Sem Domínio", in any letter case, is blanked on the DTO
                            ' itself before the row is written, so Dominio is empty for it.
                            If Not String.IsNullOrWhiteSpace(dtoParametro.Area) AndAlso String.Equals(dtoParametro.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                                dtoParametro.Area = ""
                            End If
                            ' Each usable parameter gets its own row, which repeats the
                            ' discipline's grades and attendance. Avaliacao_Qualitativa receives
                            ' the exam-aware NotaPeriodo, while the NotaPeriodo column receives
                            ' NomeExtensoDisc, the grade as read.
                            dtResultado.Rows.Add(dtoDisciplinaAluno.NomeExtenso, TalroZoExtensions.FillEmpty(NotaPeriodo, "--"), dtoParametro.Area, dtoParametro.Parametro, dtoParametro.Nota, notaSintese.Sintese, apreviadas, aDadas, aAssistidas, faltasJustificadas, faltasInjustificadas, faltasTotais, TalroZoExtensions.FillEmpty(NomeExtensoDisc, "--"), TalroZoExtensions.FillEmpty(NotaExame, "--"), grau)
                            temParametro = True
                        Next
                    Else

                        For Each dtoParametro In DTOParCur.FindAll(Function(x) x.PK_LinhaMatriculaNota = notaSintese.PK_LinhaMatriculaNota)
                            If dtoParametro.Nota = "" AndAlso dtoParametro.NotaArea = "" Then
                                Continue For
                            End If

                            If Not String.IsNullOrWhiteSpace(dtoParametro.Area) AndAlso String.Equals(dtoParametro.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                                dtoParametro.Area = ""
                            End If
                            dtResultado.Rows.Add(dtoDisciplinaAluno.NomeExtenso, TalroZoExtensions.FillEmpty(NotaPeriodo, "--"), dtoParametro.Area, dtoParametro.Parametro, dtoParametro.Nota, notaSintese.Sintese, apreviadas, aDadas, aAssistidas, faltasJustificadas, faltasInjustificadas, faltasTotais, TalroZoExtensions.FillEmpty(NomeExtensoDisc, "--"), TalroZoExtensions.FillEmpty(NotaExame, "--"), grau)
                            temParametro = True
                        Next
                    End If


                    ' Once a parameter row has been written the plain row is skipped, so a
                    ' discipline appears either as parameter rows or as one plain row, never both.
                    If (temParametro) Then
                        Continue For
                    End If
                End If

                ' Plain row with empty Dominio, Parametro and Classificacao. It is written when
                ' parameters were not requested or when none of the discipline's parameters had a
                ' grade.
                dtResultado.Rows.Add(dtoDisciplinaAluno.NomeExtenso, TalroZoExtensions.FillEmpty(NotaPeriodo, "--"), "", "", "", notaSintese.Sintese, apreviadas, aDadas, aAssistidas, faltasJustificadas, faltasInjustificadas, faltasTotais, TalroZoExtensions.FillEmpty(NomeExtensoDisc, "--"), TalroZoExtensions.FillEmpty(NotaExame, "--"), grau)


            Next

            ' AcceptChanges commits the added rows, so the returned table reports them as
            ' Unchanged.
            dtResultado.AcceptChanges()

            ' With no rows the table is returned without the Alinea column, so callers cannot
            ' assume that column exists.
            If dtResultado.Rows.Count = 0 Then
                Return dtResultado
            End If

            ' The column is added after the rows, so every existing row holds DBNull in it and
            ' only the first row gets the text. Duplicates are dropped before joining: for
            ' example, "X » a", "Y » b", "X » a" become "X » a; Y » b".
            dtResultado.Columns.Add("Alinea", GetType(String))
            dtResultado.AcceptChanges()
            Dim row = dtResultado.Rows(0)
            row("Alinea") = String.Join("; ", lstAlineas.Distinct())
            dtResultado.AcceptChanges()

            Return dtResultado

        End Function

        ''' <summary>
        ''' Year-end listing for the Secundario path. It differs from ListarEX_BasicoArtistico in
        ''' taking the disciplines from DaListaDisciplinasAlunoRegAvaliacoes and in querying
        ''' attendance separately for each discipline.
        ''' </summary>
        Public Function ListarEX_SecundarioArtistico(pkTurma As Integer, pkMatricula As Integer, totalAulasFaltasPorPeriodo As Boolean, listaDatasPeriodo As List(Of DateTime), usaSumarios As Boolean, acores As Boolean, todasAsDisciplinas As Boolean, carregaParametros As Boolean) As DataTable
            Dim dtResultado As New DataTable
            Dim listaPeriodos = New List(Of Integer)
            Dim lstAlineas = New List(Of String)

            Dim FaltasService = New FaltasServiceNovoLayout()
            Dim MatriculasService = New MatriculasNovoLayoutService()
            Dim TurmaService = New TurmaServiceNovoLayout()
            Dim UtilService = New UtilService()

            dtResultado.Columns.Add("Disciplina", GetType(String))
            dtResultado.Columns.Add("Avaliacao_Qualitativa", GetType(String))
            dtResultado.Columns.Add("Dominio", GetType(String))
            dtResultado.Columns.Add("Parametro", GetType(String))
            dtResultado.Columns.Add("Classificacao", GetType(String))
            dtResultado.Columns.Add("SinteseDescritiva", GetType(String))
            dtResultado.Columns.Add("A_Previstas", GetType(Integer))
            dtResultado.Columns.Add("A_Dadas", GetType(Integer))
            dtResultado.Columns.Add("A_Assistidas", GetType(Integer))
            dtResultado.Columns.Add("F_Justificadas", GetType(Integer))
            dtResultado.Columns.Add("F_InJustificadas", GetType(Integer))
            dtResultado.Columns.Add("F_Total", GetType(Integer))
            dtResultado.Columns.Add("NotaPeriodo", GetType(String))
            dtResultado.Columns.Add("NotaExame", GetType(String))
            dtResultado.Columns.Add("Grau", GetType(String))
            dtResultado.AcceptChanges()

            ' Se total de faltas por período, apenas o último período vai ser carregado, mas considerando todas as aulas dadas até ao final
            ' desse período
            If (totalAulasFaltasPorPeriodo = True) Then
                listaPeriodos.Add(3)
            Else
                For p = 1 To 3 ' Pois para novo layout apenas round 3
                    listaPeriodos.Add(p)
                Next
            End If

            ' Buscar as datas da primeira aula dada e do último dia do período lectivo filtrado
            Dim dataInicioAula As DateTime = listaDatasPeriodo.Item(0)
            Dim dataFimPeriodo As DateTime
            ' Indexes 4 and 5 are read as the bounds of period 3 in both branches, so
            ' listaDatasPeriodo needs at least six dates or this throws
            ' ArgumentOutOfRangeException.
            If totalAulasFaltasPorPeriodo Then
                dataInicioAula = listaDatasPeriodo.Item(4)
                dataFimPeriodo = listaDatasPeriodo.Item(5)

            Else

                dataFimPeriodo = listaDatasPeriodo.Item(5)
            End If


            ' The discipline query receives only the class, the enrolment and True, so the set of
            ' disciplines depends on those alone.
            Dim dtInfoAluno = TurmaService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)

            Dim listaDtoDisciplinaAluno As List(Of DALDTOs.DTODisciplinaAluno) = dtInfoAluno

            Dim pks As IEnumerable(Of Tuple(Of Integer, Integer)) = listaDtoDisciplinaAluno.Select(Function(x) Tuple.Create(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar))
            ' Synthesis grades are fixed to period 3, as are the parameter lists loaded below from
            ' their grade-line keys.
            Dim notas = MatriculasService.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkMatricula, pks, 3, True)

            Dim DTOParCur As List(Of DALDTOs.DTOParametroCurriculoDisciplinaAvaliacao) = Nothing
            Dim DTOParCurProf As List(Of DALDTOs.DTOParametroCurriculoDisciplinaAvaliacao) = Nothing
            If carregaParametros Then

                DTOParCur = MatriculasService.DaListaParametrosParaRelatorios(notas.Select(Function(x) x.PK_LinhaMatriculaNota).ToList, 3)

                Dim Pservice = New EnsinoSecundario.ProfessorService

                DTOParCurProf = Pservice.DaListaParametrosParaRelatoriosSecundario(notas.Select(Function(x) x.PK_LinhaMatriculaNota).ToList, 3)
            End If


            ' turma is built from the enrolment's own class. Its AnoLectivo drives both the exam
            ' query and every per-discipline attendance call, while pkTurma is passed to those
            ' calls separately.
            Dim matricula As New Matricula(pkMatricula)
            Dim turma As New Turma(matricula.Fk_Turma)

            Dim NivelEnsino As Integer = New CurriculosService().DaIDNivelEnsinoPelaTurma(turma.Pk_Turma)

            Dim DtExames As DataTable = DB.Select(RegistoExame.Columns.Fk_Disciplina + " Fk_Disciplina",
                                                  RegistoExame.Columns.NotaExame1Fase + " NotaExame1Fase",
                                                  RegistoExame.Columns.AlunoExterno + " Externo",
                                                  RegistoExame.Columns.NotaExame2Fase + " NotaExame2Fase").From(RegistoExame.Schema).Where(RegistoExame.Columns.Fk_Aluno).IsEqualTo(matricula.Fk_Aluno).And(RegistoExame.Columns.AnoLectivo).IsEqualTo(turma.AnoLectivo).ExecuteDataSet().Tables(0)

            Dim pdasService As New PDAsService

            Dim ExamesService = New ExamesService()

            For Each dtoDisciplinaAluno As DALDTOs.DTODisciplinaAluno In dtInfoAluno
                ' One attendance query per discipline for period 3, scoped by school year,
                ' enrolment, discipline, option group and pkTurma. A Nothing result is replaced by
                ' an empty DTO so the row is still written.
                Dim dtFaltas = pdasService.DaPDAsEFaltasAluno(turma.AnoLectivo, pkMatricula, dtoDisciplinaAluno.Pk_Disciplina, 3, True, False, dtoDisciplinaAluno.Fk_GrupoOpcaoDisciplinar, pkTurma, False)
                If (dtFaltas Is Nothing) Then
                    dtFaltas = New DALDTOs.DTOPDAFaltasAluno()
                End If


                ' Matched on the discipline key alone, so with two option groups for one
                ' discipline the first entry is taken.
                Dim notaSintese = notas.Find(Function(x) x.PK_Disciplina = dtoDisciplinaAluno.Pk_Disciplina)

                Dim temParametro = False

                Dim NomeExtensoDisc As String = If(notaSintese.Valor = "--", notaSintese.Descricao, notaSintese.Valor)
                Dim NotaPeriodo As String = NomeExtensoDisc
                Dim NotaExame As String = ""
                'valor notaSintese vazio pode ocorrer caso a avaliacao tenha sido desativada
                If notaSintese.Valor <> "" Then
                    ' NotaExame and NotaPeriodo come from ExamesService only when the synthesis
                    ' value is non-empty and an exam record exists for the discipline. Otherwise
                    ' NotaExame stays empty and NotaPeriodo keeps the synthesis text.
                    Dim linhasExame = DtExames.Select("Fk_Disciplina = " & dtoDisciplinaAluno.Pk_Disciplina)
                    If linhasExame.Length > 0 Then

                        Dim Nota1 = linhasExame(0).Try(Of String)("NotaExame1Fase", "-1")
                        Dim Nota2 = linhasExame(0).Try(Of String)("NotaExame2Fase", "-1")

                        Dim Externo = linhasExame(0).Try(Of Boolean)("Externo", False)
                        NotaExame = ExamesService.GetScoreByCallsAndDiscipline(linhasExame(0).Try(Of String)("NotaExame1Fase", "-1"), Nota2, NivelEnsino, turma.AnoLectivo, dtoDisciplinaAluno.Pk_Disciplina, Externo)

                        NotaPeriodo = ExamesService.GetFinalScoreByMatricula(Nota1, Nota2, acores, NivelEnsino, Externo, turma.AnoLectivo, pkMatricula, dtoDisciplinaAluno.Pk_Disciplina, dtoDisciplinaAluno.Fk_GrupoOpcaoDisciplinar)
                        If {"-2", "-1"}.Contains(NotaExame) Then
                            NotaExame = ""
                        End If
                        If {"-2", "-1"}.Contains(NotaPeriodo) Then
                            NotaPeriodo = ""
                        End If
                    End If

                End If

                ' Only non-numeric, non-blank values feed the Alinea summary; numeric grades are
                ' never listed there.
                If Not IsNumeric(notaSintese.Valor) Then

                    ' Apenas acumular nas alíneas as que não são as do tipo “Ver Parecer”
                    If (Trim(notaSintese.Valor) <> "") Then
                        lstAlineas.Add(notaSintese.Valor & " » " & notaSintese.Descricao)
                    End If
                End If

                ' The sum is written into the DTO before its counts are copied to locals, so every
                ' row of this discipline shows disciplinary absences inside F_InJustificadas.
                dtFaltas.FaltasInjustificadas += dtFaltas.FaltasDisciplinares


                Dim faltasJustificadas = dtFaltas.FaltasJustificadas
                Dim faltasInjustificadas = dtFaltas.FaltasInjustificadas
                Dim faltasTotais = dtFaltas.FaltasTotais
                Dim apreviadas = dtFaltas.AulasPrevistas
                Dim aDadas = dtFaltas.AulasDadas
                Dim aAssistidas = dtFaltas.AulasAssistidas
                Dim grau As String = dtoDisciplinaAluno.Grau
                ''novo layout vai ter sempre parametros, verifica se ja usava
                If carregaParametros Then
                    ' With carregaParametros False neither list is touched. Otherwise class years
                    ' 14 to 16 read the teacher-service list and all others read the
                    ' enrolment-service list.
                    If {14, 15, 16}.Contains(turma.Fk_Ano) Then

                        For Each dtoParametro In DTOParCurProf.FindAll(Function(x) x.PK_LinhaMatriculaNota = notaSintese.PK_LinhaMatriculaNota)
                            If dtoParametro.Nota = "" AndAlso dtoParametro.NotaArea = "" Then
                                Continue For
                            End If

                            If Not String.IsNullOrWhiteSpace(dtoParametro.Area) AndAlso String.Equals(dtoParametro.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                                dtoParametro.Area = ""
                            End If
                            ' Uses the same column mapping as the Basico variant: the exam-aware
                            ' grade under Avaliacao_Qualitativa, the grade as read under
                            ' NotaPeriodo, and the exam score under NotaExame.
                            dtResultado.Rows.Add(dtoDisciplinaAluno.NomeExtenso, TalroZoExtensions.FillEmpty(NotaPeriodo, "--"), dtoParametro.Area, dtoParametro.Parametro, dtoParametro.Nota, notaSintese.Sintese, apreviadas, aDadas, aAssistidas, faltasJustificadas, faltasInjustificadas, faltasTotais, TalroZoExtensions.FillEmpty(NomeExtensoDisc, "--"), TalroZoExtensions.FillEmpty(NotaExame, "--"), grau)
                            temParametro = True
                        Next
                    Else

                        For Each dtoParametro In DTOParCur.FindAll(Function(x) x.PK_LinhaMatriculaNota = notaSintese.PK_LinhaMatriculaNota)
                            If dtoParametro.Nota = "" AndAlso dtoParametro.NotaArea = "" Then
                                Continue For
                            End If

                            If Not String.IsNullOrWhiteSpace(dtoParametro.Area) AndAlso String.Equals(dtoParametro.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                                dtoParametro.Area = ""
                            End If
                            dtResultado.Rows.Add(dtoDisciplinaAluno.NomeExtenso, TalroZoExtensions.FillEmpty(NotaPeriodo, "--"), dtoParametro.Area, dtoParametro.Parametro, dtoParametro.Nota, notaSintese.Sintese, apreviadas, aDadas, aAssistidas, faltasJustificadas, faltasInjustificadas, faltasTotais, TalroZoExtensions.FillEmpty(NomeExtensoDisc, "--"), TalroZoExtensions.FillEmpty(NotaExame, "--"), grau)
                            temParametro = True
                        Next
                    End If


                    ' Parameter rows replace the plain row for this discipline.
                    If (temParametro) Then
                        Continue For
                    End If
                End If

                ' Reached when no parameter row was written; the three parameter columns are empty
                ' strings.
                dtResultado.Rows.Add(dtoDisciplinaAluno.NomeExtenso, TalroZoExtensions.FillEmpty(NotaPeriodo, "--"), "", "", "", notaSintese.Sintese, apreviadas, aDadas, aAssistidas, faltasJustificadas, faltasInjustificadas, faltasTotais, TalroZoExtensions.FillEmpty(NomeExtensoDisc, "--"), TalroZoExtensions.FillEmpty(NotaExame, "--"), grau)

            Next

            dtResultado.AcceptChanges()

            ' An empty result is returned as is, without Alinea.
            If dtResultado.Rows.Count = 0 Then
                Return dtResultado
            End If

            ' Alinea joins the distinct collected values with "; " and is filled on the first row
            ' only.
            dtResultado.Columns.Add("Alinea", GetType(String))
            dtResultado.AcceptChanges()
            Dim row = dtResultado.Rows(0)
            row("Alinea") = String.Join("; ", lstAlineas.Distinct())
            dtResultado.AcceptChanges()

            Return dtResultado
        End Function

        ''' <summary>
        ''' Listing for one period, chosen by periodo from 1 to 3. Grades, parameters and attendance
        ''' are read for that period and no exam columns are built. Instead, the plain row may show
        ''' an enrolment status code, and Class_Dominio carries each parameter's area grade.
        ''' </summary>
        Public Function Listar_BasicoArtistico(pkTurma As Integer, pkMatricula As Integer, periodo As Integer, totalAulasFaltasPorPeriodo As Boolean, listaDatasPeriodo As List(Of DateTime), usaSumarios As Boolean, comParametros As Boolean, todasAsDisciplinas As Boolean) As DataTable

            Dim dtResultado As New DataTable
            Dim listaPeriodos = New List(Of Integer)
            Dim lstAlineas = New List(Of String)


            Dim FaltasService = New FaltasServiceNovoLayout()
            Dim MatriculasService = New MatriculasNovoLayoutService()
            Dim TurmaService = New TurmaServiceNovoLayout()
            Dim UtilService = New UtilService()


            dtResultado.Columns.Add("Disciplina", GetType(String))
            dtResultado.Columns.Add("Avaliacao_Qualitativa", GetType(String))
            dtResultado.Columns.Add("Dominio", GetType(String))
            dtResultado.Columns.Add("Parametro", GetType(String))
            dtResultado.Columns.Add("Classificacao", GetType(String))
            dtResultado.Columns.Add("SinteseDescritiva", GetType(String))
            dtResultado.Columns.Add("A_Previstas", GetType(Integer))
            dtResultado.Columns.Add("A_Dadas", GetType(Integer))
            dtResultado.Columns.Add("A_Assistidas", GetType(Integer))
            dtResultado.Columns.Add("F_Justificadas", GetType(Integer))
            dtResultado.Columns.Add("F_InJustificadas", GetType(Integer))
            dtResultado.Columns.Add("F_Total", GetType(Integer))
            ' Class_Dominio takes the place of the exam columns of the EX variants. It gets
            ' NotaArea on parameter rows and an empty string on plain rows.
            dtResultado.Columns.Add("Class_Dominio", GetType(String))
            dtResultado.Columns.Add("Grau", GetType(String))
            dtResultado.AcceptChanges()

            ' Se total de faltas por período, apenas o último período vai ser carregado, mas considerando todas as aulas dadas até ao final
            ' desse período
            If (totalAulasFaltasPorPeriodo = True) Then
                listaPeriodos.Add(periodo)
            Else
                ' With p running 1 To periodo, periodo 2 gives the list 1, 2.
                For p = 1 To periodo
                    listaPeriodos.Add(p)
                Next
            End If

            ' Buscar as datas da primeira aula dada e do último dia do período lectivo filtrado
            Dim dataInicioAula As DateTime = listaDatasPeriodo.Item(0)
            Dim dataFimPeriodo As DateTime
            If totalAulasFaltasPorPeriodo Then
                ' Dates are read in pairs per period: indexes 0 and 1 for period 1, 2 and 3 for
                ' period 2, 4 and 5 for period 3. In this mode the start moves to the chosen
                ' period's first date; for example, periodo 2 gives start item 2 and end item 3.
                Select Case (periodo)
                    Case 1
                        dataFimPeriodo = listaDatasPeriodo.Item(1)
                    Case 2
                        dataInicioAula = listaDatasPeriodo.Item(2)
                        dataFimPeriodo = listaDatasPeriodo.Item(3)
                    Case 3
                        dataInicioAula = listaDatasPeriodo.Item(4)
                        dataFimPeriodo = listaDatasPeriodo.Item(5)
                End Select

            Else

                ' Cumulative mode keeps index 0 as the start and only moves the end, so periodo 2
                ' covers item 0 to item 3. A periodo outside 1 to 3 matches no case and leaves
                ' dataFimPeriodo at DateTime.MinValue, which the status checks below then compare
                ' against.
                Select Case (periodo)
                    Case 1
                        dataFimPeriodo = listaDatasPeriodo.Item(1)
                    Case 2
                        dataFimPeriodo = listaDatasPeriodo.Item(3)
                    Case 3
                        dataFimPeriodo = listaDatasPeriodo.Item(5)
                End Select
            End If


            Dim dtInfoAluno = TurmaService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)

            Dim listaDtoDisciplinaAluno As List(Of DALDTOs.DTODisciplinaAluno) = dtInfoAluno

            Dim pks As IEnumerable(Of Tuple(Of Integer, Integer)) = listaDtoDisciplinaAluno.Select(Function(x) Tuple.Create(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar))
            ' Grades are requested for the chosen period. Their grade-line keys are collected once
            ' and reused for both parameter lists.
            Dim notas = MatriculasService.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkMatricula, pks, periodo, True)

            Dim pksLinhas As List(Of Integer) = notas.Select(Function(x) x.PK_LinhaMatriculaNota).ToList()

            Dim DTOParCur As List(Of DALDTOs.DTOParametroCurriculoDisciplinaAvaliacao) = Nothing
            Dim DTOParCurProf As List(Of DALDTOs.DTOParametroCurriculoDisciplinaAvaliacao) = Nothing
            ' comParametros guards both the loading here and the reading in the loop, which keeps
            ' the loop from reading the lists while they are Nothing.
            If comParametros Then

                DTOParCur = MatriculasService.DaListaParametrosParaRelatorios(pksLinhas, periodo)

                Dim Pservice = New EnsinoSecundario.ProfessorService

                DTOParCurProf = Pservice.DaListaParametrosParaRelatoriosSecundario(pksLinhas, periodo)
            End If


            Dim matricula As New Matricula(pkMatricula)
            Dim turma As New Turma(matricula.Fk_Turma)
            Dim pdasService As New PDAsService
            ' All enrolment lines of the enrolment are loaded once. The loop finds a discipline's
            ' line by Pk_LinhaMatricula to read its status and status date.
            Dim dataSituacao = (From l As LinhaMatricula In New LinhaMatriculaCollection().Where(LinhaMatricula.Columns.Fk_Matricula, matricula.Pk_Matricula).Load()).ToList()

            For Each dtoDisciplinaAluno As DALDTOs.DTODisciplinaAluno In dtInfoAluno
                ' Attendance is fetched per discipline for the chosen period, using the class's
                ' school year and pkTurma; a missing result becomes an empty DTO.
                Dim dtFaltas = pdasService.DaPDAsEFaltasAluno(turma.AnoLectivo, pkMatricula, dtoDisciplinaAluno.Pk_Disciplina, periodo, True, False, dtoDisciplinaAluno.Fk_GrupoOpcaoDisciplinar, pkTurma, False)
                If (dtFaltas Is Nothing) Then
                    dtFaltas = New DALDTOs.DTOPDAFaltasAluno()
                End If


                ' Matched by discipline key only, so the first entry for the discipline wins.
                Dim notaSintese = notas.Find(Function(x) x.PK_Disciplina = dtoDisciplinaAluno.Pk_Disciplina)

                Dim temParametro = False

                ' NomeExtensoDisc is the only grade this variant shows: the description when the
                ' value is "--", the value otherwise. On plain rows it may later be replaced by a
                ' status code.
                Dim NomeExtensoDisc As String = If(notaSintese.Valor = "--", notaSintese.Descricao, notaSintese.Valor)

                If Not IsNumeric(notaSintese.Valor) Then

                    ' Apenas acumular nas alíneas as que não são as do tipo “Ver Parecer”
                    If (Trim(notaSintese.Valor) <> "") Then
                        lstAlineas.Add(notaSintese.Valor & " » " & notaSintese.Descricao)
                    End If
                End If

                ' The disciplinary count is folded into the unjustified one before the locals are
                ' copied, while the total stays as the DTO reports it.
                dtFaltas.FaltasInjustificadas += dtFaltas.FaltasDisciplinares


                Dim faltasJustificadas = dtFaltas.FaltasJustificadas
                Dim faltasInjustificadas = dtFaltas.FaltasInjustificadas
                Dim faltasTotais = dtFaltas.FaltasTotais
                Dim apreviadas = dtFaltas.AulasPrevistas
                Dim aDadas = dtFaltas.AulasDadas
                Dim aAssistidas = dtFaltas.AulasAssistidas
                Dim grau As String = dtoDisciplinaAluno.Grau

                If comParametros Then
                    ' Years 14, 15 and 16 read the teacher-service list; other years read the
                    ' enrolment-service list.
                    If (turma.Fk_Ano = 14 Or turma.Fk_Ano = 15 Or turma.Fk_Ano = 16) Then

                        For Each dtoParametro In DTOParCurProf.FindAll(Function(x) x.PK_LinhaMatriculaNota = notaSintese.PK_LinhaMatriculaNota)
                            ' And evaluates both comparisons. A parameter with no grade and no
                            ' area grade is skipped and leaves temParametro unchanged.
                            If dtoParametro.Nota = "" And dtoParametro.NotaArea = "" Then
                                Continue For
                            End If

                            If Not String.IsNullOrWhiteSpace(dtoParametro.Area) AndAlso String.Equals(dtoParametro.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                                dtoParametro.Area = ""
                            End If
                            ' Parameter rows show NomeExtensoDisc as read, before any status
                            ' substitution, and put the area grade in Class_Dominio.
                            dtResultado.Rows.Add(dtoDisciplinaAluno.NomeExtenso, TalroZoExtensions.FillEmpty(NomeExtensoDisc, "--"), dtoParametro.Area, dtoParametro.Parametro, dtoParametro.Nota, notaSintese.Sintese, apreviadas, aDadas, aAssistidas, faltasJustificadas, faltasInjustificadas, faltasTotais, dtoParametro.NotaArea, grau)
                            temParametro = True
                        Next
                    Else

                        For Each dtoParametro In DTOParCur.FindAll(Function(x) x.PK_LinhaMatriculaNota = notaSintese.PK_LinhaMatriculaNota)
                            If dtoParametro.Nota = "" And dtoParametro.NotaArea = "" Then
                                Continue For
                            End If

                            If Not String.IsNullOrWhiteSpace(dtoParametro.Area) AndAlso String.Equals(dtoParametro.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                                dtoParametro.Area = ""
                            End If
                            dtResultado.Rows.Add(dtoDisciplinaAluno.NomeExtenso, TalroZoExtensions.FillEmpty(NomeExtensoDisc, "--"), dtoParametro.Area, dtoParametro.Parametro, dtoParametro.Nota, notaSintese.Sintese, apreviadas, aDadas, aAssistidas, faltasJustificadas, faltasInjustificadas, faltasTotais, dtoParametro.NotaArea, grau)
                            temParametro = True
                        Next
                    End If


                    ' A discipline with parameter rows skips the status checks below, so AM and EF
                    ' appear only on plain rows.
                    If (temParametro) Then
                        Continue For
                    End If
                End If

                ' The status comes from this discipline's enrolment line and counts only if dated
                ' on or before the end of the reported period. For example, with periodo 1 and a
                ' status-2 line dated after item 1, the grade is kept.
                Dim d = dtoDisciplinaAluno.Pk_LinhaMatricula
                Dim idSituacao = dataSituacao.Find(Function(x) x.Pk_LinhaMatricula = d)

                If Not idSituacao Is Nothing Then
                    If idSituacao.Fk_SituacaoMatricula = 2 AndAlso idSituacao.DataSituacao <= dataFimPeriodo Then
                        NomeExtensoDisc = "AM"
                    End If
                End If

                ' This check runs only for class years 14 to 16, after the status-2 check. In
                ' those years a line with status 4, dated within the period, shows EF.
                If (turma.Fk_Ano = 14 Or turma.Fk_Ano = 15 Or turma.Fk_Ano = 16) Then
                    If Not idSituacao Is Nothing Then
                        If idSituacao.Fk_SituacaoMatricula = 4 AndAlso idSituacao.DataSituacao <= dataFimPeriodo Then
                            NomeExtensoDisc = "EF"
                        End If
                    End If

                End If

                ' Plain row with empty Dominio, Parametro, Classificacao and Class_Dominio. The
                ' grade or status code is passed through FillEmpty with "--".
                dtResultado.Rows.Add(dtoDisciplinaAluno.NomeExtenso, TalroZoExtensions.FillEmpty(NomeExtensoDisc, "--"), "", "", "", notaSintese.Sintese, apreviadas, aDadas, aAssistidas, faltasJustificadas, faltasInjustificadas, faltasTotais, "", grau)


            Next

            dtResultado.AcceptChanges()

            ' With no rows, the result has no Alinea column.
            If dtResultado.Rows.Count = 0 Then
                Return dtResultado
            End If

            ' Alinea is filled on the first row only; the other rows hold DBNull in it.
            dtResultado.Columns.Add("Alinea", GetType(String))
            dtResultado.AcceptChanges()
            Dim row = dtResultado.Rows(0)
            row("Alinea") = String.Join("; ", lstAlineas.Distinct())
            dtResultado.AcceptChanges()

            Return dtResultado

        End Function

        ''' <summary>
        ''' Period listing for the Secundario path. It is built step for step like
        ''' Listar_BasicoArtistico, including the positional date pairs, the status codes on plain
        ''' rows and Class_Dominio for area grades.
        ''' </summary>
        Public Function Listar_SecundarioArtistico(pkTurma As Integer, pkMatricula As Integer, periodo As Integer, totalAulasFaltasPorPeriodo As Boolean, listaDatasPeriodo As List(Of DateTime), usaSumarios As Boolean, comParametros As Boolean, todasAsDisciplinas As Boolean) As DataTable
            Dim dtResultado As New DataTable
            Dim listaPeriodos = New List(Of Integer)
            Dim lstAlineas = New List(Of String)

            Dim FaltasService = New FaltasServiceNovoLayout()
            Dim MatriculasService = New MatriculasNovoLayoutService()
            Dim TurmaService = New TurmaServiceNovoLayout()
            Dim UtilService = New UtilService()

            dtResultado.Columns.Add("Disciplina", GetType(String))
            dtResultado.Columns.Add("Avaliacao_Qualitativa", GetType(String))
            dtResultado.Columns.Add("Dominio", GetType(String))
            dtResultado.Columns.Add("Parametro", GetType(String))
            dtResultado.Columns.Add("Classificacao", GetType(String))
            dtResultado.Columns.Add("SinteseDescritiva", GetType(String))
            dtResultado.Columns.Add("A_Previstas", GetType(Integer))
            dtResultado.Columns.Add("A_Dadas", GetType(Integer))
            dtResultado.Columns.Add("A_Assistidas", GetType(Integer))
            dtResultado.Columns.Add("F_Justificadas", GetType(Integer))
            dtResultado.Columns.Add("F_InJustificadas", GetType(Integer))
            dtResultado.Columns.Add("F_Total", GetType(Integer))
            dtResultado.Columns.Add("Class_Dominio", GetType(String))
            dtResultado.Columns.Add("Grau", GetType(String))
            dtResultado.AcceptChanges()

            ' Se total de faltas por período, apenas o último período vai ser carregado, mas considerando todas as aulas dadas até ao final
            ' desse período
            If (totalAulasFaltasPorPeriodo = True) Then
                listaPeriodos.Add(periodo)
            Else
                For p = 1 To periodo
                    listaPeriodos.Add(p)
                Next
            End If

            ' Buscar as datas da primeira aula dada e do último dia do período lectivo filtrado
            Dim dataInicioAula As DateTime = listaDatasPeriodo.Item(0)
            Dim dataFimPeriodo As DateTime
            If totalAulasFaltasPorPeriodo Then
                ' In period-only mode each period takes its own start and end pair from
                ' listaDatasPeriodo; the cumulative branch below keeps item 0 as the start.
                Select Case (periodo)
                    Case 1
                        dataFimPeriodo = listaDatasPeriodo.Item(1)
                    Case 2
                        dataInicioAula = listaDatasPeriodo.Item(2)
                        dataFimPeriodo = listaDatasPeriodo.Item(3)
                    Case 3
                        dataInicioAula = listaDatasPeriodo.Item(4)
                        dataFimPeriodo = listaDatasPeriodo.Item(5)
                End Select
            Else
                Select Case (periodo)
                    Case 1
                        dataFimPeriodo = listaDatasPeriodo.Item(1)
                    Case 2
                        dataFimPeriodo = listaDatasPeriodo.Item(3)
                    Case 3
                        dataFimPeriodo = listaDatasPeriodo.Item(5)
                End Select
            End If

            ' Disciplines, with their option groups and enrolment-line keys, come from
            ' DaListaDisciplinasAlunoRegAvaliacoes.
            Dim dtInfoAluno = TurmaService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)

            Dim listaDtoDisciplinaAluno As List(Of DALDTOs.DTODisciplinaAluno) = dtInfoAluno

            Dim pks As IEnumerable(Of Tuple(Of Integer, Integer)) = listaDtoDisciplinaAluno.Select(Function(x) Tuple.Create(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar))
            Dim notas = MatriculasService.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkMatricula, pks, periodo, True)

            ' These grade-line keys link each discipline's synthesis grade to its parameters in
            ' both lists.
            Dim pksLinhas As List(Of Integer) = notas.Select(Function(x) x.PK_LinhaMatriculaNota).ToList()

            Dim DTOParCur As List(Of DALDTOs.DTOParametroCurriculoDisciplinaAvaliacao) = Nothing
            Dim DTOParCurProf As List(Of DALDTOs.DTOParametroCurriculoDisciplinaAvaliacao) = Nothing
            If comParametros Then

                DTOParCur = MatriculasService.DaListaParametrosParaRelatorios(pksLinhas, periodo)

                Dim Pservice = New EnsinoSecundario.ProfessorService

                DTOParCurProf = Pservice.DaListaParametrosParaRelatoriosSecundario(pksLinhas, periodo)
            End If


            Dim matricula As New Matricula(pkMatricula)
            Dim turma As New Turma(matricula.Fk_Turma)
            Dim pdasService As New PDAsService
            ' Enrolment lines are loaded once and searched per discipline for the AM and EF
            ' substitutions.
            Dim dataSituacao = (From l As LinhaMatricula In New LinhaMatriculaCollection().Where(LinhaMatricula.Columns.Fk_Matricula, matricula.Pk_Matricula).Load()).ToList()

            For Each dtoDisciplinaAluno As DALDTOs.DTODisciplinaAluno In dtInfoAluno
                ' Attendance is queried per discipline for the chosen period; Nothing is replaced
                ' by an empty DTO.
                Dim dtFaltas = pdasService.DaPDAsEFaltasAluno(turma.AnoLectivo, pkMatricula, dtoDisciplinaAluno.Pk_Disciplina, periodo, True, False, dtoDisciplinaAluno.Fk_GrupoOpcaoDisciplinar, pkTurma, False)
                If (dtFaltas Is Nothing) Then
                    dtFaltas = New DALDTOs.DTOPDAFaltasAluno()
                End If


                Dim notaSintese = notas.Find(Function(x) x.PK_Disciplina = dtoDisciplinaAluno.Pk_Disciplina)

                Dim temParametro = False

                ' The description replaces a "--" value; this text is what Avaliacao_Qualitativa
                ' shows unless a status code overrides it.
                Dim NomeExtensoDisc As String = If(notaSintese.Valor = "--", notaSintese.Descricao, notaSintese.Valor)

                If Not IsNumeric(notaSintese.Valor) Then

                    ' Apenas acumular nas alíneas as que não são as do tipo “Ver Parecer”
                    If (Trim(notaSintese.Valor) <> "") Then
                        lstAlineas.Add(notaSintese.Valor & " » " & notaSintese.Descricao)
                    End If
                End If

                ' Disciplinary absences go into the unjustified count before it is copied into the
                ' row's locals.
                dtFaltas.FaltasInjustificadas += dtFaltas.FaltasDisciplinares


                Dim faltasJustificadas = dtFaltas.FaltasJustificadas
                Dim faltasInjustificadas = dtFaltas.FaltasInjustificadas
                Dim faltasTotais = dtFaltas.FaltasTotais
                Dim apreviadas = dtFaltas.AulasPrevistas
                Dim aDadas = dtFaltas.AulasDadas
                Dim aAssistidas = dtFaltas.AulasAssistidas
                Dim grau As String = dtoDisciplinaAluno.Grau

                If comParametros Then
                    ' Class years 14 to 16 use the teacher-service list, all others the
                    ' enrolment-service list.
                    If (turma.Fk_Ano = 14 Or turma.Fk_Ano = 15 Or turma.Fk_Ano = 16) Then

                        For Each dtoParametro In DTOParCurProf.FindAll(Function(x) x.PK_LinhaMatriculaNota = notaSintese.PK_LinhaMatriculaNota)
                            If dtoParametro.Nota = "" And dtoParametro.NotaArea = "" Then
                                Continue For
                            End If

                            ' "Sem Domínio" is blanked case-insensitively on the DTO, leaving
                            ' Dominio empty for that parameter.
                            If Not String.IsNullOrWhiteSpace(dtoParametro.Area) AndAlso String.Equals(dtoParametro.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                                dtoParametro.Area = ""
                            End If
                            ' One row per usable parameter, with the area grade in Class_Dominio
                            ' and the grade as read in Avaliacao_Qualitativa.
                            dtResultado.Rows.Add(dtoDisciplinaAluno.NomeExtenso, TalroZoExtensions.FillEmpty(NomeExtensoDisc, "--"), dtoParametro.Area, dtoParametro.Parametro, dtoParametro.Nota, notaSintese.Sintese, apreviadas, aDadas, aAssistidas, faltasJustificadas, faltasInjustificadas, faltasTotais, dtoParametro.NotaArea, grau)
                            temParametro = True
                        Next
                    Else

                        For Each dtoParametro In DTOParCur.FindAll(Function(x) x.PK_LinhaMatriculaNota = notaSintese.PK_LinhaMatriculaNota)
                            If dtoParametro.Nota = "" And dtoParametro.NotaArea = "" Then
                                Continue For
                            End If

                            If Not String.IsNullOrWhiteSpace(dtoParametro.Area) AndAlso String.Equals(dtoParametro.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                                dtoParametro.Area = ""
                            End If
                            dtResultado.Rows.Add(dtoDisciplinaAluno.NomeExtenso, TalroZoExtensions.FillEmpty(NomeExtensoDisc, "--"), dtoParametro.Area, dtoParametro.Parametro, dtoParametro.Nota, notaSintese.Sintese, apreviadas, aDadas, aAssistidas, faltasJustificadas, faltasInjustificadas, faltasTotais, dtoParametro.NotaArea, grau)
                            temParametro = True
                        Next
                    End If


                    ' Parameter rows stand in for the plain row and bypass the status
                    ' substitution.
                    If (temParametro) Then
                        Continue For
                    End If
                End If

                Dim d = dtoDisciplinaAluno.Pk_LinhaMatricula
                Dim idSituacao = dataSituacao.Find(Function(x) x.Pk_LinhaMatricula = d)

                If Not idSituacao Is Nothing Then
                    ' Status 2 dated no later than dataFimPeriodo turns the grade into AM. With
                    ' periodo 3, that means on or before item 5.
                    If idSituacao.Fk_SituacaoMatricula = 2 AndAlso idSituacao.DataSituacao <= dataFimPeriodo Then
                        NomeExtensoDisc = "AM"
                    End If
                End If

                If (turma.Fk_Ano = 14 Or turma.Fk_Ano = 15 Or turma.Fk_Ano = 16) Then
                    If Not idSituacao Is Nothing Then
                        ' For class years 14 to 16, status 4 within the period turns the grade
                        ' into EF.
                        If idSituacao.Fk_SituacaoMatricula = 4 AndAlso idSituacao.DataSituacao <= dataFimPeriodo Then
                            NomeExtensoDisc = "EF"
                        End If
                    End If
                End If

                ' Plain row, with an empty string in each parameter column and in Class_Dominio.
                dtResultado.Rows.Add(dtoDisciplinaAluno.NomeExtenso, TalroZoExtensions.FillEmpty(NomeExtensoDisc, "--"), "", "", "", notaSintese.Sintese, apreviadas, aDadas, aAssistidas, faltasJustificadas, faltasInjustificadas, faltasTotais, "", grau)

            Next

            dtResultado.AcceptChanges()

            ' Returned without the Alinea column when no discipline produced a row.
            If dtResultado.Rows.Count = 0 Then
                Return dtResultado
            End If

            ' The summary is attached to the first row only, after all rows exist; the remaining
            ' rows keep DBNull in Alinea.
            dtResultado.Columns.Add("Alinea", GetType(String))
            dtResultado.AcceptChanges()
            Dim row = dtResultado.Rows(0)
            row("Alinea") = String.Join("; ", lstAlineas.Distinct())
            dtResultado.AcceptChanges()

            Return dtResultado
        End Function

    End Class
End Namespace
