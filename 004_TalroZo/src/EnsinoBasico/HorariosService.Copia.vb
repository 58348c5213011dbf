Imports MilaLia.Core.Shared

Namespace EnsinoBasico
    Partial Public Class HorariosService

        ''' <summary>Copies the teacher's chosen cells to the range (Horarios.CopiaHorarioService.CopiarCelulas).</summary>
        Public Sub GravarActividadesAtuaisDoProfessorParaOIntervaloEstipulado(pksHorario As IEnumerable(Of Integer), inicio As Date, termo As Date, pkProfessor As Integer,
                                                                             semanasAlternadas As Boolean, substituirCelulasDestino As Boolean, anoLectivo As Integer,
                                                                             user As String, ip As String, copiarHorasExtra As Boolean, idEscola As Integer)
            ' The chosen cells are the teacher's already; copiarHorasExtra and idEscola narrow nothing among cells picked one by one.
            Horarios.CopiaHorarioService.CopiarCelulas(pksHorario, inicio, termo, semanasAlternadas, substituirCelulasDestino, anoLectivo, user, ip)
        End Sub

        ''' <summary>Copies the class's chosen cells to the range (Horarios.CopiaHorarioService.CopiarCelulas).</summary>
        Public Sub GravarActividadesAtuaisDaTurmaParaOIntervaloEstipulado(pksHorario As IEnumerable(Of Integer), inicio As Date, termo As Date, pkTurma As Integer,
                                                                         semanasAlternadas As Boolean, substituirCelulasDestino As Boolean, anoLectivo As Integer,
                                                                         user As String, ip As String, app As AppItem, Optional copiarHorasExtra As Boolean = False, Optional idEscola As Integer = 0)
            ' The chosen cells are the class's already; app, copiarHorasExtra and idEscola narrow nothing among cells picked one by one.
            Horarios.CopiaHorarioService.CopiarCelulas(pksHorario, inicio, termo, semanasAlternadas, substituirCelulasDestino, anoLectivo, user, ip)
        End Sub

    End Class
End Namespace
