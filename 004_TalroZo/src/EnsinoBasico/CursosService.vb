Imports InovarDal

Namespace EnsinoBasico
    ''' <summary>
    ''' What the analysis charts need of the courses' schools.
    ''' </summary>
    Public Class CursosService

        ''' <summary>
        ''' The schools (Pk_Escola) that have assessment data stored for the charts
        ''' (ArmazenamentoDadosAvaliacoesGrafico, which AnaliseService.ActualizaDados fills).
        ''' </summary>
        Public Function DaEscolasComDadosDeAvaliacao() As DataTable
            Return DALIMAGENS.DB.Select("DISTINCT " & DALIMAGENS.ArmazenamentoDadosAvaliacoesGrafico.Columns.Fk_Escola & " AS Pk_Escola") _
                .From(DALIMAGENS.ArmazenamentoDadosAvaliacoesGrafico.Schema).ExecuteDataSet().Tables(0)
        End Function

    End Class
End Namespace
