Namespace GLOBAL_.Profissional.Importacao.MatriculaElectronica
''' <summary>
''' API Matrícula Electrónica 2015.
''' </summary>
Public Class Service

End Class
End Namespace
