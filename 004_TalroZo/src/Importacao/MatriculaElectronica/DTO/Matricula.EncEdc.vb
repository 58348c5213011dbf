Namespace Importacao.MatriculaElectronica.DTO
Partial Public Class Matricula

    ''' <summary>The guardian's record the import found or created for the application (0 until then).</summary>
    Public Property EncEdc_PK As Integer

End Class
End Namespace
