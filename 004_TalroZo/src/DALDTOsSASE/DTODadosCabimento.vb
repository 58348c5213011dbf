' Holds five integer values of one record, set through a single constructor and left writable
' afterwards.
Namespace DALDTOsSASE
    Public Class DTODadosCabimento
        Public Property PkCabimento As Integer
        Public Property FkRelacaoNecessidades As Integer
        Public Property FkRelacaoNecessidadesSASE As Integer
        Public Property AnoEconomico As Integer
        Public Property NumeroCabimento As Integer

        Public Sub New(PkCabimento As Integer, FkRelacaoNec As Integer, FkRelacaoNecSASE As Integer, AnoEconomico As Integer, NumeroCabimento As Integer)
            ' Me. is required because Visual Basic names ignore case, so PkCabimento alone would
            ' assign the parameter to itself and leave the property at 0.
            Me.PkCabimento = PkCabimento
            Me.FkRelacaoNecessidades = FkRelacaoNec
            Me.FkRelacaoNecessidadesSASE = FkRelacaoNecSASE
            Me.AnoEconomico = AnoEconomico
            Me.NumeroCabimento = NumeroCabimento
        End Sub
    End Class
End Namespace
