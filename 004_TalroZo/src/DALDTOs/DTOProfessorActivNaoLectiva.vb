Imports MilaLia.Core.Shared

Namespace DALDTOs

''' <summary>
''' Class DTOProfessorActivNaoLectiva.
''' </summary>
Public Class DTOProfessorActivNaoLectiva
    ''' <summary>
    ''' A teacher's non-teaching activity. There is no parameterless constructor, so every instance
    ''' is built with all twelve arguments.
    ''' </summary>
    Public Property PK_ProfessorActividadeNaoLectiva As Integer
    Public Property FK_Professor As Integer
    Public Property AnoLectivo As Integer
    Public Property FK_Turma As Integer
    Public Property FK_ActividadeNaoLectiva As Integer
    ''' <summary>
    ''' Inicio and Termo keep dates as text exactly as the caller passes them. Nothing is parsed
    ''' here, so ordering or range checks need a conversion first.
    ''' </summary>
    Public Property Inicio As String
    Public Property Termo As String
    Public Property Nome_Actividade As String
    Public Property Ano_Turma As String
    ''' <summary>
    ''' This is a String, not a count, so its content is whatever the caller supplies.
    ''' </summary>
    Public Property AlunosInscritos As String
    Public Property AtividadeAberta As Boolean
    Public Property AppItem As AppItem
    ''' <summary>
    ''' NomeProfessor is not a constructor argument and stays Nothing until assigned.
    ''' </summary>
    Public Property NomeProfessor As String

    ''' <summary>
    ''' Initializes a new instance of the <see cref="DTOProfessorActivNaoLectiva"/> class.
    ''' </summary>
    ''' <param name="PKProfessorActividadeNaoLectiva">The PK professor actividade non lective.</param>
    ''' <param name="FKProfessor">The fk professor.</param>
    ''' <param name="AnoLectivoActiv">The ano lectivo activity.</param>
    ''' <param name="FKTurma">The fk class.</param>
    ''' <param name="FKActividadeNaoLectiva">The fk activity non lective.</param>
    ''' <param name="DataInicio">The start day.</param>
    ''' <param name="DataTermo">The termination date.</param>
    ''' <param name="NomeActividade">The name of the activity.</param>
    ''' <param name="AnoTurma">The year class.</param>
    ''' <param name="AlunosInscritos">The students inscribe.</param>
    ''' <param name="varAtividadeAberta">if set to <c>true</c> [variant activity aberta].</param>
    ''' <param name="varAppItem">The variant application item.</param>
    Public Sub New(ByVal PKProfessorActividadeNaoLectiva As Integer, ByVal FKProfessor As Integer, ByVal AnoLectivoActiv As Integer, _
             ByVal FKTurma As Integer, ByVal FKActividadeNaoLectiva As Integer, ByVal DataInicio As String, ByVal DataTermo As String, _
             ByVal NomeActividade As String, ByVal AnoTurma As String, ByVal AlunosInscritos As String, ByVal varAtividadeAberta As Boolean, _
             ByVal varAppItem As AppItem)

        Me.PK_ProfessorActividadeNaoLectiva = PKProfessorActividadeNaoLectiva
        Me.FK_Professor = FKProfessor
        Me.AnoLectivo = AnoLectivoActiv
        Me.FK_Turma = FKTurma
        Me.FK_ActividadeNaoLectiva = FKActividadeNaoLectiva
        Me.Inicio = DataInicio
        Me.Termo = DataTermo
        Me.Nome_Actividade = NomeActividade
        Me.Ano_Turma = AnoTurma
        ' Me. is required here because the parameter AlunosInscritos shares the property's name.
        ' Without it the parameter would be assigned to itself.
        Me.AlunosInscritos = AlunosInscritos
        Me.AtividadeAberta = varAtividadeAberta
        Me.AppItem = varAppItem
    End Sub
End Class
End Namespace
