' Carries one resource-loan record as plain properties. The constructor sets all eight values in
' parameter order, so callers pass every field and use Nothing for the year, dates and notes when
' they are unknown.
Namespace EmprestimosRecursos
    Public Class DTOEmprestimoRecurso
        Public Property Id As Integer
        Public Property IdAluno As Integer
        Public Property AnoLetivo As Integer?
        Public Property Iniciativa As Iniciativa
        ''' <summary>
        ''' Holds the numeric Estado id, not the Estado object; the import fills it with 1, 2 or 3.
        ''' </summary>
        Public Property IdEstado As Integer
        Public Property DataRececao As Date?
        Public Property DataDevolucao As Date?

        Public Property Observacoes As String

        Sub New(id As Integer, idAluno As Integer, anoLetivo As Integer?, iniciativa As Iniciativa, idEstado As Integer, dataRececao As Date?, dataDevolucao As Date?, observacoes As String)
            Me.Id = id
            Me.IdAluno = idAluno
            Me.AnoLetivo = anoLetivo
            Me.Iniciativa = iniciativa
            Me.IdEstado = idEstado
            Me.DataRececao = dataRececao
            Me.DataDevolucao = dataDevolucao
            Me.Observacoes = observacoes
        End Sub
    End Class
End Namespace
