' Holds three groups of types. The first keeps a per-user cache object that is loaded from model
' persistence when it is constructed and written back only by Save. The second manages named
' groups of subject names, falling back to built-in defaults when nothing is stored, and lists
' each distinct subject name taught in a school year. The third describes a subject row for
' importing timetables. It builds a display label, cached after the first call, and a composite
' key from its fields.
Imports MilaLia.Core.Extensions.Collections

Public Class GestorDeCacheUtilizador

    Private Const KEY_PERFIX As String = "CacheUtilizador"
    Private IDUtilizador As Integer
    Private Cache As CacheUtilizador

    ''' <summary>
    ''' Starts with an empty cache, so Get never returns Nothing even when nothing has been stored
    ''' yet for this user id.
    ''' </summary>
    Sub New(ByVal idUtilizador As Integer)
        Me.IDUtilizador = idUtilizador
        Me.Cache = New CacheUtilizador
        Dim obj = NewModelPersistence.DeSerializeModel(Of CacheUtilizador)(BuilKey)
        If obj IsNot Nothing Then
            Me.Cache = obj
        End If
    End Sub

    ''' <summary>
    ''' Changes made through SetGrelhaParaSumariosSemHorario, or to the object returned by Get, are
    ''' lost unless this is called.
    ''' </summary>
    Public Sub Save()
        NewModelPersistence.SerializeModel(Of CacheUtilizador)(Me.Cache, BuilKey)
    End Sub

    ''' <summary>
    ''' Returns the same instance that Save writes, so changing its properties directly is persisted
    ''' on the next Save.
    ''' </summary>
    Public Function [Get]() As CacheUtilizador
        Return Me.Cache
    End Function

    Public Sub SetGrelhaParaSumariosSemHorario(ByVal nomeGrelha As String)
        Me.Cache.GrelhaParaSumariosSemHorario = nomeGrelha
    End Sub

    ''' <summary>
    ''' Builds the key from the user id, so each user has a separate entry; id 7 gives
    ''' "CacheUtilizador#7".
    ''' </summary>
    Private Function BuilKey() As String
        Return "CacheUtilizador#" & Me.IDUtilizador
    End Function

End Class
Public Class CacheUtilizador
    Property GrelhaParaSumariosSemHorario As String
End Class

