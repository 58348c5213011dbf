' Maps identifiers from an imported timetable (classes, subjects, groups, subject types, supports,
' positions) to database ids for one school year, and builds lookup tables of lesson-period start
' and end times. Most classes derive from BdMapBase: the constructor sets the year before calling
' LoadData, so MasterKey (a fixed prefix plus the year) already carries it during loading. GetFor
' reads through TryGetFor with "0" as the fallback, SetCorrespondencia writes through SetFor, and
' Snapshot/LoadSnapshot pass straight to TakeSnapshot/UpdateToSnapshot. Tempo and TempoEFA instead
' fill in-memory dictionaries of TuploTempo keyed by strings, and return a placeholder with empty
' times for unknown keys.
Imports System.Data.SqlClient
Imports System.Diagnostics.CodeAnalysis
Imports System.Web.Caching
Imports InovarDal
Imports InovarDal.DAO
Imports InovarDal.DALEducacaoFormacaoAdultos
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs
Imports TalroZo.EducacaoFormacaoAdultos
Imports TalroZo.EnsinoBasico.AnoLectivo
Imports TalroZo.EnsinoBasico.AnoLectivo.TempoLectivo.Grelha
Imports TalroZo.EnsinoBasico.AnoLectivo.TempoLectivo.Grelha.DTO
Imports InovarDal.SubSonicHelper

