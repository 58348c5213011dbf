' Stores a vocational class's extra settings as one JSON object on the class row, where each
' settings type has its own key and its value is that type's JSON text. DeepClone copies this raw
' text from one existing class to another. Clone runs DeepClone, then reads the target's stored
' settings back and clears the assessment dates and publish flags. The single and batched raw
' reads query the column directly, and every write goes through the class record's Save with the
' user and IP.
Imports InovarDal.DataStructRegular
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Enums
Imports MilaLia.Core.Shared
Imports BriteRix
Imports BriteRix.DAL
Imports ServiceStack.Text
Imports ServiceStack
Imports MilaLia.Core.Extensions.Numeric
Imports TalroZo.GLOBAL_
Public Class DadosExtraTurmaProfissionalService
    Inherits IDadosExtraTurmaService

    Public Overrides ReadOnly Property AppItem As AppItem
        Get
            Return AppItem.Profissional
        End Get
    End Property

    ''' <summary>
    ''' Steps must stay in this order: DeepClone saves the copied text first, so the settings read
    ''' back below are the copied ones and not the target's old ones.
    ''' </summary>
    Public Overrides Sub Clone(fromTurmaId As Integer, toTurmaId As Integer, user As String, ip As String)
        If Not SubSistema.TemProfissional(False) Then Exit Sub

        DeepClone(fromTurmaId, toTurmaId, user, ip)

        'REGRA: não copiar quaisquer datas
        Dim dic As Dictionary(Of String, String) = GetFromBD(toTurmaId)
        Dim config As ConfigTurmaAvaliacao = [Get](Of ConfigTurmaAvaliacao)(dic)
        ' Every period's start, end and intermediate date is replaced with the same fixed
        ' year-1900 date instead of keeping the copied value.
        config.Inicio1P = New Date(1900, 1, 1)
        config.Inicio2P = New Date(1900, 1, 1)
        config.Inicio3P = New Date(1900, 1, 1)
        config.Fim1P = New Date(1900, 1, 1)
        config.Fim2P = New Date(1900, 1, 1)
        config.Fim3P = New Date(1900, 1, 1)

        config.Intercalar1P = New Date(1900, 1, 1)
        config.Intercalar2P = New Date(1900, 1, 1)
        config.Intercalar3P = New Date(1900, 1, 1)

        ' The lock flags and every publish flag start cleared, so the new class begins unlocked
        ' with nothing published.
        config.Bloquear1P = False
        config.Bloquear2P = False
        config.Bloquear3P = False

        config.Publicar1P = False
        config.Publicar2P = False
        config.Publicar3P = False
        config.Publicar1PIntercalar = False
        config.Publicar2PIntercalar = False
        config.Publicar3PIntercalar = False

        config.PublicarSinteses1P = False
        config.PublicarSinteses2P = False
        config.PublicarSinteses3P = False

        config.PublicarSintesesIntercalares1P = False
        config.PublicarSintesesIntercalares2P = False
        config.PublicarSintesesIntercalares3P = False

        ' Only the assessment entry is replaced; every other key keeps the value DeepClone copied.
        dic(GetKey(config.GetType())) = config.ToJson()
        SaveToBD(toTurmaId, dic, user, ip)

    End Sub

    ''' <summary>
    ''' Both classes come from one lookup. A missing id yields a new Turma, and the IsNew check then
    ''' stops the copy before anything is saved.
    ''' </summary>
    Public Overrides Sub DeepClone(fromTurmaId As Integer, toTurmaId As Integer, user As String, ip As String)
        If Not SubSistema.TemProfissional(False) Then Exit Sub

        Dim dic As Dictionary(Of Integer, Turma) = EnsinoBasico.UtilService.HashTurmaProfissional(New Integer() {fromTurmaId, toTurmaId})
        Dim fromTurma As Turma = dic.Try(fromTurmaId, New Turma)
        Dim toTurma As Turma = dic.Try(toTurmaId, New Turma)

        If fromTurma.IsNew OrElse toTurma.IsNew Then
            Exit Sub
        End If

        ' The whole JSON text is taken as-is, so every settings section is copied at once.
        toTurma.DadosExtra = fromTurma.DadosExtra

        ' When the school years differ, the characterisation section's Questionario is reset to
        ' the fixed identifier below and the dictionary is serialised again; otherwise the copied
        ' text is saved unchanged.
        If fromTurma.AnoLectivo <> toTurma.AnoLectivo Then
            Dim d As Dictionary(Of String, String) = GetFromDadosExtra(toTurma.DadosExtra)
            Dim conf As ConfigTurmaCaracterizacao = [Get](Of ConfigTurmaCaracterizacao)(d)
            conf.Questionario = "994DE5B7-023B-4505-A3C0-F2693879F9C9"
            d(GetKey(conf.GetType)) = conf.ToJson()

            toTurma.DadosExtra = d.ToJson()
        End If


        toTurma.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    Public Overrides Function GetDadosExtraRaw(idTurma As Integer) As String
        ' Returns an empty string, without querying, when the vocational subsystem is off or no id
        ' is given.
        If Not SubSistema.TemProfissional(False) OrElse idTurma = 0 Then Return ""

        Return _
            DB.Select(New String() {Turma.Columns.DadosExtra}).From(Turma.Schema).Where(Turma.Columns.Pk_Turma).IsEqualTo(idTurma).
                ExecuteScalar(Of String)()
    End Function

    ''' <summary>
    ''' Ids are de-duplicated and split by GetSplittedList with size 2000, so each IN query gets a
    ''' bounded list. Ids with no row are absent from the result.
    ''' </summary>
    Public Overrides Function GetDadosExtraRaw(idsTurmas As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
        Dim data As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
        If Not idsTurmas.HasItems() Then Return data

        Dim util As New UtilService
        For Each ids As List(Of Integer) In util.GetSplittedList(Of Integer)(idsTurmas.Distinct().ToList(), 2000)
            Dim t As DataTable = DB.Select(New String() {Turma.Columns.Pk_Turma, Turma.Columns.DadosExtra}).
                                    From(Turma.Schema).Where(Turma.Columns.Pk_Turma).In(ids).ExecuteDataSet().Tables(0)

            For Each r As DataRow In t.Rows
                ' Unreadable values fall back to 0 for the id and to an empty string for the
                ' settings text.
                data(r.Try(Turma.Columns.Pk_Turma, 0)) = r.Try(Of String)(Turma.Columns.DadosExtra, "")
            Next
        Next

        Return data
    End Function

    ''' <summary>
    ''' Maps each settings type to its Key description. The table is rebuilt on every call, and a
    ''' type that is not listed gets an empty string.
    ''' </summary>
    Protected Overrides Function GetKey(t As Type) As String
        Dim keys As New Dictionary(Of Type, String)
        keys(GetType(ConfigTurmaImpressao)) = Key.IMPRESSAO.GetDescription()
        keys(GetType(ConfigTurmaCaracterizacao)) = Key.CARACTERIZACAO.GetDescription()
        keys(GetType(ConfigTurmaComportamento)) = Key.COMPORTAMENTO.GetDescription()
        keys(GetType(ConfigTurmaEstatistica)) = Key.ESTATISTICA.GetDescription()
        keys(GetType(ConfigTurmaAvaliacao)) = Key.AVALIACOES.GetDescription()
        keys(GetType(ConfigTurmaAvaliacaoSemestres)) = Key.SEMESTRES.GetDescription()
        keys(GetType(ConfigTurmaAluno)) = Key.ALUNOS.GetDescription()
        keys(GetType(ConfigTurmaSMS)) = Key.SMS.GetDescription()
        keys(GetType(ConfigTurmaSumario)) = Key.SUMARIOS.GetDescription()
        keys(GetType(ConfigTurmaPlano)) = Key.PLANO_TURMA.GetDescription()
        Return keys.Try(t, "")
    End Function

    ''' <summary>
    ''' Serialises the whole dictionary, so it replaces every section stored on the class. An id
    ''' with no existing class is ignored.
    ''' </summary>
    Protected Overrides Sub SaveToBD(idTurma As Integer, dic As Dictionary(Of String, String), user As String, ip As String)
        If Not SubSistema.TemProfissional(False) Then Exit Sub
        Dim turma As New Turma(idTurma)
        If turma.IsNew Then
            Exit Sub
        End If
        turma.DadosExtra = dic.ToJson()
        turma.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

End Class
