' Loads one student's absences for a school year, sending support-class absences to ApoiosService
' and non-teaching activity absences to AtividadesNaoLetivas under the Consulta application, with
' a new service object per call.
Namespace Consulta
    Public Class FaltasApoioAtivLoader
        Public Function GetFaltasApoio(ByVal idAluno As Integer, ByVal anoLetivo As Integer) As List(Of DALDTOs.DTOFaltasAlunoDirectorTurma)

            Dim apoiosService As New TalroZo.EnsinoBasico.ApoiosService

            Return apoiosService.GetListaFaltasApoio(idAluno, anoLetivo, 0)

        End Function

        Public Function GetFaltasAtividades(ByVal idAluno As Integer, ByVal anoLetivo As Integer) As List(Of AtividadesNaoLetivas.AtividadeComFalta)

            Dim anl As New AtividadesNaoLetivas

            Return anl.GetAtividadesDoAlunoComFaltas(idAluno, anoLetivo, MilaLia.Core.Shared.AppItem.Consulta, 0, 0)
        End Function

    End Class

End Namespace
