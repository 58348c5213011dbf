Namespace DAL
Partial Public Class FCTService

    ''' <summary>
    ''' Whether the class's FCT subject (CursoService.NomeDisciplinaFCT) is given in modules (UFCDs): its offer in
    ''' the class has module distributions.
    ''' </summary>
    Public Function CheckFCTComUFCDs(ByVal IDTurma As Integer) As Boolean
        ' Walks from each module distribution through its curricular offer, curricular
        ' distribution and matrix to the discipline, then counts the rows for this class whose
        ' discipline full name begins with NomeDisciplinaFCT. The appended % makes the LIKE a
        ' prefix match, so a full name that adds text after the FCT name still counts.
        Dim n As Integer = MilaLia.Core.SQL.S(Of Integer)(DataService.GetInstance("SubSonicProvider").DefaultConnectionString,
            "SELECT COUNT(*) FROM M_DistribuicaoModulo " &
            "INNER JOIN M_OfertaCurricular ON M_DistribuicaoModulo.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular " &
            "INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular " &
            "INNER JOIN C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular " &
            "INNER JOIN C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina " &
            "WHERE M_OfertaCurricular.FK_Turma = @Turma AND C_Disciplina.NomeExtenso LIKE @FCT",
            MilaLia.Core.SQL.Parameter("@Turma", IDTurma), MilaLia.Core.SQL.Parameter("@FCT", CursoService.NomeDisciplinaFCT & "%"))
        ' Any matching module distribution gives True. A class with no offer, no FCT discipline,
        ' or an FCT offer without module distributions gives a count of zero and so False.
        Return n > 0
    End Function

End Class
End Namespace
