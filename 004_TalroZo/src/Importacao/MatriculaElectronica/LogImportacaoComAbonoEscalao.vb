' Carries two Boolean flags and an Alunos list of integers; Alunos stays Nothing until assigned.
Namespace Importacao.MatriculaElectronica

Public Class LogImportacaoComAbonoEscalao
    Public Property Atualizacao As Boolean
    Public Property Escalao As Boolean
    Public Property Alunos As List(Of Integer)

End Class
End Namespace
