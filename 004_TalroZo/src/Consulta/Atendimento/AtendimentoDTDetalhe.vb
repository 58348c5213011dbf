Namespace Consulta.Atendimento
''' <summary>
''' A guardian's meeting with the class director, as its printout (EB223) shows it: when and
''' where, what was asked and the notes of both sides.
''' </summary>
Public Class AtendimentoDTDetalhe
    Public Property PkAtendimentoDT As Integer
    Public Property Data As Date?
    Public Property Sala As String
    Public Property ReuniaoSolicitada As String
    Public Property Observacao As String
    Public Property ObservacaoDT As String
End Class
End Namespace
