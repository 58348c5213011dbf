' Implements ISumarioService for the Recorrente modality using RecorrenteService. A single
' ImagensService field, created with the object, serves every attachment method. The last-summary
' lookup builds its own ProfessorService each time. That lookup never checks the module, always
' passes 0 for it, and always returns a valid result. _modalidade tags each listed Ficheiro.
Imports TalroZo.AppServices.Models
Imports Ficheiro = TalroZo.AppServices.Models.Ficheiro
Imports TalroZo.DALDTOs
Imports BriteRix.DALDTOs
Imports TalroZo.EnsinoBasico
Imports RecorrenteService
Imports TalroZo.EducacaoFormacaoAdultos
Imports TalroZo.AppServices.InovarApp

Namespace AppServices.GalmelioApp
    Public Class SumarioServiceRecorrente
        Implements ISumarioService

        ''' <summary>
        ''' Created once per SumarioServiceRecorrente instance and reused by the list, fetch, save
        ''' and delete calls, unlike the per-call services in the other modalities.
        ''' </summary>
        Private service As New RecorrenteService.Services.ImagensService
        Dim _modalidade As Object

        Sub New()
            _modalidade = ModalidadeDeEnsino.Recorrente
        End Sub

        Public Function GetTextoUltimoSumario(sumario As SumarioModel) As ValidationResult(Of UltimoSumario) Implements ISumarioService.GetTextoUltimoSumario

            Dim _service As New RecorrenteService.Services.ProfessorService

            Dim texto As String = _service.RecuperaTextoUltimoSumario(sumario.FK_Professor, sumario.FK_OfertaTurno,
                                                                      sumario.FK_Turma, sumario.FK_Disciplina, 0)
            Return ValidationResult(Of UltimoSumario).ValidResult(New UltimoSumario(texto))
        End Function

        Public Function AnexosGetLista(idSumario As Integer, idAulasConjuntas As String) As List(Of Ficheiro) Implements ISumarioService.AnexosGetLista

            ' idSumario is passed through as given; a zero id is not short-circuited here.
            Dim documentos As List(Of DTODocumentosSumario) = service.DaListaDocumentosSumario(idSumario)

            Return documentos _
                .Select(Function(a)
                            Return New Ficheiro(a.PK_DocumentoSumario, a.Nome_Ficheiro, a.Descricao_Documento, _modalidade)
                        End Function).ToList()

        End Function

        Public Function AnexosGetFicheiro(idFicheiro As Integer) As Byte() Implements ISumarioService.AnexosGetFicheiro
            Dim documento As DTODocumentosSumario = service.DaDadosDocumentoSumario(idFicheiro)

            ' A missing document yields Nothing rather than a null dereference on .Documento.
            If documento Is Nothing Then Return Nothing

            Return documento.Documento

        End Function

        Public Function AnexosSave(anexo As AnexoSumario, File As FileInfo, userID As String, userName As String) As Integer Implements ISumarioService.AnexosSave

            ' Only the attachment fields and content bytes are forwarded; no user information
            ' reaches GravaDocumentoSumario.
            Return service.GravaDocumentoSumario(anexo.Id, anexo.IdSumario, anexo.Nome, anexo.Descricao, File.Conteudo)

        End Function

        Public Sub AnexosDelete(id As Integer) Implements ISumarioService.AnexosDelete
            service.ApagaDocumentoSumario(id)
        End Sub

    End Class
End Namespace
