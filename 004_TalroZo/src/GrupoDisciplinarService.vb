' Reads and writes the link between teachers (Professor) and discipline groups, stored as
' ProfessorGrupo rows whose IdEnumGrupo holds a group code as a string. The query methods return
' teacher ids for given groups, group codes per teacher, or the codes in use. They go either
' through the DB query builder or by loading whole collections. The write methods either replace a
' teacher's whole set of groups or replace a single code. The one-time sync seeds the table from
' PessoalService, and only while the table is empty.
Imports InovarDal.DALIDENT
Imports InovarDal.Utils
Imports TalroZo.Pessoal
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Information
Imports MilaLia.Core.Extensions.Enums

Public Class GrupoDisciplinarService

    ''' <summary>
    ''' GetListaGruposDocente leaves descricao empty. The descriptions are available by id from
    ''' GetListaGrupoDisciplinas.
    ''' </summary>
    Public Class Grupo
        Public Property id As String
        Public Property descricao As String
    End Class

    ''' <summary>
    ''' The inner join on Professor keeps only teachers with Apagado = 0. A teacher matching several
    ''' groups yields several rows, which Distinct collapses. For example, rows (7,'M01'), (7,'M17')
    ''' and (9,'M01') give [7, 9].
    ''' </summary>
    Public Shared Function GetDocentesPorGrupos(ByVal lGrupos As List(Of String)) As List(Of Integer)

        Dim grupos As ProfessorGrupoCollection = DB.Select().From(ProfessorGrupo.Schema).InnerJoin(Professor.Pk_ProfessorColumn, ProfessorGrupo.Fk_ProfessorColumn).Where(Professor.Columns.Apagado).IsEqualTo(0).And(ProfessorGrupo.Columns.IdEnumGrupo).In(lGrupos).ExecuteAsCollection(Of ProfessorGrupoCollection)
        Return grupos.Select(Function(x) x.Fk_Professor).Distinct.ToList()

    End Function

    ''' <summary>
    ''' Loads every ProfessorGrupo row without the Apagado filter used in GetDocentesPorGrupos, and
    ''' returns the distinct codes in load order.
    ''' </summary>
    Public Shared Function GetListaGruposEmUso() As List(Of String)
        Dim ll As New ProfessorGrupoCollection()
        ll.Load()
        Dim l As List(Of ProfessorGrupo) = ll.GetList()

        Return l.Select(Function(x) x.IdEnumGrupo).Distinct.ToList()
    End Function

    Public Shared Function GetListaGrupoDisciplinarProfessores() As Dictionary(Of Integer, List(Of String))
        ' The left join keeps teachers that have no group. Such a teacher still gets a key, with a
        ' one-entry list read from the empty group column. DISTINCT removes repeated pairs before
        ' grouping. Teachers flagged Apagado are included here.
        Dim dt As DataTable = DB.Select("DISTINCT " & Professor.Columns.Pk_Professor, ProfessorGrupo.Columns.IdEnumGrupo).From(Professor.Schema).LeftOuterJoin(ProfessorGrupo.Fk_ProfessorColumn, Professor.Pk_ProfessorColumn).ExecuteDataSet.Tables(0)
        Dim res As New Dictionary(Of Integer, List(Of String))

        For Each dr As DataRow In dt.Rows
            Dim idProfessor As Integer = dr.Try(Professor.Columns.Pk_Professor, 0)
            Dim idGrupo As String = dr.Try(ProfessorGrupo.Columns.IdEnumGrupo)

            ' Each row is one (teacher, group) pair. The first row for a teacher creates the list
            ' and later rows append to it. For example, (3,'M01') and (3,'D02') give 3 → [M01,
            ' D02].
            If res.ContainsKey(idProfessor) Then
                res(idProfessor).Add(idGrupo)
            Else
                res(idProfessor) = {idGrupo}.ToList()
            End If
        Next
        Return res

    End Function

    ''' <summary>
    ''' Enum members are keyed by their integer value as text. For example, a member with value 5
    ''' gets key "5" and its Description text. Artistic codes such as "M01" or "530A" contain
    ''' letters, so they never collide with those numeric keys.
    ''' </summary>
    Public Shared Function GetListaGrupoDisciplinas() As Dictionary(Of String, String)
        Dim res As New Dictionary(Of String, String)

        For Each keyGd As GrupoDisciplinar In [Enum].GetValues(GetType(GrupoDisciplinar))
            res(CInt(keyGd).ToString()) = keyGd.GetDescription()
        Next

        For Each keyGd In GrupoDisciplinarArtistico.GetGrupos.OrderBy(Function(x) x.Cod)
            res(keyGd.Cod) = keyGd.Descricao
        Next
        Return res
    End Function

    Public Shared Function GetListaGruposDocente(ByVal idDocente As Integer) As List(Of Grupo)
        Dim res As New List(Of Grupo)
        ' DISTINCT and IsNotNull drop repeated and null codes in SQL. The loop below also skips
        ' blank strings, which IsNotNull does not exclude. The result is sorted by code.
        Dim dt As DataTable = DB.Select("Distinct " + ProfessorGrupo.Columns.IdEnumGrupo).From(ProfessorGrupo.Schema).Where(ProfessorGrupo.Columns.Fk_Professor).IsEqualTo(idDocente).And(ProfessorGrupo.Columns.IdEnumGrupo).IsNotNull().ExecuteDataSet.Tables(0)
        For Each dr As DataRow In dt.Rows
            Dim idGrupo As String = dr.Try("IdEnumGrupo")
            If String.IsNullOrWhiteSpace(idGrupo) Then
                Continue For
            End If

            res.Add(New Grupo With {.id = idGrupo, .descricao = ""})
        Next

        Return res.OrderBy(Function(x) x.id).ToList
    End Function

    ''' <summary>
    ''' Deletes every existing row for the teacher before inserting, so an empty lista clears all of
    ''' that teacher's groups. Duplicate entries in lista are each saved, with no check in this
    ''' method.
    ''' </summary>
    Public Shared Sub SaveListaGruposDocente(ByVal idDocente As Integer, lista As List(Of String), User As String)
        ProfessorGrupo.Delete(ProfessorGrupo.Columns.Fk_Professor, idDocente)
        For Each g In lista
            Dim pg As New ProfessorGrupo()
            pg.Fk_Professor = idDocente
            pg.IdEnumGrupo = g
            pg.Save(User)
        Next
    End Sub

    Public Shared Sub AddGruposDocente(idDocente As Integer, idEnumGrupo As String, user As String)
        ' Removing any row with the same teacher and code before inserting means a repeated call
        ' for the same code does not add a second row from this method. The teacher's other groups
        ' are left untouched.
        DB.Delete().From(ProfessorGrupo.Schema).Where(ProfessorGrupo.Columns.Fk_Professor).IsEqualTo(idDocente).And(ProfessorGrupo.Columns.IdEnumGrupo).IsEqualTo(idEnumGrupo).Execute()
        Dim pg As New ProfessorGrupo
        pg.Fk_Professor = idDocente
        pg.IdEnumGrupo = idEnumGrupo
        pg.Save(user)
    End Sub

    ''' <summary>
    ''' Sincroniza os grupos disciplinares pela primeira vez, através da docência em pessoal
    ''' </summary>
    Public Shared Sub SincGruposDocenciaPessoalPelaPrimeiraVez()
        ' The whole table is loaded only to test whether it has any row.
        Dim pg As New ProfessorGrupoCollection()
        pg.Load()

        'Não corre a sincronização se não estiver vazio
        If pg.Count Then
            ' Count converts to True for any non-zero value, so a table that already has rows is
            ' never seeded again.
            Exit Sub
        End If

        Dim ll As New ProfessorCollection()
        ll.Load()

        For Each d As Professor In ll
            ' Each teacher is looked up by NumeroContribuinte. An empty or Nothing result skips
            ' that teacher, so at most one row per teacher is written. Save is called without a
            ' user, unlike the other write methods.
            Dim idGd As String = New PessoalService().GetGrupoDocenciaPessoal(d.NumeroContribuinte)
            If Not String.IsNullOrEmpty(idGd) Then
                Dim pgg As New ProfessorGrupo()
                pgg.Fk_Professor = d.Pk_Professor
                pgg.IdEnumGrupo = idGd
                pgg.Save()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Maps each given teacher id to its group codes. The ids pass through GetSplittedList with
    ''' size 2000, and one query runs per resulting sublist. Teachers with no non-null group get no
    ''' key, unlike in GetListaGrupoDisciplinarProfessores.
    ''' </summary>
    Public Shared Function HashIdsGruposByDocente(idsDocentes As List(Of Integer)) As Dictionary(Of Integer, List(Of String))
        Dim retorno As New Dictionary(Of Integer, List(Of String))()

        Dim idsPartidos As List(Of List(Of Integer)) = GetSplittedList(idsDocentes, 2000)

        For Each lista As List(Of Integer) In idsPartidos

            Dim grupos = DB.Select("Distinct " & ProfessorGrupo.Columns.IdEnumGrupo, ProfessorGrupo.Columns.Fk_Professor).From(ProfessorGrupo.Schema).Where(ProfessorGrupo.Columns.Fk_Professor).In(lista).And(ProfessorGrupo.Columns.IdEnumGrupo).IsNotNull().ExecuteDataSet().Tables(0)

            'Vamos lá meter isto num dicionário `IdDocente => Lista de grupos disciplinares``
            For Each r As DataRow In grupos.Rows
                Dim idDocente As Int32 = r.Try("Fk_Professor", 0)
                Dim idGrupo As String = r.Try("IdEnumGrupo")


                ' Blank codes are skipped after SQL has already excluded nulls, so no teacher is
                ' mapped to an empty code.
                If String.IsNullOrWhiteSpace(idGrupo) Then
                    Continue For
                End If

                ' The first row for a teacher creates the list and later rows append to it. For
                ' example, (12,'M17') then (12,'D01') give 12 → [M17, D01].
                If Not retorno.ContainsKey(idDocente) Then
                    retorno(idDocente) = {idGrupo}.ToList()
                Else
                    retorno(idDocente).Add(idGrupo)
                End If
            Next
        Next

        Return retorno
    End Function

End Class
