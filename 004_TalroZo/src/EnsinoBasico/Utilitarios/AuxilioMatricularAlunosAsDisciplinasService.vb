' Enrols the students of a class in the subjects offered to that class by building one enrolment
' line per student and subject, then saving them all together. Run first loads the enrolment lines
' already linked to the class's offers, then walks each student against each first-turno subject
' offer. A matching existing line is reused by its key, so the save updates it instead of adding a
' duplicate. Every line built, new or reused, is written in a single BatchSave call stamped with
' modby.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports InovarDal
Namespace EnsinoBasico.Utilitarios
Class AuxilioMatricularAlunosAsDisciplinasService

    Public Sub Run(pkTurma As Integer, modby As String)

        ' Collects both new lines (key 0) and reloaded existing lines, so one batch save covers
        ' inserts and updates.
        Dim listaLMNovas As New DALENSINOBASICO.LinhaMatriculaCollection

        ' Loaded once before the loops and only read afterwards; offers with no enrolment line
        ' appear with PK_Matricula and PK_LinhaMatricula set to 0.
        Dim dtLMExistentes As DataTable = DaPKsLinhaMatriculaDaTurma(pkTurma)

        For Each idAluno As Integer In DaListaAlunosTurma(pkTurma)

            For Each r As DataRow In DaListaDisciplinasDaTurma(pkTurma).Rows

                ' Builds a DataTable filter, e.g. student 15, subject 7, no option group gives
                ' "PK_Matricula = 15 AND FK_Disciplina = 7 AND ISNULL(FK_GrupoOpcaoDisciplinar, 0)
                ' = 0", so a null group on either side compares as 0.
                Dim linhasLM() As DataRow = dtLMExistentes.Select(
                                        "PK_Matricula = " & idAluno &
                                        " AND FK_Disciplina = " & r.Try("FK_Disciplina", 0) &
                                        " AND ISNULL(FK_GrupoOpcaoDisciplinar, 0) = " & r.Try("FK_GrupoOpcaoDisciplinar", 0))

                Dim pkLM As Integer = 0
                ' The existing-lines table is not limited to turno 1, so the first match may sit
                ' on another turno; it is then moved to this row's PK_OfertaTurno below.
                If linhasLM.Length > 0 Then
                    pkLM = linhasLM(0)("PK_LinhaMatricula")
                End If

                Dim fkOT As Integer = r("PK_OfertaTurno")

                Dim lm As New DALENSINOBASICO.LinhaMatricula(pkLM)
                lm.Fk_Matricula = idAluno
                ' Each saved line, existing ones included, is reset to situation 1 with no
                ' situation date.
                lm.Fk_SituacaoMatricula = 1
                lm.DataSituacaoHasValue = False
                lm.Fk_OfertaTurno = fkOT

                listaLMNovas.Add(lm)

            Next
        Next

        ' Nothing reaches the database until this point, after both loops finish.
        listaLMNovas.BatchSave(modby)

    End Sub

    ''' <summary>
    ''' Each row pairs a subject and its option group with the PK_OfertaTurno of turno number 1 of
    ''' the class's curricular offer.
    ''' </summary>
    Private Function DaListaDisciplinasDaTurma(pkTurma As Integer) As DataTable

        'NOTA: apenas inclui primeira frequencia
        Return DALENSINOBASICO.DB.Select(
            DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " FK_Disciplina",
            DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " FK_GrupoOpcaoDisciplinar",
            DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " PK_OfertaTurno"
            ).From(DALENSINOBASICO.OfertaCurricular.Schema).
            InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
            InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn).
            Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).
            And(DALENSINOBASICO.OfertaTurno.Columns.Numero).IsEqualTo(1).
            ExecuteDataSet.Tables(0)

    End Function

    ''' <summary>
    ''' Left join keeps offers without enrolment lines; DISTINCT applies to the whole selected row,
    ''' not to PK_Matricula alone.
    ''' </summary>
    Private Function DaPKsLinhaMatriculaDaTurma(pkTurma As Integer) As DataTable
        'NOTA: pode conter repeticoes de PK_Matricula, devido a LinhaMatricula estar na OfertaTurno
        Return DALENSINOBASICO.DB.Select("DISTINCT ISNULL(" & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & ", 0) PK_Matricula",
                         "ISNULL(" & DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & ", 0) PK_LinhaMatricula",
                         DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " FK_Disciplina",
                         DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " FK_GrupoOpcaoDisciplinar").
            From(DALENSINOBASICO.MatrizCurricular.Schema).
            InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
            InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn).
            LeftOuterJoin(DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn).
            Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).
            ExecuteDataSet.Tables(0)

    End Function

    Private Function DaListaAlunosTurma(pkTurma As Integer) As List(Of Integer)
        Dim table As DataTable = DALENSINOBASICO.DB.Select _
            (DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " PK_Matricula") _
            .From(DALENSINOBASICO.Matricula.Schema) _
            .Where(DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).
            ExecuteDataSet.Tables(0)
        ' Repeated keys from the query are collapsed so each student is processed once.
        Return DataTables.Distinct(table, "PK_Matricula")
    End Function

End Class
End Namespace
