' Carries one warning about a student in artistic teaching: the process number, name, type of
' teaching and warning text, set either through the constructor or afterwards.
Namespace DALDTOs
Public Class DTOAvisosArtistico


    Public Property NrProcesso As Integer
    Public Property Nome As String
    Public Property TipoEnsino As String
    Public Property Aviso As String



    Public Sub New(varNrProcesso As Integer, varNome As String, varTipoEnsino As String, varAviso As String)
        NrProcesso = varNrProcesso
        Nome = varNome
        TipoEnsino = varTipoEnsino
        Aviso = varAviso
    End Sub

    Public Sub New()
    End Sub
End Class
End Namespace
