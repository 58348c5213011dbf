' Holds one follow-up note with its author's IDUtilizador, its text and its date, all set by the
' constructor.
Namespace CEdu
Public Class CEdu_RegistoAcompanhamento
    Public Property IDUtilizador As Integer
    Public Property Registo As String
    Public Property Data As DateTime

    Sub New(idUtilizador As Integer, registo As String, data As DateTime)
        Me.IDUtilizador = idUtilizador
        Me.Registo = registo
        Me.Data = data
    End Sub

End Class
End Namespace
