' Declares AuxilioService, a public class with no members of its own.
Namespace EducacaoFormacaoAdultos
Public Class AuxilioService

End Class
End Namespace
