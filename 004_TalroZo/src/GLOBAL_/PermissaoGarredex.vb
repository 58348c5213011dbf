' Reads and stores the Garredex API key as a GarredexConfig model, saved through
' NewModelPersistence under the Garredex_Config key.
Namespace GLOBAL_
Public Class PermissaoGarredex
    
    Private Const ModelPersistenceKey As String = "Garredex_Config"

    Public Class GarredexConfig

        Public Property ApiKey As String


    End Class

    ''' <summary>
    ''' Returns Nothing when no configuration has been saved, because a new GarredexConfig has no
    ''' key set.
    ''' </summary>
    Public Shared Function GetApiKey() As String
        Return GetConfigOrNew.ApiKey
    End Function

    Public Shared Sub SetApiKey(key As String)
        ' Loads the stored model before changing it, so other GarredexConfig properties are written
        ' back unchanged.
        Dim modelo As GarredexConfig = GetConfigOrNew()
        modelo.ApiKey = key
        NewModelPersistence.SerializeModel(modelo, ModelPersistenceKey)
    End Sub

    ''' <summary>
    ''' Falls back to a new, empty model when nothing is stored under the key.
    ''' </summary>
    Private Shared Function GetConfigOrNew() As GarredexConfig
        Dim modelo As GarredexConfig = NewModelPersistence.DeSerializeModel(Of GarredexConfig)(ModelPersistenceKey)
        If modelo Is Nothing Then
            modelo = New GarredexConfig
        End If
        Return modelo
    End Function

End Class
End Namespace
