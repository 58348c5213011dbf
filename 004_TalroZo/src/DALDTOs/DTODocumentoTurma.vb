' Carries one class document record between the data service and its callers, set only through the
' constructor, which copies each argument into the matching property.
Namespace DALDTOs
    Public Class DTODocumentoTurma
        Public Property Id As Integer
        Public Property IdTurma As Integer
        Public Property AplicacaoOrigem As MilaLia.Core.Shared.AppItem
        Public Property Data As Date
        Public Property Entidade As String
        Public Property Assunto As String
        Public Property NomeFicheiro As String
        ''' <summary>
        ''' GetDocumentos fills this with an empty array, and GetDocumentoFicheiro returns the real
        ''' bytes for one document.
        ''' </summary>
        Public Property Documento As Byte()
        Public Property Publicar As Boolean
        ''' <summary>
        ''' Nothing means no publish-until date, and GetDocumentos leaves it Nothing whenever the
        ''' stored year is 1900 or earlier.
        ''' </summary>
        Public Property PublicarAte As Date?


        Public Sub New(ByVal _Id As Integer, ByVal _IdTurma As Integer, ByVal _AplicacaoOrigem As MilaLia.Core.Shared.AppItem,
                       ByVal _Data As Date, ByVal _Entidade As String, ByVal _Assunto As String,
                       ByVal _NomeFicheiro As String, ByVal _Documento As Byte(), _
                       ByVal _publicar As Boolean, ByVal _publicarAte As Date?)

            Id = _Id
            IdTurma = _IdTurma
            AplicacaoOrigem = _AplicacaoOrigem
            Data = _Data
            Entidade = _Entidade
            Assunto = _Assunto
            NomeFicheiro = _NomeFicheiro
            Documento = _Documento
            Publicar = _publicar
            PublicarAte = _publicarAte
        End Sub

    End Class
End Namespace
