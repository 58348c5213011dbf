' Builds the DataTables that feed printed school reports: substitution summaries with absent
' students' process numbers, behaviour records for a student or a teacher, a student photo, a
' per-class listing with student counts and the class director, and a period-based map that
' resolves its dates before delegating. Each method declares its columns, calls AcceptChanges on
' the empty table, loads data through other services, adds rows in memory and calls AcceptChanges
' again before returning. Identities of students and teachers are fetched once per method for all
' distinct keys and then read from dictionaries inside the row loop.
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Imports System.Linq.Expressions
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico.FaltasService
Imports InovarDal.DALENSINOBASICO
Imports System.Data.SqlClient

Namespace EnsinoBasico
Partial Public Class ImpressoesService


#Region "Mapas 53 e 73"

    ''' <summary>
    ''' Produces one row per substitution summary a teacher wrote between the two dates, with the
    ''' process numbers of students absent in that lesson and either clock times or a lesson-slot
    ''' label in the Tempo column.
    ''' </summary>
    Public Function ImprimirMapa053(pkProfessor As Integer, nomeProfessor As String, anoLectivo As Integer, dataInicio As Date, dataFim As Date, pkOfertaTurno As Integer, comHoras As Boolean) As DataTable

        Dim dt As New DataTable()
        dt.Columns.Add("Docente", GetType(String))
        dt.Columns.Add("Data", GetType(String))
        dt.Columns.Add("NumSumario", GetType(Integer))
        dt.Columns.Add("Tempo", GetType(String))
        dt.Columns.Add("TextoSumario", GetType(String))
        dt.Columns.Add("FaltasAlunos", GetType(String))
        dt.Columns.Add("Disciplina", GetType(String))
        dt.Columns.Add("Ano", GetType(String))
        dt.Columns.Add("Turma", GetType(String))
        dt.Columns.Add("Integrado", GetType(String))
        dt.AcceptChanges()

        Dim svcTurmas As New EnsinoBasico.TurmaServiceNovoLayout
        Dim svcFaltas As New FaltasServiceNovoLayout
        Dim svcProf As New ProfessorService

        Dim listaSumarios = svcProf.DaListaSumariosSubstituicaoProfessor(dataInicio, dataFim, pkProfessor)

        ' With no summaries the caller still gets the empty table with all columns, and none of
        ' the class-based lookups below run with an empty key list.
        If listaSumarios.HasItems = False Then Return dt

        Dim pksTurmas As List(Of Integer) = (From x In listaSumarios Select x.FK_Turma).ToList
        ' Maps each class to whether it is pre-school; it is indexed for every summary's class
        ' below, so a class missing from it raises an error there.
        Dim dictPre = svcTurmas.VerificaTurmasPreEscolar(pksTurmas)
        ' Absences for all classes over the whole range are loaded in one call and then filtered
        ' per summary in memory with DataTable.Select.
        Dim dtFaltas = svcFaltas.DaListaPksAlunosFaltaramDiaTurmas(dataInicio, dataFim, pksTurmas)
        Dim dictAnoTurmas = svcTurmas.DaNomeTurmasComAno(pksTurmas)
        Dim svcTempoLectivo As New TempoLectivoService(pksTurmas)


        'Obter Dicionário de Matriculas relativas as turmas que têm sumários
        Dim lFalNaoInt = New MatriculaFaltaNaoIntegradoCollection().Where(MatriculaFaltaNaoIntegrado.Columns.Fk_SumarioSubstituicao, Comparison.In, (From x In listaSumarios Where x.SumarioIntegrado = False Select x.PK_SumarioProfessor).Distinct).Load.GetList

        ' Maps enrolment keys to student keys for absences recorded against non-integrated
        ' summaries; the empty branch avoids querying with an empty In list.
        Dim dictLigacaoMatsFaltNaoInt As Dictionary(Of Integer, Integer)
        Dim listaLigacaoMatsFaltNaoInt As List(Of Integer) = (From f In lFalNaoInt Select f.Fk_Matricula).Distinct.ToList()
        If listaLigacaoMatsFaltNaoInt.HasItems Then
            dictLigacaoMatsFaltNaoInt = (From mat In New GalmelioDal.DALENSINOBASICO.MatriculaCollection().Where(Matricula.Columns.Pk_Matricula, Comparison.In, listaLigacaoMatsFaltNaoInt).Load()
                                         Select mat).ToDictionary(Function(x) x.Pk_Matricula, Function(f) f.Fk_Aluno)
        Else
            dictLigacaoMatsFaltNaoInt = New Dictionary(Of Integer, Integer)
        End If

        ' Student keys from both absence sources are merged so one identity lookup covers every
        ' process number printed below.
        Dim pksAlunos As List(Of Integer) = dtFaltas.Distinct("Fk_Aluno")
        pksAlunos.AddRange(dictLigacaoMatsFaltNaoInt.Values)
        Dim identAlunos = UtilService.DaIdentAlunos(pksAlunos)

        For Each s As DTOSumariosSubstituicao In listaSumarios

            ' Always matches absences of the summary's day and class; the date is formatted the
            ' same way as the DataFalta values are compared.
            Dim filtro As String = "DataFalta = '" & s.DataSumario.To_ddmmyyyy_ZeroPadded & "' AND Fk_Turma = " & s.FK_Turma
            Dim arrFaltas As DataRow()
            ' Pre-school classes take every absence of that day, while other classes are narrowed
            ' to the same start time, the replaced discipline and its shift offer.
            If dictPre(s.FK_Turma) Then
                arrFaltas = dtFaltas.Select(filtro)
            Else
                filtro &= " AND HoraInicio = '" & s.HoraInicio & "' AND Fk_Disciplina = " & s.FK_DisciplinaQueFoiSubstituida & " AND Fk_OfertaTurno = " & s.FK_OfertaTurnoDiscSubstituida
                arrFaltas = dtFaltas.Select(filtro)
            End If

            Dim nProcesso As String = ""


            For Each r As DataRow In arrFaltas
                ' A student missing from identAlunos falls back to a new IdentAluno, so its
                ' process number is whatever that empty object holds instead of an error.
                nProcesso &= ", " & identAlunos.Try(CInt(r("Fk_Aluno")), New GalmelioDal.DALIDENT.IdentAluno()).NumeroProcesso
            Next

            If Not s.SumarioIntegrado Then
                ' Non-integrated summaries also collect absences linked directly through
                ' Fk_SumarioSubstituicao; the enrolment is translated to a student through the
                ' dictionary built above.
                Dim faltNaoInts = lFalNaoInt.FindAll(Function(f) f.Fk_SumarioSubstituicao = s.PK_SumarioProfessor)
                faltNaoInts.ForEach(Sub(f)

                                        nProcesso &= ", " & UtilService.DaIdentAluno(identAlunos, dictLigacaoMatsFaltNaoInt(f.Fk_Matricula)).NumeroProcesso

                                    End Sub)
            End If

            ' Every number was prefixed with ", ", so the first two characters are dropped: ",
            ' 120, 345" becomes "120, 345".
            If nProcesso <> "" Then nProcesso = Trim(nProcesso).Substring(2)
            Dim ano As String = ""
            Dim turma As String = dictAnoTurmas(s.FK_Turma)
            ' Gives "Integrado" or "Não Integrado".
            Dim integrado As String = If(s.SumarioIntegrado, "", "Não ") & "Integrado"
            Dim dtSumario = s.DataSumario.To_ddmmyyyy_ZeroPadded
            Dim tempo As String = s.HoraInicio & " - " & s.HoraTermo
            ' Without hours, the start and end times are replaced by the lesson-slot label the
            ' slot service finds for that class.
            If Not comHoras Then tempo = svcTempoLectivo.DaTempo(s.FK_Turma, s.HoraInicio, s.HoraTermo)

            dt.Rows.Add(nomeProfessor, dtSumario, s.NumeroSumario, tempo, s.DescricaoSumario, nProcesso, s.Nome_Disciplina, ano, turma, integrado)
        Next

        dt.AcceptChanges()
        Return dt

    End Function

#End Region


    ''' <summary>
    ''' Mapa de Comportamento do Aluno O mapa de comportamento do aluno tem o objetivo de auxiliar a sua tarefa de registar rigorosamente os factos a reter para um melhor exercício do seu trabalho curricular, permitindo ainda a síntese por parte do Conselho de Turma no final de cada período da avaliação do comportamento do aluno.
    ''' </summary>
    ''' <param name="pkMatricula"></param>
    ''' <param name="dataInicio"></param>
    ''' <param name="dataTermo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function ImprimirComportamentoAluno(pkMatricula As Integer, dataInicio As DateTime, dataTermo As DateTime) As DataTable

        ' One row per behaviour record of the enrolment inside the date range, with the recording
        ' teacher's name.
        Dim dt As New DataTable()
        dt.Columns.Add("Aluno", GetType(String))
        dt.Columns.Add("Data", GetType(DateTime))
        dt.Columns.Add("Docente", GetType(String))
        dt.Columns.Add("Disciplina", GetType(String))
        dt.Columns.Add("TextoComportamento", GetType(String))
        dt.Columns.Add("NumProcesso", GetType(Integer))
        dt.Columns.Add("Grau", GetType(Integer))
        dt.AcceptChanges()

        Dim lComportamentos = (New GLOBAL_.ComportamentoAlunoService).GetComportamentosAluno(AppItem.EnsinoBasico, pkMatricula, dataInicio, dataTermo)
        ' Teacher identities are loaded once for the distinct teachers; the lookup below assumes
        ' every teacher in the records is returned.
        Dim dictProfs = UtilService.DaIdentProfs(lComportamentos.Distinct(Function(x) x.Fk_Professor))

        For Each cmp In lComportamentos
            Dim prof = dictProfs(cmp.Fk_Professor)

            dt.Rows.Add(cmp.AlunoNome, cmp.Data, prof.Nome, cmp.Nome_Disciplina, cmp.Comportamento, cmp.AlunoProcesso, cmp.Grau)
        Next

        dt.AcceptChanges()
        Return dt

    End Function

    Function ImprimirMapa038(pkProfessor As Integer, anoLectivo As Integer, dataInicio As Date, dataTermo As Date) As DataTable

        ' One row per behaviour record a teacher registered in the school year and date range.
        Dim dt As New DataTable()
        dt.Columns.Add("Docente", GetType(String))
        dt.Columns.Add("Data", GetType(DateTime))
        dt.Columns.Add("Turma", GetType(String))
        dt.Columns.Add("NumAluno", GetType(Integer))
        dt.Columns.Add("TextoComportamento", GetType(String))
        dt.AcceptChanges()

        Dim lComportamentos = (New GLOBAL_.ComportamentoAlunoService).GetComportamentosDocente(pkProfessor, anoLectivo, dataInicio, dataTermo)


        Dim dictProfs = UtilService.DaIdentProfs(lComportamentos.Distinct(Function(x) x.Fk_Professor))

        For Each cmp In lComportamentos
            Dim prof = dictProfs(cmp.Fk_Professor).Nome

            ' The Turma column joins the class year and class name with a space.
            dt.Rows.Add(prof, cmp.Data, cmp.TurmaAno & " " & cmp.Turma, cmp.AlunoProcesso, cmp.Comportamento)
        Next

        dt.AcceptChanges()
        Return dt

    End Function

    Function ImprimirFotoAluno(IDAluno As Integer) As DataTable

        ' The table has one row when an image is stored for the student and no rows otherwise, so
        ' the report can omit the photo.
        Dim dt As New DataTable

        dt.Columns.Add("Foto", GetType(Byte()))
        dt.AcceptChanges()

        Dim foto As New GalmelioDal.DALIMAGENS.Imagem(GalmelioDal.DALIMAGENS.Imagem.Columns.Fk_Aluno, IDAluno)

        ' When no image matches the student key the object stays new and nothing is added.
        If Not foto.IsNew Then
            dt.Rows.Add(foto.ImagemX)
            dt.AcceptChanges()
        End If

        Return dt
    End Function


    ''' <summary>
    ''' Imprimir Mapa 023 da Direçao-Geral da Educação
    ''' </summary>
    ''' <param name="Turmas"></param>
    ''' <returns></returns>
    Public Function ImprimirMapa023(ByVal Turmas As List(Of DTOTurmas)) As DataTable
        ' Produces one row per class given, with school, level, class name, student count,
        ' curriculum and class director name.
        Dim svcUtil As New GLOBAL_.UtilService
        Dim svcTurmaNovoLayout As New EnsinoBasico.CurriculosServiceNovoLayout
        Dim dtMapa As DataTable
        Dim dt As New DataTable

        Dim efaService As New EducacaoFormacaoAdultos.EFAService
        Dim matriculaService As New EnsinoBasico.MatriculasNovoLayoutService


        dt.Columns.Add("Escola", GetType(String))
        dt.Columns.Add("Nivel", GetType(String))
        dt.Columns.Add("Turma", GetType(String))
        dt.Columns.Add("Num_Alunos", GetType(Integer))
        dt.Columns.Add("Curriculo", GetType(String))
        dt.Columns.Add("DT", GetType(String))

        dt.AcceptChanges()

        Dim nomeDT As String
        Dim nrAlunos As Integer = 0
        Dim nomeTurma As String
        Dim anoEscolar As String

        ' Directors are fetched once for all distinct director keys; a class whose director is not
        ' returned keeps an empty name through the ContainsKey check.
        Dim directoresTurmas = UtilService.DaIdentProfs(Turmas.Select(Function(x) x.FK_DirectorTurma).Distinct)

        For Each t In Turmas

            'Montar mapa anexado
            Dim x As DTOTurmas = t


            ' Per-class values are reset at the start of each pass because they are declared
            ' outside the loop.
            nrAlunos = 0
            nomeTurma = x.NomeTurma
            anoEscolar = x.AnoEscolar
            nomeDT = ""

            If directoresTurmas.ContainsKey(x.FK_DirectorTurma) Then
                nomeDT = directoresTurmas(x.FK_DirectorTurma).Nome
            End If

            ' How students are counted depends on the class's application area: enrolled students
            ' for professional courses, the EFA service list for adult courses, and enrolments for
            ' basic education.
            If t.AppItem_ = AppItem.Profissional Then
                'Profissional
                nrAlunos = TalroZo.GLOBAL_.Profissional.ProfissionalTurmaService.GetAlunosTurmaMatriculados(x.PK_Turma).Count

            ElseIf t.AppItem_ = AppItem.EFA Then
                'EFA
                nrAlunos = efaService.DaAlunos(x.PK_Turma, True, False).Count
                ' EFA classes lose the "EFA - " prefix in their name and their level is printed as
                ' "EFA".
                nomeTurma = nomeTurma.Replace("EFA - ", "")
                anoEscolar = "EFA"
            Else
                'EB
                'Tratar o caso dos Cursos de Educação e Formação que estavam a ser apresentados por Turma
                If t.NomeAnoEscolarFinal.Contains("CEF") Then anoEscolar = t.NomeAnoEscolarFinal.Split(" "c).Last()
                ' For CEF courses the level is the last space-separated word of the final year
                ' name, so "CEF Tipo 2" would print "2".
                Dim matriculas = matriculaService.DaListaAlunosTurmaComEncEducacao(x.PK_Turma)
                ' Only Confirmada or Transferida enrolments count towards the number of students.
                nrAlunos = matriculas.Where(Function(y) y.FK_SituacaoMatricula.IsIn(SituacaoMatricula.Confirmada, SituacaoMatricula.Transferida)).Count()
            End If


            dt.Rows.Add(x.NomeEscola, anoEscolar, nomeTurma, nrAlunos, x.Curso, nomeDT)

        Next

        dt.AcceptChanges()
        dtMapa = dt

        Return dtMapa
    End Function

