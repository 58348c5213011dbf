' Holds one totals record with the seven interface properties plus a single set of counts that is
' not split by year. It has no behaviour.
Namespace ExportacaoEstatisticas

    Public Class Estatistica_TotaisVocacional
        Implements Interfaces.IDadosEstatisticosTotais

        Public Property AnoLetivo As Integer Implements Interfaces.IDadosEstatisticosTotais.AnoLetivo
        Public Property CodigoMunicipio As Integer Implements Interfaces.IDadosEstatisticosTotais.CodigoMunicipio
        Public Property CodigoAgrupamento As Integer Implements Interfaces.IDadosEstatisticosTotais.CodigoAgrupamento
        Public Property CodigoEscola As Integer Implements Interfaces.IDadosEstatisticosTotais.CodigoEscola
        Public Property Curso As String Implements Interfaces.IDadosEstatisticosTotais.Curso
        Public Property Modalidade As String Implements Interfaces.IDadosEstatisticosTotais.Modalidade
        Public Property IdCurso As Integer Implements Interfaces.IDadosEstatisticosTotais.IdCurso
        ''' <summary>
        ''' These four values are stored as String with no parsing or checks here, so Inicio and
        ''' Duracao accept any text.
        ''' </summary>
        Public Property EscolaridadeAcesso As String
        Public Property CicloAtribuido As String
        Public Property Inicio As String
        Public Property Duracao As String
        ''' <summary>
        ''' Counts are single totals, not split per year as in the other totals classes.
        ''' </summary>
        Public Property TotalAlunos As Integer
        Public Property NumAlunosCEI As Integer
        Public Property NumAlunosRedutores As Integer

    End Class
End Namespace
