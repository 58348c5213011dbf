Namespace DALDTOs
    ''' <summary>
    ''' A subject of a vocational class in its timetable of modules: the lesson times each module
    ''' has, those already given (from the summaries) and those left.
    ''' </summary>
    Public Class DTOCronogramaDisciplina

        Public Property PK_Disiciplina As Integer
        Public Property Nome_Disciplina As String
        Public Property FK_OfertaCurricular As Integer
        Public Property Tempos_Faltam As Double
        Public Property Lista_Modulos As New List(Of DTOCronogramaModulo)

        Public Sub New()
        End Sub

    End Class

    ''' <summary>
    ''' A module in a subject's timetable. Data_Conclusao is the date (dd/MM/yyyy) of the summary
    ''' with which the given times reached the module's times, "" while some are left.
    ''' </summary>
    Public Class DTOCronogramaModulo

        Public Property PK_ModuloCurricular As Integer
        Public Property Codigo_Modulo As String
        Public Property Nome_Modulo As String
        Public Property Tempos_Curriculares As Double
        Public Property Tempos_Leccionados As Double
        Public Property Tempos_Faltam As Double
        Public Property Data_Conclusao As String = ""

        Public Sub New()
        End Sub

    End Class
End Namespace
