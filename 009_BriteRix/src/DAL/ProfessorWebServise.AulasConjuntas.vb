Imports DTOs = BriteRix.DALDTOs

Namespace DAL
Partial Public Class ProfessorWebServise

    ''' <summary>
    ''' The professor's joint-lesson groups in AnoLectivo at one school: each group number maps to the
    ''' professor's shift assignments in that group, one entry per class subject shift. No group gives an
    ''' empty dictionary.
    ''' </summary>
    Public Function Check_ProfessorTemAulasConjuntas(ByVal IDProfessor As Integer, ByVal AnoLectivo As Integer, ByVal IDEscola As Integer) As Dictionary(Of Integer, List(Of DTOs.DTOGrupoAulasConjuntas))
        ' The joins run from the teacher's shift assignment through shift offer, curricular offer,
        ' distribution and matrix to the subject, and to the class. The inner join to
        ' GrupoAulasConjunta drops assignments that have no joint-lesson group row. Every column
        ' is a GroupBy, so rows the joins repeat collapse to one per distinct combination.
        ' Ordering by group and then by class year fixes the order inside each group's list.
        Dim ds As DataSet = DB.Select(New SubSonic.Aggregate(GrupoAulasConjunta.Pk_GrupoAulasConjuntasColumn, "IDAulasConjuntas", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(GrupoAulasConjunta.GrupoColumn, "Grupo", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(ProfessorTurno.Pk_ProfessorTurnoColumn, "IDOfertaProfessor", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(OfertaCurricular.Pk_OfertaCurricularColumn, "IDOfertaCurricular", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, "Fk_Turma", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Turma.DesignacaoColumn.QualifiedName, "NomeTurma", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Turma.Fk_AnoColumn, "IDAno", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Disciplina.Pk_DisciplinaColumn, "IDDisciplina", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Disciplina.NomeExtensoColumn, "Disciplina", SubSonic.AggregateFunction.GroupBy)) _
                        .From(ProfessorTurno.Schema) _
                        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                        .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                        .InnerJoin(GrupoAulasConjunta.Fk_OfertaTurnoProfessorColumn, ProfessorTurno.Pk_ProfessorTurnoColumn) _
                        .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                        .Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
                        .And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                        .And(OfertaCurricular.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                        .OrderAsc(GrupoAulasConjunta.Columns.Grupo).OrderAsc(Turma.Columns.Fk_Ano) _
                        .ExecuteDataSet

        ' Keys are group numbers, created on the first row of each group. With no matching rows
        ' the dictionary is returned empty, not Nothing.
        Dim grupos As New Dictionary(Of Integer, List(Of DTOs.DTOGrupoAulasConjuntas))
        For Each drs As DataRow In ds.Tables(0).Rows
            ' Only Grupo is checked for DBNull; the other columns go straight through CInt and
            ' CStr, so they must be filled.
            If drs("Grupo") Is DBNull.Value Then Continue For
            Dim grupo = CInt(drs("Grupo"))
            ' For example, rows of groups 1, 1 and 2 give key 1 with two entries and key 2 with
            ' one entry, in the query's class-year order.
            If Not grupos.ContainsKey(grupo) Then grupos(grupo) = New List(Of DTOs.DTOGrupoAulasConjuntas)
            ' The constructor takes eight values. The shift offer and curricular offer keys are
            ' not among them, so they are set as properties afterwards.
            Dim aula As New DTOs.DTOGrupoAulasConjuntas(CInt(drs("IDAulasConjuntas")), CInt(drs("IDOfertaProfessor")), grupo, CInt(drs("Fk_Turma")),
                                                       CStr(drs("NomeTurma")), CInt(drs("IDDisciplina")), CStr(drs("Disciplina")), CInt(drs("IDAno")))
            aula.FK_OfertaTurno = CInt(drs("IDOfertaTurno"))
            aula.PK_OfertaCurricular = CInt(drs("IDOfertaCurricular"))
            ' The group's list is looked up again through the dictionary, so both the newly
            ' created list and an existing one receive the entry.
            grupos(grupo).Add(aula)
        Next
        ' Each group's list holds one entry per distinct assignment row of the teacher in that
        ' group.
        Return grupos
    End Function

End Class
End Namespace
