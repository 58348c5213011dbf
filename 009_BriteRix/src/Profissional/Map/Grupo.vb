' Persisted map, per school year, from a class and subject text pair to an option group number.
' Its row is keyed "Grupos" plus the year, and each entry key is "turma,disciplina".
Imports System.Web

Namespace Profissional.Map
Public Class Grupo
    Inherits BdMapBase

    Private anoL As Integer
    Public Sub New(anoLectivo As Integer)
        Me.anoL = anoLectivo
        LoadData()
    End Sub

    Protected Overrides ReadOnly Property MasterKey As String
        Get
            Return "Grupos" & anoL
        End Get
    End Property
    Public Function GetFor(turmaIn As String, disciplinaIn As String) As Integer
        ' Held as text because the stored value is a string. It is converted to Integer on return,
        ' giving 0 when no mapping exists.
        Dim grupo As String = "0"
        Dim key As String = turmaIn & "," & disciplinaIn
        TryGetFor(key, grupo)
        Return grupo
    End Function
    Public Sub SetCorrespondencia(turmaIn As String, disciplinaIn As String, grupo As Integer)
        Dim key As String = turmaIn & "," & disciplinaIn
        SetFor(key, grupo)
    End Sub
    Public Sub Snapshot(data As String)
        TakeSnapshot(data)
    End Sub

    Public Sub LoadSnapshot(data As String)
        UpdateToSnapshot(data)
    End Sub
End Class
End Namespace
