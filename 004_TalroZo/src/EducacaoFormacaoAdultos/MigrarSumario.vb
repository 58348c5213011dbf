' Loads summaries whose Fk_Modulo is 0 into DTOs, then writes chosen module ids back onto them.
' GetMainData reads the rows and calls GetDicModulos once per row to attach the candidate modules
' for that row's class and subject. Module lists are kept in a shared cache keyed by class and
' subject, so rows that share both pay for one query. A subject id of zero selects the Cursos_Ufcd
' lookup, and any other id selects the school module lookup. UpdateSumario is the write step and
' takes pairs of summary id to module id.
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports InovarDal.DALEducacaoFormacaoAdultos
Imports InovarDal.DALMISI
Imports MilaLia.Core.Extensions
Imports SubSonic

Namespace EducacaoFormacaoAdultos
Public Class MigrarSumario

    ''' <summary>
    ''' Each entry is loaded as a Sumario by its key, gets the mapped value as Fk_Modulo, and is
    ''' saved through its own Save call with "AuxMigrarSumario", one by one in dictionary order.
    ''' </summary>
    Public Shared Sub UpdateSumario(dicSumarioIdModulo As Dictionary(Of Integer, Integer))
        For Each map In dicSumarioIdModulo
            Dim sumarioRegisto = New Sumario(map.Key)
            sumarioRegisto.Fk_Modulo = map.Value
            sumarioRegisto.Save("AuxMigrarSumario")
        Next
    End Sub

    Public Shared Function GetMainData() As List(Of DTOSumario)
        ' The inner joins keep only summaries whose FK_Turma and FK_Disciplina match existing
        ' class and subject rows, filtered to those with Fk_Modulo = 0.
        Dim dt As DataTable = SQL.Q(BdItem.MainBD, "select t.Nome, d.Designacao, s.Data, s.HoraInicio, s.HoraFim, s.Sumario, s.NomeProfessor, s.TipoModulo, t.Pk_Turma, s.FK_Disciplina, s.pk_sumario from S_Sumario s join M_Turma t on FK_Turma = Pk_Turma join C_Disciplina d on FK_Disciplina = Pk_Disciplina where s.Fk_Modulo = 0")
        Dim lista As New List(Of DTOSumario)

        For Each row As DataRow In dt.Rows
            Dim item As New DTOSumario()
            item.turma = DataRows.Try(row, "Nome")
            item.disciplina = DataRows.Try(row, "Designacao")
            ' 1 January 1900 is passed to DataRows.Try as the fallback value for Data.
            item.data = DataRows.Try(row, "Data", New DateTime(1900, 1, 1))
            item.inicio = DataRows.Try(row, "HoraInicio")
            item.fim = DataRows.Try(row, "HoraFim")
            item.sumario = DataRows.Try(row, "Sumario")
            item.professor = DataRows.Try(row, "NomeProfessor")
            item.tipoModulo = DataRows.Try(row, "TipoModulo")
            item.idTurma = CInt(DataRows.Try(row, "Pk_Turma"))
            item.idDisciplina = CInt(DataRows.Try(row, "FK_Disciplina"))
            item.idSumario = CInt(DataRows.Try(row, "pk_sumario"))
            ' Lookups go through the cache, so 50 summaries spread over 3 class/subject pairs
            ' issue at most 3 module queries.
            item.dicMods = GetDicModulos(item.idTurma, item.idDisciplina)
            lista.Add(item)
        Next

        Return lista
    End Function

    ''' <summary>
    ''' Nothing in this class removes entries, so each pair's module list is read at most once per
    ''' process.
    ''' </summary>
    Public Shared Property cacheModulos As Dictionary(Of String, Dictionary(Of Integer, String))
    Shared Sub New()
        cacheModulos = New Dictionary(Of String, Dictionary(Of Integer, String))
    End Sub

    Public Shared Function GetDicModulos(idTurma As Integer, idDisc As Integer) As Dictionary(Of Integer, String)
        Dim key = GetKey(idTurma, idDisc)
        If cacheModulos.ContainsKey(key) Then
            Return cacheModulos(key)
        End If

        ' Zero as subject id routes to the Cursos_Ufcd modules, filtered by class only.
        If idDisc <> 0 Then
            cacheModulos(key) = GetModulosEscolares(idTurma, idDisc)
        Else
            cacheModulos(key) = GetModulosProfissional(idTurma)
        End If

        Return cacheModulos(key)
    End Function

    Public Shared Function GetModulosEscolares(idTurma As Integer, idDisciplina As Integer) As Dictionary(Of Integer, String)
        ' Both text columns are collated to database_default before being joined with ' - ',
        ' giving "code - designation". IdModulo is the ModuloTurma key, not the Modulo key.
        Dim sqlModulos As String = "select " & ModuloTurma.Columns.Pk_ModuloTurma & " IdModulo, " & Modulo.Columns.CodigoDesignativo & " collate database_default + ' - ' + " & Modulo.Columns.Designacao & " collate database_default Modulo from " & GalmelioDal.DALEducacaoFormacaoAdultos.Tables.ModuloTurma & " mt join " & GalmelioDal.DALEducacaoFormacaoAdultos.Tables.Modulo & " modx on mt." & ModuloTurma.Columns.Fk_Modulo & " = " & Modulo.Columns.Pk_Modulo & " where " & ModuloTurma.Columns.Fk_Turma & " = @idTurma and modx." & Modulo.Columns.Fk_Disciplina & " = @idDisciplina "
        Dim dt = SQL.Q(BdItem.MainBD, sqlModulos, SQL.Parameter("idTurma", idTurma), SQL.Parameter("idDisciplina", idDisciplina))
        Return dt.ToDictionary("IdModulo", "Modulo")
    End Function

    Public Shared Function GetModulosProfissional(idTurma As Integer) As Dictionary(Of Integer, String)
        ' Cursos_Ufcd is read from the reporting database, so its table name is prefixed with that
        ' database's name and dbo.
        Dim sqlModulos As String = "select " & ModuloUfcdTurma.Columns.Pk_ModuloUfcdTurma & " IdModulo, " & Cursos_Ufcd.Columns.CodigoUFCD & " collate database_default + ' - ' + " & Cursos_Ufcd.Columns.Ufcd & " collate database_default Modulo from " & GalmelioDal.DALEducacaoFormacaoAdultos.Tables.ModuloUfcdTurma & " mt join " & SQL.GetBdName(BdItem.Reporting) & ".dbo." & GalmelioDal.DALMISI.Tables.Cursos_Ufcd & " modx on mt." & ModuloUfcdTurma.Columns.Fk_Modulo & " = " & Cursos_Ufcd.Columns.Pk_Curso_Ufcd & " where " & ModuloUfcdTurma.Columns.Fk_Turma & " = @idTurma "
        Dim dt = SQL.Q(BdItem.MainBD, sqlModulos, SQL.Parameter("idTurma", idTurma))
        Return dt.ToDictionary("IdModulo", "Modulo")
    End Function

    Public Shared Function GetKey(idTurma As Integer, idDisciplina As Integer) As String
        ' Class 12 with subject 0 gives "12#0". The separator keeps pairs such as (1, 23) and (12,
        ' 3) apart.
        Return idTurma & "#" & idDisciplina
    End Function

    ''' <summary>
    ''' Holds one summary row; dicMods maps each candidate module id to its display text.
    ''' </summary>
    Public Class DTOSumario

        Public Property turma As String

        Public Property disciplina As String

        Public Property data As Date

        Public Property inicio As String

        Public Property fim As String

        Public Property sumario As String

        Public Property professor As String

        Public Property tipoModulo As String

        Public Property idTurma As Integer

        Public Property idDisciplina As Integer

        Public Property idSumario As Integer

        Public Property dicMods As Dictionary(Of Integer, String)

    End Class

End Class
End Namespace
