Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class ProfessorServiceNovoLayout

        ''' <summary>
        ''' Whether the teacher holds, actively, every shift of the discipline in the class (the
        ''' regular counterpart of the module check VerificaSeProfTemTodosTurnosModulos). A
        ''' discipline the teacher holds no shift of gives False.
        ''' </summary>
        Public Function VerificaSeProfTemTodosTurnos(pkProfessor As Integer, pkTurma As Integer, pkDisciplina As Integer) As Boolean
            Dim turnos As List(Of Integer) = DB.Select(OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " PK").From(OfertaTurno.Schema).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).
                And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).
                ExecuteDataSet().Tables(0).Distinct(Of Integer)("PK")
            Dim turnosProf As List(Of Integer) = DB.Select(OfertaProfessor.Fk_OfertaTurnoColumn.QualifiedName & " PK").From(OfertaProfessor.Schema).
                Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor).
                And(OfertaProfessor.Columns.Activo).IsNotEqualTo(0).
                And(OfertaProfessor.Columns.Fk_OfertaTurno).In(turnos.DefaultIfEmpty(0).ToList()).
                ExecuteDataSet().Tables(0).Distinct(Of Integer)("PK")
            Return turnosProf.Any() AndAlso turnos.All(Function(t) turnosProf.Contains(t))
        End Function

    End Class
End Namespace
