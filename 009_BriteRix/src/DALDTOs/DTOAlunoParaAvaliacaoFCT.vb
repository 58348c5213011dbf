Namespace DALDTOs
    ''' <summary>
    ''' A student's FCT (work placement) marks in each of the three years of the course, with the final mark.
    ''' </summary>
    Public Class DTOAlunoParaAvaliacaoFCT

        Public Property Numero_Processo As Integer
        Public Property Nome_Aluno As String
        Public Property FK_Aluno As Integer
        Public Property FKTurma_1Ano As Integer
        Public Property FKTurma_2Ano As Integer
        Public Property FKTurma_3Ano As Integer
        Public Property AnoLectivo_1Ano As Integer
        Public Property AnoLectivo_2Ano As Integer
        Public Property AnoLectivo_3Ano As Integer
        Public Property Nota_1Ano As Double
        Public Property Nota_2Ano As Double
        Public Property Nota_3Ano As Double
        Public Property Data_1Ano As String
        Public Property Data_2Ano As String
        Public Property Data_3Ano As String
        Public Property Nota_Final As Double

        Public Sub New()
        End Sub

    End Class
End Namespace
