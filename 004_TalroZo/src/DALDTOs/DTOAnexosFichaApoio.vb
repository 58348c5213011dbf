' Carries one file attached to a support sheet: its own key, the owning sheet's key, the file
' name, the raw bytes and the upload date.
Namespace DALDTOs
Public Class DTOAnexosFichaApoio


    Property PK_AnexoFichaApoio() As Integer
    Property FK_FichaApoio() As Integer
    Property NomeFicheiro() As String
    Property Documento() As Byte()
    Property DataUpLoad() As Date

    ''' <summary>
    ''' The byte array is stored by reference as given, so later changes to the caller's array show
    ''' through Documento.
    ''' </summary>
    Public Sub New(PKAnxexoFichaApoio As Integer, FKFichaApoio As Integer, NomeDoFicheiro As String, DocumentoBinario As Byte(), Data As Date)
        PK_AnexoFichaApoio = PKAnxexoFichaApoio
        FK_FichaApoio = FKFichaApoio
        NomeFicheiro = NomeDoFicheiro
        Documento = DocumentoBinario
        DataUpLoad = Data
    End Sub


End Class
End Namespace
