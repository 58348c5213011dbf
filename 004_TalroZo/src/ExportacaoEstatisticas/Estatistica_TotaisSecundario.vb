' Holds one record of totals for years 10 to 12, in the same shape as the other totals classes.
' Seven interface properties identify the record, and the remaining auto-properties carry counts,
' with no behaviour of their own.
Namespace ExportacaoEstatisticas

    Public Class Estatistica_TotaisSecundario
        Implements Interfaces.IDadosEstatisticosTotais

        Public Property AnoLetivo As Integer Implements Interfaces.IDadosEstatisticosTotais.AnoLetivo
        Public Property CodigoMunicipio As Integer Implements Interfaces.IDadosEstatisticosTotais.CodigoMunicipio
        Public Property CodigoAgrupamento As Integer Implements Interfaces.IDadosEstatisticosTotais.CodigoAgrupamento
        Public Property CodigoEscola As Integer Implements Interfaces.IDadosEstatisticosTotais.CodigoEscola
        Public Property Curso As String Implements Interfaces.IDadosEstatisticosTotais.Curso
        Public Property Modalidade As String Implements Interfaces.IDadosEstatisticosTotais.Modalidade
        Public Property IdCurso As Integer Implements Interfaces.IDadosEstatisticosTotais.IdCurso
        Public Property TotalAlunos10Ano As Integer
        Public Property TotalAlunos11Ano As Integer
        Public Property TotalAlunos12Ano As Integer
        Public Property TotalAlunosNEE As Integer
        ''' <summary>
        ''' As in the other totals classes, turma totals are Double and may hold fractional values,
        ''' while the student counts stay Integer.
        ''' </summary>
        Public Property TotalTurmas10Ano As Double
        Public Property TotalTurmas11Ano As Double
        Public Property TotalTurmas12Ano As Double
        Public Property TotalProfessores As Integer
        ''' <summary>
        ''' CEI and Redutores counts come in one pair per year, 10 to 12. No code here ties them to
        ''' TotalAlunos for the same year.
        ''' </summary>
        Public Property NumAlunosCEI10Ano As Integer
        Public Property NumAlunosRedutores10Ano As Integer
        Public Property NumAlunosCEI11Ano As Integer
        Public Property NumAlunosRedutores11Ano As Integer
        Public Property NumAlunosCEI12Ano As Integer
        Public Property NumAlunosRedutores12Ano As Integer

    End Class
End Namespace
