''' <summary>
''' Represents one movement record with a date, a quantity, a movement-type text and a foreign key.
''' The default constructor gives a one-unit "Entrada" dated now, with key 0. The other two
''' constructors differ only in whether they set PK_RegistoManual. Both rewrite a TipoMov of "Saida"
''' to the accented "Saída", so callers may pass either spelling and get the accented one stored;
''' any other value is kept as given.
''' </summary>
Public Class DTORegEntradaSaidaMan

#Region "Propriedades"
    Public Property PK_RegistoManual As Integer
    Public Property Data As DateTime
    Public Property Quant As Double
    Public Property TipoMov As String
    Public Property FK_ManualEscolarAnoLetivo As Integer


#End Region

    Sub New()
        Me.Data = DateTime.Now
        Me.FK_ManualEscolarAnoLetivo = 0
        Me.Quant = 1
        Me.TipoMov = "Entrada"
    End Sub

    Sub New(ByVal Data As DateTime, ByVal Quant As Double, ByVal TipoMov As String, ByVal Fk_ManualEscolarAnoLetivo As Integer)
        Me.Data = Data
        Me.Quant = Quant
        Me.TipoMov = TipoMov
        If TipoMov = "Saida" Then Me.TipoMov = "Saída"
        Me.FK_ManualEscolarAnoLetivo = Fk_ManualEscolarAnoLetivo
    End Sub

    Sub New(ByVal Pk_RegistoManual As Integer, ByVal Data As DateTime, ByVal Quant As Double, ByVal TipoMov As String, ByVal Fk_ManualEscolarAnoLetivo As Integer)
        Me.PK_RegistoManual = Pk_RegistoManual
        Me.Data = Data
        Me.Quant = Quant
        Me.TipoMov = TipoMov
        If TipoMov = "Saida" Then Me.TipoMov = "Saída"
        Me.FK_ManualEscolarAnoLetivo = Fk_ManualEscolarAnoLetivo
    End Sub

End Class
