Namespace Consulta
    ''' <summary>
    ''' One row of a student's absence summary in the consultation: a subject (or its support group,
    ''' or a non-teaching activity, IdDisciplina 0) with its absences by type and the limits.
    ''' </summary>
    Public Class FaltasPorDisciplina
        Public Property IdDisciplina As Integer
        Public Property Disciplina As String
        Public Property FaltasInjustificadas As Integer
        Public Property FaltasJustificadas As Integer
        Public Property FaltasDisciplinares As Integer
        Public Property FaltasMaterial As Integer
        Public Property Faltas_Pontualidade As Integer
        Public Property Faltas_TPC As Integer
        Public Property Faltas_RecuperaI As Integer
        Public Property Faltas_RecuperaJ As Integer
        Public Property MaximoFaltas As Integer
        Public Property MaximoFaltasInjustificadas As Integer
        Public Property PK_GrupoOpcaoDisciplinar As Integer
        ''' <summary>True for the modular (vocational) subjects.</summary>
        Public Property TemModulos As Boolean
        Public Property GrupoApoio As String
        Public Property IdAtividadeProf As Integer
        Public Property IDMatricula As Integer
        Public Property IDTurma As Integer
        Public Property IDLinhaMatricula As Integer
        Public Property IDComponenteFormacao As Integer
    End Class
End Namespace
