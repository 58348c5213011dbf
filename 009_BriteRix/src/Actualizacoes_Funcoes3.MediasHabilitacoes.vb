' Batch update routines that write derived values straight into the database with SQL built as
' strings. AtualizaSwift fills SWIFT_BIC from the first four characters of NIB.
' CriaRegistoTipoSumario adds a D_TipoSumario row only when none has the given Tipo.
' CalculaMediasHabilitacoesSemEducacaoFisica loads three tables up front: qualifying habilitações,
' each student's disciplines, and their highest final grades. It then matches them in memory with
' DataTable.Select and writes the averages back one habilitação at a time.
Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DAL.UtilService

Partial Public Class Actualizacoes_Funcoes3

    Public Shared Sub AtualizaSwift(ByVal cnnIdent As String)
        Dim SQL As String = ""

        ' Each statement sets one SWIFT_BIC value for a set of NIB prefixes, and no prefix appears
        ' twice, so the order of the statements does not change the result. Rows whose prefix is
        ' not listed keep their current SWIFT_BIC. Prefixes 0033, 0078 and 0023 all receive the
        ' same value.
        SQL = "UPDATE i_identaluno SET SWIFT_BIC = 'CGDIPTPL' WHERE  LEFT(NIB, 4) = '0035'; "
        SQL += "UPDATE i_identaluno SET SWIFT_BIC = 'BESCPTPL' WHERE  LEFT(NIB, 4) = '0007'; "
        SQL += "UPDATE i_identaluno SET SWIFT_BIC = 'TOTAPTPL' WHERE  (LEFT(NIB, 4) = '0030') OR (LEFT(NIB, 4) = '0018'); "
        SQL += "UPDATE i_identaluno SET SWIFT_BIC = 'BCOMPTPL' WHERE  (LEFT(NIB, 4) = '0033') OR (LEFT(NIB, 4) = '0078'); "
        SQL += "UPDATE i_identaluno SET SWIFT_BIC = 'BBPIPTPL' WHERE  (LEFT(NIB, 4) = '0027') OR (LEFT(NIB, 4) = '0010'); "
        SQL += "UPDATE i_identaluno SET SWIFT_BIC = 'BNIFPTPL' WHERE  (LEFT(NIB, 4) = '0038') OR (LEFT(NIB, 4) = '0063'); "
        SQL += "UPDATE i_identaluno SET SWIFT_BIC = 'CCCMPTPL' WHERE  (LEFT(NIB, 4) = '0045') OR (LEFT(NIB, 4) = '0098') OR (LEFT(NIB, 4) = '0097'); "
        SQL += "UPDATE i_identaluno SET SWIFT_BIC = 'BARCPTPL' WHERE  LEFT(NIB, 4) = '0032'; "
        SQL += "UPDATE i_identaluno SET SWIFT_BIC = 'BBVAPTPL' WHERE  LEFT(NIB, 4) = '0019'; "
        SQL += "UPDATE i_identaluno SET SWIFT_BIC = 'BCOMPTPL' WHERE  LEFT(NIB, 4) = '0023'; "
        SQL += "UPDATE i_identaluno SET SWIFT_BIC = 'MPIOPTPL' WHERE  LEFT(NIB, 4) = '0036' "

        ' The whole semicolon-separated batch is sent in a single ExecuteSQL call on the
        ' connection string passed in, not on a provider's default connection.
        Actualizacoes_Funcoes.ExecuteSQL(cnnIdent, SQL)
    End Sub

    Public Shared Sub CriaRegistoTipoSumario(ByVal Tipo As Integer, ByVal Descricao As String, ByVal VersaoAtualizacao As String, ByVal NomeProvider As String)
        Dim SQL As String = ""
        Dim ds As DataSet

        'cria o registo do tipo de sumário
        SQL = "SELECT PK_TipoSumario FROM D_TipoSumario WHERE (Tipo = " & Tipo & ") GROUP BY PK_TipoSumario"
        ds = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

        If ds.Tables(0).Rows.Count = 0 Then
            ' Tipo is concatenated as a number, while Descricao and VersaoAtualizacao have their
            ' single quotes doubled to fit inside SQL literals. The version string is written to
            ' both CreatedBy and ModifiedBy.
            SQL = "INSERT INTO D_TipoSumario (Tipo, Descricao, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (" & Tipo & ", '" & Replace(Descricao, "'", "''") & "', GETDATE(), '" & Replace(VersaoAtualizacao, "'", "''") & "', GETDATE(), '" & Replace(VersaoAtualizacao, "'", "''") & "')"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
        End If
    End Sub

    Public Shared Sub CalculaMediasHabilitacoesSemEducacaoFisica(ByVal NomeProvider As String)
        Dim constr As String = DataService.GetInstance(NomeProvider).DefaultConnectionString
        Dim SQL As String = ""

        ' Only 2014 habilitações whose MCD_DecLei139 is still 0 are taken, and only if PAP, FCT,
        ' MCD and MediaCurso are all nonzero. A successful pass writes a mean of at least 10, so
        ' rows already processed are skipped on a rerun.
        SQL = "SELECT M_Habilitacao.PK_Habilitacao, M_Habilitacao.FK_Matricula, M_Habilitacao.PAP, M_Habilitacao.FCT, "
        SQL += "M_Habilitacao.MCD, M_Habilitacao.MediaCurso, M_Habilitacao.MediaAcessoES, M_Matricula.FK_Aluno, M_Turma.NumeroOfertaCurso "
        SQL += "FROM  M_Matricula INNER JOIN "
        SQL += "M_Habilitacao ON M_Matricula.PK_Matricula = M_Habilitacao.FK_Matricula INNER JOIN "
        SQL += "M_LinhaMatricula ON M_Matricula.PK_Matricula = M_LinhaMatricula.FK_Matricula INNER JOIN "
        SQL += "M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno INNER JOIN "
        SQL += "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
        SQL += "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma "
        SQL += "WHERE (M_Habilitacao.AnoLectivoConclusao = '2014') AND (M_Habilitacao.MCD_DecLei139 = 0) "
        SQL += "GROUP BY M_Habilitacao.PK_Habilitacao, M_Habilitacao.FK_Matricula, M_Habilitacao.PAP, M_Habilitacao.FCT, "
        SQL += "M_Habilitacao.MCD, M_Habilitacao.MediaCurso, M_Habilitacao.MediaAcessoES, M_Matricula.FK_Aluno, M_Turma.NumeroOfertaCurso "
        SQL += "HAVING (M_Habilitacao.PAP <> 0) AND (M_Habilitacao.FCT <> 0) AND (M_Habilitacao.MCD <> 0) AND (M_Habilitacao.MediaCurso <> 0) "
        Dim dtHab As DataTable = Actualizacoes_Funcoes.GetDataSet(constr, SQL).Tables(0)

        Dim AlunosList As List(Of Integer) = dtHab.Distinct("FK_Aluno").ToList
        Dim TurmasList As List(Of Integer) = dtHab.Distinct("NumeroOfertaCurso").ToList
        ' Exiting here, before any IN list is built, means the later queries never receive an
        ' empty student or course list.
        If AlunosList.Count = 0 Then Exit Sub

        ' This query gives one row per student, discipline and course offer, for lines not marked
        ' 'NF' and with a positive CargaHoraria. Disciplines 241 and 323 are excluded. MAX picks
        ' one IDOfertaCurricular per group, which the grade lookup below must match.
        SQL = "SELECT M_Matricula.FK_Aluno, C_Disciplina.PK_Disciplina AS IDDisciplina, C_Disciplina.NomeExtenso AS Nome, "
        SQL += "MAX(M_OfertaCurricular.PK_OfertaCurricular) AS IDOfertaCurricular, MAX(M_OfertaCurricular.CargaHoraria) AS CargaHoraria, "
        SQL += "MAX(M_Turma.NumeroOfertaCurso) AS NumeroOfertaTurma "
        SQL += "FROM M_OfertaCurricular INNER JOIN "
        SQL += "C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular INNER JOIN "
        SQL += "C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular INNER JOIN "
        SQL += "C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina INNER JOIN "
        SQL += "M_OfertaTurno ON M_OfertaCurricular.PK_OfertaCurricular = M_OfertaTurno.FK_OfertaCurricular INNER JOIN "
        SQL += "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN "
        SQL += "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN "
        SQL += "D_SituacaoMatricula ON M_LinhaMatricula.FK_SituacaoMatricula = D_SituacaoMatricula.PK_SituacaoMatricula INNER JOIN "
        SQL += "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma "
        SQL += "WHERE (M_Matricula.FK_Aluno IN " & BuildIN(AlunosList, "") & ") AND (PK_Disciplina not in (241, 323)) AND (D_SituacaoMatricula.Abreviatura <> 'NF') "
        SQL += "GROUP BY C_Disciplina.PK_Disciplina, C_Disciplina.NomeExtenso, M_OfertaCurricular.Ordem, C_Disciplina.Sigla, "
        SQL += "M_Turma.NumeroOfertaCurso, M_Matricula.FK_Aluno "
        ' The HAVING columns are grouped on, so filtering here after grouping gives the same rows
        ' as a WHERE would.
        SQL += "HAVING (MAX(M_OfertaCurricular.CargaHoraria) > 0) AND (MAX(M_Turma.NumeroOfertaCurso) IN " & BuildIN(TurmasList, "") & ") "
        SQL += "ORDER BY M_OfertaCurricular.Ordem"
        Dim dtDisciplinas As DataTable = Actualizacoes_Funcoes.GetDataSet(constr, SQL).Tables(0)

        ' MAX(ClassificacaoFinal) keeps the highest grade when a student has several enrolment
        ' lines for the same curricular offer and discipline.
        SQL = "SELECT MAX(M_LinhaMatricula.ClassificacaoFinal) AS ClassificacaoFinal, M_OfertaTurno.FK_OfertaCurricular, "
        SQL += "M_Matricula.FK_Aluno, C_MatrizCurricular.FK_Disciplina, M_Turma.NumeroOfertaCurso "
        SQL += "FROM M_OfertaTurno INNER JOIN "
        SQL += "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
        SQL += "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN "
        SQL += "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN "
        SQL += "C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular INNER JOIN "
        SQL += "C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular INNER JOIN "
        SQL += "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma "
        SQL += "GROUP BY M_OfertaTurno.FK_OfertaCurricular, M_Matricula.FK_Aluno, C_MatrizCurricular.FK_Disciplina, M_Turma.NumeroOfertaCurso "
        SQL += "HAVING (M_Matricula.FK_Aluno IN " & BuildIN(AlunosList, "") & ") AND (FK_Disciplina not in (241, 323)) "
        SQL += "AND (M_Turma.NumeroOfertaCurso IN " & BuildIN(TurmasList, "") & ") "
        Dim dtLinha As DataTable = Actualizacoes_Funcoes.GetDataSet(constr, SQL).Tables(0)

        'por cada habilitação 
        Dim qH As New DAL.HabilitacaoService
        For Each drH As DataRow In dtHab.Rows
            ' Try is given 0 as the fallback for each column read from the habilitação row.
            Dim IDAluno As Integer = drH.Try("FK_Aluno", 0)
            Dim NumeroOfertaCurso As Integer = drH.Try("NumeroOfertaCurso", 0)
            Dim PK_Habilitacao As Integer = drH.Try("PK_Habilitacao", 0)
            Dim PAP As Decimal = drH.Try(Of Decimal)("PAP", 0)
            Dim FCT As Decimal = drH.Try(Of Decimal)("FCT", 0)

            Dim NotaMDC As Decimal = Nothing
            Dim somaNotas As Double
            Dim cnt As Integer = 0
            ' The sum, count and negative count start again for each habilitação, so grades from
            ' one habilitação never reach another.
            somaNotas = 0
            Dim Negativas As Integer = 0
            Dim Classificacao As Double

            'Calcular nota da matriz curricular
            For Each dr As DataRow In dtDisciplinas.Select("FK_Aluno = " & IDAluno & " AND NumeroOfertaTurma = " & NumeroOfertaCurso & "")
                Dim IDOfertaCurricular As Integer = dr.Try("IDOfertaCurricular", 0)
                Dim IDDisciplina As Integer = dr.Try("IDDisciplina", 0)
                For Each drLinha As DataRow In dtLinha.Select("FK_Aluno = " & IDAluno & " AND NumeroOfertaCurso = " & NumeroOfertaCurso & " AND FK_OfertaCurricular = " & IDOfertaCurricular & " AND FK_Disciplina = " & IDDisciplina & "")
                    ' Only the first matching grade row is used, because both branches leave the
                    ' inner loop. cnt therefore counts disciplines that have a grade, not grade
                    ' rows.
                    cnt += 1
                    ' A missing ClassificacaoFinal falls back to 0.0 and so counts as a negative
                    ' grade.
                    Classificacao = drLinha.Try(Of Double)("ClassificacaoFinal", 0.0)
                    If Classificacao < 10 Then
                        Negativas += 1
                        Exit For
                    Else
                        somaNotas += Classificacao
                    End If
                    Exit For
                Next
            Next

            ' A habilitação with no graded discipline is skipped entirely and keeps its current
            ' values.
            If cnt = 0 Then Continue For
            ' A single grade below 10 blocks the update for the whole habilitação. The earlier sum
            ' is then simply discarded.
            If Negativas = 0 Then

                'calcular nota média de curso
                NotaMDC = Arredonda(somaNotas / cnt, 1)
                ' The rounded matrix mean, FCT and PAP are passed to HabilitacaoService to compute
                ' the two averages that are stored next to MCD_DecLei139.
                Dim MediaCursoDecLei1392014 As Double = qH.CalculaNotaMediaCurso(NotaMDC, FCT, PAP)
                Dim MediaAcessoES As Double = qH.CalculaNotaMediaAcessoEnsinoSuperior(NotaMDC, FCT, PAP)

                ' The numbers are turned into text using the current culture. Replacing a comma
                ' with a dot gives the decimal point that SQL expects, e.g. 15,3 becomes 15.3.
                SQL = "UPDATE M_Habilitacao SET MCD_DecLei139 = " & Replace(NotaMDC, ",", ".") & ", MediaCurso_DecLei139 = " & Replace(MediaCursoDecLei1392014, ",", ".") & ", " & _
                "MediaAcessoES_DecLei139 = " & Replace(MediaAcessoES, ",", ".") & " WHERE (PK_Habilitacao = " & PK_Habilitacao & ")"
                ' One UPDATE is run per habilitação, each as its own ExecuteSQL call. An error
                ' partway through leaves the earlier rows already written.
                Actualizacoes_Funcoes.ExecuteSQL(constr, SQL)
            End If
        Next
    End Sub

End Class
