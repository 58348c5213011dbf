' Keeps the configured minutes per teaching period as a serialized instance of this class under a
' fixed key. GetNumero falls back to 45 when nothing is stored and does not save that default.
' Save overwrites the stored value.
Imports BriteRix.NewModelPersistence

Public Class MinutosPorTempoLectivoService

#Region "Definições [Serialização]"
    Public Property Numero As Integer
    ''' <summary>
    ''' Storage key shared by GetNumero and Save. Changing it makes earlier saved values
    ''' unreachable.
    ''' </summary>
    Private Const ConfigMinutosPorTempoLetivo As String = "ConfigMinutosPorTempoLetivoProfij"

#End Region

#Region "Data access"

    Public Shared Function GetNumero() As MinutosPorTempoLectivoService
        Dim inst As MinutosPorTempoLectivoService = DeSerializeModel(Of MinutosPorTempoLectivoService)(ConfigMinutosPorTempoLetivo)

        If inst Is Nothing Then
            inst = New MinutosPorTempoLectivoService With {.Numero = 45}
        End If
        Return inst
    End Function

    Public Shared Sub Save(c As MinutosPorTempoLectivoService)
        SerializeModel(Of MinutosPorTempoLectivoService)(c, ConfigMinutosPorTempoLetivo)
    End Sub

#End Region


End Class
