' Contract for lesson summaries: returning the last summary's text wrapped in a ValidationResult,
' and listing, reading, saving and deleting attachments.
Imports TalroZo.AppServices.Models

Namespace AppServices.InovarApp
    Public Interface ISumarioService

        Function GetTextoUltimoSumario(sumario As SumarioModel) As ValidationResult(Of UltimoSumario)

        ''' <summary>
        ''' idAulasConjuntas is a String, unlike the Integer ids elsewhere.
        ''' </summary>
        Function AnexosGetLista(idSumario As Integer, idAulasConjuntas As String) As List(Of Ficheiro)
        Function AnexosGetFicheiro(idFicheiro As Integer) As Byte()
        Function AnexosSave(anexo As AnexoSumario, File As FileInfo, userID As String, userName As String) As Integer
        Sub AnexosDelete(id As Integer)

    End Interface

End Namespace