Public Class ConfigGruposDisciplinas

    Private Const KEY As String = "ConfigGruposDisciplinas"

    Property Grupos As List(Of Grupo)
    Public Class Grupo
        Property Nome As String
        Property Disciplinas As List(Of String)
    End Class

    ''' <summary>
    ''' Overwrites Grupos on every call. The default groups are returned but not stored, so they
    ''' keep being used until SaveGrupos is called.
    ''' </summary>
    Public Function GetGrupos() As List(Of Grupo)
        Dim obj = NewModelPersistence.DeSerializeModel(Of List(Of Grupo))(KEY)
        If obj Is Nothing Then
            obj = GetDummieConfig()
        End If
        Grupos = obj
        Return Me.Grupos
    End Function

    Public Function GetDummieConfig() As List(Of Grupo)

        Dim gs As New List(Of Grupo)

        gs.Add(New Grupo With {.Nome = "Matemática", .Disciplinas = {"Matemática", "Matemática A", "Matemática B", "Matemática Aplicada às Ciências Sociais"}.ToList})
        gs.Add(New Grupo With {.Nome = "Português", .Disciplinas = {"Português", "Português Língua Não Materna"}.ToList})

        Return gs
    End Function


    ''' <summary>
    ''' Walks from Disciplina through MatrizCurricular and OfertaCurricular to Turma, so only
    ''' subjects offered to a class in the given school year are included.
    ''' </summary>
    Public Shared Function GetDisciplnas(ByVal anoLetivo As Integer) As List(Of String)

        Dim disciplinas = GalmelioDal.DALENSINOBASICO.DB.Select().
                            From(GalmelioDal.DALENSINOBASICO.Disciplina.Schema).
                                InnerJoin(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn, GalmelioDal.DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn).
                                InnerJoin(GalmelioDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, GalmelioDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
                                InnerJoin(GalmelioDal.DALENSINOBASICO.Turma.Pk_TurmaColumn, GalmelioDal.DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).
                            Where(GalmelioDal.DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).
                            OrderAsc(GalmelioDal.DALENSINOBASICO.Disciplina.Columns.NomeExtenso).ExecuteAsCollection(Of GalmelioDal.DALENSINOBASICO.DisciplinaCollection)()

        ' Distinct keeps the first occurrence of each name, so the ascending NomeExtenso order
        ' from the query is kept.
        Return disciplinas.Select(Function(x) x.NomeExtenso).Distinct.ToList
    End Function

    ''' <summary>
    ''' Writes the argument, not the Grupos property, under the same key that GetGrupos reads.
    ''' </summary>
    Public Sub SaveGrupos(ByVal grupos As List(Of Grupo))
        NewModelPersistence.SerializeModel(Of List(Of Grupo))(grupos, KEY)
    End Sub

End Class


Public Class DisciplinasGalmelioImportarHorarios
    Property IDDisciplina As Integer
    Property Disciplina As String
    Property Grupo As Integer
    Property Turno As String
    Property IDTipo As Integer
    Property IDOfertaTurno As Integer
    Property GrupoDescricao As String
    Property MostraTipo As Boolean
    Property TemMaisQueUmturno As Boolean

    Public Shared Property HashTipoDisciplinas As Dictionary(Of Integer, String)

    ''' <summary>
    ''' Rebuilds the shared table on every call and passes "" to Try for type ids outside 1 to 28.
    ''' </summary>
    Public Shared Function GetDescricaoTipo(tipo As Integer) As String
        HashTipoDisciplinas = New Dictionary(Of Integer, String)
        HashTipoDisciplinas(1) = "Geral"
        HashTipoDisciplinas(2) = "Geral"
        HashTipoDisciplinas(3) = "Específica"
        HashTipoDisciplinas(4) = "Específica"
        HashTipoDisciplinas(5) = "Específica"
        HashTipoDisciplinas(6) = "Específica"
        HashTipoDisciplinas(7) = "Orientacao Religiosa"
        HashTipoDisciplinas(8) = "Geral"
        HashTipoDisciplinas(9) = "Geral"
        HashTipoDisciplinas(10) = "Cientifica"
        HashTipoDisciplinas(11) = "Tecnológica"
        HashTipoDisciplinas(12) = "Tecnológica"
        HashTipoDisciplinas(13) = "Tecnológica"
        HashTipoDisciplinas(14) = "Tecnológica"
        HashTipoDisciplinas(15) = "Orientacao Religiosa"
        HashTipoDisciplinas(16) = "Geral"
        HashTipoDisciplinas(17) = "Específica"
        HashTipoDisciplinas(18) = "Técnica"
        HashTipoDisciplinas(19) = "Específica"
        HashTipoDisciplinas(20) = "Específica"
        HashTipoDisciplinas(21) = "Geral"
        HashTipoDisciplinas(22) = "Artistica"
        HashTipoDisciplinas(23) = "Cientifica"
        HashTipoDisciplinas(24) = "Artistica"
        HashTipoDisciplinas(25) = "Técnica"
        HashTipoDisciplinas(26) = "Técnica"
        HashTipoDisciplinas(27) = "Artistica"
        HashTipoDisciplinas(28) = "Artistica"

        Return HashTipoDisciplinas.Try(tipo, "")
    End Function

    Private _propriedadesAgregadas As String

    ''' <summary>
    ''' The result always starts with Disciplina and a space, so it is never empty and is reused
    ''' after the first call, even if the properties change later. For example, Disciplina "Física",
    ''' IDTipo 3, MostraTipo True, no GrupoDescricao, TemMaisQueUmturno True and Turno "2" give
    ''' "Física  - (Específica) - (Turno 2)".
    ''' </summary>
    Public Function AgregaPropriadades() As String
        If Not String.IsNullOrEmpty(_propriedadesAgregadas) Then Return _propriedadesAgregadas
        Dim r = Me.Disciplina & " "

        If Me.IDTipo > 0 AndAlso Me.MostraTipo AndAlso Not Me.IDDisciplina = 1006 Then
            r = r & " - (" & GetDescricaoTipo(Me.IDTipo) & ")"
        End If
        If Me.GrupoDescricao <> "" Then
            r = r & " -  (" & GrupoDescricao & ") "
        End If

        If Me.TemMaisQueUmturno Then
            ' A Turno of "" or "0" is shown as all shifts.
            If Me.Turno <> "" AndAlso Me.Turno <> "0" Then
                r = r & " - (Turno " & Me.Turno & ")"
            Else
                r = r & " - (Todos os turnos)"
            End If
        End If
        _propriedadesAgregadas = r
        Return r
    End Function

    ''' <summary>
    ''' Joins four fields with "#"; 12, 3, 1 and "2" give "12#3#1#2", and a Turno of Nothing leaves
    ''' a trailing "#".
    ''' </summary>
    Public Function BuildKey() As String
        Return Me.IDDisciplina & "#" & Me.IDTipo & "#" & Me.Grupo & "#" & Me.Turno
    End Function
End Class
