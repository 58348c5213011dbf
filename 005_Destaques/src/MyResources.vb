' Turns enum values into embedded-resource handles: GetIcon and GetImage use the enum's
' description text as the resource name and wrap it, together with the executing assembly, in an
' AssemblyResourceHandle. GetTempPath writes bytes to a fresh temporary file and returns its path,
' or an empty string if creating or writing the file throws.
Imports Gizmox.WebGUI.Common.Interfaces
Imports Gizmox.WebGUI.Common.Resources
Imports MilaLia.Core.Extensions

Friend Class MyResources
    Private Shared ass As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()

    Friend Shared Function GetIcon(ByVal icon As MyResourcesIcons) As AssemblyResourceHandle
        Return GetHandle(MilaLia.Core.Extensions.Enums.GetDescription(icon))
    End Function

    Friend Shared Function GetImage(ByVal image As MyResourcesImages) As AssemblyResourceHandle
        Return GetHandle(MilaLia.Core.Extensions.Enums.GetDescription(image))
    End Function

    Private Shared Function GetHandle(ByVal file As String) As AssemblyResourceHandle
        Return New AssemblyResourceHandle(ass, [file])
    End Function

    Public Shared Function GetTempPath(file As Byte()) As String
        Try
            Dim name As String = System.IO.Path.GetTempFileName
            System.IO.File.WriteAllBytes(name, file)
            Return name
        Catch ex As Exception
            Return ""
        End Try
    End Function
End Class
