' Persisted map, per school year, from a class and subject text pair to a shift number. Its row is
' keyed "Turnos" plus the year, and each entry key is "turma,disciplina".
Imports System.Web

Namespace Profissional.Map
Public Class Turno
    Inherits BdMapBase


    Private anoL As Integer
    Public Sub New(anoLectivo As Integer)
        Me.anoL = anoLectivo
        LoadData()
    End Sub

    Protected Overrides ReadOnly Property MasterKey As String
        Get
            Return "Turnos" & anoL
        End Get
    End Property
    Public Function GetFor(turmaIn As String, disciplinaIn As String) As Integer
        ' Starts as "0" so that a missing entry converts to 0 on return.
        Dim turno As String = "0"
        Dim key As String = turmaIn & "," & disciplinaIn
        TryGetFor(key, turno)
        Return turno
    End Function
    Public Sub SetCorrespondencia(turmaIn As String, disciplinaIn As String, turno As Integer)
        Dim key As String = turmaIn & "," & disciplinaIn
        SetFor(key, turno)
    End Sub
    Public Sub Snapshot(data As String)
        TakeSnapshot(data)
    End Sub
    Public Sub LoadSnapshot(data As String)
        UpdateToSnapshot(data)
    End Sub
End Class
End Namespace
