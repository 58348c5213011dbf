' Implements ISumarioService for the Regular modality. The last-summary text is taken from
' ProfessorServiceNovoLayout by one of three lookups, chosen by which fields of the SumarioModel
' are filled. Attachments go through the shared members of SumariosAnexosService, which also
' receive the joint-lesson ids on listing and saving. _modalidade, set in the constructor, tags
' each listed Ficheiro.
Imports TalroZo.AppServices.Models
Imports Ficheiro = TalroZo.AppServices.Models.Ficheiro
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.EducacaoFormacaoAdultos
Imports TalroZo.AppServices.InovarApp

Namespace AppServices.GalmelioApp
    Public Class SumarioServiceRegular
        Implements ISumarioService

        Dim _modalidade As Object

        Sub New()
            _modalidade = ModalidadeDeEnsino.Regular
        End Sub

        Public Function GetTextoUltimoSumario(sumario As SumarioModel) As ValidationResult(Of UltimoSumario) Implements ISumarioService.GetTextoUltimoSumario
            Dim data As New UltimoSumario()

            Dim _service As New TalroZo.EnsinoBasico.ProfessorServiceNovoLayout

            ' The lookup is chosen in a fixed order. A non-blank Grupo selects the support lookup
            ' first, then a non-zero FK_ActividadeNaoLectiva, otherwise the normal lookup. For
            ' example, Grupo "  " with activity 5 picks the activity lookup. Grupo must not be
            ' Nothing, or Trim throws.
            If sumario.Grupo.Trim() <> "" Then

                data.Texto = _service.DaTextoUltimoSumarioApoio(sumario.FK_Professor, sumario.Grupo, sumario.FK_Disciplina)

            ElseIf sumario.FK_ActividadeNaoLectiva <> 0 Then
                data.Texto = _service.DaTextoUltimoSumarioAtividade(sumario.FK_Professor, sumario.FK_ActividadeNaoLectiva)
            Else
                data.Texto = _service.DaTextoUltimoSumarioNormal(sumario.FK_Professor, sumario.FK_OfertaTurno, sumario.FK_Disciplina)
            End If


            ' Every path ends here with a valid result and an empty message, even when the text
            ' found is empty.
            Return New ValidationResult(Of UltimoSumario)(True, "", data)
        End Function

        Public Function AnexosGetLista(idSumario As Integer, idAulasConjuntas As String) As List(Of Ficheiro) Implements ISumarioService.AnexosGetLista

            ' The literal text "null" is converted to Nothing, so it is handled the same as an
            ' absent joint-lesson id list.
            If idAulasConjuntas = "null" Then idAulasConjuntas = Nothing

            Dim anexos As List(Of Anexo) = SumariosAnexosService.GetAnexos(idSumario, idAulasConjuntas)

            Return anexos _
                   .Select(Function(a)
                               Return New Ficheiro(a.IdAnexo, a.Nome, a.Descricao, _modalidade)
                           End Function).ToList()

        End Function

        Public Function AnexosGetFicheiro(idFicheiro As Integer) As Byte() Implements ISumarioService.AnexosGetFicheiro
            Return SumariosAnexosService.GetAnexo(idFicheiro)
        End Function

        Public Function AnexosSave(anexo As AnexoSumario, File As FileInfo, userID As String, userName As String) As Integer Implements ISumarioService.AnexosSave

            ' Unlike the other modalities, this save also forwards anexo.IDAulasConjuntas along
            ' with the attachment fields and content.
            Return SumariosAnexosService.SaveAnexo(anexo.Id, anexo.IdSumario, anexo.Nome, anexo.Descricao, File.Conteudo, anexo.IDAulasConjuntas)

        End Function

        Public Sub AnexosDelete(id As Integer) Implements ISumarioService.AnexosDelete
            SumariosAnexosService.DeleteAnexo(id)
        End Sub

    End Class
End Namespace
