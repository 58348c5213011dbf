' Sets exam flags on active secondary qualification grade lines, based on one school year's
' enrolment grades. Run reads enrolment rows with a positive Nota_CE_1_1 or Nota_CE_2 from one
' database. It then loads the same students' active qualification lines from another database. For
' each student with no flag already set, it picks lines for Exame12Ano and Exame11Ano, and writes
' the chosen keys back in at most two bulk updates.
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Public Class AuxilioAutoFillConfigsExames
    ''' <summary>
    ''' One enrolment row of the first query, with its two grades; a grade of Nothing counts as zero
    ''' below.
    ''' </summary>
    Public Class MatriculaExameDTO
        Public Property FK_Aluno As Integer
        Public Property FK_Disciplina As Integer
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property Fk_TipoDisciplina As Integer
        Public Property Nota_CE_1_1 As Integer?
        Public Property Nota_CE_2 As Integer?
    End Class

    ''' <summary>
    ''' One qualification grade line; a flag of Nothing counts as not set.
    ''' </summary>
    Public Class HabilitacaoSecundarioDTO
        Public Property Pk_habilitacoessecundarionotas As Integer
        Public Property FK_Aluno As Integer
        Public Property FK_Disciplina As Integer
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property FK_TipoDisciplina As Integer
        Public Property Exame11Ano As Boolean?
        Public Property Exame12Ano As Boolean?
    End Class

    Public Shared Sub Run(anoL As Integer)
        ' The query is fixed to fk_ano 15 and excludes discipline 168, and each row has at least
        ' one grade above zero. anoL is joined into the text as the year value.
        Dim listaMatCE = SQL.Q(BdItem.Alunos, "select FK_Aluno, FK_Disciplina, FK_GrupoOpcaoDisciplinar, Fk_TipoDisciplina, Nota_CE_1_1, Nota_CE_2
from m_turma
join m_matricula on pk_turma = fk_turma
join m_linhamatricula on pk_matricula = fk_matricula
join m_linhamatriculanotas on pk_linhamatricula = fk_linhamatricula
join m_linhamatriculanotassecundario on PK_LinhaMatriculaNota = Fk_LinhaMatriculaNotas
join M_OfertaTurno on FK_OfertaTurno = PK_OfertaTurno
join M_OfertaCurricular on FK_OfertaCurricular = PK_OfertaCurricular
join C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular
join C_CorrespondenciaTipoDisciplinasSecundario t on PK_MatrizCurricular = t.Fk_MatrizCurricular
where fk_ano = 15 and fk_disciplina <> 168 and anolectivo = " & anoL & " and (isnull(Nota_CE_1_1, 0) > 0 or isnull(Nota_CE_2, 0) > 0)").ToTypedList(Of MatriculaExameDTO)()
        ' With no rows there are no students to look up, and the IN list below would be empty.
        If Not listaMatCE.Any() Then Return

        ' A student with two enrolment rows appears twice here and is processed twice. Duplicate
        ' keys in the later IN lists do not change the updates.
        Dim alunosFk = listaMatCE.Select(Function(x) x.FK_Aluno).ToList()

        Dim listaHabs = SQL.Q(BdItem.Administrativo, "select FK_Aluno, Pk_habilitacoessecundarionotas, FK_Disciplina, FK_GrupoOpcaoDisciplinar, FK_TipoDisciplina, Exame11Ano, Exame12Ano
from D_HabilitacoesSecundario
join D_HabilitacoesSecundarioNotas on PK_HabilitacoesSecundario = FK_HabilitacoesSecundario
where FK_Aluno in (" & alunosFk.ToCsv() & ") and Activo = 1").ToTypedList(Of HabilitacaoSecundarioDTO)()

        Dim listaExame11 = New List(Of HabilitacaoSecundarioDTO)
        Dim listaExame12 = New List(Of HabilitacaoSecundarioDTO)
        For Each fkAluno In alunosFk
            Dim habsAluno = listaHabs.FindAll(Function(x) x.FK_Aluno = fkAluno)
            Dim matsAluno = listaMatCE.FindAll(Function(x) x.FK_Aluno = fkAluno)

            ' Any line with either flag already True skips the whole student, so existing flags
            ' are left as they are.
            If habsAluno.Any(Function(x) If(x.Exame11Ano, False) OrElse If(x.Exame12Ano, False)) Then
                Continue For
            End If

            ' True when any of the student's rows has a positive grade in either column.
            Dim passouCE = False
            For Each matA As MatriculaExameDTO In matsAluno
                If If(matA.Nota_CE_1_1, 0) > 0 Then
                    passouCE = True
                ElseIf If(matA.Nota_CE_2, 0) > 0 Then
                    passouCE = True
                End If
            Next
            If Not passouCE Then Continue For

            ' The line for discipline 168 goes to Exame12Ano, even though 168 was excluded from
            ' the enrolment query.
            Dim habPortugues = habsAluno.FirstOrDefault(Function(x) x.FK_Disciplina = 168)
            If habPortugues IsNot Nothing Then
                listaExame12.Add(habPortugues)
            End If

            ' Only one or two enrolment rows get further lines; with three or more, only the 168
            ' line is flagged.
            If matsAluno.Count = 1 Then
                ' With a single row, the first line of type 3 also goes to Exame12Ano.
                Dim habGOD = habsAluno.FirstOrDefault(Function(x) x.FK_TipoDisciplina = 3)
                If habGOD IsNot Nothing Then
                    listaExame12.Add(habGOD)
                End If

                ' The line matching the row's discipline, option group and type goes to
                ' Exame11Ano.
                Dim habMATCE = habsAluno.FirstOrDefault(Function(x) x.FK_Disciplina = matsAluno.First.FK_Disciplina AndAlso x.FK_GrupoOpcaoDisciplinar = matsAluno.First.FK_GrupoOpcaoDisciplinar AndAlso x.FK_TipoDisciplina = matsAluno.First.Fk_TipoDisciplina)
                If habMATCE IsNot Nothing Then
                    listaExame11.Add(habMATCE)
                End If

            ElseIf matsAluno.Count = 2 Then

                ' With two rows, each row's matching line goes to Exame11Ano and no type 3 line is
                ' added.
                For Each matA As MatriculaExameDTO In matsAluno
                    Dim habMATCE = habsAluno.FirstOrDefault(Function(x) x.FK_Disciplina = matA.FK_Disciplina AndAlso x.FK_GrupoOpcaoDisciplinar = matA.FK_GrupoOpcaoDisciplinar AndAlso x.FK_TipoDisciplina = matA.Fk_TipoDisciplina)
                    If habMATCE IsNot Nothing Then
                        listaExame11.Add(habMATCE)
                    End If
                Next

            End If

        Next


        If listaExame11.Any() Then
            ' The two lists are written separately, so one line can receive both flags, for
            ' example a type 3 line that also matches the single row.
            SQL.X(BdItem.Administrativo, "update D_HabilitacoesSecundarioNotas set Exame11Ano = 1 where Pk_habilitacoessecundarionotas in (" & listaExame11.Select(Function(x) x.Pk_habilitacoessecundarionotas).ToList().ToCsv() & ")", SQL.EmptyParam)
        End If

        If listaExame12.Any() Then
            SQL.X(BdItem.Administrativo, "update D_HabilitacoesSecundarioNotas set Exame12Ano = 1 where Pk_habilitacoessecundarionotas in (" & listaExame12.Select(Function(x) x.Pk_habilitacoessecundarionotas).ToList().ToCsv() & ")", SQL.EmptyParam)
        End If

    End Sub
End Class
