' Reads and writes grade fields on a habilitation record, lists a student's two curriculum
' language subjects under the names used in their grades, and lists students who have a
' third-cycle habilitation record in a school year. Each record method fetches one record by
' enrolment key through ECTService.GetHabilitacao, and the writers then change it and save it. The
' listing runs one SQL query on the GESTAO database that joins into the IDENT database. It then
' adds student identity data and year names, each fetched in one bulk call.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
    Public Class HabilitacaoService
        ''' <summary>
        ''' One output row of GetAlunosComHabilitacao, built only for query rows whose student has
        ''' identity data.
        ''' </summary>
        Public Class AlunoTurmaHabilitacoesBasico
            Public Property IdAluno As Integer
            Public Property Processo As Integer
            Public Property Nome As String
            Public Property NomeTurma As String
        End Class

        ''' <summary>
        ''' The value is rounded to one decimal before saving, so 14.46 is stored as 14.5.
        ''' Math.Round rounds exact midpoints to even, so 14.25 becomes 14.2.
        ''' </summary>
        Public Sub GravaHabilitacoesDados(ByVal pkMatricula As Integer, ByVal ect As Double)
            Dim h As DALENSINOBASICO.Habilitacao = ECTService.GetHabilitacao(pkMatricula)
            h.Ect = Math.Round(ect, 1)
            h.Save()
        End Sub

        Public Function DaNotaPAFAlunoTurma(ByVal pkMatricula As Integer) As Double
            Dim h As DALENSINOBASICO.Habilitacao = ECTService.GetHabilitacao(pkMatricula)
            Return h.Paf
        End Function

        ''' <summary>
        ''' A date string that IsDate rejects, including an empty one, sets DataConclusaoHasValue to
        ''' False instead of failing. A valid string is converted with CDate under the current
        ''' culture.
        ''' </summary>
        Public Sub GravaNotaPAFAlunoTurma(ByVal pkMatricula As Integer, ByVal nota As Double, dataConclusao As String)
            Dim h As DALENSINOBASICO.Habilitacao = ECTService.GetHabilitacao(pkMatricula)
            h.Paf = nota
            If IsDate(dataConclusao) Then
                h.DataConclusao = CDate(dataConclusao)
            Else
                h.DataConclusaoHasValue = False
            End If
            h.Save()
        End Sub

        Public Function Get_NotaECT(ByVal pkMatricula As Integer) As Double
            Dim v As DALENSINOBASICO.Habilitacao = ECTService.GetHabilitacao(pkMatricula)
            Return v.Ect
        End Function

        ''' <summary>
        ''' Returns the two entries Get_LEIeLEII gives for the student's curriculum, at index 0 and
        ''' 1. Each keeps its curriculum key, but its name is replaced by the subject name found in
        ''' the student's grades when there is a match. Returns an empty list when the record has no
        ''' curriculum.
        ''' </summary>
        Public Function Get_LEIeLEII9oAno(pkAluno As Integer) As List(Of KeyValuePair(Of Integer, String))
            Dim lei9oano = New List(Of KeyValuePair(Of Integer, String))()
            Dim hab3ciclo = New DALIDENT.Habilitacoes3Ciclo(DALIDENT.Habilitacoes3Ciclo.Columns.Fk_Aluno, pkAluno)
            ' The grades are loaded through the record's key before the curriculum check, so they
            ' are ready for both lookups below.
            Dim notas = (New DALIDENT.Habilitacoes3CicloNotaCollection()).Where(DALIDENT.Habilitacoes3CicloNota.Columns.Fk_Habilitacoes3Ciclo, hab3ciclo.Pk_Habilitacoes3Ciclo).GetList()
            If hab3ciclo.Fk_Curriculo > 0 Then
                Dim servCurriculo = New CurriculosService
                lei9oano = servCurriculo.Get_LEIeLEII(hab3ciclo.Fk_Curriculo)
                If lei9oano.Count > 0 Then
                    ' A grade is matched by subject id first. If no grade has that id, the
                    ' fallback is a case-insensitive substring match, so the curriculum name
                    ' "Inglês" matches a grade named "Inglês Nível 3".
                    Dim notaLei = notas.Where(Function(x) x.Fk_Disciplina = lei9oano(0).Key)
                    Dim notaLeii = notas.Where(Function(x) x.Fk_Disciplina = lei9oano(1).Key)
                    If notaLei.Count = 0 Then
                        notaLei = notas.Where(Function(x) x.NomeDisciplina.ToLower().Contains(lei9oano(0).Value.ToLower()))
                    End If
                    If notaLeii.Count = 0 Then
                        notaLeii = notas.Where(Function(x) x.NomeDisciplina.ToLower().Contains(lei9oano(1).Value.ToLower()))
                    End If
                    If notaLei.Count > 0 Then
                        lei9oano(0) = New KeyValuePair(Of Integer, String)(lei9oano(0).Key, notaLei(0).NomeDisciplina)
                    End If
                    If notaLeii.Count > 0 Then
                        lei9oano(1) = New KeyValuePair(Of Integer, String)(lei9oano(1).Key, notaLeii(0).NomeDisciplina)
                    End If
                    Return lei9oano
                End If
            End If
            Return lei9oano
        End Function

        Public Shared Function GetAlunosComHabilitacao(anoLetivo As Integer) As List(Of AlunoTurmaHabilitacoesBasico)
            Dim tp As New List(Of AlunoTurmaHabilitacoesBasico)
            Dim sqlQ As String
            ' DISTINCT applies to the whole selected row, so a student listed in two classes
            ' yields two rows. The join on D_Habilitacoes3Ciclo keeps only students with a
            ' habilitation record.
            sqlQ = "select distinct(m.FK_Aluno), t.pk_Turma, t.Designacao, t.FK_ano " _
                   & " from m_turma t " _
                   & " join M_Matricula m on PK_Turma = FK_Turma " _
                   & " join M_LinhaMatricula on Pk_Matricula = Fk_Matricula " _
                   & " join {0}.dbo.D_Habilitacoes3Ciclo h on m.FK_Aluno = h.FK_Aluno " _
                   & " where AnoLectivo = @anoLetivo " _
                   & " and FK_Ano = 13 " _
                   & " and TransitaAno = 1 "
            ' {0} is replaced with the IDENT database name, which lets the query reach across
            ' databases. The school year is passed as a SQL parameter.
            sqlQ = sqlQ.FormatWith(SQL.GetBdName(BdItem.IDENT))
            Dim dt = SQL.Q(BdItem.GESTAO, sqlQ,
                           New SqlClient.SqlParameter("@anoLetivo", anoLetivo))
            If dt.Rows.Count = 0 Then
                Return tp
            End If

            ' Unique year ids and student ids are collected so that names and identities are
            ' fetched in one call each, not once per row.
            Dim anos As New List(Of Integer)
            Dim alunos As New List(Of Integer)
            For Each row As DataRow In dt.Rows
                Dim fkAno = row.Try("FK_Ano", 0)
                Dim fkAluno = row.Try("FK_Aluno", 0)

                If Not anos.Contains(fkAno) Then
                    anos.Add(fkAno)
                End If

                If Not alunos.Contains(fkAluno) Then
                    alunos.Add(fkAluno)
                End If
            Next

            Dim nomeAno = UtilService.HashNomeAnoEscolar(anos)
            Dim dtoAlunos = New TalroZo.GLOBAL_.AlunoService().GetIdentificacoesSimples(alunos)

            ' Grouping by IdAluno keeps only the first identity for each student, so ToDictionary
            ' cannot throw on a duplicate key.
            Dim hDtoAluno = dtoAlunos.GroupBy(Function(x) x.IdAluno).ToDictionary(Function(x) x.Key, Function(z) z.First())

            For Each row As DataRow In dt.Rows
                Dim fkAluno = row.Try("FK_Aluno", 0)
                If hDtoAluno.ContainsKey(fkAluno) = False Then
                    Continue For
                End If

                Dim a As DTOAlunoIdentSimples = hDtoAluno(fkAluno)

                Dim item As New AlunoTurmaHabilitacoesBasico
                item.IdAluno = fkAluno
                item.Nome = a.Nome
                item.Processo = a.Processo


                Dim fkAno = row.Try("FK_Ano", 0)
                ' An unknown year id gives an empty prefix, so designation "A" becomes NomeTurma "
                ' A". A known year gives the abbreviated year name, a space, then the designation.
                Dim nA As String = If(nomeAno.ContainsKey(fkAno), NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(nomeAno(fkAno)), "")
                item.NomeTurma = nA & " " & row.Try("Designacao")
                tp.Add(item)
            Next
            Return tp
        End Function

    End Class
End Namespace
