' Reads and writes the Google sign-in options as one serialized model under a fixed key;
' GetOptions returns a new object with Ativo False when deserialization yields Nothing, so callers
' never receive Nothing.
Imports InovarDal.Utils

Namespace GLOBAL_
Public Class GoogleSignInService

    Private Shared KEY As String = "GOOGLESIGNIN_KEY"

    Public Class GoogleSignInOps
        Public Property Ativo As Boolean
    End Class

    Public Shared Function GetOptions() As GoogleSignInOps
        Dim ops As GoogleSignInOps = NewModelPersistence.DeSerializeModel(Of GoogleSignInOps)(KEY)
        If ops Is Nothing Then ops = New GoogleSignInOps
        Return ops
    End Function

    Public Shared Sub SaveOptions(ops As GoogleSignInOps)
        NewModelPersistence.SerializeModel(Of GoogleSignInOps)(ops, KEY)
    End Sub

End Class
End Namespace
