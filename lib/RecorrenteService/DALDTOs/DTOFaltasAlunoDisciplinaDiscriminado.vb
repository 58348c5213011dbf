Namespace DALDTOs
    ''' <summary>
    ''' One absence of a student in a subject: the day's absence record, its date as text, the lesson
    ''' time and the absence type.
    ''' </summary>
    Public Class DTOFaltasAlunoDisciplinaDiscriminado
        Public Property PK_LinhaMatriculaFalta As Integer
        Public Property Data_Falta As String
        Public Property FK_TipoFalta As Integer
        Public Property Abreviatura_Falta As String
        Public Property Tempo_Lectivo As String

        Public Sub New(ByVal PKLinhaMatriculaFalta As Integer, ByVal DataFalta As String, ByVal FKTipoFalta As Integer, ByVal AbreviaturaFalta As String, ByVal TempoLectivo As String)
            PK_LinhaMatriculaFalta = PKLinhaMatriculaFalta
            Data_Falta = DataFalta
            FK_TipoFalta = FKTipoFalta
            Abreviatura_Falta = AbreviaturaFalta
            Tempo_Lectivo = TempoLectivo
        End Sub
    End Class
End Namespace
