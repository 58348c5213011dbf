Imports System.Web.Script.Serialization

Namespace IdentOrmModel.CriteriosSemestre

    ''' <summary>The weight of an instrument in one period.</summary>
    Public Class PesoIntrumentoPeridoSemestre
        Public Property Periodo As Integer
        Public Property Peso As Double
    End Class

    Public Class InstrumentosCriteriosSemestre
        Public Property CodigoIntrumento As String
        Public Property Instrumento As String
        Public Property DataInico As Date?
        Public Property DataFim As Date?
        Public Property Pesos As New List(Of PesoIntrumentoPeridoSemestre)
    End Class

    ''' <summary>
    ''' A domain of the criteria with its weight and instruments. Instrument weights are percentages
    ''' of the domain; the Remaning* fields hold the weight left to intermediate moments of each
    ''' period (one in the 1st, two in the 2nd, three in the 3rd).
    ''' </summary>
    Public Class DominiosCriteriosAvaliacaoSemestres
        Public Property IDDominio As Integer
        Public Property Dominio As String
        Public Property Peso As Double
        Public Property Instrumentos As New List(Of InstrumentosCriteriosSemestre)
        Public Property RemaningPeriodoUm As Double
        Public Property RemaningPeriodoDoisUm As Double
        Public Property RemaningPeriodoDoisDois As Double
        Public Property RemaningPeriodoTresUm As Double
        Public Property RemaningPeriodoTresDois As Double
        Public Property RemaningPeriodoTresTres As Double

        Public Function SomaPesoPorPeriodo(periodo As Integer) As Double
            Return Instrumentos.SelectMany(Function(x) x.Pesos).Where(Function(x) x.Periodo = periodo).Sum(Function(x) x.Peso)
        End Function

        ''' <summary>What the period's instruments leave of 100 (negative when they exceed it).</summary>
        Public Function RemaningPesoPorPeriodo(periodo As Integer) As Double
            Return 100 - SomaPesoPorPeriodo(periodo)
        End Function

        ''' <summary>The instruments' weights in the period plus what its intermediate moments keep.</summary>
        Public Function SomaPesoPorPeriodoComResto(periodo As Integer) As Double
            Dim res As Double = 0
            If periodo = 1 Then
                res = RemaningPeriodoUm
            ElseIf periodo = 2 Then
                res = RemaningPeriodoDoisUm + RemaningPeriodoDoisDois
            ElseIf periodo = 3 Then
                res = RemaningPeriodoTresUm + RemaningPeriodoTresDois + RemaningPeriodoTresTres
            End If
            Return SomaPesoPorPeriodo(periodo) + res
        End Function

        ''' <summary>Short of 100, allowing for the rounding of summed weights.</summary>
        Public Function SomaPesoPorPeriodoComResto_MenorQue100Percent(periodo As Integer) As Boolean
            Return SomaPesoPorPeriodoComResto(periodo) < 100 - 0.0000000000001
        End Function
    End Class

    ''' <summary>
    ''' The criteria of a discipline of a year of a curriculum, for an organisation of the school year
    ''' (semesters, ...). Stored one row each, the domains as JSON in DominiosJson.
    ''' </summary>
    Public Class AnosCriteriosAvaliacaoSemestres
        Inherits OrmBase

        Public Property IDCurriculo As Integer
        Public Property AnoLetivo As Integer
        Public Property IDOrganizacao As Integer
        Public Property IDAno As Integer
        Public Property Ano As String
        Public Property OrdemAno As Integer
        Public Property IDDisciplina As Integer
        Public Property IDGrupoOpcaoDisciplinar As Integer
        Public Property IDTipoDisciplina As Integer
        Public Property Disciplina As String
        Public Property OrdemDisciplina As Integer
        Public Property IDModulo As Integer
        Public Property Modulo As String
        Public Property CodModulo As String
        Public Property Customizado As Boolean
        Public Property Visivel As Boolean = True
        Public Property AplicacaoOrigem As Integer = 2

        ''' <summary>Not a column: kept in DominiosJson.</summary>
        Public Dominios As New List(Of DominiosCriteriosAvaliacaoSemestres)

        Public Property DominiosJson As String
            Get
                Return New JavaScriptSerializer().Serialize(If(Dominios, New List(Of DominiosCriteriosAvaliacaoSemestres)))
            End Get
            Set(value As String)
                Dominios = If(String.IsNullOrEmpty(value), New List(Of DominiosCriteriosAvaliacaoSemestres),
                              New JavaScriptSerializer().Deserialize(Of List(Of DominiosCriteriosAvaliacaoSemestres))(value))
            End Set
        End Property
    End Class

    ''' <summary>A discipline of a year of a course that a criteria setup can be copied to.</summary>
    Public Class AnosDisciplinarParaAplicarConfig
        Public Property Fk_Disciplina As Integer
        Public Property Disciplina As String
        Public Property Fk_GrupoOpcaoDisciplinar As Integer
        Public Property Fk_TipoDisciplina As Integer
        Public Property Fk_Ano As Integer
        Public Property Ano As String
        Public Property OrdemAno As Integer
        Public Property OrdemDisciplina As Integer
        Public Property IDCurso As Integer
        Public Property Curso As String
        Public Property FK_Modulo As Integer
        Public Property AplicacaoOrigem As Integer
    End Class

End Namespace
