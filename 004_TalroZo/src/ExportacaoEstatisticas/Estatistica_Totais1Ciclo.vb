' Holds one record of totals for years 1 to 4 as plain auto-properties, with no logic or
' validation. Seven properties satisfy Interfaces.IDadosEstatisticosTotais, so code typed against
' that interface can read this record's identifying fields alongside the other totals classes. The
' per-year and other counts are reachable only through this concrete type. Every value is zero or
' Nothing until it is set.
Namespace ExportacaoEstatisticas

    Public Class Estatistica_Totais1Ciclo
        Implements Interfaces.IDadosEstatisticosTotais

        Public Property AnoLetivo As Integer Implements Interfaces.IDadosEstatisticosTotais.AnoLetivo
        Public Property CodigoMunicipio As Integer Implements Interfaces.IDadosEstatisticosTotais.CodigoMunicipio
        Public Property CodigoAgrupamento As Integer Implements Interfaces.IDadosEstatisticosTotais.CodigoAgrupamento
        Public Property CodigoEscola As Integer Implements Interfaces.IDadosEstatisticosTotais.CodigoEscola
        Public Property Curso As String Implements Interfaces.IDadosEstatisticosTotais.Curso
        Public Property Modalidade As String Implements Interfaces.IDadosEstatisticosTotais.Modalidade
        Public Property IdCurso As Integer Implements Interfaces.IDadosEstatisticosTotais.IdCurso
        Public Property TotalAlunos1Ano As Integer
        Public Property TotalAlunos2Ano As Integer
        Public Property TotalAlunos3Ano As Integer
        Public Property TotalAlunos4Ano As Integer
        Public Property TotalAlunosNEE As Integer
        Public Property TotalAlunosPIEF As Integer
        Public Property TotalAlunosPCA As Integer
        ''' <summary>
        ''' Turma totals are Double, unlike the Integer student counts around them, so they can hold
        ''' fractional values such as 2.5. Copying them into an Integer would round them.
        ''' </summary>
        Public Property TotalTurmas1Ano As Double
        Public Property TotalTurmas2Ano As Double
        Public Property TotalTurmas3Ano As Double
        Public Property TotalTurmas4Ano As Double
        Public Property TotalProfessores As Integer
        Public Property TurmasMistas As Integer
        ''' <summary>
        ''' Redutores and CEI counts have one property per year, 1 to 4. Nothing here checks them
        ''' against TotalAlunos for the same year.
        ''' </summary>
        Public Property NumAlunosRedutores1Ano As Integer
        Public Property NumAlunosRedutores2Ano As Integer
        Public Property NumAlunosRedutores3Ano As Integer
        Public Property NumAlunosRedutores4Ano As Integer
        Public Property NumAlunosCEI1Ano As Integer
        Public Property NumAlunosCEI2Ano As Integer
        Public Property NumAlunosCEI3Ano As Integer
        Public Property NumAlunosCEI4Ano As Integer

    End Class
End Namespace
