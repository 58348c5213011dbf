' Extends DTOFolhaCofreMovimento with a DataMovimento text. The constructor forwards its other
' arguments to the base constructor in the same order, but passes an empty string in the slot
' after sector.
Namespace DALDTOsSASE
Public Class DTOFolhaDeCofreRecBancaria
    Inherits DTOFolhaCofreMovimento
    Property DataMovimento As String
    Public Sub New(ByVal pkFolhaCofreMovimento As Integer, ByVal fkFolhaCofreMovimento As Integer, ByVal fkFolhaCofrePrincipal As Integer, ByVal descricaoMovimento As String, ByVal numDoc As Integer, ByVal fkSector As Integer, ByVal abreviaturaSector As String, ByVal receitasDespesasDebito As Double, ByVal receitasDespesasCredito As Double,
                   ByVal movimentoBancarioDebito As Double, ByVal movimentoBancarioCredito As Double, ByVal data As Date, ByVal sector As String, ByVal dataMovimento As String, ByVal FKTipoMovimento As Integer)
        MyBase.New(pkFolhaCofreMovimento, fkFolhaCofreMovimento, fkFolhaCofrePrincipal, descricaoMovimento, numDoc, fkSector, abreviaturaSector, receitasDespesasDebito, receitasDespesasCredito, movimentoBancarioDebito, movimentoBancarioCredito, data, sector, "", FKTipoMovimento)
        ' The caller's dataMovimento text is kept only in this class's own DataMovimento property.
        Me.DataMovimento = dataMovimento
    End Sub
End Class
End Namespace
