' Reads and writes a single Usa flag, stored as a KSTKConfig model under the key "KSTK_Config"
' through NewModelPersistence.
Namespace GLOBAL_
Public Class PermissaoKSTK
#Region "CONSTRUCTOR"
    Private Const ModelPersistenceKey As String = "KSTK_Config" 'Não usar publico para não haver necessidade de aceder a este field directamente
    Public Class KSTKConfig
        Public Property Usa As Boolean
    End Class


    ''' <summary>
    ''' When nothing is stored, a new KSTKConfig is used, so the answer is False.
    ''' </summary>
    Public Shared Function UsaKSTK() As Boolean
        Dim jsonSettingsObj As KSTKConfig
        jsonSettingsObj = NewModelPersistence.DeSerializeModel(Of KSTKConfig)(ModelPersistenceKey)

        If jsonSettingsObj Is Nothing Then
            jsonSettingsObj = New KSTKConfig()
        End If

        Return jsonSettingsObj.Usa

    End Function


    ''' <summary>
    ''' Loads the stored model, or a new one if none exists, sets Usa and writes it back under the
    ''' same key.
    ''' </summary>
    Public Shared Sub SetUsaKSTK(ByVal usa As Boolean)
        Dim jsonSettingsObj As KSTKConfig
        jsonSettingsObj = NewModelPersistence.DeSerializeModel(Of KSTKConfig)(ModelPersistenceKey)

        If jsonSettingsObj Is Nothing Then
            jsonSettingsObj = New KSTKConfig()
        End If
        jsonSettingsObj.Usa = usa

        'Serializa config
        NewModelPersistence.SerializeModel(Of KSTKConfig)(jsonSettingsObj, ModelPersistenceKey)

    End Sub

#End Region

End Class
End Namespace
