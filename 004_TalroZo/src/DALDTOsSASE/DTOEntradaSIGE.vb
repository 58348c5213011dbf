' Carries one SIGE entry line. It holds product, entry, warehouse and VAT keys, a quantity, a unit
' price, an error text, dates, a credit-note flag, a resend text and an entry type. The
' constructor assigns every value through its property.
Imports InovarDal
Namespace DALDTOsSASE
Public Class DTOEntradaSIGE

    Public Sub New(ByVal idproduto As Integer, ByVal identrada As Integer, ByVal quantidade As Double, ByVal idarmazem As Integer, ByVal erro As String, ByVal data As Date, ByVal nrdf As String, ByVal dataMovimento As String, ByVal PrecoUnitario As Double, ByVal FKIva As Integer, ByVal NotaCredito As Boolean, ByVal ReenviadoEm As String, ByVal TipoEntrada As String)
        Me.IdProduto = idproduto
        Me.IdEntrada = identrada
        Me.Quantidade = quantidade
        Me.IdArmazem = idarmazem
        Me.Erro = erro
        Me.Data = data
        Me.NRDF = nrdf
        Me.DataMovimento = dataMovimento
        Me._PrecoUnitario = PrecoUnitario
        Me._FKIva = FKIva
        Me._NotaCredito = NotaCredito
        Me._ReenviadoEm = ReenviadoEm
        Me._TipoEntrada = TipoEntrada

    End Sub

    Property IdProduto As Integer
    Property IdEntrada As Integer
    Property Quantidade As Double
    Property IdArmazem As Integer
    Property Erro As String
    Property Data As Date
    Property NRDF As String
    Property DataMovimento As String
    ''' <summary>
    ''' Leading underscores are part of these public property names, so callers write
    ''' obj._PrecoUnitario, and the hidden backing fields become __PrecoUnitario and so on.
    ''' </summary>
    Property _PrecoUnitario As Double
    Property _FKIva As Integer
    Property _NotaCredito As Boolean
    Property _ReenviadoEm As String
    Property _TipoEntrada As String

End Class
End Namespace
