' Holds the filter values for a send log: the evaluation moment and its description, the class,
' and the destination school's code and name.
Namespace RepositorioAvaliacoes.Model
Public Class FiltroLogEnvio
    Public Property MomentoAvaliacao As String
    Public Property DescricaoMomento As String
    Public Property IdTurma As Integer
    Public Property CodMISIEscolaDestino As String
    Public Property NomeEscolaDestino As String

    Public Property Turma As String

End Class
End Namespace
