Namespace DALDTOs
    Partial Public Class DTODisciplinasCurso

        ''' <summary>
        ''' A subject with the hours of each of the three years (the total is their sum), as the vocational FCT
        ''' totals build it (ProfissionalFCTService.GetTotalHorasPorAnoLectivo).
        ''' </summary>
        Public Sub New(ByVal PKMatrizCurricular As Integer, ByVal FKDisciplina As Integer, ByVal NomeDisciplina As String, ByVal HorasFixasDisciplina As Double,
                       ByVal OrdemDisciplina As Integer, ByVal HorasAno1 As Double, ByVal HorasAno2 As Double, ByVal HorasAno3 As Double,
                       ByVal IDComponenteFormacao As Integer, ByVal ComponenteFormacao As String, ByVal IDAdicional As Integer, ByVal Texto1 As String, ByVal Texto2 As String)
            Me.New(PKMatrizCurricular, FKDisciplina, NomeDisciplina, HorasFixasDisciplina, OrdemDisciplina, HorasAno1, HorasAno2, HorasAno1 + HorasAno2 + HorasAno3, IDComponenteFormacao, ComponenteFormacao)
            Me.Horas3Ano = HorasAno3
            ' IDAdicional, Texto1 and Texto2 are taken and unused: the only caller passes 0, "" and "" and no file reads them.
        End Sub

    End Class
End Namespace
