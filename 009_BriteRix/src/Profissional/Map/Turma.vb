' Persisted map, per school year, from a class code given as text to an integer class id. Its row
' is keyed "Turmas" plus the year. A code with no mapping yields 0.
Imports System.Web

Namespace Profissional.Map
Public Class Turma
    Inherits BdMapBase

    Private anoL As Integer
    Public Sub New(anoLectivo As Integer)
        Me.anoL = anoLectivo
        LoadData()
    End Sub

    Protected Overrides ReadOnly Property MasterKey As String
        Get
            Return "Turmas" & anoL
        End Get
    End Property
    Public Function GetFor(turmaIn As String) As Integer
        Dim turmaOut As Integer = 0
        TryGetFor(turmaIn, turmaOut)
        Return turmaOut
    End Function
    Public Sub SetCorrespondencia(turmaIn As String, turmaOut As Integer)
        SetFor(turmaIn, turmaOut)
    End Sub
    Public Sub Snapshot(data As String)
        TakeSnapshot(data)
    End Sub
    Public Sub LoadSnapshot(data As String)
        UpdateToSnapshot(data)
    End Sub
End Class
End Namespace
