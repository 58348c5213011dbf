Namespace DALDTOs
''' <summary>
''' A subject of a class for the ministry export, with its MISI code and parameter, the teacher
''' (key and tax/import number), the periods taught and whether the teacher is from outside the
''' school.
''' </summary>
Public Class DTODisciplinaProfessorTurmaMISI

    Public Property PK_Disciplina As Integer
    Public Property CodigoDisciplina_MISI As Integer
    Public Property Parametro_Disciplina As String
    Public Property PK_Professor As Integer
    Public Property NIF_Professor As String
    Public Property Numero_Tempos As Double
    Public Property Professor_Externo As Boolean
    ''' <summary>
    ''' The minutes of one teaching period (0 when the export does not give them).
    ''' </summary>
    Public Property Minutos_Tempo As Integer

    Public Sub New(ByVal PKDisciplina As Integer, ByVal CodigoDisciplinaMISI As Integer, ByVal ParametroDisciplina As String, ByVal PKProfessor As Integer,
                   ByVal NIFProfessor As String, ByVal NumeroTempos As Double, ByVal ProfessorExterno As Boolean, ByVal MinutosTempo As Integer)
        _PK_Disciplina = PKDisciplina
        _CodigoDisciplina_MISI = CodigoDisciplinaMISI
        _Parametro_Disciplina = ParametroDisciplina
        _PK_Professor = PKProfessor
        _NIF_Professor = NIFProfessor
        _Numero_Tempos = NumeroTempos
        _Professor_Externo = ProfessorExterno
        _Minutos_Tempo = MinutosTempo
    End Sub
End Class

''' <summary>
''' A student whose enrolment has no date, found by the export validation (DTOValidacaoExportacaoMISI.Erros_SemDataMatricula).
''' </summary>
Public Class DTOValidacaoMISIDataMatricula
End Class
End Namespace
