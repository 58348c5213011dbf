' Carries one company monitor's record: keys, full and short name, role, phone and email. The
' auto-implemented properties get VB's implicit underscore-prefixed backing fields, which the full
' constructor writes directly.
Namespace DALDTOs
Public Class DTOMonitorEmpresa

    Public Property PK_MonitorEmpresa As Integer
    Public Property FK_Empresa As Integer
    Public Property Nome As String
    Public Property NomeReduzido As String
    Public Property Cargo As String
    Public Property Telefone As String
    Public Property Email As String

    ''' <summary>
    ''' The empty constructor leaves the keys at 0 and the text fields at Nothing until they are
    ''' set.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(PKMonitorEmpresa As Integer, FKEmpresa As Integer, NomeMonitor As String, NomeMonitorReduzido As String, CargoMonitor As String, TelefoneMonitor As String, EmailMonitor As String)
        _PK_MonitorEmpresa = PKMonitorEmpresa
        _FK_Empresa = FKEmpresa
        _Nome = NomeMonitor
        _NomeReduzido = NomeMonitorReduzido
        _Cargo = CargoMonitor
        _Telefone = TelefoneMonitor
        _Email = EmailMonitor
    End Sub

End Class
End Namespace
