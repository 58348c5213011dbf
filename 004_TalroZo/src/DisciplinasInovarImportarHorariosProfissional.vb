' Holds one discipline entry and turns its integer group id into a fixed label and its integer
' turn into text. From these values it builds a display string (AgregaPropriadades) and a
' '#'-separated key (BuildKey).
Imports MilaLia.Core.Extensions.Collections

Public Class DisciplinasInovarImportarHorariosProfissional
    Public Property IDDisciplina As Integer
    Public Property Disciplina As String
    Public Property IDGrupo As Integer
    Public Property Turno As String
    Public Property TipoDisciplina As Integer
    Public Property GrupoDescricao As String
    Public Property TemMaisQueUmturno As Boolean

    Public Sub New(ByVal idDisciplina As Integer, ByVal disciplina As String, ByVal idGrupo As Integer, ByVal turno As Integer, ByVal temMaisQueUmTurno As Boolean, ByVal tipoDisciplina As Integer)

        Dim dic As New Dictionary(Of Integer, String)
        dic(21) = "LE"
        dic(22) = "LE1"
        dic(24) = "LE2"
        dic(25) = "LE I"
        dic(26) = "LE II"
        dic(43) = "LE III"

        Me.IDDisciplina = idDisciplina
        Me.Disciplina = disciplina
        Me.IDGrupo = idGrupo
        ' Only group ids 21, 22, 24, 25, 26 and 43 have labels; any other id gets the "" fallback,
        ' so AgregaPropriadades adds no group part for it.
        Me.GrupoDescricao = dic.Try(idGrupo, "")
        ' A turn of 0 becomes "0", which AgregaPropriadades treats the same as "" (all turns).
        Me.Turno = turno.ToString()
        Me.TemMaisQueUmturno = temMaisQueUmTurno
        Me.TipoDisciplina = tipoDisciplina
    End Sub

    ''' <summary>
    ''' Turn text is added only when TemMaisQueUmturno is True. For example, "X" with group 22, turn
    ''' 2 and True gives "X  -  (LE1)  - (Turno 2)".
    ''' </summary>
    Public Function AgregaPropriadades() As String
        Dim ls As String = (Me.Disciplina & " ")

        If Me.GrupoDescricao <> "" Then ls &= " -  (" & Me.GrupoDescricao & ") "
        If Me.Turno <> "" AndAlso Me.Turno <> "0" AndAlso Me.TemMaisQueUmturno Then ls &= " - (Turno " & Me.Turno & ")"
        If (Me.Turno = "" OrElse Me.Turno = "0") AndAlso Me.TemMaisQueUmturno Then ls &= " - (Todos os turnos)"

        Return ls
    End Function

    <Obsolete("Usar BuildKey", True)>
    Public Function BuilKey() As String
        Return BuildKey()
    End Function

    Public Function BuildKey() As String
        ' The key leaves out the name and label, e.g. 7#22#1#3; a turn of 0 appears as "0".
        Return IDDisciplina & "#" & IDGrupo & "#" & Turno & "#" & TipoDisciplina
    End Function

End Class
