Imports BriteRix.DALDTOs

Namespace DAL
Partial Public Class AuxiliosService

    ''' <summary>
    ''' The classes of one school year as GetListaTurmas(AnoLetivo) lists them; with SoTurmasComAlunos, only the
    ''' classes that have an active enrolment (every caller passes False).
    ''' </summary>
    Public Function GetListaTurmas(ByVal AnoLetivo As Integer, ByVal SoTurmasComAlunos As Boolean) As List(Of DTOTurmas)
        ' The full list comes from the one-argument overload, and the active-enrolment filter is
        ' applied to it afterwards in memory.
        Dim lista As List(Of DTOTurmas) = GetListaTurmas(AnoLetivo)
        If Not SoTurmasComAlunos Then Return lista
        ' MatriculaActiva <> 0 counts as active, and DISTINCT returns each class key once. The
        ' year is passed as the @ano parameter.
        Dim sql As String = "SELECT DISTINCT M_OfertaCurricular.FK_Turma FROM M_Matricula " &
                            "JOIN M_LinhaMatricula ON M_Matricula.PK_Matricula = M_LinhaMatricula.FK_Matricula " &
                            "JOIN M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno " &
                            "JOIN M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular " &
                            "JOIN M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma " &
                            "WHERE M_Turma.AnoLectivo = @ano AND M_Matricula.MatriculaActiva <> 0"
        Dim comAlunos As New HashSet(Of Integer)
        For Each r As DataRow In MilaLia.Core.SQL.Q(cnn, sql, MilaLia.Core.SQL.Parameter("ano", AnoLetivo)).Rows
            comAlunos.Add(CInt(r(0)))
        Next
        ' Keeps the overload's order. For example, three classes where only one has an active
        ' enrolment give a one-item list.
        Return lista.Where(Function(t) comAlunos.Contains(t.PK_Turma)).ToList
    End Function

End Class
End Namespace
