Namespace EnsinoBasico
    Partial Public Class HorariosService

        ''' <summary>
        ''' The class's timetable lessons between two dates (see Get_HorarioTurma_ParaPlanificacao: the lessons of the
        ''' regular application, with their subject and offer), whatever the modality asked.
        ''' </summary>
        Public Function Get_HorarioTurma(pkTurma As Integer, dataInicio As Date, dataTermo As Date, modalidade As ModalidadeDeEnsino) As List(Of DALDTOs.DTOHorario)
            Return Get_HorarioTurma_ParaPlanificacao(pkTurma, dataInicio, dataTermo)
        End Function

    End Class
End Namespace
