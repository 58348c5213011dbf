Imports MilaLia.Core.Extensions.Data

Namespace DAL
    Partial Public Class ProfessorWebServise

        ''' <summary>
        ''' As CheckProfessorDaTodosTurnos of one shift, for the class's subject: whether the teacher is assigned to
        ''' every shift of the subject in the class (as many assignment rows as the highest shift number).
        ''' </summary>
        Public Function CheckProfessorDaTodosTurnos(ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDProfessor As Integer) As Boolean
            ' MaxTurnos is the highest shift number seen. ContT counts this teacher's assignment
            ' rows.
            Dim MaxTurnos As Integer = 0
            Dim ContT As Integer = 0

            ' The query returns every teacher's assignment rows for the subject in the class.
            ' Shift offers without any assignment row never show up.
            Dim ds As DataSet = DB.Select(ProfessorTurno.Fk_ProfessorColumn.QualifiedName, OfertaTurno.NumeroColumn.QualifiedName) _
                                  .From(ProfessorTurno.Schema) _
                                  .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                                  .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                  .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                  .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                  .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                                  .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
                                  .ExecuteDataSet
            For Each dr As Data.DataRow In ds.Tables(0).Rows
                ' With shifts 1 and 2 and the teacher in both, 2 = 2 gives True. With the teacher
                ' only in shift 2, 1 ≠ 2 gives False. With no rows at all, 0 = 0 gives True.
                MaxTurnos = Math.Max(MaxTurnos, dr.Try("Numero", 0))
                If dr.Try("FK_Professor", 0) = IDProfessor Then ContT += 1
            Next
            Return MaxTurnos = ContT
        End Function

    End Class
End Namespace
