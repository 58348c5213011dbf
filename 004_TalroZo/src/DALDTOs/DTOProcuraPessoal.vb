Namespace DALDTOs
''' <summary>A staff member found by name: key, process number, name and the teacher flag as stored.</summary>
Public Class DTOProcuraPessoal
    Public Property PK_Pessoal As Integer
    Public Property NumProc As Integer
    Public Property Observacoes As String
    Public Property Nome As String
    Public Property Docente As String

    Public Sub New(pkPessoal As Integer, numProc As Integer, observacoes As String, nome As String, docente As String)
        Me.PK_Pessoal = pkPessoal
        Me.NumProc = numProc
        Me.Observacoes = observacoes
        Me.Nome = nome
        Me.Docente = docente
    End Sub
End Class
End Namespace
