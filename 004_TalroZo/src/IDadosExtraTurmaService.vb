' Stores each class's configuration objects as one JSON dictionary, which maps a string key to
' each object's own JSON text. Subclasses provide raw storage through GetDadosExtraRaw and
' SaveToBD, and they map types to keys through GetKey. The shared methods here parse that raw
' text, read or replace one entry, and write the whole dictionary back. Reads of missing or blank
' data return new default objects instead of failing.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports ServiceStack.Text
Imports ServiceStack

Public MustInherit Class IDadosExtraTurmaService

    ''' <summary>
    ''' Each value's Description text is the dictionary key that Exists and Delete use, so SUMARIOS
    ''' matches the entry stored under "ConfigSumarios".
    ''' </summary>
    Public Enum Key As Integer
        <ComponentModel.Description("ConfigImpressoes")> IMPRESSAO
        <ComponentModel.Description("ConfigCaracterizacao")> CARACTERIZACAO
        <ComponentModel.Description("ConfigComportamento")> COMPORTAMENTO
        <ComponentModel.Description("ConfigTurmaPIEF")> TURMA_PIEF
        <ComponentModel.Description("ConfigTurmaEstatistica")> ESTATISTICA
        <ComponentModel.Description("ConfigAvaliacoes")> AVALIACOES
        <ComponentModel.Description("ConfigAvaliacoesSemestres")> SEMESTRES
        <ComponentModel.Description("ConfigAlunos")> ALUNOS
        <ComponentModel.Description("ConfigSMS")> SMS
        <ComponentModel.Description("ConfigSumarios")> SUMARIOS
        <ComponentModel.Description("ConfigPrevistas")> PREVISTAS
        <ComponentModel.Description("ConfigPlanoTurma")> PLANO_TURMA
    End Enum

    Public MustOverride ReadOnly Property AppItem As [Shared].AppItem

    Public MustOverride Sub Clone(fromTurmaId As Integer, toTurmaId As Integer, user As String, ip As String)
    ''' <summary>
    ''' clona as configurações para todas as turmas derivadas
    ''' </summary>
    Public MustOverride Sub DeepClone(fromTurmaId As Integer, toTurmaId As Integer, user As String, ip As String)

    Public Function [Get](Of T)(idTurma As Integer) As T
        Dim dic = GetFromBD(idTurma)
        Return [Get](Of T)(dic)
    End Function
    ''' <summary>
    ''' The result holds only the classes for which GetDadosExtraRaw returns an entry, and each
    ''' one's dictionary is parsed on its own.
    ''' </summary>
    Public Function [GetMany](Of T)(idsTurmas As IEnumerable(Of Integer)) As Dictionary(Of Integer, T)
        Dim dic = GetFromBD(idsTurmas)
        Dim res As New Dictionary(Of Integer, T)()
        For Each kvp In dic
            res(kvp.Key) = [Get](Of T)(kvp.Value)
        Next
        Return res
    End Function
    Protected MustOverride Function GetKey(t As System.Type) As String
    ''' <summary>
    ''' Loads the whole dictionary, replaces one entry with the object's JSON and saves everything,
    ''' so the class's other configurations are kept; the key comes from the runtime type of c, not
    ''' from T.
    ''' </summary>
    Public Sub [Set](Of T)(turmaId As Integer, c As T, user As String, ip As String)
        Dim dic = GetFromBD(turmaId)
        If dic Is Nothing Then dic = New Dictionary(Of String, String)()
        dic(GetKey(c.GetType())) = c.ToJson()
        SaveToBD(turmaId, dic, user, ip)
    End Sub

    ''' <summary>
    ''' Devolve o dados em bd no formato key-value
    ''' </summary>
    Public MustOverride Function GetDadosExtraRaw(idTurma As Integer) As String
    ''' <summary>
    ''' Devolve os dados em bd como key-value
    ''' </summary>
    Public MustOverride Function GetDadosExtraRaw(idsTurmas As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)

    Protected MustOverride Sub SaveToBD(idTurma As Integer, dic As Dictionary(Of String, String), user As String, ip As String)

    Public Function Exists(turmaId As Integer, conf As Key) As Boolean
        Dim dic = GetFromBD(turmaId)
        Return Exists(dic, conf)
    End Function
    ''' <summary>
    ''' Writes only when an entry was really removed, so deleting a key that is absent does not
    ''' touch storage.
    ''' </summary>
    Public Sub Delete(turmaId As Integer, conf As Key, user As String, ip As String)
        Dim dic = GetFromBD(turmaId)
        If dic Is Nothing Then Return
        Dim removed = dic.Remove(conf.GetDescription())
        If removed = False Then Return
        SaveToBD(turmaId, dic, user, ip)
    End Sub

    Public Function [Get](Of T)(dadosExtraTurma As String) As T
        Dim dic = GetFromDadosExtra(dadosExtraTurma)
        Return [Get](Of T)(dic)
    End Function
    Public Function Exists(dadosExtraTurma As String, conf As Key) As Boolean
        Dim dic = GetFromDadosExtra(dadosExtraTurma)
        Return Exists(dic, conf)
    End Function

    ''' <summary>
    ''' A null dictionary and an empty stored value both give a new T from Activator instead of
    ''' Nothing, so callers get a default object when nothing has been saved for that type.
    ''' </summary>
    Protected Friend Function [Get](Of T)(dic As Dictionary(Of String, String)) As T
        If dic Is Nothing Then Return Activator.CreateInstance(Of T)()
        Dim c As String = dic.Try(GetKey(GetType(T)), "")
        If c = "" Then Return Activator.CreateInstance(Of T)()
        Return c.FromJson(Of T)()
    End Function
    Public Function Exists(dic As Dictionary(Of String, String), conf As Key) As Boolean
        ' A null dictionary counts as the configuration being absent.
        If dic Is Nothing Then Return False
        Return dic.ContainsKey(conf.GetDescription())
    End Function
    Protected Friend Function GetFromBD(idTurma As Integer) As Dictionary(Of String, String)
        Dim datasExtra = GetDadosExtraRaw(idTurma)
        Return GetFromDadosExtra(datasExtra)
    End Function
    Protected Friend Function GetFromBD(idsTurmas As IEnumerable(Of Integer)) As Dictionary(Of Integer, Dictionary(Of String, String))
        Dim dados = GetDadosExtraRaw(idsTurmas)
        Dim res As New Dictionary(Of Integer, Dictionary(Of String, String))()
        ' When there is no raw data, the empty result is returned without any parsing.
        If Not dados.HasItems() Then Return res
        For Each kvp In dados
            res(kvp.Key) = GetFromDadosExtra(kvp.Value)
        Next
        Return res
    End Function
    ''' <summary>
    ''' Blank or whitespace-only text becomes an empty dictionary; any other text is parsed as a
    ''' JSON object of string keys and string values, and each value holds the JSON of one
    ''' configuration.
    ''' </summary>
    Protected Function GetFromDadosExtra(dadosExtra As String) As Dictionary(Of String, String)
        If String.IsNullOrWhiteSpace(dadosExtra) Then Return New Dictionary(Of String, String)()
        Return dadosExtra.FromJson(Of Dictionary(Of String, String))()
    End Function

End Class
