' Implements ISumarioService for the Profissional modality on top of the BriteRix data layer.
' Fetching the last summary text needs a module. Without one, the call returns a not-valid result
' before any data access. Attachment operations create a new ImagensService per call, and saving
' also records a short user stamp. _modalidade is set once in the constructor and tags each listed
' Ficheiro.
Imports TalroZo.AppServices.Models
Imports Ficheiro = TalroZo.AppServices.Models.Ficheiro
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions
Imports TalroZo.AppServices.InovarApp

Namespace AppServices.GalmelioApp
    Public Class SumarioServiceProfissional
        Implements ISumarioService

        Dim _modalidade As Object

        Sub New()
            _modalidade = ModalidadeDeEnsino.Profissional
        End Sub

        Public Function GetTextoUltimoSumario(sumario As SumarioModel) As ValidationResult(Of UltimoSumario) Implements ISumarioService.GetTextoUltimoSumario

            Dim ultimoSumario As New UltimoSumario()

            ' An IdModulo of zero returns a not-valid result holding the message and an empty
            ' UltimoSumario, so the text lookup never runs without a module.
            If sumario.IdModulo = 0 Then

                Dim msg As String = "Para recuperar o texto do último sumário deve indicar o módulo."

                Return ValidationResult(Of UltimoSumario).NotValidResult(msg, ultimoSumario)

            End If

            Dim _service As New BriteRix.DAL.ProfessorWebServise
            ' The lookup is keyed by professor, shift offer, class, discipline and module, all
            ' taken from the incoming SumarioModel.
            ultimoSumario.Texto = _service.RecuperaTextoUltimoSumario(sumario.FK_Professor, sumario.FK_OfertaTurno,
                                                                      sumario.FK_Turma, sumario.FK_Disciplina, sumario.IdModulo)
            Return ValidationResult(Of UltimoSumario).ValidResult(ultimoSumario)
        End Function

        Public Function AnexosGetLista(idSumario As Integer, idAulasConjuntas As String) As List(Of Ficheiro) Implements ISumarioService.AnexosGetLista

            Dim _service As New BriteRix.DAL.ImagensService

            ' idSumario goes straight to the data layer, with no zero check here.
            Dim documentos As List(Of BriteRix.DALDTOs.DTODocumentosSumario) = _service.DaListaDocumentosSumario(idSumario)

            Return documentos _
                    .Select(Function(a)
                                Return New Ficheiro(a.PK_DocumentoSumario, a.Nome_Ficheiro, a.Descricao_Documento, _modalidade)
                            End Function).ToList()

        End Function

        Public Function AnexosGetFicheiro(idFicheiro As Integer) As Byte() Implements ISumarioService.AnexosGetFicheiro

            Dim _service As New BriteRix.DAL.ImagensService
            ' Returns the byte array exactly as DaDocumentoSumarioByte gives it, with no null
            ' handling of its own.
            Return _service.DaDocumentoSumarioByte(idFicheiro)

        End Function

        Public Function AnexosSave(anexo As AnexoSumario, File As FileInfo, userID As String, userName As String) As Integer Implements ISumarioService.AnexosSave

            Dim _service As New BriteRix.DAL.ImagensService
            ' Builds "{userID} » {userName} (WebApi)" and Mid keeps characters 1 to 50. For
            ' example, userID "7" and userName "prof" give "7 » prof (WebApi)", 17 characters,
            ' which pass unchanged; anything longer is cut at 50.
            Dim userData As String = Mid("{0} » {1} ({2})".FormatWith(userID, userName, "WebApi"), 1, 50)
            Return _service.GravaDocumentoSumario(anexo.Id, anexo.IdSumario, anexo.Nome, anexo.Descricao, File.Conteudo, userData)

        End Function

        Public Sub AnexosDelete(id As Integer) Implements ISumarioService.AnexosDelete

            Dim _Serrvice As New BriteRix.DAL.ImagensService()
            _Serrvice.ApagaDocumentoSumario(id)

        End Sub

    End Class
End Namespace
