Namespace DALDTOsSASE
''' <summary>
''' A management account (S_ContaGerencia) of the social services: its period, description, approval, officers,
''' the interest, deposits and cheques of the period and the minutes that approved it.
''' </summary>
Public Class DTOInfoContaGerencia
    Public Property DataInicio As Date
    Public Property DataFim As Date
    Public Property Descricao As String
    Public Property DataAprovacao As Date
    Public Property Activa As Boolean
    Public Property Cargos As List(Of DTOCargo)
    ''' <summary>Whether the account is new, not yet saved.</summary>
    Public Property Nova As Boolean
    Public Property ValorJuros As Double
    Public Property ValorDepositos As Double
    Public Property ValorCheques As Double
    Public Property NumeroActa As Integer
    Public Property DescActa As String

    Public Sub New(ByVal datainicio As Date, ByVal datafim As Date, ByVal descricao As String, ByVal dataaprovacao As Date, ByVal activa As Boolean,
                   ByVal cargos As List(Of DTOCargo), ByVal nova As Boolean, ByVal valorjuros As Double, ByVal valordepositos As Double,
                   ByVal valorcheques As Double, ByVal numeroacta As Integer, ByVal descacta As String)
        Me.DataInicio = datainicio
        Me.DataFim = datafim
        Me.Descricao = descricao
        Me.DataAprovacao = dataaprovacao
        Me.Activa = activa
        Me.Cargos = cargos
        Me.Nova = nova
        Me.ValorJuros = valorjuros
        Me.ValorDepositos = valordepositos
        Me.ValorCheques = valorcheques
        Me.NumeroActa = numeroacta
        Me.DescActa = descacta
    End Sub
End Class
End Namespace
