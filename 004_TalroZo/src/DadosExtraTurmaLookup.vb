' Caches a service per app and a per-class key/value settings dictionary, so callers can read
' extra class data without repeated database trips. The constructor preloads settings in one batch
' per app, skipping zero ids. Get and Exists then resolve the app's service and fetch the cached
' dictionary, loading a single id on a miss, before handing it to that service. Factory results
' are memoized per app, including Nothing.
Imports MilaLia.Core.Shared

Public Class DadosExtraTurmaLookup
    Private ReadOnly _servicos As New Dictionary(Of AppItem, IDadosExtraTurmaService)
    Private ReadOnly _configs As New Dictionary(Of Tuple(Of AppItem, Integer), Dictionary(Of String, String))

    Public Sub New(turmas As IEnumerable(Of Tuple(Of AppItem, Integer)))
        ' Id 0 is left out of preloading, but a later Get or Exists with id 0 still loads it on
        ' its own through Dicionario.
        For Each gp In turmas.Where(Function(t) t.Item2 <> 0).GroupBy(Function(t) t.Item1)
            Dim app = gp.Key
            Dim servicoApp = Servico(app)
            If servicoApp Is Nothing Then
                ' Não existe um serviço para a app
            Else
                Dim idTurmas = gp.Select(Function(t) t.Item2).Distinct.ToList
                ' When the app is Profissional and the subsystem check returns False, no database
                ' call is made and every id in the group gets an empty dictionary.
                Dim config = If(app = AppItem.Profissional AndAlso Not SubSistema.TemProfissional(False), New Dictionary(Of Integer, Dictionary(Of String, String)), servicoApp.GetFromBD(idTurmas))
                For Each idTurma In idTurmas
                    Dim cfg As Dictionary(Of String, String) = Nothing
                    ' Ids absent from the batch result get an empty dictionary, so later lookups
                    ' for them never reach the database.
                    If Not config.TryGetValue(idTurma, cfg) Then
                        cfg = New Dictionary(Of String, String)
                    End If
                    _configs(Tuple.Create(gp.Key, idTurma)) = cfg
                Next
            End If
        Next
    End Sub

    Public Function [Get](Of T)(app As AppItem, idTurma As Integer) As T
        Dim servicoApp = Servico(app)
        If servicoApp Is Nothing Then
            ' Without a service, a new T is created through its parameterless constructor.
            Return Activator.CreateInstance(Of T)()
        Else
            Return servicoApp.Get(Of T)(Dicionario(servicoApp, app, idTurma))
        End If
    End Function

    Public Function Exists(app As AppItem, idTurma As Integer, key As IDadosExtraTurmaService.Key) As Boolean
        Dim servicoApp = Servico(app)
        If servicoApp Is Nothing Then
            Return False
        Else
            Return servicoApp.Exists(Dicionario(servicoApp, app, idTurma), key)
        End If
    End Function

    Private Function Dicionario(servico As IDadosExtraTurmaService, app As AppItem, idTurma As Integer) As Dictionary(Of String, String)
        Dim t = Tuple.Create(app, idTurma)
        Dim d As Dictionary(Of String, String) = Nothing
        If Not _configs.TryGetValue(t, d) Then
            ' A single-id miss is loaded and cached, so each app/class pair reaches the database
            ' at most once.
            d = servico.GetFromBD(idTurma)
            _configs(t) = d
        End If
        Return d
    End Function

    Private Function Servico(app As AppItem) As IDadosExtraTurmaService
        Dim s As IDadosExtraTurmaService = Nothing
        ' A Nothing result is stored too, so the factory is not called again for that app.
        If Not _servicos.TryGetValue(app, s) Then
            s = DadosExtraTurmaFactory.GetService(app)
            _servicos(app) = s
        End If
        Return s
    End Function
End Class