#Region "Mapas Registo de faltas e avaliação"


    ''' <summary>
    ''' Mapa com Pauta de avaliações e Faltas Anuais dos Alunos. Permite ainda imprimir documento para ficha individual do aluno.
    ''' </summary>
    ''' <param name="pkTurma">PK da Turma</param>
    ''' <param name="lDisciplinas">Lista de Disciplinas a ter em conta na pauta</param>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    <Obsolete("Usar ImprimirMapa013b com as datas do período explicitas. Este overload carrega as configurações da Turma para verificar se usa semestres e usar as datas configuradas")>
    Public Function ImprimirMapa013b(pkTurma As Integer, periodo As Integer, lDisciplinas As List(Of DTODisciplina),
                                     ordemProcesso As Boolean, faltasPorPeriodo As Boolean, anoLectivo As Integer,
                                     lDatasPeriodo As List(Of Date), ordenarAlfa As Boolean,
                                     nomeAbreviado As Boolean, preencheAverbamentos As Boolean, MostraCFPauta As Boolean) As DataTable
        'Carrega as configurações da Turma para verificar se usa semestres e usar as datas configuradas
        Dim dadosPeriodo = Impressao.Helper.GetDatasSemestresOuPeriodos(pkTurma, periodo, lDatasPeriodo, faltasPorPeriodo)

        ' The helper works out the start, end and maximum EF-situation dates from the class
        ' settings, the period and the given dates; the explicit-date overload then builds the
        ' table, and lDatasPeriodo and faltasPorPeriodo serve only this date resolution.
        Return ImprimirMapa013b(pkTurma, periodo, dadosPeriodo.DataInicio, dadosPeriodo.DataTermo, dadosPeriodo.DataMaxSituacaoEF, lDisciplinas, ordemProcesso, anoLectivo, ordenarAlfa, nomeAbreviado, preencheAverbamentos, MostraCFPauta)

    End Function


#End Region

End Class
End Namespace
