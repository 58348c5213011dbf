Namespace EnsinoBasico
    Partial Public Class MatriculaService

        ''' <summary>The enrolment's flags that its grade scales depend on, and its year.</summary>
        Public Class DadosMatriculaAvaliacao
            Public Property NEE As Boolean
            Public Property PIEF As Boolean
            Public Property CurriculoAlternativo As Boolean
            Public Property CEI As Boolean
            ''' <summary>The enrolment's year (Matricula.Fk_Nivel, a D_NomeAnoEscolar key).</summary>
            Public Property FK_Ano As Integer
        End Class

        ''' <summary>
        ''' The special-needs, PIEF, alternative-curriculum and CEI flags and the year of an
        ''' enrolment (M_Matricula); all False and 0 for an unknown enrolment.
        ''' </summary>
        Public Function Get_DadosMatricula(pkMatricula As Integer) As DadosMatriculaAvaliacao
            Dim m As New InovarDal.DALENSINOBASICO.Matricula(pkMatricula)
            If m.IsNew Then Return New DadosMatriculaAvaliacao()
            Return New DadosMatriculaAvaliacao With {
                .NEE = m.AlunoComNEE,
                .PIEF = m.AlunoPIEF,
                .CurriculoAlternativo = m.CurriculoAlternativo,
                .CEI = m.Cei,
                .FK_Ano = m.Fk_Nivel}
        End Function

    End Class
End Namespace
