' Holds three per-year lookups used when importing timetables. Turma maps incoming class codes to
' M_Turma keys and prunes stored mappings against that year's classes. TipoTurmas maps class codes
' to TipoTurma values through the same BdMapBase store. TempoLectivo is a read-only cache of
' TempoLectivoTurma rows keyed by class key and tempo. Turma and TipoTurmas add the year to their
' master key, so each year's mappings are kept apart.
Imports MilaLia.Core
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.subsonicHelper
Namespace EnsinoBasico.ImportadoresHorarios.Map
Friend Class Turma
    Inherits BdMapBase
    Dim anoL As Integer
    Sub New(anoLectivo As Integer)
        anoL = anoLectivo
        LoadData()
        Dim idTurmas = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, "select cast(Pk_Turma as varchar) as Pk_Turma from M_Turma where AnoLectivo = @anoL ",
                            SQL.Parameter("anoL", anoL)).Distinct(Of String)("Pk_Turma")
        ' The -1 key is added to the list of existing ids, so CleanMissingEntities also counts it
        ' as present.
        idTurmas.Add("-1")
        CleanMissingEntities(idTurmas)
    End Sub
    Protected Overrides ReadOnly Property MasterKey As String
        Get
            Return "Turmas" & anoL
        End Get
    End Property
    Public Function GetFor(turmaIn As String) As Integer
        Dim turmaO As String = "0"
        TryGetFor(turmaIn, turmaO)
        Return CInt(turmaO)
    End Function
    Public Sub SetCorrespondencia(turmaIn As String, turmaOut As Integer, saveToDB As Boolean)
        SetFor(turmaIn, turmaOut, saveToDB)
    End Sub
    Public Sub Snapshot(data As String)
        TakeSnapshot(data)
    End Sub
    Public Sub LoadSnapshot(data As String)
        UpdateToSnapshot(data)
    End Sub
End Class

Friend Class TempoLectivo
    Dim hash As Dictionary(Of String, TempoLectivoTurma)
    Sub New(anoLectivo As Integer)
        hash = New Dictionary(Of String, TempoLectivoTurma)
        ' Loads every TempoLectivoTurma row whose class belongs to the given year, through an
        ' inner join on Turma.
        Dim data = DB.Select.From(TempoLectivoTurma.Schema).InnerJoin(GalmelioDal.DALENSINOBASICO.Turma.Pk_TurmaColumn, TempoLectivoTurma.Fk_TurmaColumn).Where(GalmelioDal.DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteAsCollection(Of TempoLectivoTurmaCollection)()
        For Each d As TempoLectivoTurma In data
            Dim turma = d.Fk_Turma
            Dim tempo = d.Tempo
            Dim id = d.Pk_TempoLectivoTurma
            ' The key is the class key and the tempo joined by a comma, so class 12 and tempo 3
            ' give "12,3". GetFor builds the same form, and a later row with the same key replaces
            ' an earlier one.
            Dim masterKey = turma & "," & tempo
            hash(masterKey) = d
        Next
    End Sub
    Public Function GetFor(turmaOut As Integer, tempo As Integer) As TempoLectivoTurma
        Dim masterKey = turmaOut & "," & tempo
        If hash.ContainsKey(masterKey) Then
            Return hash(masterKey)
        Else
            ' An unmatched pair gets a new, empty TempoLectivoTurma rather than Nothing.
            Return New TempoLectivoTurma
        End If

    End Function
End Class

Friend Class TipoTurmas
    Inherits BdMapBase
    Dim anoL As Integer
    Sub New(anoLectivo As Integer)
        anoL = anoLectivo
        LoadData()
    End Sub
    Protected Overrides ReadOnly Property MasterKey As String
        Get
            Return "TipoTurmas" & anoL
        End Get
    End Property
    Public Function GetFor(turmaIn As String) As TipoTurma
        Dim turmaO As String = "0"
        TryGetFor(turmaIn, turmaO)
        ' With no mapping, the default "0" is numeric, so the result is 0 converted to TipoTurma.
        ' Only a non-numeric stored value gives NaoAplicavel.
        If IsNumeric(turmaO) Then
            Return CInt(turmaO)
        Else
            Return TipoTurma.NaoAplicavel
        End If

    End Function
    Public Sub SetCorrespondencia(turmaIn As String, t As TipoTurma, saveToDB As Boolean)
        SetFor(turmaIn, CInt(t), saveToDB)
    End Sub
    Public Sub Snapshot(data As String)
        TakeSnapshot(data)
    End Sub
    Public Sub LoadSnapshot(data As String)
        UpdateToSnapshot(data)
    End Sub
End Class
End Namespace
