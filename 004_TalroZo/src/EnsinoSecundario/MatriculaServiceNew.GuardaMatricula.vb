Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs

Namespace EnsinoSecundario
Partial Public Class MatriculaServiceNew

    ''' <summary>
    ''' Enrols the student in the class with the subjects given: the student's enrolment in the
    ''' class is kept when there is one (its subject lines, with their grades and absences, are
    ''' replaced) and made otherwise (situation 1, enrolled today, the class's year as the student's,
    ''' with the guardian of the student's latest enrolment when mantemEncEdc, articulated teaching
    ''' when eArticulado); each subject gets a line on the first shift of the class's offer of that
    ''' subject, option group and type, in the subject's situation and grau for the class's year
    ''' (10th to 12th, keys 14 to 16). A subject the class does not offer gets no line.
    ''' </summary>
    Public Sub GuardaMatricula(disciplinas As List(Of DTODisciplinasParaMatricular), turma As DTOTurmas, aluno As DALIDENT.IdentAluno, anoLectivo As Integer,
                               user As String, ip As String, eArticulado As Boolean, mantemEncEdc As Boolean)
        If disciplinas Is Nothing OrElse turma Is Nothing OrElse aluno Is Nothing Then Exit Sub
        Dim autor = InovarDal.Utils.UtilService.BuildBySubSonic(user, ip, 50)

        Dim mat = DB.Select().From(Matricula.Schema).
            Where(Matricula.Columns.Fk_Aluno).IsEqualTo(aluno.Pk_IdentAluno).
            And(Matricula.Columns.Fk_Turma).IsEqualTo(turma.PK_Turma).
            ExecuteAsCollection(Of MatriculaCollection)().FirstOrDefault()

        If mat Is Nothing Then
            mat = New Matricula() With {.Fk_Aluno = aluno.Pk_IdentAluno, .Fk_Turma = turma.PK_Turma, .Fk_Nivel = turma.FK_Ano, .Fk_AnoNaTurma = turma.FK_Ano,
                                        .DataMatricula = Date.Today, .Fk_SituacaoDaMatricula = 1, .AlunoComEnsinoArticulado = eArticulado}
            If mantemEncEdc Then
                Dim anterior = DB.Select().From(Matricula.Schema).
                    Where(Matricula.Columns.Fk_Aluno).IsEqualTo(aluno.Pk_IdentAluno).
                    ExecuteAsCollection(Of MatriculaCollection)().OrderByDescending(Function(m) m.Pk_Matricula).FirstOrDefault()
                If anterior IsNot Nothing AndAlso anterior.Fk_EncarregadoEducacao > 0 Then mat.Fk_EncarregadoEducacao = anterior.Fk_EncarregadoEducacao
            End If
            mat.Save(autor)
        Else
            Dim linhasAntigas = New LinhaMatriculaCollection().Where(LinhaMatricula.Columns.Fk_Matricula, mat.Pk_Matricula).Load().Select(Function(l) l.Pk_LinhaMatricula).ToList()
            If linhasAntigas.Count > 0 Then
                DB.Delete().From(LinhaMatriculaNota.Schema).Where(LinhaMatriculaNota.Columns.Fk_LinhaMatricula).In(linhasAntigas).Execute()
                DB.Delete().From(MatriculaFaltum.Schema).Where(MatriculaFaltum.Columns.Fk_LinhaMatricula).In(linhasAntigas).Execute()
                DB.Delete().From(LinhaMatricula.Schema).Where(LinhaMatricula.Columns.Pk_LinhaMatricula).In(linhasAntigas).Execute()
            End If
        End If

        Dim ofertas = DB.Select(OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " Pk_OfertaTurno",
                                OfertaTurno.NumeroColumn.QualifiedName & " Numero",
                                MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " Fk_Disciplina",
                                MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " Fk_GrupoOpcaoDisciplinar",
                                CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn.QualifiedName & " Fk_TipoDisciplina").
            From(OfertaCurricular.Schema).
            InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
            InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
            LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
            Where(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(turma.PK_Turma).
            ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().OrderBy(Function(r) r.Try("Numero", 0)).ToList()

        For Each d In disciplinas
            Dim disc = d
            Dim oferta = ofertas.FirstOrDefault(Function(r) r.Try("Fk_Disciplina", 0) = disc.PK_Disciplina AndAlso r.Try("Fk_GrupoOpcaoDisciplinar", 0) = disc.Fk_GrupoOpcaoDisciplinar AndAlso
                                                    (disc.Fk_TipoDisciplina = 0 OrElse r.Try("Fk_TipoDisciplina", 0) = disc.Fk_TipoDisciplina))
            If oferta Is Nothing Then Continue For

            Dim situacao = 1, grau = 0
            Select Case turma.FK_Ano
                Case 14 : situacao = d.Fk_Situacao10Ano : grau = d.Grau10Ano
                Case 15 : situacao = d.Fk_Situacao11Ano : grau = d.Grau11Ano
                Case 16 : situacao = d.Fk_Situacao12Ano : grau = d.Grau12Ano
            End Select
            If situacao <= 0 Then situacao = 1

            Dim linha As New LinhaMatricula() With {.Fk_Matricula = mat.Pk_Matricula, .Fk_OfertaTurno = oferta.Try("Pk_OfertaTurno", 0),
                                                    .Fk_SituacaoMatricula = situacao, .DataSituacao = Date.Today}
            If grau > 0 Then linha.Grau = grau
            linha.Save(autor)
        Next
    End Sub

End Class
End Namespace
