Namespace DALDTOs
    ''' <summary>
    ''' A student's enrolment in one subject of basic education, with the marks, absences and lessons of each term
    ''' (as a curriculum addition, AdicaoCurriculoAluno, stores them) and the exam marks.
    ''' </summary>
    Public Class DTOMatriculaAluno
        ''' <summary>
        ''' No constructor is declared, so every field starts as 0, False or Nothing and is filled
        ''' property by property.
        ''' </summary>
        Public Property PK_AdicaoCurriculoAluno As Integer
        Public Property FK_Matricula As Integer
        Public Property FK_Aluno As Integer
        Public Property FK_Disciplina As Integer
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property FK_Situacao As Integer
        Public Property FK_TipoAvaliacao As Integer
        ''' <summary>
        ''' The situation date is text as supplied; nothing here parses it.
        ''' </summary>
        Public Property DataSituacao As String
        Public Property Aluno_Externo As Boolean

        ''' <summary>
        ''' Each term has the same nine fields, suffixed 1P or 1Periodo here and 2P or 3P below; a
        ''' field added to one term needs its twins in the other two to keep the blocks parallel.
        ''' </summary>
        Public Property Nota1P_Abreviatura As String
        Public Property Nota1P_Descricao As String
        Public Property NotaPositiva1P As Boolean
        Public Property FK_Alinea1P As Integer
        Public Property FaltasJust1Periodo As Integer
        Public Property FaltasInj1Periodo As Integer
        ''' <summary>
        ''' The three lesson counts are independent integers; nothing here relates assisted, given
        ''' and planned lessons to each other or to the absences.
        ''' </summary>
        Public Property AulasAssistidas1P As Integer
        Public Property AulasDadas1P As Integer
        Public Property AulasPrevistas1P As Integer

        Public Property Nota2P_Abreviatura As String
        Public Property Nota2P_Descricao As String
        Public Property NotaPositiva2P As Boolean
        Public Property FK_Alinea2P As Integer
        Public Property FaltasJust2Periodo As Integer
        Public Property FaltasInj2Periodo As Integer
        Public Property AulasAssistidas2P As Integer
        Public Property AulasDadas2P As Integer
        Public Property AulasPrevistas2P As Integer

        Public Property Nota3P_Abreviatura As String
        Public Property Nota3P_Descricao As String
        Public Property NotaPositiva3P As Boolean
        Public Property FK_Alinea3P As Integer
        Public Property FaltasJust3Periodo As Integer
        Public Property FaltasInj3Periodo As Integer
        Public Property AulasAssistidas3P As Integer
        Public Property AulasDadas3P As Integer
        Public Property AulasPrevistas3P As Integer

        ''' <summary>
        ''' Exam marks are text, so an empty or non-numeric mark is kept as given; the second-phase
        ''' mark is separate and is not compared with the first.
        ''' </summary>
        Public Property NotaExame As String
        Public Property NotaExame2Fase As String
    End Class
End Namespace
