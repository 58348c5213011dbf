' Holds one disciplinary record of an enrolment as plain data: the enrolment key, the reason and
' penalty keys each paired with their text and code, the occurrence date, process number and
' notes. The single constructor fills every property at once, and because it takes parameters VB
' generates no parameterless constructor.
Namespace DALDTOs
Public Class DTORegistoDisciplinar

    Public Property PK_RegistoDisciplinar As Integer
    Public Property FK_Matricula As Integer
    Public Property DataOcorrencia As Date
    Public Property FK_MotivoDisciplinar As Integer
    Public Property DescricaoMotivo As String
    Public Property NumProcessoDisciplinar As String
    Public Property FK_PenaDisciplinar As Integer
    Public Property DescricaoPena As String
    ''' <summary>
    ''' Unlike DataOcorrencia, which is a Date, this date is kept as a String, so it is passed and
    ''' read as text with no Date parsing here.
    ''' </summary>
    Public Property DataPena As String
    Public Property Observacoes As String
    Public Property CodigoMotivo As String
    Public Property CodigoPena As String

    Public Sub New(ByVal PKRegistoDisciplinar As Integer, ByVal FKMatricula As Integer, ByVal Ocorrencia As Date, ByVal FKMotivoDisciplinar As Integer, ByVal Motivo As String, ByVal ProcessoDisciplinar As String, ByVal FKPenaDisciplinar As Integer, ByVal Pena As String, ByVal DataPenaDisciplinar As String, ByVal Obs As String, ByVal codigoMotivo As String, ByVal codigoPena As String)
        Me.PK_RegistoDisciplinar = PKRegistoDisciplinar
        Me.FK_Matricula = FKMatricula
        Me.DataOcorrencia = Ocorrencia
        Me.FK_MotivoDisciplinar = FKMotivoDisciplinar
        Me.DescricaoMotivo = Motivo
        Me.NumProcessoDisciplinar = ProcessoDisciplinar
        Me.FK_PenaDisciplinar = FKPenaDisciplinar
        Me.DescricaoPena = Pena
        Me.DataPena = DataPenaDisciplinar
        Me.Observacoes = Obs
        ' Me is required because VB names are case-insensitive: without it, codigoMotivo would
        ' name the parameter and assign it to itself, leaving the property unset.
        Me.CodigoMotivo = codigoMotivo
        Me.CodigoPena = codigoPena
    End Sub

End Class
End Namespace
