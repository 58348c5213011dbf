' Runs consistency checks on secondary-school academic records (habilitações) and builds report
' tables for a school year. The first two functions take one in-memory DTOHabilitacoesSecundario
' and return False at the first grade row that breaks a rule. The analysis functions read
' enrolments from the Basico connection and habilitações and student identities from the Ident
' connection, then return one DataTable of offending students each. DaDadosParaReport runs four of
' these analyses and names each result. CorrigeLEValidacao changes data: it rewrites either the
' stored grade rows or an enrolment line so the two sides agree.
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports DAL = InovarDal.DALENSINOBASICO
Imports DAL_Ident = InovarDal.DALIDENT

Namespace EnsinoSecundario
Public Class ValidacaoService

    ' 1. Valida notas sem: máximo 1 insuficiência a partir do 10ºano
    ' 2. Apagar notas do 10ºano negativas seguidas
    Public Function RemoveNotasInferioresA8EApagaNegativasSeguidas(hab As DTOHabilitacoesSecundario) As Boolean
        Dim util As New GLOBAL_.UtilService

        If hab Is Nothing Then
            Return True
        Else
            ' apague as notas 10º ano inferiores a 8
            For Each nota In hab.Lista_Notas

                'Se disciplina é OPP então continue
                If nota.FK_Disciplina = 11 Then Continue For

                ' Se 10 ano existi Notas Menoes do que 8 Remover
                If IsNumeric(nota.Nota10_Ano) AndAlso util.CDouble(nota.Nota10_Ano) < 8 Then Return False
                If IsNumeric(nota.Nota11_Ano) AndAlso util.CDouble(nota.Nota11_Ano) < 8 Then Return False
                If IsNumeric(nota.Nota12_Ano) AndAlso util.CDouble(nota.Nota12_Ano) < 8 Then Return False

                ' Se Erros Seguidos Maior que 1 Remover Tudo
                'remove logo que encontre
                Dim errosSeguidos As Integer = 0
                ' The counter starts at zero for each discipline. It counts grades below 10 year
                ' by year, and a passing 11th-year grade resets it to 0. Example: 9, 11, 9 gives
                ' 1, then 0, then 1, so the row passes. 9, 9, 12 reaches 2, so the function
                ' returns False. Grades below 8 have already returned at the checks above, so only
                ' grades from 8 up to 10 reach this counter.
                If nota.Nota10_Ano <> "" And util.CDouble(nota.Nota10_Ano) < 10 And Not {"E", "E)"}.Contains(nota.Nota10_Ano) Then errosSeguidos += 1
                If nota.Nota11_Ano <> "" And util.CDouble(nota.Nota11_Ano) < 10 And Not {"E", "E)"}.Contains(nota.Nota11_Ano) Then errosSeguidos += 1 Else If errosSeguidos > 0 Then errosSeguidos = 0
                If nota.Nota12_Ano <> "" And util.CDouble(nota.Nota12_Ano) < 10 And Not {"E", "E)"}.Contains(nota.Nota12_Ano) Then errosSeguidos += 1
                If errosSeguidos > 1 Then Return False

            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Checks the final pass condition for each discipline except 11. If every expected year has a
    ''' non-zero grade, the averaged grade must reach 10. Otherwise each present year below 10 fails
    ''' unless the matching Transita flag is set. Returns True when hab is Nothing or every row
    ''' passes.
    ''' </summary>
    Public Function CalculaOsCalculos(hab As DTOHabilitacoesSecundario) As Boolean
        Dim util As New GLOBAL_.UtilService

        If hab Is Nothing Then
            Return True
        Else
            For Each nota In hab.Lista_Notas

                'Se disciplina é OPP então continue
                If nota.FK_Disciplina = 11 Then Continue For

                ' Asks SecundarioService whether this discipline, option group and discipline type
                ' carry an exam in the habilitação's curriculum. hab.FK_Curriculo is passed in two
                ' argument positions.
                Dim comExame As Boolean = (New SecundarioService).VerificaDisciplinaComExame(nota.FK_Disciplina, nota.Fk_GrupoOpcaoDisciplinar, hab.FK_Curriculo, nota.Fk_TipoDisciplina, hab.FK_Curriculo)

                Dim Exame As Double = util.CDouble(nota.Nota_Exame)
                Dim Nota10 As Double = util.CDouble(nota.Nota10_Ano)
                Dim Nota11 As Double = util.CDouble(nota.Nota11_Ano)
                Dim Nota12 As Double = util.CDouble(nota.Nota12_Ano)

                ' Empty or non-numeric grades are kept as 0 here. Zeros are left out of
                ' notasValidas, so they do not lower the average, but they still count toward
                ' somaDasNotas.
                Dim somaDasNotas As Double = Nota10 + Nota11 + Nota12
                Dim notasValidas As New List(Of Double)
                If Nota10 <> 0 Then notasValidas.Add(Nota10)
                If Nota11 <> 0 Then notasValidas.Add(Nota11)
                If Nota12 <> 0 Then notasValidas.Add(Nota12)

                ' HABILITAÇÔES COM ANOS - DISCIPLINAS
                Dim listaDosAnosQueNaoTem = (New SecundarioService).DaListaAnosQueDisciplinaNaoTem(hab.FK_Curriculo, nota.FK_Disciplina, nota.Fk_TipoDisciplina)
                ' Expected number of graded years: 3, minus the years the curriculum lists as
                ' missing for this discipline, minus each year marked "E" or "E)". Example: one
                ' missing year and one "E" leaves 1 expected grade.
                Dim anosExistentes = 3 - listaDosAnosQueNaoTem.Count
                If {"E", "E)"}.Contains(nota.Nota10_Ano) Then anosExistentes = anosExistentes - 1
                If {"E", "E)"}.Contains(nota.Nota11_Ano) Then anosExistentes = anosExistentes - 1
                If {"E", "E)"}.Contains(nota.Nota12_Ano) Then anosExistentes = anosExistentes - 1

                ' Caso for Certificado (existem 3 anos) ou tem o nº de notas esperado
                If anosExistentes = notasValidas.Count Then
                    'SE EXISTE TODOS OS ANOS VERIFICA A MÉDIA
                    Dim notaventilacao As Double = Math.Round(somaDasNotas / notasValidas.Count, 0, MidpointRounding.AwayFromZero)
                    ' With an exam, the rounded average and the exam grade go through
                    ' ClassificacoesService.CalculaMedia, and that result is what is compared with
                    ' 10.
                    If comExame Then notaventilacao = ClassificacoesService.CalculaMedia(notaventilacao, Exame)
                    If (notaventilacao < 10) Then Return False
                Else

                    ' CASO NÃO TIVER EXAME E O ALUNO TRANSITE DE ABOSOLUTO NÂO VERIFICA CADA ANO INDIVIDUAL
                    Dim NotaFinal As Double = (New GLOBAL_.UtilService).CDouble(nota.NotaFinal)

                    ' VERIFICAR SE CADA NOTA É MENOR QUE 10 SE O ALUNO NÂO TRANSITAR DE ABOLUTO
                    If Not listaDosAnosQueNaoTem.Contains(14) And Not Nota10 = 0 Then ' se diferente de 0 e menor que 10
                        If Nota10 < 10 And Not hab.Transita10Ano Then
                            Return False
                        End If
                    End If

                    If Not listaDosAnosQueNaoTem.Contains(15) And Not Nota11 = 0 Then ' se diferente de 0 e menor que 10
                        If Nota11 < 10 And Not hab.Transita11Ano Then
                            Return False
                        End If
                    End If

                    If Not listaDosAnosQueNaoTem.Contains(16) And Not Nota12 = 0 Then ' se diferente de 0 e menor que 10
                        ' The 12th year also fails when NotaFinal is below 10, even if the
                        ' 12th-year grade itself passes, unless Transita12Ano is set.
                        If (Nota12 < 10 Or NotaFinal < 10) And Not hab.Transita12Ano Then
                            Return False
                        End If
                    End If
                End If

            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Lists students enrolled in years 14, 15 or 16 of the given school year whose non-articulated
    ''' habilitação repeats the same discipline, option group and type. The result has one row per
    ''' student, with process number, name and the repeated discipline names.
    ''' </summary>
    Function AnaliseDiscForaDoCursoDuplicadas(anoLectivo As Integer) As DataTable
        ' seleciona todos os alunos que frequentam o secundario
        Dim q As String = "SELECT FK_Aluno FROM M_Matricula JOIN M_Turma ON FK_Turma = PK_Turma WHERE AnoLectivo = @anoLectivo AND FK_Ano IN (14, 15, 16)"
        Dim dtAlunosAno As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, q, SQL.Parameter("anoLectivo", anoLectivo))
        Dim distinctAlunos As List(Of Integer) = dtAlunosAno.Distinct(Of Integer)("FK_Aluno")

        ' procura todas as habilitações destes alunos
        Dim dictAlunosDrops As New Dictionary(Of Integer, List(Of Integer))
        ' All habilitações of those students are loaded at once. Their grade rows are then fetched
        ' with one query per habilitação.
        q = "SELECT * FROM D_HabilitacoesSecundario WHERE EnsinoArticulado = 0 AND FK_Aluno IN " & GLOBAL_.UtilService.BuildIN(distinctAlunos, "")
        Dim dtHabs As DataTable = SQL.Q(SubsonicProviderHelpers.Ident, q, SQL.EmptyParam)
        For Each hab As DataRow In dtHabs.Rows
            Dim pk As Integer = hab("PK_HabilitacoesSecundario")
            q = "SELECT * FROM D_HabilitacoesSecundarioNotas WHERE FK_HabilitacoesSecundario = @idHab"
            Dim dtNotas As DataTable = SQL.Q(SubsonicProviderHelpers.Ident, q, SQL.Parameter("idHab", pk))

            ' conta disciplinas duplicadas
            Dim duplicadas As New List(Of Integer)
            Dim dict As New List(Of String)
            For Each nota As DataRow In dtNotas.Rows
                Dim disc As Integer = nota("FK_Disciplina")
                Dim grupo As Integer = nota("FK_GrupoOpcaoDisciplinar")
                Dim tipo As Integer = nota("FK_TipoDisciplina")
                ' Discipline ids above 20000 are skipped and never count as duplicates.
                If disc > 20000 Then Continue For
                ' The key joins discipline, group and type, so the same discipline under another
                ' type or group is not a duplicate. Every occurrence after the first adds the
                ' discipline id again, so a triple occurrence lists it twice.
                If dict.Contains(disc & "#" & grupo & "#" & tipo) Then
                    duplicadas.Add(disc)
                End If
                dict.Add(disc & "#" & grupo & "#" & tipo)
            Next
            ' é um duplicado por ser 1 disciplina a mais que outra - caso a_contrario assume-se que é erro de duplicação de disciplina já efetuado
            If dict.Count <> dict.Distinct.Count Then
                If dict.Count = 0 Then
                    Continue For

                Else
                    ' The student id is the dictionary key. If a student has several habilitações
                    ' with duplicates, the last one processed replaces the earlier lists.
                    dictAlunosDrops(hab.[Try]("FK_Aluno", 0)) = duplicadas
                End If
            End If
        Next


        ' gera dtaOutput
        Dim dt As New DataTable
        dt.Columns.Add("Processo", GetType(String))
        dt.Columns.Add("Nome", GetType(String))
        dt.Columns.Add("Disciplinas", GetType(String))
        dt.AcceptChanges()
        For Each item As KeyValuePair(Of Integer, List(Of Integer)) In dictAlunosDrops
            q = "SELECT NumeroProcesso, Nome FROM I_IdentAluno WHERE PK_IdentAluno = @key"
            Dim dtAluno As DataTable = SQL.Q(SubsonicProviderHelpers.Ident, q, SQL.Parameter("key", item.Key))
            ' Assumes the student exists in I_IdentAluno. The first column is the process number
            ' and the second is the name.
            Dim aProcess As Integer = dtAluno.Rows(0)(0)
            Dim aNome As String = dtAluno.Rows(0)(1)

            Dim discs As List(Of Integer) = item.Value
            q = "SELECT * FROM C_Disciplina WHERE PK_Disciplina IN " & GLOBAL_.UtilService.BuildIN(discs, "")
            Dim dtOutput As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, q, SQL.EmptyParam)

            Dim disciplinasStr As String = ""
            For Each disc As DataRow In dtOutput.Rows
                ' Discipline names are joined as " name; " pieces, so the string has a leading
                ' space and a trailing "; ".
                disciplinasStr &= " " & disc.[Try]("NomeExtenso") & "; "
            Next
            dt.Rows.Add(aProcess, aNome, disciplinasStr)
        Next
        Return dt
    End Function

    ''' <summary>
    ''' Flags students enrolled in the given school year whose non-articulated habilitação, in one
    ''' of the courses with internal code 200 to 203 marked official, has too many disciplines of
    ''' some type. The result is process number and name only.
    ''' </summary>
    Public Function AnalisarHabComDisc(anoLectivo As Integer) As DataTable
        ' seleciona todos os alunos que frequentam o EA

        Dim dt As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, "SELECT PK_Curso FROM C_Curso WHERE Codigo_Interno IN (200, 201, 202, 203) AND CursoOficial <> 0", SQL.EmptyParam)
        Dim ListaCursos As List(Of Integer) = dt.Distinct(Of Integer)("PK_Curso")

        ' seleciona todos os alunos que frequentam o secundario
        Dim dtAlunosAno As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, "SELECT DISTINCT FK_Aluno FROM M_Matricula JOIN M_Turma ON FK_Turma = PK_Turma WHERE AnoLectivo = @anoLectivo", SQL.Parameter("anoLectivo", anoLectivo))
        Dim distinctAlunos As List(Of Integer) = dtAlunosAno.Distinct(Of Integer)("FK_Aluno")

        Dim q As String = "SELECT * FROM D_HabilitacoesSecundario WHERE EnsinoArticulado = 0 AND FK_Curriculo IN " & GLOBAL_.UtilService.BuildIN(ListaCursos, "")
        Dim dtHabs As DataTable = SQL.Q(SubsonicProviderHelpers.Ident, q, SQL.EmptyParam)
        Dim dict As New List(Of Integer)
        For Each habRow As DataRow In dtHabs.Rows
            Dim idAluno As Integer = habRow("FK_Aluno")
            Dim idHab As Integer = habRow("PK_HabilitacoesSecundario")
            Dim transita12ano As Boolean = habRow("Transita12Ano")

            ' verificar se habilitacao pertence a um aluno deste ano (só habs
            If Not distinctAlunos.Contains(idAluno) Then Continue For

            ' buscar notas desta habilitação
            q = "SELECT * FROM D_HabilitacoesSecundarioNotas WHERE FK_HabilitacoesSecundario = @pk"
            Dim dtNotas As DataTable = SQL.Q(SubsonicProviderHelpers.Ident, q, SQL.Parameter("pk", idHab))

            ' contar tipodisciplinas das notas
            Dim countA As Integer = dtNotas.Select("FK_TipoDisciplina = 1").Count
            Dim countB As Integer = dtNotas.Select("FK_TipoDisciplina = 2").Count
            Dim countC As Integer = dtNotas.Select("FK_TipoDisciplina = 3").Count
            Dim countD As Integer = dtNotas.Select("FK_TipoDisciplina = 4").Count
            Dim countE As Integer = dtNotas.Select("FK_TipoDisciplina = 5").Count
            Dim countF As Integer = dtNotas.Select("FK_TipoDisciplina = 6").Count

            If countA > 4 Then
                dict.Add(idAluno)
            ElseIf countB > 1 Then
                dict.Add(idAluno)
            ElseIf countC > 2 Then
                dict.Add(idAluno)
            ElseIf countD > 2 Then
                dict.Add(idAluno)
            ElseIf transita12ano Then
                ' caso transite não engloba as disciplina não classificadas
                If countE > 2 Then
                    dict.Add(idAluno)
                ElseIf countF + countE > 2 Then
                    dict.Add(idAluno)
                End If
            Else
                Continue For

            End If
        Next


        ' gera dtaOutput
        Dim dtOutput As New DataTable
        dtOutput.Columns.Add("Processo", GetType(String))
        dtOutput.Columns.Add("Nome", GetType(String))
        dtOutput.AcceptChanges()
        ' A student with several flagged habilitações is added once per habilitação and so appears
        ' on several output rows. Ids without an identity record are skipped.
        For Each item In dict

            q = "SELECT NumeroProcesso, Nome FROM I_IdentAluno WHERE PK_IdentAluno = @l"
            Dim dt_2 As DataTable = SQL.Q(SubsonicProviderHelpers.Ident, q, SQL.Parameter("l", item))
            If dt_2.Rows.Count = 0 Then
                Continue For
            End If

            dtOutput.Rows.Add(dt_2.Rows(0)("NumeroProcesso"), dt_2.Rows(0)("Nome"))

        Next
        dtOutput.AcceptChanges()
        Return dtOutput
    End Function

    ''' <summary>
    ''' Reports whether the WinGA data source answers a query on habiln1concl. Any exception, such
    ''' as a failed connection or a missing table, yields False. The rows read are discarded.
    ''' </summary>
    Public Function VerificaExisteBaseWinga() As Boolean
        Try
            Dim dt As DataTable = SQL.Q(SubsonicProviderHelpers.WinGA, "SELECT * FROM habiln1concl", SQL.EmptyParam)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Reconciles one enrolment with the student's habilitação for one discipline that is recorded
    ''' under the wrong type. If correctoMatricula is True, the enrolment is taken as right and the
    ''' grade rows are retyped. Otherwise the enrolment line is moved to an offering with the
    ''' correct discipline, group and type. Nothing changes when no matching rows are found.
    ''' </summary>
    Public Sub CorrigeLEValidacao(idMatricula As Integer, correctoMatricula As Boolean, idDisciplinaCorrecta As Integer, idGrupoCorrecto As Integer, idTipoCorrecto As Integer, idTipoErrado As Integer)
        Dim util As New GLOBAL_.UtilService

        ' Encontrar Matricula
        Dim matric As New DAL.Matricula(idMatricula)

        ' Por notas na Habilitação
        Dim hab As New DAL_Ident.HabilitacoesSecundario(DAL_Ident.HabilitacoesSecundario.Columns.Fk_Aluno, matric.Fk_Aluno)
        If correctoMatricula Then

            ' Only grade rows of this habilitação holding the given discipline under the wrong
            ' type are changed. They receive the correct option group and type.
            Dim q As String = "UPDATE D_HabilitacoesSecundarioNotas SET FK_GrupoOpcaoDisciplinar = @idGrupoCorrecto, FK_TipoDisciplina = @idTipoCorrecto WHERE FK_HabilitacoesSecundario = @Pk_HabilitacoesSecundario AND FK_Disciplina = @idDisciplinaCorrecta AND FK_TipoDisciplina = @idTipoErrado"
            SQL.X(SubsonicProviderHelpers.Ident, q, SQL.Parameter("idGrupoCorrecto", idGrupoCorrecto), SQL.Parameter("idTipoCorrecto", idTipoCorrecto), SQL.Parameter("Pk_HabilitacoesSecundario", hab.Pk_HabilitacoesSecundario), SQL.Parameter("idDisciplinaCorrecta", idDisciplinaCorrecta), SQL.Parameter("idTipoErrado", idTipoErrado))
        Else

            Dim statement As String

            statement = "select distinct PK_OfertaTurno "
            statement &= "from C_MatrizCurricular "
            statement &= "join M_OfertaCurricular on PK_MatrizCurricular = FK_MatrizCurricular "
            statement &= "join C_CorrespondenciaTipoDisciplinasSecundario c on PK_MatrizCurricular = c.Fk_MatrizCurricular "
            statement &= "join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular "
            statement &= "where FK_Disciplina = @idDisciplinaCorrecta And FK_GrupoOpcaoDisciplinar = @idGrupoCorrecto And Fk_TipoDisciplina = @idTipoCorrecto AND FK_Turma = @Fk_Turma"
            ' Looks for an offering in the student's own class (turma) that already has the
            ' correct discipline, group and type. idOfertaTurno stays 0 when none exists.
            Dim dtOfertaTurno As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, statement, SQL.Parameter("idDisciplinaCorrecta", idDisciplinaCorrecta), SQL.Parameter("idGrupoCorrecto", idGrupoCorrecto), SQL.Parameter("idTipoCorrecto", idTipoCorrecto), SQL.Parameter("Fk_Turma", matric.Fk_Turma))
            Dim idOfertaTurno As Integer = 0
            ' VERIFICA SE EXISTE UMA OFERTA IGUAL
            If dtOfertaTurno.Rows.Count > 0 Then
                idOfertaTurno = dtOfertaTurno.Rows(0)("PK_OfertaTurno")
            End If

            statement = "select distinct Pk_LinhaMatricula "
            statement &= "from C_MatrizCurricular "
            statement &= "join M_OfertaCurricular on PK_MatrizCurricular = FK_MatrizCurricular "
            statement &= "join C_CorrespondenciaTipoDisciplinasSecundario c on PK_MatrizCurricular = c.Fk_MatrizCurricular "
            statement &= "join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular "
            statement &= "join M_LinhaMatricula on PK_OfertaTurno = FK_OfertaTurno "
            statement &= "where FK_Disciplina = @idDisciplinaCorrecta And Fk_TipoDisciplina = @idTipoErrado AND FK_Matricula = @idMatricula"
            ' Finds the student's enrolment lines whose offering holds the discipline under the
            ' wrong type.
            Dim dtLinhaMatricula As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, statement, SQL.Parameter("idDisciplinaCorrecta", idDisciplinaCorrecta), SQL.Parameter("idTipoErrado", idTipoErrado), SQL.Parameter("idMatricula", idMatricula))
            ' Se existe uma oferta/turno exacta
            If dtLinhaMatricula.Rows.Count > 0 And idOfertaTurno <> 0 Then
                SQL.X(SubsonicProviderHelpers.Basico, "UPDATE M_LinhaMatricula SET FK_OfertaTurno = @idOfertaTurno WHERE PK_LinhaMatricula = @PK_LinhaMatricula", SQL.Parameter("idOfertaTurno", idOfertaTurno), SQL.Parameter("PK_LinhaMatricula", CInt(dtLinhaMatricula.Rows(0)("PK_LinhaMatricula"))))

            End If
        End If
    End Sub

    ' Devolve a Listagem Nominal dos Alunos com uma disciplina em duplicado LE Geral
    Public Function DaListaAlunosDoAnoComMaisQue1LEGeral(anoLectivo As Integer) As DataTable
        ' The query groups enrolment lines of discipline type 2 in years 14 to 16 by enrolment. It
        ' keeps the students with more than one such line in a single enrolment, then returns
        ' their distinct process numbers and names as columns Processo and Nome.
        Dim util = New GLOBAL_.UtilService

        Dim q As String

        ' Seleciona as disciplinas a correcao
        q = "SELECT DISTINCT FK_Aluno "
        q &= "FROM M_Matricula m "
        q &= "JOIN M_LinhaMatricula ON PK_Matricula = FK_Matricula "
        q &= "JOIN M_OfertaTurno ON FK_OfertaTurno = PK_OfertaTurno "
        q &= "JOIN M_OfertaCurricular ON FK_OfertaCurricular = PK_OfertaCurricular "
        q &= "JOIN C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular "
        q &= "JOIN C_CorrespondenciaTipoDisciplinasSecundario c ON PK_MatrizCurricular = c.Fk_MatrizCurricular "
        q &= "JOIN M_Turma ON m.FK_Turma = PK_Turma "
        q &= "WHERE FK_Ano IN (14, 15, 16) AND Fk_TipoDisciplina = 2 AND AnoLectivo = @anoLectivo"
        q &= " GROUP BY PK_Matricula, FK_Aluno, AnoLectivo "
        q &= "HAVING (COUNT(Fk_TipoDisciplina) > 1)"

        Dim dt As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, q, SQL.Parameter("anoLectivo", anoLectivo))
        Dim distinctAlunos As List(Of Integer) = dt.Distinct(Of Integer)("FK_Aluno")

        ' UM PAR DE QUERYS PARA GERAR UM DATA TABAL COM OS ALUNOS COM PROBLEMA
        q = "SELECT DISTINCT NumeroProcesso AS Processo, Nome "
        q &= "FROM I_IdentAluno WHERE PK_IdentAluno IN " & GLOBAL_.UtilService.BuildIN(distinctAlunos, "")
        Return SQL.Q(SubsonicProviderHelpers.Ident, q, SQL.EmptyParam)
    End Function

    ''' <summary>
    ''' Lists students enrolled in the given school year who own more than one habilitação record.
    ''' The SQL is built from SubSonic column names with an appended IN, GROUP BY and HAVING clause.
    ''' Each flagged student is then loaded through IdentAluno to fill the process number and name
    ''' columns.
    ''' </summary>
    Public Function AlunosComMaisQue1Habilitacao(anoLectivo As Integer) As DataTable
        ' seleciona todos os alunos que frequentam o EA
        Dim dt As DataTable = DAL.DB.Select("DISTINCT " & DAL.Matricula.Columns.Fk_Aluno).From(DAL.Matricula.Schema).InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.Matricula.Fk_TurmaColumn).Where(DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet.Tables(0)
        Dim distinctAlunos As List(Of Integer) = dt.Distinct(Of Integer)(DAL.Matricula.Columns.Fk_Aluno)

        Dim q = DAL_Ident.DB.Select(DAL_Ident.HabilitacoesSecundario.Columns.Fk_Aluno).From(DAL_Ident.HabilitacoesSecundario.Schema).BuildSqlStatement
        q &= " WHERE FK_Aluno IN " & GLOBAL_.UtilService.BuildIN(distinctAlunos, "")
        q &= " GROUP BY " & DAL_Ident.HabilitacoesSecundario.Columns.Fk_Aluno
        q &= " HAVING COUNT(FK_Aluno) > 1 "
        Dim dthabs As DataTable = SQL.Q(SubsonicProviderHelpers.Ident, q, SQL.EmptyParam)
        Dim alunosComMaisHabs As List(Of Integer) = dthabs.Distinct(Of Integer)(DAL_Ident.HabilitacoesSecundario.Columns.Fk_Aluno)

        ' gera o outputdt
        Dim outputDt As New DataTable
        outputDt.Columns.Add("Processo", GetType(String))
        outputDt.Columns.Add("Nome", GetType(String))
        outputDt.AcceptChanges()
        For Each idAluno In alunosComMaisHabs
            Dim aluno As New DAL_Ident.IdentAluno(idAluno)
            outputDt.Rows.Add(aluno.NumeroProcesso, aluno.Nome)
        Next

        Return outputDt
    End Function

    ''' <summary>
    ''' Runs four analyses one after another for the same school year and returns them keyed by
    ''' Portuguese descriptions. Callers that read a result must use the exact key text, including
    ''' its spelling. The component check is stored under its own key, separate from the
    ''' duplicate-discipline result.
    ''' </summary>
    Public Function DaDadosParaReport(anoLectivo As Integer) As Dictionary(Of String, DataTable)
        Dim resultados As New Dictionary(Of String, DataTable)

        Dim validaDuplAndNegDt As DataTable = AnaliseDiscForaDoCursoDuplicadas(anoLectivo)
        Dim verificaComponentsDt = AnalisarHabComDisc(anoLectivo)
        Dim alunosComMaisLeGeralDt = DaListaAlunosDoAnoComMaisQue1LEGeral(anoLectivo)
        Dim alunosComMaisHabDt = AlunosComMaisQue1Habilitacao(anoLectivo)


        resultados("Verificia se existe habilitações com disciplinas repetidas.") = validaDuplAndNegDt
        resultados("Verifica se existe disciplinas a mais por componente.") = verificaComponentsDt
        resultados("Lista alunos com mais que uma LE Geral nas matriculas.") = alunosComMaisLeGeralDt
        resultados("Alunos com mais que uma habilitação.") = alunosComMaisHabDt

        Return resultados
    End Function
End Class
End Namespace
