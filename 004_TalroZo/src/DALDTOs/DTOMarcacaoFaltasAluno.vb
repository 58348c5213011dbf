Namespace DALDTOs
    ''' <summary>
    ''' One absence of a pupil's enrolment: absence type, subject, lesson start and end time, the
    ''' date and the enrolment line (DTOMarcacaoFaltasAlunoPRofij adds the module flag).
    ''' </summary>
    Public Class DTOMarcacaoFaltasAluno
        Public Property PK_MatriculaFalta As Integer
        Public Property FK_Matricula As Integer
        Public Property FK_TipoFalta As Integer
        Public Property FK_Disciplina As Integer
        Public Property NomeDisciplina As String
        Public Property Hora_Inicio As String
        Public Property Hora_Termo As String
        Public Property DataFalta As DateTime
        Public Property FK_LinhaMatricula As Integer

        Public Sub New(PKMatriculaFalta As Integer, FKMatricula As Integer, FKTipoFalta As Integer, FKDisciplina As Integer, NomeDisciplina As String, HoraInicio As String, HoraTermo As String, DataFalta As DateTime, FKLinhaMatricula As Integer)
            Me.PK_MatriculaFalta = PKMatriculaFalta
            Me.FK_Matricula = FKMatricula
            Me.FK_TipoFalta = FKTipoFalta
            Me.FK_Disciplina = FKDisciplina
            Me.NomeDisciplina = NomeDisciplina
            Me.Hora_Inicio = HoraInicio
            Me.Hora_Termo = HoraTermo
            Me.DataFalta = DataFalta
            Me.FK_LinhaMatricula = FKLinhaMatricula
        End Sub
    End Class
End Namespace
