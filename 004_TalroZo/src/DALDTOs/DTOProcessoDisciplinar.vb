' Carries one disciplinary record for an enrolment: the record id, the date of the occurrence, the
' date of the measure, reason and measure ids, two observation texts and the process number. The
' constructor copies each argument to its property.
Namespace DALDTOs
Public Class DTOProcessoDisciplinar

    Public Property OberservacoesMedidas As String
    Public Property PK_RegistoDisciplina As Int32
    Public Property DataOcorrencia As Date
    Public Property DataMedida As String
    Public Property FK_Motivo As Integer
    Public Property FK_Medida As Integer
    Public Property Observacoes As String
    Public Property NumProcesso As String
    Public Property FK_Matricula As Integer
    ''' <summary>
    ''' DataOcorrencia arrives as a Date, but dataMedida is kept as a String with no parsing.
    ''' obsMedidas is last, far from observacoes, and both are Strings, so a swapped positional call
    ''' compiles unnoticed.
    ''' </summary>
    Public Sub New(pkregistodisciplinar As Integer, _
                   dataOcorrencia As Date, _
                   dataMedida As String, _
                   fkMotivo As Integer, _
                   fkMedida As Integer,
                   observacoes As String,
                   numprocesso As String,
                   fkmatricula As Integer,
                   obsMedidas As String)
        Me.PK_RegistoDisciplina = pkregistodisciplinar
        Me.DataOcorrencia = dataOcorrencia
        Me.DataMedida = dataMedida
        Me.FK_Motivo = fkMotivo
        Me.FK_Medida = fkMedida
        Me.Observacoes = observacoes
        Me.NumProcesso = numprocesso
        Me.FK_Matricula = fkmatricula
        Me.OberservacoesMedidas = obsMedidas
    End Sub
End Class
End Namespace
