' Declares a private group description field and an empty constructor.
Namespace DALDTOs

Public Class DtoListaDeProfessoresApoio
    Private _descricaoGrupo As String


    Public Sub New()

    End Sub

End Class
End Namespace
