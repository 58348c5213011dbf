Namespace Angola
''' <summary>
''' Declares a public class in the Angola namespace that has no members.
''' </summary>
Public Class ValidacaoDisciplina
End Class
End Namespace
