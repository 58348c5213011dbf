' Offers a static entry point that gets the last summary text without choosing an ISumarioService
' implementation. GetTextoUltimoSumario reads sumario.ModalidadeDeEnsino and hands off to one
' private helper per modality. Each helper repeats the lookup used by that modality's service
' class: the Profissional module check, the Regular three-way branch, the Recorrente fixed module
' of 0 and the EFA factory call. The class holds no state, so callers need no setup or call order.
Imports TalroZo.AppServices.Models
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.EducacaoFormacaoAdultos
Imports TalroZo.AppServices.InovarApp
Imports BriteRix.DAL
Imports MilaLia.Core


Namespace AppServices.GalmelioApp
    Public Class SumariosService

        ''' <summary>
        ''' The modality is compared in the order Profissional, Regular, Recorrente, EFA; the first
        ''' match decides which helper runs.
        ''' </summary>
        Public Shared Function GetTextoUltimoSumario(sumario As SumarioModel) As ValidationResult(Of UltimoSumario)
            If sumario.ModalidadeDeEnsino = ModalidadeDeEnsino.Profissional Then
                Return GetTextoUltimoSumarioProfissional(sumario)
            ElseIf sumario.ModalidadeDeEnsino = ModalidadeDeEnsino.Regular Then
                Return GetTextoUltimoSumarioRegular(sumario)
            ElseIf sumario.ModalidadeDeEnsino = ModalidadeDeEnsino.Recorrente Then
                Return GetTextoUltimoSumarioRecorrente(sumario)
            ElseIf sumario.ModalidadeDeEnsino = ModalidadeDeEnsino.EFA Then
                Return GetTextoUltimoSumarioEFA(sumario)
            Else
                ' Any other modality gets a valid result with an empty UltimoSumario rather than
                ' an error, so callers cannot tell it apart from a summary with no text.
                Return ValidationResult(Of UltimoSumario).ValidResult(New UltimoSumario())
            End If

        End Function

        Private Shared Function GetTextoUltimoSumarioRegular(sumario As SumarioModel) As ValidationResult(Of UltimoSumario)

            Dim data As New UltimoSumario()

            Dim _service As New TalroZo.EnsinoBasico.ProfessorServiceNovoLayout

            ' Same precedence as the Regular service: a non-blank Grupo wins, then a non-zero
            ' activity id, then the normal lookup. Grupo must be non-null for Trim to succeed.
            If Not sumario.Grupo.Trim = String.Empty Then

                data.Texto = _service.DaTextoUltimoSumarioApoio(sumario.FK_Professor, sumario.Grupo, sumario.FK_Disciplina)

            ElseIf sumario.FK_ActividadeNaoLectiva <> 0 Then
                data.Texto = _service.DaTextoUltimoSumarioAtividade(sumario.FK_Professor, sumario.FK_ActividadeNaoLectiva)
            Else
                data.Texto = _service.DaTextoUltimoSumarioNormal(sumario.FK_Professor, sumario.FK_OfertaTurno, sumario.FK_Disciplina)
            End If

            Return New ValidationResult(Of UltimoSumario)(True, "", data)
        End Function

        Private Shared Function GetTextoUltimoSumarioProfissional(sumario As SumarioModel) As ValidationResult(Of UltimoSumario)

            Dim ultimoSumario As New UltimoSumario()

            ' A zero module stops here with a not-valid result and the message, before any call to
            ' ProfessorWebServise.
            If sumario.IdModulo = 0 Then

                Dim msg As String = "Para recuperar o texto do último sumário deve indicar o módulo."

                Return ValidationResult(Of UltimoSumario).NotValidResult(msg, ultimoSumario)

            End If

            Dim _service As New BriteRix.DAL.ProfessorWebServise
            ultimoSumario.Texto = _service.RecuperaTextoUltimoSumario(sumario.FK_Professor, sumario.FK_OfertaTurno,
                                                                      sumario.FK_Turma, sumario.FK_Disciplina, sumario.IdModulo)
            Return ValidationResult(Of UltimoSumario).ValidResult(ultimoSumario)
        End Function

        Private Shared Function GetTextoUltimoSumarioRecorrente(sumario As SumarioModel) As ValidationResult(Of UltimoSumario)


            Dim ultimoSumario As New UltimoSumario()
            Dim _service As New RecorrenteService.Services.ProfessorService
            ' The module is always sent as 0, whatever IdModulo holds.
            ultimoSumario.Texto = _service.RecuperaTextoUltimoSumario(sumario.FK_Professor, sumario.FK_OfertaTurno,
                                                                      sumario.FK_Turma, sumario.FK_Disciplina, 0)
            Return ValidationResult(Of UltimoSumario).ValidResult(ultimoSumario)
        End Function


        Private Shared Function GetTextoUltimoSumarioEFA(sumario As SumarioModel) As ValidationResult(Of UltimoSumario)
            Dim ultimoSumario As New UltimoSumario()
            ' No module check is done here, so an IdModulo of 0 reaches the factory as is and the
            ' result is always marked valid.
            ultimoSumario.Texto = GalmelioDal.DataAcessFactorys.EFASumariosFactory.DaUltimoSumarioDaDisciplina(sumario.FK_Disciplina, sumario.FK_Turma, sumario.IdModulo)
            Return ValidationResult(Of UltimoSumario).ValidResult(ultimoSumario)

        End Function

    End Class

End Namespace
