' Records one absence mark for an enrolment, with its subject, times as text, date and module
' flag, and can copy itself through ICloneable.
Namespace DALDTOs
Public Class DTOMarcacaoFaltasAlunoPRofij

    Implements ICloneable

    Public Property PK_MatriculaFalta() As Integer
    Public Property FK_Matricula() As Integer

    Public Property FK_TipoFalta() As Integer
    Public Property FK_Disciplina() As Integer
    Public Property NomeDisciplina() As String
    Public Property FK_TempoLectivo() As Integer
    Public Property Hora_Inicio() As String
    Public Property Hora_Termo() As String
    Public Property Tempo() As Integer
    Public Property DataFalta() As DateTime
    Public Property FK_LinhaMatricula() As Integer
    Public Property EModulo As Boolean

    ''' <summary>
    ''' Tempo and FK_TempoLectivo are not parameters, so they start at 0 and must be set after
    ''' construction.
    ''' </summary>
    Public Sub New(PKMatriculaFalta As Integer, FKMatricula As Integer, FKTipoFalta As Integer, FKDisciplina As Integer, NomeDisciplina As String, HoraInicio As String, HoraTermo As String, DataFalta As DateTime, FKLinhaMatricula As Integer, isModulo As Boolean)
        Me.PK_MatriculaFalta = PKMatriculaFalta
        Me.FK_Matricula = FKMatricula

        Me.FK_TipoFalta = FKTipoFalta
        Me.FK_Disciplina = FKDisciplina
        Me.NomeDisciplina = NomeDisciplina
        Me.Hora_Inicio = HoraInicio
        Me.Hora_Termo = HoraTermo
        Me.DataFalta = DataFalta
        Me.FK_LinhaMatricula = FKLinhaMatricula
        Me.EModulo = isModulo
    End Sub

    ''' <summary>
    ''' Builds the copy from the backing fields through the constructor, so Tempo and
    ''' FK_TempoLectivo are not carried over and read 0 in the clone.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return New DTOMarcacaoFaltasAlunoPRofij(_PK_MatriculaFalta, _FK_Matricula, _FK_TipoFalta, _FK_Disciplina, _NomeDisciplina, _Hora_Inicio, _Hora_Termo, _DataFalta, _FK_LinhaMatricula, _EModulo)
    End Function

End Class
End Namespace
