Namespace ViewModel

    ''' <summary>
    ''' The regular (and recurrent) timetable as the screens read and change it, beside
    ''' Profissional.ViewModel.HorarioView: the cells come from EnsinoBasico.HorariosService.
    ''' </summary>
    Public Class HorarioView

        ''' <summary>
        ''' The class's cells between two dates, each marked with the modality asked.
        ''' </summary>
        Public Function Get_HorarioTurma(pkTurma As Integer, dataInicio As Date, dataTermo As Date, modalidade As ModalidadeDeEnsino) As List(Of DALDTOs.DTOHorario)
            If pkTurma = 0 Then Return New List(Of DALDTOs.DTOHorario)
            Dim lista = New EnsinoBasico.HorariosService().Get_HorarioTurma(pkTurma, dataInicio.Date, dataTermo.Date, modalidade)
            lista.ForEach(Sub(h) h.ModalidadeDeEnsino = modalidade)
            Return lista
        End Function

        ''' <summary>
        ''' Deletes the cells one by one, each logged before it goes (HorariosService.Del_Cell).
        ''' </summary>
        Public Sub Del_Cells(pksHorario As IEnumerable(Of Integer), userName As String, ip As String)
            Dim srv As New EnsinoBasico.HorariosService()
            For Each pk In pksHorario.Distinct()
                srv.Del_Cell(pk, ip, userName)
            Next
        End Sub

    End Class

End Namespace
