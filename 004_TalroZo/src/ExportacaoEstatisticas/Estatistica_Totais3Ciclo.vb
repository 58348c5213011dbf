' Holds one row of totals for a statistics export as auto-implemented properties, with no logic of
' its own. The seven properties mapped to IDadosEstatisticosTotais let code that works through
' that interface handle this class alongside Estatistica_TotaisCEF and Estatistica_TotaisEFA. The
' remaining properties can only be reached through this concrete type. Each property keeps its
' type's default, 0 or Nothing, until a caller sets it.
Imports TalroZo.ExportacaoEstatisticas.Interfaces

Namespace ExportacaoEstatisticas
Public Class Estatistica_Totais3Ciclo
    Implements IDadosEstatisticosTotais

    Public Property AnoLetivo() As Integer Implements IDadosEstatisticosTotais.AnoLetivo
    Public Property CodigoMunicipio() As Integer Implements IDadosEstatisticosTotais.CodigoMunicipio
    Public Property CodigoAgrupamento() As Integer Implements IDadosEstatisticosTotais.CodigoAgrupamento
    Public Property CodigoEscola() As Integer Implements IDadosEstatisticosTotais.CodigoEscola
    Public Property Curso() As String Implements IDadosEstatisticosTotais.Curso
    Public Property Modalidade() As String Implements IDadosEstatisticosTotais.Modalidade
    Public Property IdCurso() As Integer Implements IDadosEstatisticosTotais.IdCurso
    ''' <summary>
    ''' The per-year breakdowns further down are independent properties, and nothing here keeps
    ''' these totals equal to their sums, so any agreement between them rests on whoever fills the
    ''' object.
    ''' </summary>
    Public Property TotalAlunos7Ano() As Integer
    Public Property TotalAlunos8Ano() As Integer
    Public Property TotalAlunos9Ano() As Integer
    Public Property TotalAlunosNEE() As Integer
    Public Property TotalAlunosPIEF() As Integer
    Public Property TotalAlunosPCA() As Integer
    ''' <summary>
    ''' Typed as Double rather than Integer, so a fractional class count such as 1.5 can be stored.
    ''' </summary>
    Public Property TotalTurmas7Ano() As Double
    Public Property TotalTurmas8Ano() As Double
    Public Property TotalTurmas9Ano() As Double
    Public Property TotalProfessores() As Integer
    Public Property TotalAlunosNEE7Ano() As Integer
    Public Property TotalAlunosPIEF7Ano() As Integer
    Public Property TotalAlunosPCA7Ano() As Integer
    Public Property TotalAlunosNEE8Ano() As Integer
    Public Property TotalAlunosPIEF8Ano() As Integer
    Public Property TotalAlunosPCA8Ano() As Integer
    Public Property TotalAlunosNEE9Ano() As Integer
    Public Property TotalAlunosPIEF9Ano() As Integer
    Public Property TotalAlunosPCA9Ano() As Integer
    Public Property NumAlunosCEI7Ano() As Integer
    Public Property NumAlunosRedutores7Ano() As Integer
    Public Property NumAlunosCEI8Ano() As Integer
    Public Property NumAlunosRedutores8Ano() As Integer
    Public Property NumAlunosCEI9Ano() As Integer
    Public Property NumAlunosRedutores9Ano() As Integer
End Class
End Namespace
