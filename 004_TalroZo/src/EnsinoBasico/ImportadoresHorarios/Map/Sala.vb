' Maps incoming room codes to integer room keys through BdMapBase, under the fixed master key
' "Salas", which, unlike the other maps, does not include the school year. The constructor loads
' the stored mappings, then passes every Pk_Sala from H_Sala, as text, to CleanMissingEntities.
' GetFor, SetCorrespondencia and the snapshot pair just forward to the base.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.subSonicHelper

Namespace EnsinoBasico.ImportadoresHorarios.Map
Friend Class Sala
    Inherits BdMapBase
    Dim anoL As Integer
    Sub New(anoLectivo As Integer)
        anoL = anoLectivo
        LoadData()
        Dim idTurmas = SQL.Q(ConnString.SubsonicProviderHelpers.Ident, "select cast(Pk_Sala as varchar) as Pk_Sala from H_Sala",
                            SQL.EmptyParam).Distinct(Of String)("Pk_Sala")
        CleanMissingEntities(idTurmas)
    End Sub
    Protected Overrides ReadOnly Property MasterKey As String
        Get
            Return "Salas"
        End Get
    End Property
    Public Function GetFor(salaIn As String) As Integer
        ' This stays "0" unless TryGetFor writes a mapping into it, so an unmapped room yields 0.
        Dim salaO As String = "0"
        TryGetFor(salaIn, salaO)
        Return CInt(salaO)
    End Function
    Public Sub SetCorrespondencia(salaIn As String, salaOut As Integer, saveToDB As Boolean)
        SetFor(salaIn, salaOut, saveToDB)
    End Sub
    Public Sub Snapshot(data As String)
        TakeSnapshot(data)
    End Sub
    Public Sub LoadSnapshot(data As String)
        UpdateToSnapshot(data)
    End Sub
End Class
End Namespace