Namespace EnsinoBasico.ImportadoresHorarios.Map

    ''' <summary>
    ''' Reuses Disciplina's comma-joined keys and storage under the master key "DisciplinasEFA" plus
    ''' the year, so EFA subject mappings are kept apart from regular subject mappings of the same
    ''' year.
    ''' </summary>
    Public Class DisciplinaEFA
        Inherits Disciplina

        Public Sub New(ByVal anoLectivo As Integer)
            MyBase.New(anoLectivo)
        End Sub

        Protected Overrides ReadOnly Property MasterKey() As String
            Get
                Return "DisciplinasEFA" & anoL
            End Get
        End Property


    End Class

    ''' <summary>
    ''' Period times for EFA, read from the grid stored in ConfiguracaoDiversos(1) and keyed only by
    ''' the period order as a string, with class 0 in every tuple.
    ''' </summary>
    Friend Class TempoEFA

        Private tempos As Dictionary(Of String, TuploTempo)

        Public Sub New()
            tempos = New Dictionary(Of String, TuploTempo)

            Dim dalConf = New ConfiguracaoDiversos(1)
            Dim cfgTurmaGrelha = New ConfigTurmaGrelhaHoraria
            ' When the stored grid text is empty, the freshly constructed config is kept, so the
            ' loop below walks whatever Grelha that default holds.
            If dalConf.GrelhaHoraria <> "" Then cfgTurmaGrelha = WcfSerialization.Deserialize(Of ConfigTurmaGrelhaHoraria)(dalConf.GrelhaHoraria)


            For Each reg In cfgTurmaGrelha.Grelha
                Dim ke As String = reg.Ordem.ToString()
                ' Written through the indexer, so a repeated Ordem replaces the earlier entry and
                ' the last one in the grid wins.
                tempos(ke) = New TuploTempo(0, reg.Ordem, reg.Inicio, reg.Fim)
            Next
        End Sub

        Public Function GetFor(ByVal tempo As Integer) As TuploTempo
            ' An unknown period yields a placeholder rather than an error, e.g. GetFor(9) with no
            ' order 9 returns (0, 9, "", "").
            Return Dictionaries.Try(tempos, tempo.ToString(), New TuploTempo(0, tempo, "", ""))
        End Function
    End Class

    ''' <summary>
    ''' Maps an incoming class name to an EFA class id. Only classes still active at the import
    ''' start date are kept.
    ''' </summary>
    Friend Class TurmaEFA

        Inherits BdMapBase

        Private anoL As Integer

        Protected Overrides ReadOnly Property MasterKey() As String
            Get
                Return "TurmasEFA" & anoL
            End Get
        End Property

        Public Sub New(ByVal anoLectivo As Integer, ByVal dataInicio As DateTime)
            anoL = anoLectivo
            LoadData()

            ' Selects EFA classes with no end date or ending after the date. Id is cast to varchar
            ' so the ids are strings, the same type as the values SetCorrespondencia stores.
            Dim query = "Select cast(Id as varchar) as Pk_Turma from EFA_Turma where (Fim is null OR Fim > @data)"

            Dim dbcoluns = DataTables.Distinct(Of String)(
                SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Efa, query, New SqlParameter("@data", dataInicio.Date)), "Pk_Turma")

            ' -1 is appended to the active ids handed to CleanMissingEntities, so it is counted
            ' among them even though no EFA_Turma row has that id.
            dbcoluns.Add("-1")
            ' Runs after LoadData, so it works on the mappings already loaded for this year's
            ' master key.
            CleanMissingEntities(dbcoluns)
        End Sub

        Public Function GetFor(ByVal turmaIn As String) As Integer
            ' Starts at "0" so that, when TryGetFor leaves it unchanged because no mapping exists,
            ' the result is 0. A stored value that is not numeric makes CInt throw.
            Dim ret = "0"
            TryGetFor(turmaIn, ret)
            Return CInt(ret)
        End Function

        Public Sub SetCorrespondencia(ByVal turmaIn As String, ByVal turmaOut As Integer, ByVal saveToDB As Boolean)
            SetFor(turmaIn, CStr(turmaOut), saveToDB)
        End Sub

        Public Sub Snapshot(ByVal data As String)
            TakeSnapshot(data)
        End Sub

        Public Sub LoadSnapshot(ByVal data As String)
            UpdateToSnapshot(data)
        End Sub

    End Class

    ''' <summary>
    ''' Maps a (class, subject) pair to a support value. The value is stored as the given string,
    ''' but GetFor converts it with CInt, so it must be numeric.
    ''' </summary>
    Friend Class TurmaApoios
        Inherits BdMapBase

        Private anoL As Integer

        Protected Overrides ReadOnly Property MasterKey() As String
            Get
                Return "TurmaApoios" & anoL
            End Get
        End Property

        Public Sub New(ByVal anoLectivo As Integer)
            anoL = anoLectivo
            LoadData()
        End Sub

        Public Function GetFor(ByVal turmaIn As String, ByVal disciplinaIn As String) As Integer
            Dim ret = "0"
            ' Key is the two inputs joined by a comma, e.g. "7A" and "MAT" give "7A,MAT". Inputs
            ' that themselves contain commas can produce the same key from different pairs.
            Dim key = turmaIn & "," & disciplinaIn
            TryGetFor(key, ret)
            Return CInt(ret)
        End Function

        Public Sub SetCorrespondencia(ByVal turmaIn As String, ByVal disciplinaIn As String, eApoio As String, ByVal saveToDB As Boolean)
            Dim key = turmaIn & "," & disciplinaIn

            SetFor(key, eApoio, saveToDB)
        End Sub

        Public Sub Snapshot(ByVal data As String)
            TakeSnapshot(data)
        End Sub

        Public Sub LoadSnapshot(ByVal data As String)
            UpdateToSnapshot(data)
        End Sub

    End Class

    ''' <summary>
    ''' Maps a (class, subject) pair to a subject type id under "TiposDisciplinas" plus the year.
    ''' </summary>
    Public Class TipoDisciplina
        Inherits BdMapBase

        Private anoL As Integer

        Public Sub New(ByVal anoLectivo As Integer)
            anoL = anoLectivo
            LoadData()
        End Sub

        Protected Overrides ReadOnly Property MasterKey() As String
            Get
                Return "TiposDisciplinas" & anoL
            End Get
        End Property

        Public Function GetFor(ByVal turmaIn As String, ByVal disciplinaIn As String) As Integer
            Dim ret = "0"
            Dim key = turmaIn & "," & disciplinaIn
            TryGetFor(key, ret)
            Return CInt(ret)
        End Function

        Public Sub SetCorrespondencia(ByVal turmaIn As String, ByVal disciplinaIn As String, tipo As Integer, ByVal saveToDB As Boolean)
            Dim key = turmaIn & "," & disciplinaIn

            SetFor(key, CStr(tipo), saveToDB)
        End Sub

        Public Sub Snapshot(ByVal data As String)
            TakeSnapshot(data)
        End Sub

        Public Sub LoadSnapshot(ByVal data As String)
            UpdateToSnapshot(data)
        End Sub

    End Class


    ''' <summary>
    ''' Maps a (class, position) pair to a position id. cargoOut is stored as given, and GetFor
    ''' reads it back with CInt.
    ''' </summary>
    Friend Class TurmaCargos
        Inherits BdMapBase

        Private anoL As Integer

        Protected Overrides ReadOnly Property MasterKey() As String
            Get
                Return "TurmaCargos" & anoL
            End Get
        End Property

        Public Sub New(ByVal anoLectivo As Integer)
            anoL = anoLectivo
            LoadData()
        End Sub

        Public Function GetFor(ByVal turmaIn As String, ByVal CargoIn As String) As Integer
            Dim ret = "0"
            Dim key = turmaIn & "," & CargoIn
            TryGetFor(key, ret)
            Return CInt(ret)
        End Function

        Public Sub SetCorrespondencia(ByVal turmaIn As String, ByVal CargoIn As String, cargoOut As String, ByVal saveToDB As Boolean)
            Dim key = turmaIn & "," & CargoIn

            SetFor(key, cargoOut, saveToDB)
        End Sub

        Public Sub Snapshot(ByVal data As String)
            TakeSnapshot(data)
        End Sub

        Public Sub LoadSnapshot(ByVal data As String)
            UpdateToSnapshot(data)
        End Sub

    End Class

    ''' <summary>
    ''' Period-time lookup for regular classes. Keys are "classId,period", class 0 holds the school
    ''' defaults, and support periods use a separate "APOIO_" prefix.
    ''' </summary>
    Friend Class Tempo
        Private tempos As Dictionary(Of String, TuploTempo)
        Private anoLectivo As Integer

        Friend Const KEY_GRELHA_CARGOS = "GrelhaParaCargosImportador#"
        Friend Const KEY_GRELHA_APOIOS = "GrelhaParaApoiosImportador#"
        Private Const KEY_TEMPOS_APOIOS = "APOIO_"

        Public Sub New(ByVal anoLectivo As Integer)
            tempos = New Dictionary(Of String, TuploTempo)

            'Carregar as Turmas

            Dim servicoAnoLectivo As AnoLectivoService = New AnoLectivoService()
            Me.anoLectivo = anoLectivo

            'Carregar os tempos de cada turma.
            Dim turmas = DataTables.Distinct(DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma).From(DALENSINOBASICO.Turma.Schema).Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet.Tables(0))

            For Each turmaId In turmas

                For Each tempoTurma In servicoAnoLectivo.DaListaTemposTurmaOuEscola(turmaId)
                    ' Class 12, period 3 gives the key "12,3".
                    Dim ke As String = turmaId & "," & tempoTurma.Value.Tempo
                    tempos(ke) = New TuploTempo(turmaId, tempoTurma.Value.Tempo, tempoTurma.Value.Inicio, tempoTurma.Value.Fim)
                Next
            Next

            'Carregar os tempos default

            For Each default_time In servicoAnoLectivo.DaListaTemposLectivosDefault
                ' Defaults go under class 0, e.g. period 3 gives "0,3".
                Dim ke As String = 0 & "," & default_time.Tempo
                tempos(ke) = New TuploTempo(0, default_time.Tempo, default_time.HoraInicio, default_time.HoraTermo)
            Next

            'Carregar os tempos das grelhas para cargos.
            Dim serviceGrelhas As New Service()

            'Retrieve the grid data for Cargos
            Dim keyGrelha = KEY_GRELHA_CARGOS & CStr(anoLectivo)

            ' The positions grid is loaded by key and deserialized. Its periods are merged after
            ' the defaults, so they replace any default with the same period number.
            Dim dalGrelhas = NewModelPersistence.DeSerializeModel(Of String)(keyGrelha)

            Dim tempos_id_turmas = serviceGrelhas.DaListaTemposGrelha(dalGrelhas, anoLectivo)

            UpdateListaDeTemposCargos(tempos_id_turmas)
        End Sub

        ''' <summary>
        ''' No fallback to class 0 here: if "12,3" is missing, the result is (12, 3, "", "") even
        ''' when "0,3" exists.
        ''' </summary>
        Public Function GetFor(ByVal turmaOut As Integer, ByVal tempo As Integer) As TuploTempo
            Dim key = turmaOut & "," & tempo

            Return Dictionaries.Try(tempos, key, New TuploTempo(turmaOut, tempo, "", ""))
        End Function

        Public Sub UpdateListaDeTemposCargos(ByVal lista As List(Of TempoGrelha))
            For Each default_time In lista
                Dim ke As String = 0 & "," & default_time.Tempo
                ' Uses the same "0,n" key as the defaults, overwriting them.
                tempos(ke) = New TuploTempo(0, default_time.Tempo, default_time.HoraInicio, default_time.HoraTermo)
            Next

        End Sub


        ''' <summary>
        ''' Not called by the constructor. Until it runs, GetForApoios returns only placeholders
        ''' with empty times.
        ''' </summary>
        Public Sub CarregaTemposApoios()
            'Retrieve the grid data for Apoios
            Dim keyGrelhaOuput = KEY_GRELHA_APOIOS & CStr(anoLectivo)
            Dim serviceGrelhas2 As New Service()
            Dim dalGrelhas2 = NewModelPersistence.DeSerializeModel(Of String)(keyGrelhaOuput)
            'Carregar os tempos das grelhas para apoios
            Dim tempos_id_turmas_apoios = serviceGrelhas2.DaListaTemposGrelha(dalGrelhas2, anoLectivo)

            UpdateListaDeTemposApoios(tempos_id_turmas_apoios)
        End Sub

        Public Function GetForApoios(ByVal tempo As Integer) As TuploTempo
            ' Period 5 gives "APOIO_0,5". The prefix keeps support times apart from the "0,5"
            ' default/positions entry.
            Dim key = KEY_TEMPOS_APOIOS & 0 & "," & tempo

            Return Dictionaries.Try(tempos, key, New TuploTempo(0, tempo, "", ""))
        End Function

        Public Sub UpdateListaDeTemposApoios(ByVal lista As List(Of TempoGrelha))
            For Each default_time In lista
                Dim ke As String = KEY_TEMPOS_APOIOS & 0 & "," & default_time.Tempo
                tempos(ke) = New TuploTempo(0, default_time.Tempo, default_time.HoraInicio, default_time.HoraTermo)
            Next

        End Sub

    End Class

    ''' <summary>
    ''' Maps a (class, subject) pair to a subject id for the year. anoL is Protected so
    ''' DisciplinaEFA's MasterKey can read it.
    ''' </summary>
    Public Class Disciplina
        Inherits BdMapBase

        Protected anoL As Integer

        Public Sub New(ByVal anoLectivo As Integer)
            anoL = anoLectivo
            LoadData()
        End Sub

        Protected Overrides ReadOnly Property MasterKey() As String
            Get
                Return "Disciplinas" & anoL
            End Get
        End Property

        Public Function GetFor(ByVal turmaIn As String, ByVal disciplinaIn As String) As Integer
            Dim ret = "0"
            Dim key = turmaIn & "," & disciplinaIn
            TryGetFor(key, ret)
            Return CInt(ret)
        End Function

        Public Sub SetCorrespondencia(ByVal turmaIn As String, ByVal disciplinaIn As String, ByVal disciplinaOut As Integer, ByVal saveToDB As Boolean)
            Dim key = turmaIn & "," & disciplinaIn

            ' The int id is stored as text and converted back with CInt in GetFor.
            SetFor(key, CStr(disciplinaOut), saveToDB)
        End Sub

        Public Sub Snapshot(ByVal data As String)
            TakeSnapshot(data)
        End Sub

        Public Sub LoadSnapshot(ByVal data As String)
            UpdateToSnapshot(data)
        End Sub

    End Class

    ''' <summary>
    ''' Maps a (class, subject) pair to a group id under "Grupos" plus the year.
    ''' </summary>
    Public Class Grupo
        Inherits BdMapBase

        Private anoL As Integer

        Public Sub New(ByVal anoLectivo As Integer)
            anoL = anoLectivo
            LoadData()
        End Sub

        Protected Overrides ReadOnly Property MasterKey() As String
            Get
                Return "Grupos" & anoL
            End Get
        End Property

        Public Function GetFor(ByVal turmaIn As String, ByVal disciplinaIn As String) As Integer
            Dim ret = "0"
            Dim key = turmaIn & "," & disciplinaIn
            TryGetFor(key, ret)
            Return CInt(ret)
        End Function

        Public Sub SetCorrespondencia(ByVal turmaIn As String, ByVal disciplinaIn As String, grupo As Integer, ByVal saveToDB As Boolean)
            Dim key = turmaIn & "," & disciplinaIn
            ' The group number is stored as text, matching the "0" string fallback used by GetFor.
            SetFor(key, CStr(grupo), saveToDB)
        End Sub

        Public Sub Snapshot(ByVal data As String)
            TakeSnapshot(data)
        End Sub

        Public Sub LoadSnapshot(ByVal data As String)
            UpdateToSnapshot(data)
        End Sub

    End Class

End Namespace
