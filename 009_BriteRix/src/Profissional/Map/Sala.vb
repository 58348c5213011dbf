' Persisted map, per school year, from a room code given as text to an integer room id. Its row is
' keyed "Salas" plus the year. A code with no mapping yields 0.
Imports System.Web

Namespace Profissional.Map
Public Class Sala
    Inherits BdMapBase

    Private anoL As Integer
    Public Sub New(anoLectivo As Integer)
        Me.anoL = anoLectivo
        LoadData()
    End Sub

    Protected Overrides ReadOnly Property MasterKey As String
        Get
            Return "Salas" & anoL
        End Get
    End Property
    Public Function GetFor(salaIn As String) As Integer
        Dim salaOut As Integer = 0
        TryGetFor(salaIn, salaOut)
        Return salaOut
    End Function
    Public Sub SetCorrespondencia(salaIn As String, salaOut As Integer)
        SetFor(salaIn, salaOut)
    End Sub
    Public Sub Snapshot(data As String)
        TakeSnapshot(data)
    End Sub
    Public Sub LoadSnapshot(data As String)
        UpdateToSnapshot(data)
    End Sub
End Class
End Namespace
