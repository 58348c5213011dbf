' Resolves physical folders under the web application's root, starting from either a control or an
' HTTP context. Every returned folder path ends in a single backslash, and the temporary-folder
' helpers create Temp or Temp\<user id> on demand before returning it.
Imports Gizmox.WebGUI.Forms

Public Class Utils
    Public Shared Function GetPhysicalWebPath(ByRef myForm As Control) As String
        ' Removes the doubled backslash that appears when MapPath already ends in "\": "C:\site\"
        ' & "\" becomes "C:\site\". Only the trailing backslash is normalised, so a UNC prefix is kept.
        Return (myForm.Context.Server.MapPath(myForm.Context.HttpContext.Request.ApplicationPath).TrimEnd("\"c) & "\")
    End Function

    Public Shared Function GetPhysicalWebPath(ByRef context As System.Web.HttpContext) As String
        Return (context.Server.MapPath(context.Request.ApplicationPath).TrimEnd("\"c) & "\")
    End Function

    Public Shared Function GetPhysicalWebPathPastaTemporaria(ByRef myForm As Control, Optional IDUtilizador As Integer = 0) As String
        Return GetPhysicalWebPathPastaTemporaria(myForm.Context.HttpContext, IDUtilizador)
    End Function
    ''' <summary>
    ''' A user id of 0 selects the shared Temp folder, and any other id gets its own subfolder; for
    ''' example, id 42 under root C:\site gives C:\site\Temp\42\.
    ''' </summary>
    Public Shared Function GetPhysicalWebPathPastaTemporaria(ByRef context As System.Web.HttpContext, Optional IDUtilizador As Integer = 0) As String
        Dim s As String = context.Server.MapPath(context.Request.ApplicationPath)
        s = s.TrimEnd("\"c) & "\"
        If IDUtilizador <> 0 Then
            If Not IO.Directory.Exists(s & "Temp\" & IDUtilizador) Then
                IO.Directory.CreateDirectory(s & "Temp\" & IDUtilizador)
            End If
            Return (s & "Temp\" & IDUtilizador & "\")
        Else
            If Not IO.Directory.Exists(s & "Temp") Then
                IO.Directory.CreateDirectory(s & "Temp")
            End If
            Return (s & "Temp\")
        End If
    End Function

    Public Shared Function GetPhysicalWebPathNewTemp(ByRef myForm As Control) As String
        ' The GUID folder name is appended to the shared Temp path, but that subfolder is not
        ' created here.
        Return GetPhysicalWebPathPastaTemporaria(myForm, 0) & Guid.NewGuid.ToString & "\"
    End Function

    ''' <summary>
    ''' No separator is inserted between the parts, so myFolder must end with a backslash; for
    ''' example, "img\" and "a.jpg" give &lt;root&gt;\img\a.jpg. With a custom root, the joined
    ''' string is passed to MapPath as a virtual path instead.
    ''' </summary>
    Public Shared Function GetPhysicalPath(ByRef myForm As Control, myFolder As String, myFilename As String, Optional myCustomRootPath As String = Nothing) As String
        Dim pRet As String
        If myCustomRootPath Is Nothing Then
            pRet = GetPhysicalWebPath(myForm) & myFolder & myFilename
        Else
            pRet = myForm.Context.Server.MapPath(myCustomRootPath & myFolder & myFilename)
        End If
        Return (pRet)
    End Function


End Class
