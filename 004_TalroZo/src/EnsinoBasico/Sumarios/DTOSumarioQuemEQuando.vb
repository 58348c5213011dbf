' Describes a summary slot: the day, the start and end times, the discipline, option group, turn
' offer and number, the class, the teacher and the discipline type. The derived class adds the ids
' of the students covered by that summary. All of its constructors chain into the full
' constructor, which copies every field and always builds a new student list.
Namespace EnsinoBasico.Sumarios
Public Class DTOSumarioQuemEQuando

    Public Property Dia As Date
    Public Property HoraInicio As String
    Public Property HoraTermo As String

    Public Property PK_Disciplina As Integer
    Public Property PK_GrupoOpcaoDisciplinar As Integer
    Public Property PK_OfertaTurno As Integer
    Public Property NumeroTurno As Integer


    Public Property PK_Turma As Integer
    Public Property PK_Professor As Integer

    'Verão ou inverno 
    Public Property PK_TipoDisciplina As Integer

End Class

Public Class DTOAlunosSumariados
    Inherits DTOSumarioQuemEQuando

    Public Property PKs_AlunosSumariados As List(Of Integer)

    Public Sub New()
        ' The defaults are Date.MinValue, "00:00" for both times, zero for every id and an empty
        ' student list.
        Me.New(Date.MinValue, "00:00", "00:00", 0, 0, 0, 0, 0, 0, 0, New List(Of Integer))
    End Sub
    Public Sub New(dtoBase As DTOSumarioQuemEQuando)
        ' Copies every field of the base object and starts with an empty student list.
        Me.New(dtoBase.Dia, dtoBase.HoraInicio, dtoBase.HoraTermo, dtoBase.PK_Disciplina, dtoBase.PK_GrupoOpcaoDisciplinar, dtoBase.PK_TipoDisciplina, dtoBase.PK_Professor, dtoBase.PK_Turma, dtoBase.PK_OfertaTurno, dtoBase.NumeroTurno, New List(Of Integer))
    End Sub

    'Alunos são Optionais, no caso de existir sumário
    'Sem alunos, é porque no caso de consulta não existem sumários e não se sabe quem sumariaria no caso de ter um sumário.
    Public Sub New(dtoBase As DTOSumarioQuemEQuando, pksAlunosSumariados As IEnumerable(Of Integer))
        Me.New(dtoBase.Dia, dtoBase.HoraInicio, dtoBase.HoraTermo, dtoBase.PK_Disciplina, dtoBase.PK_GrupoOpcaoDisciplinar, dtoBase.PK_TipoDisciplina, dtoBase.PK_Professor, dtoBase.PK_Turma, dtoBase.PK_OfertaTurno, dtoBase.NumeroTurno, pksAlunosSumariados)
    End Sub

    ''' <summary>
    ''' The parameter order, with pkTipoDisciplina before pkProfessor and pkTurma, is not the
    ''' property declaration order, so positional calls must follow this signature.
    ''' </summary>
    Public Sub New(dia As Date, horaInicio As String, horaTermo As String, pkDisciplina As Integer, pkGrupoOpcaoDisciplinar As Integer, pkTipoDisciplina As Integer, pkProfessor As Integer, pkTurma As Integer, pkOfertaTurno As Integer, numeroTurno As Integer, pksAlunosSumariados As IEnumerable(Of Integer))
        Me.Dia = dia
        Me.HoraInicio = horaInicio
        Me.HoraTermo = horaTermo
        Me.PK_Disciplina = pkDisciplina
        Me.PK_GrupoOpcaoDisciplinar = pkGrupoOpcaoDisciplinar
        Me.PK_TipoDisciplina = pkTipoDisciplina
        Me.PK_Professor = pkProfessor
        Me.PK_Turma = pkTurma
        Me.PK_OfertaTurno = pkOfertaTurno
        Me.NumeroTurno = numeroTurno
        ' A non-empty input is copied into a new List through ToList. An empty one gets a fresh
        ' empty list.
        If pksAlunosSumariados.HasItems Then
            Me.PKs_AlunosSumariados = pksAlunosSumariados.ToList()
        Else
            Me.PKs_AlunosSumariados = New List(Of Integer)
        End If

    End Sub

End Class

End Namespace
