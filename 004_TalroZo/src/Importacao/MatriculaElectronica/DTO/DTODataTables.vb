Namespace Importacao.MatriculaElectronica.DTO

    ''' <summary>
    ''' Holds primary keys of created and updated identification records. Both lists start empty,
    ''' never Nothing.
    ''' </summary>
    Public Class DadosLog
        Public Property PksIdentCriados As New List(Of Integer)
        Public Property PksIdentAtualizados As New List(Of Integer)
    End Class

    ''' <summary>
    ''' Defaults of 0 and "" mark fields that no lookup filled, such as a student without an
    ''' enrolment.
    ''' </summary>
    Public Class Aluno
        Public Property Processo As Integer = 0
        Public Property Turma As String = ""
        Public Property Escola As String = ""
        Public Property CodEscola As Integer = 0
        Public Property PK_Aluno As Integer = 0
        Public Property PK_Matricula As Integer = 0
        Public Property Nome As String = ""
        Public Property Pk_Turma As Integer = 0
    End Class

End Namespace
