' Implements ISumarioService for the EFA modality. The last summary text comes from
' EFASumariosFactory, looked up by discipline, class and module, and is always returned as a valid
' result. Attachment listing, download, save and delete all go through a new SumarioService
' created inside each call. The only state kept between calls is _modalidade, fixed in the
' constructor and stamped on every Ficheiro the listing builds.
Imports TalroZo.AppServices.Models
Imports Ficheiro = TalroZo.AppServices.Models.Ficheiro
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.EducacaoFormacaoAdultos
Imports TalroZo.EnsinoProfissional
Imports TalroZo.AppServices.InovarApp

Namespace AppServices.GalmelioApp
    Public Class SumarioServiceEFA
        Implements ISumarioService

        ''' <summary>
        ''' Holds the ModalidadeDeEnsino value as Object; it is passed into each Ficheiro so every
        ''' listed attachment carries the EFA modality.
        ''' </summary>
        Dim _modalidade As Object

        Sub New()
            _modalidade = ModalidadeDeEnsino.EFA
        End Sub

        Public Function GetTextoUltimoSumario(sumario As SumarioModel) As ValidationResult(Of UltimoSumario) Implements ISumarioService.GetTextoUltimoSumario

            Dim modularidade As String = If(sumario.FK_Disciplina = -1, "Profissional", "Escolar")

            Dim texto = GalmelioDal.DataAcessFactorys.EFASumariosFactory.DaUltimoSumarioDaDisciplina(sumario.FK_Disciplina, sumario.FK_Turma, sumario.IdModulo)

            Return ValidationResult(Of UltimoSumario).ValidResult(New UltimoSumario(texto))

        End Function

        Public Function AnexosGetLista(idSumario As Integer, idAulasConjuntas As String) As List(Of Ficheiro) Implements ISumarioService.AnexosGetLista

            ' A zero summary id returns an empty list at once, with no data-layer call.
            If idSumario = 0 Then Return New List(Of Ficheiro)

            Dim _service As New SumarioService()

            Dim documentos As List(Of DTODocumentosAnexoSumario) = _service.PreencheDocumentosSumario(idSumario)

            Return documentos _
                    .Select(Function(a)
                                ' Maps the document's primary key, file name and description onto
                                ' a Ficheiro, in that order.
                                Return New Ficheiro(a.Pk_Documentosumario, a.NomeFicheiro, a.Descricao, _modalidade)
                            End Function).ToList()

        End Function

        Public Function AnexosGetFicheiro(idFicheiro As Integer) As Byte() Implements ISumarioService.AnexosGetFicheiro

            Dim _service As New SumarioService
            Dim documento As DTODocumentosAnexoSumario = _service.DaDadosDocumentoSumario(idFicheiro)

            ' When no document matches the id, Nothing is returned instead of reading .Documento
            ' from a null reference.
            If documento Is Nothing Then Return Nothing

            Return documento.Documento
        End Function

        Public Function AnexosSave(anexo As AnexoSumario, File As FileInfo, userID As String, userName As String) As Integer Implements ISumarioService.AnexosSave

            Dim _service As New SumarioService

            ' Only the raw bytes in File.Conteudo are forwarded, and the integer result is passed
            ' back unchanged from GuardaDocumentoSumario.
            Return _service.GuardaDocumentoSumario(anexo.Id, anexo.IdSumario, anexo.Nome, anexo.Descricao, File.Conteudo)

        End Function

        Public Sub AnexosDelete(id As Integer) Implements ISumarioService.AnexosDelete

            Dim _Serrvice As New SumarioService()
            _Serrvice.ApagaDocumentoSumario(id)

        End Sub

    End Class
End Namespace
