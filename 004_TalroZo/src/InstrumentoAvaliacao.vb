' Defines the data shapes used by the assessment-instrument code inside the partial class
' InstrumentosDeAvaliacao: per-student results, qualitative grade scales, class subject offerings
' and result records. Resultados extends AlunoParaResultados with the raw form value and draft
' fields, which IgnoreDataMember keeps out of data-contract serialization. Resultados also
' converts a grade to a base-hundred value, choosing the method by assessment type ID.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOSUPERIOR
Imports InovarDal.DALCONTEUDOS
Imports System.Web.HttpContext
Imports InovarDal
Imports System.ServiceModel
Imports System.Web
Imports System.Runtime.Serialization

Partial Public Class InstrumentosDeAvaliacao
    Partial Class Resultados
        Inherits AlunoParaResultados

        Public Property FimIntervaloMensaoBaseCem As Double

        Public Property Base As Integer

        ''' <summary>
        ''' Rascunho fora dos tipos de avaliação principais. Somente para tipo proposta.
        ''' </summary>
        ''' <returns></returns>
        <IgnoreDataMember>
        Public Property Rascunho As String

        <IgnoreDataMember>
        Public Property RascunhoDetails() As List(Of PropostaNotaCriteriosDeAvaliacao.Service.RascunhoCriterios)

        ''' <summary>
        ''' Raw submetido do formulário.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <IgnoreDataMember>
        Public Property NotaRaw As String

        ''' <summary>
        ''' Nota convertida para base cem
        ''' </summary>
        ''' <param name="idTipoAvaliacao"></param>
        ''' <param name="base"></param>
        ''' <returns></returns>
        ''' <remarks>Valor não varia quando idTipoAvaliacao é igual a TipoAvaliacaoInstrumentos.Mencao </remarks>
        Public Function GetNotaBaseCem(idTipoAvaliacao As Integer, base As Integer) As Double

            ' The Mencao type always yields 0, whatever grade is stored.
            If idTipoAvaliacao = TipoAvaliacaoInstrumentos.Mencao.ID Then
                Return 0
            ElseIf idTipoAvaliacao = TipoAvaliacaoInstrumentos.Qualitativa.ID Then
                ' VB names are case-insensitive, so base here is the parameter and not the Base
                ' property. The caller's base is used, not the stored one.
                Return ConversorBaseCem(CDbl(Nota), base)
            Else
                ' Any other type ID returns the inherited InicioIntervaloMensaoBaseCem unchanged,
                ' and the base argument is ignored.
                Return InicioIntervaloMensaoBaseCem
            End If

        End Function

        Private Function ConversorBaseCem(valorConverter As Double, baseConverter As Integer) As Double
            ' A zero base returns 0 instead of dividing by zero. Otherwise the value scales
            ' proportionally: for example, 15 with base 20 gives 100*15/20 = 75.
            Return If(baseConverter = 0, 0, (100 * valorConverter) / baseConverter)
        End Function
    End Class

    Public Class AvaliacaoQualitativa
        Public Property Mencao As String
        Public Property DescricaoMensao As String
        Public Property Ordem As Integer
        Public Property Positiva As Boolean
        ''' <summary>
        ''' Created as an empty list, so callers can add grades without first checking for Nothing.
        ''' </summary>
        Public Property Notas As New List(Of Integer)
    End Class

    Class OfertasDaTurma
        Public Property IDDisciplina As Integer
        Public Property Disciplina As String
        Public Property IDsOfertaTurno As Integer()
        Public Property Abreviatura As String
        Public Property Ordem As Integer
        Public Property IDMatrizCurricular As Integer
        Public Property IDGrupoOpcaoDisciplinar As Integer
        ''' <summary>
        ''' Defaults to EnsinoBasico when no origin is assigned.
        ''' </summary>
        Public Property AplicacaoOrigem As MilaLia.Core.[Shared].AppItem = MilaLia.Core.[Shared].AppItem.EnsinoBasico
        Public Property IdTipo As Integer
        Public Property IdOfertaCurricular As Integer
    End Class

    Class InstrumentoAvaliacao
        Public Property IDInstrumentoAvaliacao As Integer
    End Class

    Public Class Nota
        Public Property Mencao As String
        Public Property Descricao As String
        Public Property Positiva As Boolean
    End Class

    ''' <summary>
    ''' Flat record of one result, holding integer identifiers plus a grade already expressed as a
    ''' base-hundred value.
    ''' </summary>
    Public Class InstrumentoResultado
        Public Property Codigo As Int32
        Public Property Data As DateTime
        Public Property Processo As Int32
        Public Property IDTipoAvaliacao As Int32
        Public Property IDDominio As Int32
        Public Property IDDisciplina As Integer
        Public Property NotaBaseCem As Double
    End Class

End Class
