' Two data-holder classes carry statistical totals for one record: one is shaped for pre-school by
' pupil age, the other for the second cycle by school year. Both implement
' IDadosEstatisticosTotais through the same seven identifying properties (year, municipality,
' grouping, school, course, modality, course id). Code typed against that interface can therefore
' read either shape without knowing which one it has. The count properties outside the interface
' hold no logic or validation, so assigned values are kept as given and unset counts stay 0.
Imports InovarDal.Consultas
Imports MilaLia.Core.Data
Imports MilaLia.Core.DAL.DAO
Imports MilaLia.Core.Objects
Imports TalroZo.ExportacaoEstatisticas.Repositorios
Imports TalroZo.ExportacaoEstatisticas.Interfaces
Imports SubSonic.Extensions
Imports TalroZo.ExportacaoEstatisticas.Enum


Namespace ExportacaoEstatisticas

    ''' <summary>
    ''' Pre-school shape, where pupil counts are split by age from 3 to 6 rather than by school
    ''' year.
    ''' </summary>
    Public Class Estatistica_TotaisPre
        Implements IDadosEstatisticosTotais

        Public Property AnoLetivo As Integer Implements IDadosEstatisticosTotais.AnoLetivo
        Public Property CodigoMunicipio As Integer Implements IDadosEstatisticosTotais.CodigoMunicipio
        Public Property CodigoAgrupamento As Integer Implements IDadosEstatisticosTotais.CodigoAgrupamento
        Public Property CodigoEscola As Integer Implements IDadosEstatisticosTotais.CodigoEscola
        Public Property Curso As String Implements IDadosEstatisticosTotais.Curso
        Public Property Modalidade As String Implements IDadosEstatisticosTotais.Modalidade
        Public Property IdCurso As Integer Implements IDadosEstatisticosTotais.IdCurso
        ''' <summary>
        ''' Each age has its own total here, plus separate CEI and Redutores counts below; nothing
        ''' in this class links or sums these figures.
        ''' </summary>
        Public Property TotalAlunos3Anos As Integer
        Public Property TotalAlunos4Anos As Integer
        Public Property TotalAlunos5Anos As Integer
        Public Property TotalAlunos6Anos As Integer
        ''' <summary>
        ''' Declared Double, unlike the Integer counts, so a non-whole class total can be stored;
        ''' its default is 0.0.
        ''' </summary>
        Public Property TotalTurmas As Double
        Public Property TotalProfessores As Integer
        Public Property NumAlunosCEI3anos As Integer
        Public Property NumAlunosRedutores3anos As Integer
        Public Property NumAlunosCEI4anos As Integer
        Public Property NumAlunosRedutores4anos As Integer
        Public Property NumAlunosCEI5anos As Integer
        Public Property NumAlunosRedutores5anos As Integer
        Public Property NumAlunosCEI6anos As Integer
        Public Property NumAlunosRedutores6anos As Integer

    End Class

    ''' <summary>
    ''' Second-cycle shape, where counts are split between the 5th and 6th year instead of by age.
    ''' </summary>
    Public Class Estatistica_Totais2Ciclo
        Implements IDadosEstatisticosTotais

        Public Property AnoLetivo As Integer Implements IDadosEstatisticosTotais.AnoLetivo
        Public Property CodigoMunicipio As Integer Implements IDadosEstatisticosTotais.CodigoMunicipio
        Public Property CodigoAgrupamento As Integer Implements IDadosEstatisticosTotais.CodigoAgrupamento
        Public Property CodigoEscola As Integer Implements IDadosEstatisticosTotais.CodigoEscola
        Public Property Curso As String Implements IDadosEstatisticosTotais.Curso
        Public Property Modalidade As String Implements IDadosEstatisticosTotais.Modalidade
        Public Property IdCurso As Integer Implements IDadosEstatisticosTotais.IdCurso
        Public Property TotalAlunos5Ano As Integer
        Public Property TotalAlunos6Ano As Integer
        ''' <summary>
        ''' These three totals carry no year suffix, and per-year versions follow below; the class
        ''' does not check that the 5th- and 6th-year values add up to them.
        ''' </summary>
        Public Property TotalAlunosNEE As Integer
        Public Property TotalAlunosPIEF As Integer
        Public Property TotalAlunosPCA As Integer
        ''' <summary>
        ''' Class totals are Double and kept per year, whereas TotalProfessores is a single Integer
        ''' for the whole record.
        ''' </summary>
        Public Property TotalTurmas5Ano As Double
        Public Property TotalTurmas6Ano As Double
        Public Property TotalProfessores As Integer
        Public Property TotalAlunosNEE5Ano As Integer
        Public Property TotalAlunosPIEF5Ano As Integer
        Public Property TotalAlunosPCA5Ano As Integer
        Public Property NumAlunosCEI5Ano As Integer
        Public Property NumAlunosRedutores5Ano As Integer
        Public Property TotalAlunosNEE6Ano As Integer
        Public Property TotalAlunosPIEF6Ano As Integer
        Public Property TotalAlunosPCA6Ano As Integer
        Public Property NumAlunosCEI6Ano As Integer
        Public Property NumAlunosRedutores6Ano As Integer

    End Class

End Namespace
