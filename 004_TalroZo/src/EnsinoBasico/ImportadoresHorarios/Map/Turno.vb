' Maps an incoming class and discipline pair to a turno number through BdMapBase, stored per
' school year under "Turnos" plus the year. Lookup and storage both use the key
' "turma,disciplina", so "7A" and "MAT" give "7A,MAT".
Imports MilaLia.Core
Imports InovarDal.SubSonicHelper
Namespace EnsinoBasico.ImportadoresHorarios.Map
Public Class Turno
    Inherits BdMapBase

    Dim anoL As Integer

    Sub New(anoLectivo As Integer)
        anoL = anoLectivo
        LoadData()

    End Sub
    Protected Overrides ReadOnly Property MasterKey As String
        Get
            Return "Turnos" & anoL
        End Get
    End Property
    Public Function GetFor(turmaIn As String, disciplinaIn As String) As Integer
        ' This defaults to turno 1 when TryGetFor writes no mapping into it.
        Dim turnoO As String = "1"
        Dim masterKey = turmaIn & "," & disciplinaIn
        TryGetFor(masterKey, turnoO)
        Return CInt(turnoO)
    End Function
    Public Sub SetCorrespondencia(turmaIn As String, disciplinaIn As String, turno As Integer, saveToDB As Boolean)
        ' The key must match the form built in GetFor, or stored turnos would never be found.
        Dim masterKey As String = turmaIn & "," & disciplinaIn
        SetFor(masterKey, turno, saveToDB)
    End Sub
    Public Sub Snapshot(data As String)
        TakeSnapshot(data)
    End Sub
    Public Sub LoadSnapshot(data As String)
        UpdateToSnapshot(data)
    End Sub

End Class
End Namespace
