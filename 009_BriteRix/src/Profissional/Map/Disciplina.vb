' Persisted map, per school year, from a class and subject pair given as text to an integer
' subject id. Its row is keyed "Disciplinas" plus the year, and each entry key is
' "turma,disciplina".
Imports System.Web

Namespace Profissional.Map
Public Class Disciplina
    Inherits BdMapBase

    Private anoL As Integer
    Public Sub New(anoLectivo As Integer)
        Me.anoL = anoLectivo
        LoadData()
    End Sub

    Protected Overrides ReadOnly Property MasterKey As String
        Get
            Return "Disciplinas" & anoL
        End Get
    End Property
    ''' <summary>
    ''' Returns 0 when there is no mapping. For example, ("10A", "MAT") looks up the key "10A,MAT".
    ''' </summary>
    Public Function GetFor(turmaIn As String, disciplinaIn As String) As Integer
        Dim disciplinaOut As Integer = 0
        Dim key As String = turmaIn & "," & disciplinaIn
        TryGetFor(key, disciplinaOut)
        Return disciplinaOut
    End Function
    Public Sub SetCorrespondencia(turmaIn As String, disciplinaIn As String, disciplinaOut As Integer)
        Dim key As String = turmaIn & "," & disciplinaIn
        SetFor(key, disciplinaOut)
    End Sub
    Public Sub Snapshot(data As String)
        TakeSnapshot(data)
    End Sub
    Public Sub LoadSnapshot(data As String)
        UpdateToSnapshot(data)
    End Sub
End Class
End Namespace
