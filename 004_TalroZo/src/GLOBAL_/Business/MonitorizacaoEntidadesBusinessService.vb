Namespace GLOBAL_.Business
Partial Public Class MonitorizacaoEntidadesBusinessService

End Class
End Namespace
