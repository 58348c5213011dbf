' Holds one row of aggregated totals for a dashboard. The identifying fields (school year,
' municipality, grouping, school, course, modality and course id) implement the
' IDadosEstatisticosTotais contract, so the row can be handled through that interface. The Total
' counters are plain properties outside it.
Namespace ExportacaoEstatisticas
Public Class DashboardAgrupamento : Implements Interfaces.IDadosEstatisticosTotais
        Public Property AnoLetivo() As Integer Implements Interfaces.IDadosEstatisticosTotais.AnoLetivo
        Public Property CodigoMunicipio As Integer Implements Interfaces.IDadosEstatisticosTotais.CodigoMunicipio
        Public Property CodigoAgrupamento As Integer Implements Interfaces.IDadosEstatisticosTotais.CodigoAgrupamento
        Public Property CodigoEscola As Integer Implements Interfaces.IDadosEstatisticosTotais.CodigoEscola
        Public Property Curso As String Implements Interfaces.IDadosEstatisticosTotais.Curso
        Public Property Modalidade As String Implements Interfaces.IDadosEstatisticosTotais.Modalidade
        Public Property IdCurso As Integer Implements Interfaces.IDadosEstatisticosTotais.IdCurso

        ''' <summary>
        ''' The counters stay at zero unless a caller sets them, since nothing in this class fills
        ''' them. Code that holds the row only as IDadosEstatisticosTotais cannot read them.
        ''' </summary>
        Public Property TotalRapazes As Integer
        Public Property TotalRepetentes As Integer
        Public Property TotalEmApoio As Integer
        Public Property TotalEstrangeiros As Integer
        Public Property TotalPLMN As Integer
        Public Property TotalDocentes As Integer
        Public Property TotalCursos As Integer
        Public Property TotalNEE As Integer
        Public Property TotalCEI As Integer

    End Class
End Namespace
