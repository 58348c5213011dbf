Namespace DALDTOs
''' <summary>
''' Holds one DtoPEINEE record. Every date here is a plain string, so nothing in this class parses
''' or checks it.
''' </summary>
Public Class DtoPEINEE
    Public Property medidasAdoptar As String
    Public Property dataRelatorioMedidasAdoptar As String
    Public Property medidasAdoptarElaboradoPor As String
    ''' <summary>
    ''' Nothing ties this flag to dataConcordanciaEE, so the flag and the date are set
    ''' independently.
    ''' </summary>
    Public Property temConcordanciaEE As Boolean
    Public Property dataConcordanciaEE As String
    Public Property dataHomologacao As String

    ''' <summary>
    ''' determina se a necessidade de NEE foi confirmada
    ''' </summary>
    Public Property necessidadeConfirmada As Boolean

    ''' <summary>
    ''' Identificador do condenador
    ''' </summary>
    Public Property condenadorId As Integer

    ''' <summary>
    ''' data da confirmação da necessidade de NEE
    ''' </summary>
    Public Property dataNecessidaConfirmada As String

    ''' <summary>
    ''' Contrutor
    ''' </summary>
    ''' <param name="condenadorId">Identificador do condenador</param>
    ''' <param name="dataNecessidaConfirmada">data da confirmação da isenção</param>
    ''' <param name="necessidadeConfirmada">Determina se a NEE foi confirmada</param>
    Public Sub New(medidasAdoptar As String,
                   dataRelatorioMedidasAdoptar As String,
                   medidasAdoptarElaboradoPor As String,
                   temConcordanciaEE As Boolean,
                   dataConcordanciaEE As String,
                   dataHomologacao As String,
                   condenadorId As Integer,
                   dataNecessidaConfirmada As String,
                   necessidadeConfirmada As Boolean)
        ' The constructor takes condenadorId before dataNecessidaConfirmada and
        ' necessidadeConfirmada, unlike the property order, so positional callers must follow the
        ' parameter list.
        Me.medidasAdoptar = medidasAdoptar
        Me.dataRelatorioMedidasAdoptar = dataRelatorioMedidasAdoptar
        Me.medidasAdoptarElaboradoPor = medidasAdoptarElaboradoPor
        Me.temConcordanciaEE = temConcordanciaEE
        Me.dataConcordanciaEE = dataConcordanciaEE
        Me.dataHomologacao = dataHomologacao
        Me.condenadorId = condenadorId
        Me.dataNecessidaConfirmada = dataNecessidaConfirmada
        Me.necessidadeConfirmada = necessidadeConfirmada

    End Sub
End Class
End Namespace
