' Finds course offerings, identified by M_Turma.NumeroOfertaCurso, that share students with active
' enrollments, and copies those students' absence records from the groups of one offering to the
' groups of another. The year-level overload lists offering numbers with such students, builds
' each offering's groups into slots by FK_Ano, and passes them to the group-level overload. That
' overload finds other offerings holding the same students and keeps one only when
' GetListaAlunosTurmasCursosComMaisQueUmaOferta returns students for the year. CopiaFaltasAlunos
' matches each source absence to target enrollment lines and hands it to CriaRegistoFalta, which
' skips duplicates; every query is a concatenated SQL string run through UtilService.GetDataSet on
' the shared cnn.
Option Compare Text

Imports BriteRix.DALDTOs
Imports BriteRix.DALIDENT
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

Namespace DAL
Partial Public Class AuxiliosService

#Region "METODOS"

    ''' <summary>
    ''' Returns one DTOCursosOferecidos per course offering that has at least one linked offering
    ''' for the given year, with up to three groups placed by curricular year. AnoLetivo is not used
    ''' in this method's own queries; it only reaches the group-level overload.
    ''' </summary>
    Public Function GetListaTurmasCursosComAlunosMaisQueUmaOferta(AnoLetivo As Integer) As List(Of DTOCursosOferecidos)
        Dim DRes As DataSet
        Dim Lista As New List(Of DTOCursosOferecidos)

        Dim sqlComm As String = ""
        Dim Util As New UtilService


        ' Selects offering numbers of groups with active enrollments whose student appears in more
        ' than one distinct NumeroOfertaCurso. The inner student subquery has no active or year
        ' filter, so an inactive enrollment in an older offering still counts towards the "more
        ' than one".
        sqlComm = "SELECT M_Turma.NumeroOfertaCurso " & _
        "FROM M_OfertaTurno INNER JOIN " & _
        "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN " & _
        "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN " & _
        "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN " & _
        "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma " & _
        "WHERE (M_Matricula.MatriculaActiva <> 0) AND (M_Matricula.FK_Aluno IN " & _
        "(SELECT M_Matricula_1.FK_Aluno " & _
                "FROM M_OfertaTurno AS M_OfertaTurno_1 INNER JOIN " & _
                "M_LinhaMatricula AS M_LinhaMatricula_1 ON M_OfertaTurno_1.PK_OfertaTurno = M_LinhaMatricula_1.FK_OfertaTurno INNER JOIN " & _
                "M_Matricula AS M_Matricula_1 ON M_LinhaMatricula_1.FK_Matricula = M_Matricula_1.PK_Matricula INNER JOIN " & _
                "M_OfertaCurricular AS M_OfertaCurricular_1 ON M_OfertaTurno_1.FK_OfertaCurricular = M_OfertaCurricular_1.PK_OfertaCurricular INNER JOIN " & _
                "M_Turma AS M_Turma_1 ON M_OfertaCurricular_1.FK_Turma = M_Turma_1.PK_Turma " & _
                "GROUP BY M_Matricula_1.FK_Aluno " & _
                "HAVING  (COUNT(DISTINCT M_Turma_1.NumeroOfertaCurso) > 1))) " & _
        "GROUP BY M_Turma.NumeroOfertaCurso " & _
        "ORDER BY M_Turma.NumeroOfertaCurso "


        DRes = Util.GetDataSet(cnn, sqlComm)

        ' The GROUP BY already makes the numbers unique, so Distinct only turns the column into a
        ' list that the loop can index.
        Dim ListaNumeroCurso As List(Of Integer) = CType(DRes.Tables(0).Distinct("NumeroOfertaCurso"), IEnumerable(Of Integer)).ToList


        For i As Integer = 0 To ListaNumeroCurso.Count - 1

            Dim IDT1 As Integer = 0
            Dim IDT2 As Integer = 0
            Dim IDT3 As Integer = 0

            Dim DesT1 As String = ""
            Dim DesT2 As String = ""
            Dim DesT3 As String = ""

            Dim NomeCurso As String = ""


            ' Loads each group of the current offering together with its course, reached through
            ' the curricular distribution and matrix. Ordering by FK_Ano decides which row is read
            ' last.
            sqlComm = "SELECT PK_Turma, M_Turma.FK_Ano, M_Turma.AnoLectivo, M_Turma.Designacao, C_Curso.Nome, PK_Curso " & _
                "FROM M_OfertaCurricular INNER JOIN " & _
                "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma INNER JOIN " & _
                "C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular INNER JOIN " & _
                "C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular INNER JOIN " & _
                "C_Curso ON C_MatrizCurricular.FK_Curso = C_Curso.PK_Curso "

            sqlComm &= "WHERE(M_Turma.NumeroOfertaCurso = " & ListaNumeroCurso(i) & ") " & _
                "GROUP BY PK_Turma, M_Turma.FK_Ano, M_Turma.AnoLectivo, M_Turma.Designacao, C_Curso.Nome, PK_Curso " & _
                "ORDER BY M_Turma.FK_Ano"


            Dim DTT As DataSet = Util.GetDataSet(cnn, sqlComm)

            Dim AnoLetivo1 As Integer = 0
            Dim AnoLetivo2 As Integer = 0
            Dim AnoLetivo3 As Integer = 0

            Dim IDCurso As Integer = 0


            For Each DR As DataRow In DTT.Tables(0).Rows

                ' Course id and name are overwritten on each row, so the last row read decides
                ' both.
                IDCurso = DR.Try("PK_Curso", 0)
                NomeCurso = DR.Try("Nome", "")

                ' Only FK_Ano 14, 15 and 16 fill a slot, and each gets its fixed label prefix.
                ' Other values are ignored. When two groups share an FK_Ano, the later row
                ' replaces the earlier one, and a slot with no row keeps ID 0 and an empty label.
                Select Case DR.Try("FK_Ano", 0)
                    Case 14
                        IDT1 = DR.Try("PK_Turma", 0)
                        DesT1 = "1(10) " & DR.Try("Designacao", "")
                        AnoLetivo1 = DR.Try("AnoLectivo", 0)
                    Case 15
                        IDT2 = DR.Try("PK_Turma", 0)
                        DesT2 = "2(11) " & DR.Try("Designacao", "")
                        AnoLetivo2 = DR.Try("AnoLectivo", 0)
                    Case 16
                        IDT3 = DR.Try("PK_Turma", 0)
                        DesT3 = "3(12) " & DR.Try("Designacao", "")
                        AnoLetivo3 = DR.Try("AnoLectivo", 0)
                End Select

            Next

            ' Empty slots are passed as 0, so the group-level query receives those zeros in its IN
            ' list.
            If GetListaTurmasCursosComAlunosMaisQueUmaOferta(IDT1, IDT2, IDT3, AnoLetivo).Count <> 0 Then
                ' The course name is cut before its first "(", so "Curso A (N4)" becomes "Curso
                ' A". A name without "(" is kept whole.
                Lista.Add(New DTOCursosOferecidos(Trim(Split(NomeCurso, "(")(0)), AnoLetivo1, AnoLetivo2, AnoLetivo3, IDCurso, IDT1, DesT1, IDT2, DesT2, IDT3, DesT3))
            End If

        Next

        Return Lista

    End Function
    ''' <summary>
    ''' For the groups of one offering, returns the other offerings where the same students have
    ''' active enrollments, each as a DTO with its own groups. The offering is kept only when the
    ''' student check for AnoLetivo finds at least one student.
    ''' </summary>
    Public Function GetListaTurmasCursosComAlunosMaisQueUmaOferta(IDTurma1 As Integer, IDTurma2 As Integer, IDTurma3 As Integer, AnoLetivo As Integer) As List(Of DTOCursosOferecidos)
        Dim DRes As DataSet
        Dim Lista As New List(Of DTOCursosOferecidos)

        Dim sqlComm As String = ""
        Dim Util As New UtilService

        ' Builds the SQL IN list from all three IDs, zeros included. For example, 31, 32 and 0
        ' give "(31,32,0)".
        Dim SelecaoTurmas As String = "(" & IDTurma1 & "," & IDTurma2 & "," & IDTurma3 & ")"


        sqlComm = "SELECT M_Turma.NumeroOfertaCurso "

        sqlComm &= "FROM  M_OfertaTurno INNER JOIN " & _
                "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN " & _
                "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN " & _
                "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN " & _
                    "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma "

        ' Outer part of the query: active enrollments of the students chosen by the subquery.
        sqlComm &= "WHERE (M_Matricula.MatriculaActiva <> 0) AND (M_Matricula.FK_Aluno IN " & _
                "(SELECT M_Matricula_1.FK_Aluno " & _
                        "FROM M_OfertaTurno AS M_OfertaTurno_1 INNER JOIN " & _
                        "M_LinhaMatricula AS M_LinhaMatricula_1 ON M_OfertaTurno_1.PK_OfertaTurno = M_LinhaMatricula_1.FK_OfertaTurno INNER JOIN " & _
                        "M_Matricula AS M_Matricula_1 ON M_LinhaMatricula_1.FK_Matricula = M_Matricula_1.PK_Matricula INNER JOIN " & _
                        "M_OfertaCurricular AS M_OfertaCurricular_1 ON M_OfertaTurno_1.FK_OfertaCurricular = M_OfertaCurricular_1.PK_OfertaCurricular INNER JOIN " & _
                        "M_Turma AS M_Turma_1 ON M_OfertaCurricular_1.FK_Turma = M_Turma_1.PK_Turma "


        ' PK_Turma here sits inside the subquery, so it limits the students to those enrolled in
        ' the source groups. The closing parentheses end both the IN subquery and its bracket.
        sqlComm &= "where (PK_Turma in " & SelecaoTurmas & ") " & _
                "GROUP BY M_Matricula_1.FK_Aluno)) "

        ' This PK_Turma belongs to the outer query. It leaves out the source groups themselves, so
        ' only other groups and their offering numbers remain.
        sqlComm &= "and  (PK_Turma not in " & SelecaoTurmas & ") " & _
        "GROUP BY M_Turma.NumeroOfertaCurso " & _
        "ORDER BY M_Turma.NumeroOfertaCurso "


        DRes = Util.GetDataSet(cnn, sqlComm)

        Dim ListaNumeroCurso As List(Of Integer) = CType(DRes.Tables(0).Distinct("NumeroOfertaCurso"), IEnumerable(Of Integer)).ToList


        For i As Integer = 0 To ListaNumeroCurso.Count - 1

            Dim IDT0 As Integer = 0
            Dim IDT1 As Integer = 0
            Dim IDT2 As Integer = 0

            Dim DesT0 As String = ""
            Dim DesT1 As String = ""
            Dim DesT2 As String = ""

            Dim NomeCurso As String = ""


            sqlComm = "SELECT PK_Turma, M_Turma.FK_Ano, M_Turma.AnoLectivo, M_Turma.Designacao, C_Curso.Nome, PK_Curso " & _
                "FROM M_OfertaCurricular INNER JOIN " & _
                "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma INNER JOIN " & _
                "C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular INNER JOIN " & _
                "C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular INNER JOIN " & _
                "C_Curso ON C_MatrizCurricular.FK_Curso = C_Curso.PK_Curso "

            sqlComm &= "WHERE(M_Turma.NumeroOfertaCurso = " & ListaNumeroCurso(i) & ") " & _
                "GROUP BY PK_Turma, M_Turma.FK_Ano, M_Turma.AnoLectivo, M_Turma.Designacao, C_Curso.Nome, PK_Curso " & _
                "ORDER BY M_Turma.FK_Ano"


            Dim DTT As DataSet = Util.GetDataSet(cnn, sqlComm)

            Dim AnoLetivo0 As Integer = 0
            Dim AnoLetivo1 As Integer = 0
            Dim AnoLetivo2 As Integer = 0

            Dim IDCurso As Integer = 0


            For Each DR As DataRow In DTT.Tables(0).Rows

                IDCurso = DR.Try("PK_Curso", 0)
                NomeCurso = DR.Try("Nome", "")

                ' Same FK_Ano mapping as the year-level overload, stored in slots 0 to 2.
                ' Unmatched slots stay 0 with an empty label.
                Select Case DR.Try("FK_Ano", 0)
                    Case 14
                        IDT0 = DR.Try("PK_Turma", 0)
                        DesT0 = "1(10) " & DR.Try("Designacao", "")
                        AnoLetivo0 = DR.Try("AnoLectivo", 0)
                    Case 15
                        IDT1 = DR.Try("PK_Turma", 0)
                        DesT1 = "2(11) " & DR.Try("Designacao", "")
                        AnoLetivo1 = DR.Try("AnoLectivo", 0)
                    Case 16
                        IDT2 = DR.Try("PK_Turma", 0)
                        DesT2 = "3(12) " & DR.Try("Designacao", "")
                        AnoLetivo2 = DR.Try("AnoLectivo", 0)
                End Select

            Next

            ' The first nonzero group of each side decides the match: IDTurma1 to IDTurma3 from the
            ' source and IDT0 to IDT2 from the candidate offering. Both are used only to read their
            ' NumeroOfertaCurso, so any group of either offering gives the same student list.
            If GetListaAlunosTurmasCursosComMaisQueUmaOferta(If(IDTurma1 <> 0, IDTurma1, If(IDTurma2 <> 0, IDTurma2, IDTurma3)), If(IDT0 <> 0, IDT0, If(IDT1 <> 0, IDT1, IDT2)), AnoLetivo).Count <> 0 Then
                ' The candidate's slots 0 to 2 go into the DTO in the same positions that slots 1
                ' to 3 take in the year-level overload.
                Lista.Add(New DTOCursosOferecidos(Trim(Split(NomeCurso, "(")(0)), AnoLetivo0, AnoLetivo1, AnoLetivo2, IDCurso, IDT0, DesT0, IDT1, DesT1, IDT2, DesT2))
            End If

        Next

        Return Lista

    End Function

    ''' <summary>
    ''' Lists the students with an active enrollment in the target offering during AnoLetivo who
    ''' also have any enrollment in the source offering. Both offerings are found through the
    ''' NumeroOfertaCurso of the group IDs given.
    ''' </summary>
    Public Function GetListaAlunosTurmasCursosComMaisQueUmaOferta(IDTurmaDe1 As Integer, IDTurmaPara1 As Integer, AnoLetivo As Integer) As List(Of DTOListaAlunosDirectorTurma)
        Dim DRes As DataSet

        Dim sqlComm As String = ""
        Dim Util As New UtilService
        Dim ListaRes As New List(Of DTOListaAlunosDirectorTurma)

        ' Both groups are loaded only to read their NumeroOfertaCurso, so any group of an offering
        ' gives the same result.
        Dim Taux1 As New Turma(IDTurmaDe1)
        Dim Taux2 As New Turma(IDTurmaPara1)

        sqlComm = "SELECT M_Matricula.FK_Aluno "

        sqlComm &= "FROM  M_OfertaTurno INNER JOIN " & _
                "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN " & _
                "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN " & _
                "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN " & _
                    "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma "

        ' The year and active-enrollment filters apply only to the target side.
        sqlComm &= "WHERE (M_Turma.NumeroOfertaCurso = " & Taux2.NumeroOfertaCurso & ") AND (M_Turma.AnoLectivo = " & AnoLetivo & ") AND (M_Matricula.MatriculaActiva <> 0) "

        sqlComm &= "AND (FK_Aluno IN (SELECT M_Matricula.FK_Aluno "

        sqlComm &= "FROM  M_OfertaTurno INNER JOIN " & _
                "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN " & _
                "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN " & _
                "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN " & _
                    "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma "

        ' The source side has no year or active filter, so any past enrollment in the source
        ' offering qualifies.
        sqlComm &= "WHERE (M_Turma.NumeroOfertaCurso = " & Taux1.NumeroOfertaCurso & ") " & _
                "GROUP BY M_Matricula.FK_Aluno)) "

        sqlComm &= "GROUP BY  M_Matricula.FK_Aluno "


        DRes = Util.GetDataSet(cnn, sqlComm)

        ' Each student is loaded again through IdentAluno for the name and process number, which
        ' means one extra lookup per returned row.
        For Each DR As DataRow In DRes.Tables(0).Rows
            Dim IDAluno As Integer = DR.Try("FK_Aluno", 0)
            Dim Itaux As New IdentAluno(IDAluno)

            ' The DTO fields that this method does not fill are set to 0.
            ListaRes.Add(New DTOListaAlunosDirectorTurma(0, IDAluno, Itaux.Nome, 0, Itaux.NumeroProcesso, 0))
        Next

        Return ListaRes

    End Function


    ''' <summary>
    ''' Copies absences of the listed students from the three source groups into their enrollment
    ''' lines in the three target groups. A log entry is written only when at least one new absence
    ''' was created.
    ''' </summary>
    Public Sub CopiaFaltasAlunos(PKTurma1De As Integer, PKTurma2De As Integer, PKTurma3De As Integer, PKTurma1Para As Integer, PKTurma2Para As Integer, PKTurma3Para As Integer, ListaAlunos As List(Of Integer), EnderecoIP As String, Utilizador As String)
        Dim DRes As DataSet
        Dim DRes2 As DataSet

        Dim sqlComm As String = ""
        Dim Util As New UtilService
        ' The same IN list of students limits both queries and is also written into the log text.
        Dim ListaIDsFaltas_DRS As String = Util.BuildIN(ListaAlunos, "")
        Dim FoiCriadoPedidosCoferencia As Boolean = False

        '######### SQL PARA SELECIONAR OS DADOS referentes as OFERTA CURRICULAR onde irão ser inseridas as faltas ############
        sqlComm = "SELECT M_Matricula.FK_Aluno, C_MatrizCurricular.FK_Disciplina, C_MatrizCurricular.FK_ComponenteFormacao, M_Turma.FK_Ano, M_LinhaMatricula.PK_LinhaMatricula " & _
        "FROM M_LinhaMatricula INNER JOIN " & _
        "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN " & _
        "M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno INNER JOIN " & _
        "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN " & _
        "C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular INNER JOIN " & _
        "C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular INNER JOIN " & _
        "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma "


        ' Target enrollment lines keep student, discipline, formation component and curricular
        ' year so that source absences can be matched to them. Offerings with CargaHoraria 0 are
        ' left out, so absences for them are never copied.
        sqlComm &= "WHERE (M_OfertaCurricular.FK_Turma IN (" & PKTurma1Para & ", " & PKTurma2Para & ", " & PKTurma3Para & ")) " & _
        "AND (M_Matricula.FK_Aluno IN " & ListaIDsFaltas_DRS & ") " & _
        "AND (M_OfertaCurricular.CargaHoraria <> 0) "


        'Efectua Pesquisa e preenchimento da Tabela
        DRes2 = Util.GetDataSet(cnn, sqlComm)


        '#########################################################################################

        '######### SQL PARA SELECIONAR OS DADOS DAS FALTAS das Turmas AS quais vamos buscar as faltas a copiar ############

        sqlComm = "SELECT M_Matricula.FK_Aluno, M_LinhaMatriculaFalta.DataFalta, M_TempoTipoFalta.Fk_TipoFalta, M_TempoTipoFalta.Tempo, C_MatrizCurricular.FK_Disciplina, C_MatrizCurricular.FK_ComponenteFormacao, M_Turma.FK_Ano " & _
        "FROM M_TempoTipoFalta INNER JOIN " & _
        "M_LinhaMatriculaFalta ON M_TempoTipoFalta.FK_LinhaMatriculaFalta = M_LinhaMatriculaFalta.PK_LinhaMatriculaFalta INNER JOIN " & _
        "M_LinhaMatricula ON M_LinhaMatriculaFalta.FK_LinhaMatricula = M_LinhaMatricula.PK_LinhaMatricula INNER JOIN " & _
        "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN " & _
        "M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno INNER JOIN " & _
        "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN " & _
        "C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular INNER JOIN " & _
        "C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular INNER JOIN " & _
        "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma "


        'SOMENTE FALTAS DAS TURMAS DE ORIGEM DOS ALUNOS INDICADOS
        sqlComm &= "WHERE (M_OfertaCurricular.FK_Turma IN (" & PKTurma1De & ", " & PKTurma2De & ", " & PKTurma3De & ")) " & _
        "AND (M_Matricula.FK_Aluno IN " & ListaIDsFaltas_DRS & ") "

        'Efectua Pesquisa e preenchimento da Tabela
        DRes = Util.GetDataSet(cnn, sqlComm)

        '###########################
        'PESQUISA REGISTOS ENCONTRADOS
        Dim IDAluno As Integer = 0
        ' These hold the current absence row's values and are reset from that row on each pass of
        ' the loop.
        Dim DiaFalta As Date
        Dim NumTipoFalta As Integer = 0
        Dim Tempo As Integer = 0
        Dim PKDisciplina As Integer
        Dim PKComponente As Integer
        Dim AnoCurricular As Integer
        ' Sentinel returned when DataFalta is missing, so the skip test below can detect a row
        ' without a date.
        Dim DataDiaDef As New Date(1900, 1, 1)
        For Each DR As DataRow In DRes.Tables(0).Rows

            'PARA CADA REGISTO PROCURA ONDE COLCOCAR A FALTA
            IDAluno = DR.Try("FK_Aluno", 0)
            ' DR.Try gives the default when the column cannot be read, which is how a missing
            ' date, type or period ends up as the sentinel or 0.
            DiaFalta = DR.Try("DataFalta", DataDiaDef)
            NumTipoFalta = DR.Try("FK_TipoFalta", 0)
            Tempo = DR.Try("Tempo", 0)
            PKDisciplina = DR.Try("FK_Disciplina", 0)
            PKComponente = DR.Try("FK_ComponenteFormacao", 0)
            AnoCurricular = DR.Try("FK_Ano", 0)

            '####
            'Valida algumas Condições que podem não interesses

            'se as condições de inserção não existem passa ao proximo registo
            If NumTipoFalta = 0 Or Tempo = 0 Or DiaFalta = DataDiaDef Then
                ' Rows with no absence type, no period or no date cannot form a valid absence and
                ' are skipped. Or evaluates all three tests, which is harmless here.
                Continue For
            End If

            ' A source absence matches only a target line with the same student, discipline,
            ' component and FK_Ano. For example, student 100 with discipline 5, component 2 and
            ' year 15 needs a target line with exactly those four values. When several lines
            ' match, the absence is copied to each of them.
            For Each r As DataRow In DRes2.Tables(0).Select("FK_Aluno = " & IDAluno & " AND FK_Disciplina = " & PKDisciplina & " AND FK_ComponenteFormacao = " & PKComponente & " AND FK_Ano = " & AnoCurricular & " ")

                'Cria Nova Falta
                Dim PKLinhamF As Integer = r.Try("PK_LinhaMatricula", 0)
                ' A row without an enrollment line key gives no place to attach the absence.
                If PKLinhamF = 0 Then
                    Continue For
                Else
                    ' Returns False when an identical absence already exists, so running the copy
                    ' again adds nothing.
                    Dim FoiCriado As Boolean = CriaRegistoFalta(PKLinhamF, DiaFalta, NumTipoFalta, Tempo)
                    If FoiCriado Then
                        ' One creation is enough to trigger the log, even if every other absence
                        ' was a duplicate.
                        FoiCriadoPedidosCoferencia = True
                    End If
                End If

            Next

        Next
        '###########################


        'se foram criadas faltas regista o log
        If FoiCriadoPedidosCoferencia Then

            ' The log is written once per call, after the loop, rather than once per absence.
            Dim L As New LogService

            ' The group IDs are joined with '#' and followed by the same student IN list that was
            ' used in the queries.
            Dim LogTexto As String = "Copiou Faltas das Turmas '" & PKTurma1De & "'#'" & PKTurma2De & "'#'" & PKTurma3De & "' Para as Turmas '" & PKTurma1Para & "'#'" & PKTurma2Para & "'#'" & PKTurma3Para & "' dos Alunos " & ListaIDsFaltas_DRS & " "
            L.SaveLog("AUXILIO COPIA FALTAS ENTRE CURSOS", EnderecoIP, LogTexto, "", Nothing, Utilizador)

        End If

    End Sub
    ''' <summary>
    ''' Creates an absence on an enrollment line unless one already exists with the same date,
    ''' absence type and period. Returns True only when new records were saved.
    ''' </summary>
    Private Function CriaRegistoFalta(PKLinhaM As Integer, DiaFalta As Date, FKTipoFalta As Integer, Tempo As Integer) As Boolean
        Dim DRes As DataSet
        Dim Logtexto As String = ""
        Dim Util As New UtilService

        Logtexto = "SELECT M_LinhaMatriculaFalta.PK_LinhaMatriculaFalta "

        Logtexto &= "FROM  M_TempoTipoFalta INNER JOIN M_LinhaMatriculaFalta ON M_TempoTipoFalta.FK_LinhaMatriculaFalta = M_LinhaMatriculaFalta.PK_LinhaMatriculaFalta "

        ' Only the date part is compared, so a time of day on the source date does not stop a
        ' duplicate from being found.
        Logtexto &= "WHERE (" & UtilService.SQLDateEqual(LinhaMatriculaFaltum.Columns.DataFalta, DiaFalta.Date) & ") AND (M_TempoTipoFalta.Fk_TipoFalta = " & FKTipoFalta & ") "

        Logtexto &= "AND (M_TempoTipoFalta.Tempo = " & Tempo & ") AND (M_LinhaMatriculaFalta.FK_LinhaMatricula = " & PKLinhaM & ") "

        Logtexto &= "GROUP BY M_LinhaMatriculaFalta.PK_LinhaMatriculaFalta"

        DRes = Util.GetDataSet(cnn, Logtexto)

        ' An absence on the same date with a different period or type is not a duplicate, and it
        ' gets its own new absence line.
        If DRes.Tables(0).Rows.Count = 0 Then
            'Cria Falta
            Dim LinhaF As New LinhaMatriculaFaltum(0)
            LinhaF.Fk_LinhaMatricula = PKLinhaM
            LinhaF.DataFalta = DiaFalta.Date
            ' The absence line must be saved first, because the period record below is linked to
            ' it through its key.
            LinhaF.Save()

            Dim TempoF As New TempoTipoFaltum(0)
            ' The period and type record points to the line just saved and completes the absence.
            TempoF.Fk_LinhaMatriculaFalta = LinhaF.Pk_LinhaMatriculaFalta
            TempoF.Tempo = Tempo
            TempoF.Fk_TipoFalta = FKTipoFalta
            TempoF.Save()

            Return True
        Else
            'Ja Existe
            Return False
        End If

    End Function
#End Region


End Class
End Namespace
