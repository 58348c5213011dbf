' Holds one row of a student's school record: level, curricular year, school year as both a number
' and text, school, class and enrolment keys, average, count of negative grades and an annotation.
' It can also carry imported discipline records, a teaching modality and a post-school block. The
' full constructor sets the core fields. The parameterless one leaves everything at type defaults
' so callers can assign properties one at a time. Post-school data is meant to be tested through
' EPosEscola before the other PosEscola fields are read.
Namespace DALDTOs
Public Class DTOPercursoEscolarAluno
    Public Property PK_PercursoEscolarAluno As Integer
    Public Property FK_Aluno As Integer
    Public Property FK_NivelEscolar As Integer
    Public Property Nivel_Escolar As String
    Public Property FK_AnoEscolar As Integer
    Public Property Ano_Curricular As String
    Public Property AnoLectivo_Inteiro As Integer
    Public Property AnoLectivo_Texto As String
    Public Property Nome_Escola As String
    Public Property Registo_Manual As Boolean
    Public Property FK_Turma As Integer
    Public Property FK_Matricula As Integer
    Public Property Nome_Turma As String
    Public Property Media As Double
    Public Property Num_Negativas As Integer
    Public Property Averbamento As String
    ''' <summary>
    ''' Stays Nothing unless a list is passed to the full constructor or assigned later, so callers
    ''' must check it before iterating.
    ''' </summary>
    Public Property PercursoImportado As Generic.List(Of IOStudentInovar.StudentCareerDiscipline)
    Public Property ModalidadeEnsino As ModalidadeDeEnsino
    Public Property AgrupadorMatriculaProfissional As String
    Public Property DataDaMatricula As String
    Public Property Situacao As String

    ''' <summary>
    ''' Neither constructor sets Data, NomeEscolaTransferencia, DataDaMatricula, Situacao or the
    ''' PosEscola fields, so they keep defaults (Nothing, Date.MinValue, 0) until assigned.
    ''' </summary>
    Public Property Data As Date
    Public Property NomeEscolaTransferencia As String


    Public Property IdPercursoPosEscola As Integer
    Public Property DataPosEscola As Date
    Public Property SituacaoPosEscola As Integer
    Public Property VinculoPosEscola As Integer
    Public Property ExercicioPosEscola As Integer


    ''' <summary>
    ''' True only for a nonzero id: a freshly built record gives False, and after
    ''' IdPercursoPosEscola = 5 it gives True.
    ''' </summary>
    Public Function EPosEscola() As Boolean
        Return IdPercursoPosEscola <> 0
    End Function

    ''' <summary>
    ''' When the optional arguments are omitted, ModalidadeEnsino becomes Regular and the
    ''' professional enrolment grouping becomes an empty string.
    ''' </summary>
    Public Sub New(ByVal PKPercursoEscolarAluno As Integer, ByVal FKAluno As Integer, ByVal FKNivelEscolar As Integer, ByVal NivelEscolar As String,
            ByVal FKAnoEscolar As Integer, ByVal AnoCurricular As String, ByVal AnoLectivoInteiro As Integer, ByVal AnoLectivoTexto As String,
            ByVal NomeEscola As String, ByVal RegistoManual As Boolean, ByVal FKTurma As Integer, ByVal FKMatricula As Integer,
            ByVal turma As String, ByVal media As Double, ByVal numNegas As Integer, ByVal averbamento As String,
            Optional impPercurso As Generic.List(Of IOStudentInovar.StudentCareerDiscipline) = Nothing, Optional ModalidadeEnsio As ModalidadeDeEnsino = ModalidadeDeEnsino.Regular, Optional AgrupadorMatriculaProfissional As String = "")

        PK_PercursoEscolarAluno = PKPercursoEscolarAluno
        FK_Aluno = FKAluno
        FK_NivelEscolar = FKNivelEscolar
        Nivel_Escolar = NivelEscolar
        FK_AnoEscolar = FKAnoEscolar
        Ano_Curricular = AnoCurricular
        AnoLectivo_Inteiro = AnoLectivoInteiro
        AnoLectivo_Texto = AnoLectivoTexto
        Nome_Escola = NomeEscola
        Registo_Manual = RegistoManual
        FK_Turma = FKTurma
        FK_Matricula = FKMatricula
        Nome_Turma = turma
        ' Me. is required because VB names are case-insensitive, so the parameter media hides the
        ' property Media; the same applies to averbamento and AgrupadorMatriculaProfissional.
        Me.Media = media
        Num_Negativas = numNegas
        Me.Averbamento = averbamento
        PercursoImportado = impPercurso
        ModalidadeEnsino = ModalidadeEnsio
        Me.AgrupadorMatriculaProfissional = AgrupadorMatriculaProfissional
    End Sub

    Public Sub New()
    End Sub
End Class
End Namespace
