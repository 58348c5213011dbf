Namespace DALDTOs
Public Class DTOProfessorDisciplinaCelulaHorario
    Public Property PK_Professor As Integer
    Public Property PK_Disciplina As Integer
    Public Property Professor As String
    Public Property Disciplina As String
    Public Property Data As Date
    Public Property PK_OfertaTurno As Integer
    Public Property Turno As Integer
    Public Property PK_GrupoOpcaoDisciplinar As Integer
    Public Property PK_TipoDisciplina As Integer

    ''' <summary>
    ''' These counts are set only by the constructor, so the comparison result cannot change after
    ''' construction.
    ''' </summary>
    Private _NumAlunos As Integer
    Private _NumAlunosDisciplina As Integer

    ''' <summary>
    ''' True only when the two counts are exactly equal. For example, 18 and 20 gives False and 20
    ''' and 20 gives True; both zero also gives True.
    ''' </summary>
    Public Function TodosAlunosSumariados() As Boolean
        Return _NumAlunos = _NumAlunosDisciplina
    End Function

    ''' <summary>
    ''' The two counts sit sixth and seventh in this parameter list, between data and pkOfertaTurno.
    ''' </summary>
    Public Sub New(pkProfessor As Integer, pkDisciplina As Integer, professor As String, disciplina As String, data As Date, numAlunos As Integer, numAlunosDisciplina As Integer, pkOfertaTurno As Integer, turno As Integer, pkGrupoOpcaoDisciplinar As Integer, pkTipoDisciplina As Integer)
        PK_Professor = pkProfessor
        PK_Disciplina = pkDisciplina
        Me.Professor = professor
        Me.Disciplina = disciplina
        Me.Data = data
        _NumAlunos = numAlunos
        _NumAlunosDisciplina = numAlunosDisciplina
        PK_OfertaTurno = pkOfertaTurno
        Me.Turno = turno
        PK_GrupoOpcaoDisciplinar = pkGrupoOpcaoDisciplinar
        PK_TipoDisciplina = pkTipoDisciplina
    End Sub
End Class
End Namespace
