' Builds and saves secondary-school CEI enrolments from the curricular data model.
' GetDisciplinasMatricula lists the first-shift subject offers of the year-10 to year-12 classes
' of a school year. GetDisciplinasMatriculaAluno lists the offers a given student is already
' enrolled in, and both methods turn raw rows into DTODisciplinasCEI with the same display rules.
' SaveMatriculaCEI takes a chosen list of those DTOs and makes the student's enrolment lines for
' the year match it, creating the enrolment first when the student has no lines that year. The
' IDOfertaTurno carried by each DTO is the key that links the listing methods to the save.
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace MatriculaSecundarioCEI
    ''' <summary>
    ''' Row shape shared by both listing methods and SaveMatriculaCEI; the string properties hold
    ''' display text, and the ID properties are keys copied from the query row, read with 0 as the
    ''' fallback.
    ''' </summary>
    Public Class DTODisciplinasCEI
        ''' <summary>
        ''' "G" for component ids 1 and 2, "E" for 3 to 6, and empty for any other id, including a
        ''' subject with no component mapping.
        ''' </summary>
        Public Property Componente As String
        Public Property Disciplina As String
        Public Property Turma As String
        Public Property IDTurma As Integer
        Public Property IDDisciplina As Integer
        Public Property IDGrupo As Integer
        Public Property IDComponente As Integer
        ''' <summary>
        ''' SaveMatriculaCEI uses only this ID, which becomes LinhaMatricula.Fk_OfertaTurno.
        ''' </summary>
        Public Property IDOfertaTurno As Integer
    End Class
    Public Class MatriculaCEIService

        ''' <summary>
        ''' Returns one DTO per distinct combination of the selected columns, so a subject offered
        ''' in several classes appears once per class; a year with no matching classes gives an
        ''' empty list.
        ''' </summary>
        Public Function GetDisciplinasMatricula(anoLectivo As Integer) As List(Of DTODisciplinasCEI)
            Dim lDisciplinas As New List(Of DTODisciplinasCEI)
            ' The left outer join keeps subjects that have no
            ' CorrespondenciaTipoDisciplinasSecundario row, so their component column comes back
            ' empty. DISTINCT applies across all eight columns, and OfertaTurno.Numero = 1 keeps
            ' only the first-numbered shift of each offer.
            Dim qDisciplinas = DB.Select(
                                        "DISTINCT " & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina,
                                        Disciplina.Columns.NomeExtenso,
                                        Turma.Columns.Designacao,
                                        Turma.Columns.Pk_Turma,
                                        Turma.Columns.Fk_Ano,
                                        MatrizCurricular.Columns.Fk_Disciplina,
                                        MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                        OfertaTurno.Columns.Pk_OfertaTurno
                                       ).From(Turma.Schema).
                                          InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                                          InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                                          InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
                                          LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                                          InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                                          Where(Turma.Columns.Fk_Ano).In(14, 15, 16).
                                          And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                                          And(OfertaTurno.Columns.Numero).IsEqualTo(1).
                                          ExecuteDataSet().Tables(0)


            For Each d As DataRow In qDisciplinas.Rows
                Dim shortName = ""
                ' Each column is read with a fallback of an empty string or 0, so a missing value
                ' still produces a DTO.
                Dim disciplinaNome = d.Try(Of String)(Disciplina.Columns.NomeExtenso, "")
                Dim turmaNome = d.Try(Of String)(Turma.Columns.Designacao, "")
                Dim IDTurma = d.Try(Of Integer)(Turma.Columns.Pk_Turma, 0)
                Dim IDDisciplina = d.Try(Of Integer)(MatrizCurricular.Columns.Fk_Disciplina, 0)
                Dim IDGrupo = d.Try(Of Integer)(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim IDComponente = d.Try(Of Integer)(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
                Dim IDOfertaTurno = d.Try(Of Integer)(OfertaTurno.Columns.Pk_OfertaTurno, 0)
                Dim IDAno = d.Try(Of Integer)(Turma.Columns.Fk_Ano, 0)
                ' Example: component id 4 gives "E", while id 0, from a missing correspondence
                ' row, matches no case and leaves an empty label.
                Select Case IDComponente
                    Case 1, 2
                        shortName = "G"
                    Case 3 To 6
                        shortName = "E"
                End Select
                ' Option groups 25, 26 and 43 get the suffixes " (LI)", " (LII)" and " (LIII)", so
                ' a subject X in group 26 becomes "X (LII)"; any other group leaves the name
                ' unchanged.
                Select Case IDGrupo
                    Case 25
                        disciplinaNome &= " (LI)"
                    Case 26
                        disciplinaNome &= " (LII)"
                    Case 43
                        disciplinaNome &= " (LIII)"
                End Select
                ' Year ids 14, 15 and 16, the only ones the query admits, become the prefixes "10º
                ' ", "11º " and "12º "; class "A" in year 15 is shown as "11º A".
                Select Case IDAno
                    Case 14
                        turmaNome = "10º " & turmaNome
                    Case 15
                        turmaNome = "11º " & turmaNome
                    Case 16
                        turmaNome = "12º " & turmaNome
                End Select


                ' The raw IDs are stored next to the formatted text; SaveMatriculaCEI later reads
                ' IDOfertaTurno from them.
                lDisciplinas.Add(New DTODisciplinasCEI With {
                                                      .Componente = shortName,
                                                      .Disciplina = disciplinaNome,
                                                      .Turma = turmaNome,
                                                      .IDTurma = IDTurma,
                                                      .IDDisciplina = IDDisciplina,
                                                      .IDGrupo = IDGrupo,
                                                      .IDComponente = IDComponente,
                                                      .IDOfertaTurno = IDOfertaTurno
                                                      })
            Next

            Return lDisciplinas
        End Function

        ''' <summary>
        ''' Same output shape and formatting as GetDisciplinasMatricula, but driven by the student's
        ''' enrolment lines instead of the class offer list, and with no filter on the class year.
        ''' </summary>
        Public Function GetDisciplinasMatriculaAluno(idAluno As Integer, anoLectivo As Integer) As List(Of DTODisciplinasCEI)
            Dim lDisciplinas As New List(Of DTODisciplinasCEI)
            ' Reaches the student through LinhaMatricula and Matricula, keeping enrolments of the
            ' given year whose situation is not 7. There is no DISTINCT and no shift-number filter
            ' here, so each enrolment line produces its own row.
            Dim qDisciplinas = DB.Select(
                                        CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina,
                                        Disciplina.Columns.NomeExtenso,
                                        Turma.Columns.Designacao,
                                        Turma.Columns.Pk_Turma,
                                        Turma.Columns.Fk_Ano,
                                        MatrizCurricular.Columns.Fk_Disciplina,
                                        MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                        OfertaTurno.Columns.Pk_OfertaTurno
                                       ).From(Turma.Schema).
                                         InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                                         InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                                         InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
                                         LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                                         InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                                         InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                                         InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                                         Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                                         And(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno).
                                         And(Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7).
                                         ExecuteDataSet.Tables(0)


            ' This row mapping matches GetDisciplinasMatricula, so any change to the labels there
            ' must be repeated here.
            For Each d As DataRow In qDisciplinas.Rows
                Dim shortName = ""
                Dim disciplinaNome = d.Try(Of String)(Disciplina.Columns.NomeExtenso, "")
                Dim turmaNome = d.Try(Of String)(Turma.Columns.Designacao, "")
                Dim IDTurma = d.Try(Of Integer)(Turma.Columns.Pk_Turma, 0)
                Dim IDDisciplina = d.Try(Of Integer)(MatrizCurricular.Columns.Fk_Disciplina, 0)
                Dim IDGrupo = d.Try(Of Integer)(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim IDComponente = d.Try(Of Integer)(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
                Dim IDOfertaTurno = d.Try(Of Integer)(OfertaTurno.Columns.Pk_OfertaTurno, 0)
                Dim IDAno = d.Try(Of Integer)(Turma.Columns.Fk_Ano, 0)
                Select Case IDComponente
                    Case 1, 2
                        shortName = "G"
                    Case 3 To 6
                        shortName = "E"
                End Select
                Select Case IDGrupo
                    Case 25
                        disciplinaNome &= " (LI)"
                    Case 26
                        disciplinaNome &= " (LII)"
                    Case 43
                        disciplinaNome &= " (LIII)"
                End Select
                Select Case IDAno
                    Case 14
                        turmaNome = "10º " & turmaNome
                    Case 15
                        turmaNome = "11º " & turmaNome
                    Case 16
                        turmaNome = "12º " & turmaNome
                End Select


                lDisciplinas.Add(New DTODisciplinasCEI With {
                                                      .Componente = shortName,
                                                      .Disciplina = disciplinaNome,
                                                      .Turma = turmaNome,
                                                      .IDTurma = IDTurma,
                                                      .IDDisciplina = IDDisciplina,
                                                      .IDGrupo = IDGrupo,
                                                      .IDComponente = IDComponente,
                                                      .IDOfertaTurno = IDOfertaTurno
                                                      })
            Next

            Return lDisciplinas
        End Function

        ''' <summary>
        ''' Reconciles the student's enrolment lines for the year with lDisciplinas. Offers in the
        ''' list get a line if they lack one, and existing lines for offers not in the list are
        ''' deleted. turma supplies the class and year stored on the enrolment.
        ''' </summary>
        Public Sub SaveMatriculaCEI(idAluno As Integer, turma As DTOTurmas, anoLectivo As Integer, lDisciplinas As List(Of DTODisciplinasCEI), ip As String, user As String)
            ' Uses the same filter as GetDisciplinasMatriculaAluno (year, student, situation other
            ' than 7) and returns the enrolment id and offer id of each existing line.
            Dim qOfertasTurnoAluno = DB.Select(
                        Matricula.Columns.Pk_Matricula,
                        OfertaTurno.Columns.Pk_OfertaTurno
                       ).From(GalmelioDal.DALENSINOBASICO.Turma.Schema).
                         InnerJoin(OfertaCurricular.Fk_TurmaColumn, GalmelioDal.DALENSINOBASICO.Turma.Pk_TurmaColumn).
                         InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                         InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                         InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                         Where(GalmelioDal.DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                               And(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno).
                               And(Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7).
                         ExecuteDataSet.Tables(0)

            ' Holds the existing offer ids; the update branch removes every id that is still
            ' chosen, leaving only the ones to delete.
            Dim lofertas = qOfertasTurnoAluno.Distinct(OfertaTurno.Columns.Pk_OfertaTurno)
            ' The enrolment id comes from the first column, Pk_Matricula, of the first row.
            Dim idMatricula = qOfertasTurnoAluno.FirstCell(Of Integer)(0)

            ' When the student has no existing lines for the year, a new CEI enrolment is created
            ' and every chosen offer becomes a line.
            If lofertas.Count = 0 Then
                Dim nMatricula As New Matricula(idMatricula)
                nMatricula.Fk_Aluno = idAluno
                nMatricula.Fk_Turma = turma.PK_Turma
                nMatricula.NumeroOrdemTurma = 0
                nMatricula.Fk_Nivel = turma.FK_Ano
                nMatricula.AlunoComNEE = False
                nMatricula.Fk_AnoNaTurma = turma.FK_Ano
                nMatricula.NaoSujeitoAvaliacao = False
                nMatricula.Fk_SituacaoDaMatricula = 1
                nMatricula.DataMatricula = Now.Date
                nMatricula.AlunoPIEF = False
                nMatricula.ExportaAlunoMISI = True
                nMatricula.Cei = True
                ' The enrolment is saved before the log entry and the lines, both of which read
                ' Pk_Matricula from it.
                nMatricula.Save
                Dim logservice As New LogService(user, ip)
                ' The log entry records the enrolment id, the student and the school year.
                logservice.SetLog("699bb026-7261-4ee9-8e64-241177eba876", "Matricula Criada como CEI: (PK_Matricula," & nMatricula.Pk_Matricula & "), (Aluno, " & nMatricula.Fk_Aluno & "), (AnoLectivo, " & anoLectivo & ")", Nothing, "")
                ' Lines are collected in memory and written by a single BatchSave after the loop.
                Dim lLinhas As New LinhaMatriculaCollection
                For Each disc In lDisciplinas
                    Dim nlinha As New LinhaMatricula
                    nlinha.Fk_Matricula = nMatricula.Pk_Matricula
                    nlinha.Fk_OfertaTurno = disc.IDOfertaTurno
                    nlinha.Fk_SituacaoMatricula = 1
                    lLinhas.Add(nlinha)
                Next
                lLinhas.BatchSave
            Else
                ' For an existing enrolment, only the class is updated; the other stored enrolment
                ' fields are left as they are.
                Dim nMatricula As New Matricula(idMatricula)
                nMatricula.Fk_Turma = turma.PK_Turma
                nMatricula.Save
                Dim lLinhas As New LinhaMatriculaCollection
                For Each disc In lDisciplinas
                    ' Example: stored offers {10, 11, 12} and chosen {11, 13}; 11 is removed from
                    ' lofertas, 13 gets a new line, and 10 and 12 are left for deletion.
                    If lofertas.Contains(disc.IDOfertaTurno) Then
                        lofertas.Remove(disc.IDOfertaTurno)
                    Else
                        Dim nlinha As New LinhaMatricula
                        nlinha.Fk_Matricula = nMatricula.Pk_Matricula
                        nlinha.Fk_OfertaTurno = disc.IDOfertaTurno
                        nlinha.Fk_SituacaoMatricula = 1
                        lLinhas.Add(nlinha)
                    End If
                Next
                ' New lines are written before any deletion runs.
                lLinhas.BatchSave
                Dim logservice As New LogService(user, ip)
                ' Whatever remains in lofertas was enrolled before but is not chosen now, so each
                ' one is logged and its line deleted. If every previously enrolled offer is still
                ' chosen, this loop does nothing.
                For Each nDeleteOferta In lofertas
                    logservice.SetLog("Disciplina CEI apagada", "IDMatricula:" & idMatricula & ", IDOfertaTurno:" & nDeleteOferta, Nothing, "")
                    ' The delete matches both the offer id and this enrolment's id, so lines of
                    ' other enrolments on the same offer are not touched.
                    DB.Delete().From(LinhaMatricula.Schema).Where(LinhaMatricula.Columns.Fk_OfertaTurno).IsEqualTo(nDeleteOferta).
                        And(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(idMatricula).
                        Execute()
                Next
            End If
        End Sub

    End Class
End Namespace
