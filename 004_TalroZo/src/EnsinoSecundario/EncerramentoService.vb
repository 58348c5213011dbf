Imports InovarDal
Imports InovarDal.DALENSINOBASICO

Namespace EnsinoSecundario
    ''' <summary>
    ''' The closing of a secondary school year: each enrolment's year results (the year's grade, CIF,
    ''' exam and final grade of every subject, and whether the student passes) go into the student's
    ''' active secondary record (D_HabilitacoesSecundario and its subjects), as the qualification
    ''' screens and the validation read them.
    ''' </summary>
    Public Class EncerramentoService

        ''' <summary>Closes the year of every enrolment of the class.</summary>
        Public Sub EncerraTurma(pkTurma As Integer, user As String, ip As String)
            ' Every enrolment of the class is passed on. EncerraMatricula itself skips unknown
            ' enrolments and classes whose Fk_Ano is not 14, 15 or 16.
            Dim matriculas = New MatriculaCollection().Where(Matricula.Columns.Fk_Turma, pkTurma).Load()
            For Each m As Matricula In matriculas
                EncerraMatricula(m.Pk_Matricula, user, ip)
            Next
        End Sub

        ''' <summary>Closes the school year of the student's secondary enrolments (10th to 12th year classes), by process number.</summary>
        Public Sub EncerraAluno(numeroProcesso As Integer, anoLectivo As Integer, user As String, ip As String)
            ' The student is found by process number in the identification database. If more than
            ' one student has that number, the first one returned is used; with none, nothing is
            ' done.
            Dim aluno = DALIDENT.DB.Select().From(DALIDENT.IdentAluno.Schema).
                Where(DALIDENT.IdentAluno.Columns.NumeroProcesso).IsEqualTo(numeroProcesso).
                ExecuteAsCollection(Of DALIDENT.IdentAlunoCollection)().FirstOrDefault()
            If aluno Is Nothing Then Exit Sub
            ' The student's enrolments in classes of the given school year whose Fk_Ano is 14, 15
            ' or 16. EncerraMatricula writes these Fk_Ano values into the 10th-, 11th- and
            ' 12th-year fields.
            Dim dt = DB.Select(Matricula.Pk_MatriculaColumn.QualifiedName & " Pk_Matricula").From(Matricula.Schema).
                InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
                Where(Matricula.Fk_AlunoColumn).IsEqualTo(aluno.Pk_IdentAluno).
                And(Turma.AnoLectivoColumn).IsEqualTo(anoLectivo).
                And(Turma.Fk_AnoColumn).In(14, 15, 16).
                ExecuteDataSet().Tables(0)
            For Each r As DataRow In dt.Rows
                EncerraMatricula(r.Try("Pk_Matricula", 0), user, ip)
            Next
        End Sub

        ''' <summary>
        ''' Writes one enrolment's year into the student's active record (created for the class's
        ''' course when there is none): the school year and whether the student passes it (the
        ''' enrolment's final outcome Transita or Concluiu, 1 or 3 of AverbFinalMatricula), and for
        ''' every subject line still attended (situations 1 and 8) its third-term grade as the year's
        ''' grade and its CIF, exam and final grades where they are given.
        ''' </summary>
        Public Sub EncerraMatricula(idMatricula As Integer, user As String, ip As String)
            Dim mat As New Matricula(idMatricula)
            ' An unknown enrolment, or a class outside those three Fk_Ano values, ends the call
            ' before anything is read or written.
            If mat.IsNew Then Exit Sub
            Dim turma As New Turma(mat.Fk_Turma)
            If Not {14, 15, 16}.Contains(turma.Fk_Ano) Then Exit Sub

            ' The path from the enrolment line to its subject runs through the shift offer, the
            ' curricular offer and the matrix row. The subject type comes from an outer join, so a
            ' matrix row with no type still comes back (its Fk_TipoDisciplina reads as 0 below),
            ' while a matrix row with several type rows comes back once per type.
            Dim linhas = DB.Select(LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " Pk_LinhaMatricula",
                                   MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " Fk_Disciplina",
                                   MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " Fk_GrupoOpcaoDisciplinar",
                                   MatrizCurricular.Fk_CursoColumn.QualifiedName & " Fk_Curso",
                                   CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn.QualifiedName & " Fk_TipoDisciplina",
                                   Disciplina.NomeExtensoColumn.QualifiedName & " NomeExtenso").
                From(LinhaMatricula.Schema).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
                LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                Where(LinhaMatricula.Fk_MatriculaColumn).IsEqualTo(idMatricula).
                And(LinhaMatricula.Fk_SituacaoMatriculaColumn).In(1, 8).
                ExecuteDataSet().Tables(0)
            ' Without qualifying lines, no record is created or changed.
            If dt_Vazia(linhas) Then Exit Sub

            ' The course is taken from the first line's matrix row, and it is used only when the
            ' student has no active record and a new one must be created.
            Dim hab = DaHabilitacaoAtiva(mat.Fk_Aluno, linhas.Rows(0).Try("Fk_Curso", 0))
            If hab Is Nothing Then Exit Sub

            ' The enrolment's year outcome in this class. With no outcome row, transita is False.
            Dim averb = DB.Select().From(AvaliacaoMatriculaTurma.Schema).
                Where(AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(idMatricula).
                And(AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(turma.Pk_Turma).
                ExecuteAsCollection(Of AvaliacaoMatriculaTurmaCollection)().FirstOrDefault()
            Dim transita = averb IsNot Nothing AndAlso {1, 3}.Contains(averb.Fk_AvaliacaoMatricula)
            ' A class with AnoLectivo N gives the text "N/N+1".
            Dim textoAno = turma.AnoLectivo & "/" & (turma.AnoLectivo + 1)
            ' Only the block for this class's year is written. The other years' fields keep their
            ' stored values, so closing the years one by one fills the record progressively.
            Select Case turma.Fk_Ano
                Case 14
                    hab.AnoLect10Ano = turma.AnoLectivo : hab.AnoLect10AnoTexto = textoAno : hab.Transita10Ano = transita
                Case 15
                    hab.AnoLect11Ano = turma.AnoLectivo : hab.AnoLect11AnoTexto = textoAno : hab.Transita11Ano = transita
                Case 16
                    hab.AnoLect12Ano = turma.AnoLectivo : hab.AnoLect12AnoTexto = textoAno : hab.Transita12Ano = transita
            End Select
            ' The same author string is set on ModifiedBy and passed to Save for the record and
            ' for every grade row written below.
            Dim autor = InovarDal.Utils.UtilService.BuildBySubSonic(user, ip, 50)
            hab.ModifiedBy = autor
            hab.Save(autor)

            ' The record's grade rows are loaded once into a list. New rows are added to that
            ' list, so a later line of the same subject in this enrolment finds the row instead of
            ' creating a second one.
            Dim notasHab = New DALIDENT.HabilitacoesSecundarioNotaCollection().
                Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, hab.Pk_HabilitacoesSecundario).Load().ToList()

            For Each r As DataRow In linhas.Rows
                Dim idLinha = r.Try("Pk_LinhaMatricula", 0)
                Dim idDisciplina = r.Try("Fk_Disciplina", 0)
                Dim idGrupo = r.Try("Fk_GrupoOpcaoDisciplinar", 0)
                Dim idTipo = r.Try("Fk_TipoDisciplina", 0)

                ' The line's grade row is found by Fk_LinhaMatricula, and a line without one is
                ' skipped without creating a subject row. The secondary grades (CIF, exams, final)
                ' hang off that grade row's key and may not exist; the check further down handles
                ' that case.
                Dim nota As New LinhaMatriculaNota(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, idLinha)
                If nota.IsNew Then Continue For
                Dim sec As New LinhaMatriculaNotasSecundario(LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas, nota.Pk_LinhaMatriculaNota)

                ' The first Find looks for the same subject, option group and type. The second
                ' ignores the type, so a row stored with another type, or with none (0), is reused
                ' rather than duplicated.
                Dim n = notasHab.Find(Function(x) x.Fk_Disciplina = idDisciplina AndAlso x.Fk_GrupoOpcaoDisciplinar = idGrupo AndAlso x.Fk_TipoDisciplina = idTipo)
                If n Is Nothing Then n = notasHab.Find(Function(x) x.Fk_Disciplina = idDisciplina AndAlso x.Fk_GrupoOpcaoDisciplinar = idGrupo)
                If n Is Nothing Then
                    ' A new row starts with empty text in all its grades, so only this year's
                    ' grade and whatever the secondary grades provide get filled.
                    n = New DALIDENT.HabilitacoesSecundarioNota() With {
                        .Fk_HabilitacoesSecundario = hab.Pk_HabilitacoesSecundario, .Fk_Disciplina = idDisciplina,
                        .Fk_GrupoOpcaoDisciplinar = idGrupo, .Fk_TipoDisciplina = idTipo, .NomeDisciplina = r.Try("NomeExtenso", ""),
                        .Nota10Ano = "", .Nota11Ano = "", .Nota12Ano = "", .NotaExame = "", .NotaFinal = "", .DataConclusao = New Date(1900, 1, 1)}
                    notasHab.Add(n)
                End If
                ' An enrolment line's grade stays as it is once the record was typed in by hand.
                If n.RegistoManual Then Continue For

                ' A missing third-term grade writes empty text, which clears any earlier value for
                ' that year.
                Dim notaAno = If(nota.Nota3P, "").Trim()
                Select Case turma.Fk_Ano
                    Case 14 : n.Nota10Ano = notaAno
                    Case 15 : n.Nota11Ano = notaAno
                    Case 16 : n.Nota12Ano = notaAno
                End Select
                ' Without secondary grades only the year's grade changes. CIF, exam and final
                ' grade are overwritten only when they have a value, so a blank or zero here keeps
                ' what the record already holds.
                If Not sec.IsNew Then
                    If sec.Nota_Cif > 0 Then n.Cif = sec.Nota_Cif
                    ' The exam grade is the larger of the two exam grades. For example, 12 and
                    ' "15" give 15, stored as "15"; when both are 0 the stored exam grade stays as
                    ' it is.
                    Dim exame = Math.Max(sec.Nota_Ce_1_1, EnsinoBasico.UtilService.CInteger(sec.Nota_Ce_2))
                    If exame > 0 Then n.NotaExame = exame.ToString()
                    ' NotaCF is used when it has text, and Nota_Cfd otherwise. When both are blank
                    ' the stored final grade is kept.
                    Dim final = If(String.IsNullOrWhiteSpace(sec.NotaCF), sec.Nota_Cfd, sec.NotaCF)
                    If Not String.IsNullOrWhiteSpace(final) Then n.NotaFinal = final.Trim()
                End If
                ' Every row that is not a manual one is saved, including one whose values did not
                ' change.
                n.ModifiedBy = autor
                n.Save(autor)
            Next
        End Sub

        Private Shared Function dt_Vazia(dt As DataTable) As Boolean
            ' A missing table counts the same as one with no rows.
            Return dt Is Nothing OrElse dt.Rows.Count = 0
        End Function

        ''' <summary>
        ''' The student's active secondary record; with none, a new one for the course (an official
        ''' course's record, its name, level and internal code).
        ''' </summary>
        Private Shared Function DaHabilitacaoAtiva(idAluno As Integer, idCurso As Integer) As DALIDENT.HabilitacoesSecundario
            ' The active record is any record with Activo other than 0; if there is more than one,
            ' the first one returned is used.
            Dim hab = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundario.Schema).
                Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno).
                And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).
                ExecuteAsCollection(Of DALIDENT.HabilitacoesSecundarioCollection)().FirstOrDefault()
            If hab IsNot Nothing Then Return hab
            ' Without a course key no record can be built, and EncerraMatricula then stops.
            If idCurso <= 0 Then Return Nothing
            Dim curso As New Curso(idCurso)
            hab = New DALIDENT.HabilitacoesSecundario() With {
                .Fk_Aluno = idAluno, .Activo = True, .Fk_Curriculo = curso.Pk_Curso, .CodigoInternoCurso = curso.Codigo_Interno,
                .NomeCurriculo = curso.Nome, .Fk_NivelEscolar = curso.Fk_NivelEnsino,
                .DataDiploma = New Date(1900, 1, 1), .DataProjecto = New Date(1900, 1, 1)}
            ' The new record is saved at once so that it has the Pk_HabilitacoesSecundario that
            ' EncerraMatricula's grade rows point at.
            hab.Save()
            Return hab
        End Function

        ''' <summary>
        ''' A record of a generic artistic course (internal codes 486, 487) becomes one of the official
        ''' course given: a new active record of that course with the same years and subject grades,
        ''' the generic one kept inactive, as MatriculaArtisticoServiceNew converts its records.
        ''' </summary>
        Public Sub TrataCursoGenericosArtistico(hab As DALIDENT.HabilitacoesSecundario, cursoOficial As Curso)
            If hab Is Nothing OrElse cursoOficial Is Nothing Then Exit Sub
            ' The record is reloaded by its key, so the copy is built from the stored values and
            ' not from the object passed in.
            hab = New DALIDENT.HabilitacoesSecundario(hab.Pk_HabilitacoesSecundario)
            ' The grades are read before anything is saved, and they stay attached to the old
            ' record, which is kept.
            Dim notas = New DALIDENT.HabilitacoesSecundarioNotaCollection().
                Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, hab.Pk_HabilitacoesSecundario).Load()

            ' The course fields come from the official course, and the years, their texts, the
            ' outcomes and EnsinoArticulado come from the old record. Any other field starts at
            ' its default.
            Dim novo As New DALIDENT.HabilitacoesSecundario() With {
                .Fk_Aluno = hab.Fk_Aluno, .Fk_Curriculo = cursoOficial.Pk_Curso, .CodigoInternoCurso = cursoOficial.Codigo_Interno,
                .Fk_NivelEscolar = cursoOficial.Fk_NivelEnsino, .Activo = True, .NomeCurriculo = cursoOficial.Nome,
                .Transita10Ano = hab.Transita10Ano, .Transita11Ano = hab.Transita11Ano, .Transita12Ano = hab.Transita12Ano,
                .AnoLect10Ano = hab.AnoLect10Ano, .AnoLect11Ano = hab.AnoLect11Ano, .AnoLect12Ano = hab.AnoLect12Ano,
                .AnoLect10AnoTexto = hab.AnoLect10AnoTexto, .AnoLect11AnoTexto = hab.AnoLect11AnoTexto, .AnoLect12AnoTexto = hab.AnoLect12AnoTexto,
                .EnsinoArticulado = hab.EnsinoArticulado, .DataDiploma = New Date(1900, 1, 1), .DataProjecto = New Date(1900, 1, 1)}
            ' The new record is saved before the grades so that its key exists for the copied
            ' rows.
            novo.Save()

            ' After this save the old record no longer matches DaHabilitacaoAtiva's Activo filter.
            hab.Activo = False
            hab.Save()

            For Each n As DALIDENT.HabilitacoesSecundarioNota In notas
                ' Each grade becomes a new row of the new record, field by field.
                Dim c As New DALIDENT.HabilitacoesSecundarioNota() With {
                    .Fk_HabilitacoesSecundario = novo.Pk_HabilitacoesSecundario, .Cif = n.Cif, .CompCurricular = n.CompCurricular,
                    .Conclusao = n.Conclusao, .DataConclusao = n.DataConclusao, .Exame10Ano = n.Exame10Ano, .Exame11Ano = n.Exame11Ano,
                    .Exame12Ano = n.Exame12Ano, .Fk_Disciplina = n.Fk_Disciplina, .Fk_GrupoOpcaoDisciplinar = n.Fk_GrupoOpcaoDisciplinar,
                    .Fk_TipoDisciplina = n.Fk_TipoDisciplina, .NomeDisciplina = n.NomeDisciplina, .Nota10Ano = n.Nota10Ano,
                    .Nota11Ano = n.Nota11Ano, .Nota12Ano = n.Nota12Ano, .NotaExame = n.NotaExame, .NotaFinal = n.NotaFinal}
                c.Save()
            Next
        End Sub

    End Class
End Namespace
