' Builds an in-memory index of individual-support summaries for a date range, so callers can check
' or fetch a summary per schedule slot without querying for each slot. InitRegular or
' InitProfissional runs the query on its database and hands the table to the private constructor,
' which fills the dictionary. Each row is stored twice: once under its professor and once under
' professor 0. This lets the overloads without a professor match a slot whoever wrote the summary.
' GetIds returns the distinct summary ids held.
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports System.Data.SqlClient
Imports ProfDAL = BriteRix.DAL

Namespace GLOBAL_.MonitorizacaoSumarios
Public Class LookupSumariosApoios

    ''' <summary>
    ''' Maps the composite slot key to its summary. When several rows share a key, the first row
    ''' read keeps it.
    ''' </summary>
    Private _hash As New Dictionary(Of String, SumarioSimples)

    ''' <summary>
    ''' For example, professor 12, discipline 7, group "A" and times "08:30" to "09:20" give
    ''' "12#&lt;day&gt;#08:30#09:20#7#A". Times and group compare as exact text, so "8:30" and
    ''' "08:30" are different keys.
    ''' </summary>
    Private Function GetKey(idProfessor As Integer, dia As Date, horaInicio As String, horaTermo As String, idDisciplina As Integer, grupoApoio As String) As String
        Return String.Join("#", idProfessor, dia.ToSqlDate(), horaInicio, horaTermo, idDisciplina, grupoApoio)
    End Function

    ''' <summary>
    ''' Private, so instances come only from the Init factories. Missing or null columns fall back
    ''' through Try to 0 or Date.MinValue.
    ''' </summary>
    Private Sub New(dt As DataTable)
        For Each dr As DataRow In dt.Rows
            Dim idProfessor = dr.Try("ProfessorId", 0) ' Não devia ser 0 .. é proteção
            Dim dia = dr.Try(Of Date)("Dia", Date.MinValue)
            Dim horaInicio As String = dr.Try("HoraInicio")
            Dim horaTermo As String = dr.Try("HoraTermo")
            Dim idDisciplina = dr.Try("DisciplinaId", 0)
            Dim grupoApoio As String = dr.Try("GrupoApoio")
            Dim sm = New SumarioSimples(dr)

            Dim key = GetKey(idProfessor, dia, horaInicio, horaTermo, idDisciplina, grupoApoio)
            ' Later rows with an existing key are ignored rather than overwriting it.
            If Not _hash.ContainsKey(key) Then _hash.Add(key, sm)

            ' This is the professor-agnostic key. When two professors have summaries in the same
            ' slot, it holds whichever row came first. When the row's own professor is 0, this key
            ' equals the first one and the add is skipped.
            Dim key2 = GetKey(0, dia, horaInicio, horaTermo, idDisciplina, grupoApoio)
            If Not _hash.ContainsKey(key2) Then _hash.Add(key2, sm)
        Next
    End Sub

    ''' <summary>
    ''' Pass 0 as idProfessor to ask whether any professor has a summary for the slot.
    ''' </summary>
    Public Function TemSumario(idProfessor As Integer, dia As Date, horaInicio As String, horaTermo As String, idDisciplina As Integer, grupoApoio As String) As Boolean
        Dim key As String = GetKey(idProfessor, dia, horaInicio, horaTermo, idDisciplina, grupoApoio)
        Return _hash.ContainsKey(key)

    End Function
    ''' <summary>
    ''' Delegates with professor 0, so it hits the professor-agnostic entries added in the
    ''' constructor.
    ''' </summary>
    Public Function TemSumario(dia As Date, horaInicio As String, horaTermo As String, idDisciplina As Integer, grupoApoio As String) As Boolean
        Return TemSumario(0, dia, horaInicio, horaTermo, idDisciplina, grupoApoio)

    End Function
    Public Function GetSumario(idProfessor As Integer, dia As Date, horaInicio As String, horaTermo As String, idDisciplina As Integer, grupoApoio As String) As SumarioSimples
        Dim key As String = GetKey(idProfessor, dia, horaInicio, horaTermo, idDisciplina, grupoApoio)
        ' Returns Nothing when no summary is stored under the key.
        Return _hash.Try(key, Nothing)
    End Function

    ''' <summary>
    ''' Each summary sits under up to two keys, so Distinct keeps each id once.
    ''' </summary>
    Public Function GetIds() As List(Of Integer)
        Return _hash.Values.Select(Function(x) x.Id).Distinct().ToList()
    End Function

    ''' <summary>
    ''' Hours come from the summary's own columns. An idProfessor of 0 or less means all professors.
    ''' </summary>
    Public Shared Function InitRegular(dataInicio As Date, dataTermo As Date, Optional idProfessor As Integer = 0) As LookupSumariosApoios
        Dim serviceUtils = New UtilService()

        Dim sq = DB.Select(New String() {
                                       SumarioApoioIndividual.Pk_SumarioApoioIndividualColumn.QualifiedName & " Id",
                                       SumarioApoioIndividual.SemNumeracaoColumn.QualifiedName & " SemNumeracao",
                                       SumarioApoioIndividual.DescricaoSumarioColumn.QualifiedName & " Descricao",
                                       SumarioApoioIndividual.Fk_DisciplinaColumn.QualifiedName & " DisciplinaId",
                                       SumarioApoioIndividual.DataSumarioColumn.QualifiedName & " Dia",
                                       SumarioApoioIndividual.HoraInicioColumn.QualifiedName & " HoraInicio",
                                       SumarioApoioIndividual.HoraTermoColumn.QualifiedName & " HoraTermo",
                 SumarioApoioIndividual.Fk_ProfessorColumn.QualifiedName & " ProfessorId",
                 SumarioApoioIndividual.GrupoColumn.QualifiedName & " GrupoApoio"
                 }).From(SumarioApoioIndividual.Schema).BuildSqlStatement()

        ' The range is bound through the dataInicio and dataTermo parameters, using only the date
        ' part of each argument.
        sq &= " WHERE " & serviceUtils.SQLIsBetweenParam(SumarioApoioIndividual.Columns.DataSumario, "dataInicio", "dataTermo")
        If idProfessor > 0 Then
            sq &= " AND " & SumarioApoioIndividual.Columns.Fk_Professor & " = @idProfessor"
        End If

        ' The idProfessor parameter is passed every time, even when the professor condition was
        ' not appended.
        Dim r = SQL.Q(BdItem.INOVAR, sq,
                        SQL.Parameter("dataInicio", dataInicio.Date),
                        SQL.Parameter("dataTermo", dataTermo.Date),
                        SQL.Parameter("idProfessor", idProfessor)
                        )

        Return New LookupSumariosApoios(r)

    End Function

    ''' <summary>
    ''' Hours come from the joined time-slot row rather than the summary, so summaries without a
    ''' matching slot are dropped by the inner join. A constant TurmaId of 0 is added to the
    ''' selected columns.
    ''' </summary>
    Public Shared Function InitProfissional(dataInicio As Date, dataTermo As Date, Optional idProfessor As Integer = 0) As LookupSumariosApoios
        Dim serviceUtils = New UtilService()

        Dim sq = ProfDAL.DB.Select(New String() {
                                       "0 TurmaId",
                                       ProfDAL.SumarioApoioIndividual.Pk_SumarioApoioIndividualColumn.QualifiedName & " Id",
                                       ProfDAL.SumarioApoioIndividual.SemNumeracaoColumn.QualifiedName & " SemNumeracao",
                                       ProfDAL.SumarioApoioIndividual.DescricaoSumarioColumn.QualifiedName & " Descricao",
                                       ProfDAL.SumarioApoioIndividual.Fk_DisciplinaColumn.QualifiedName & " DisciplinaId",
                                       ProfDAL.SumarioApoioIndividual.DataSumarioColumn.QualifiedName & " Dia",
                                         ProfDAL.AnoLectivoTempoLectivoTurma.HoraInicioColumn.QualifiedName & " HoraInicio",
                                         ProfDAL.AnoLectivoTempoLectivoTurma.HoraTermoColumn.QualifiedName & " HoraTermo",
                                       ProfDAL.SumarioApoioIndividual.Fk_ProfessorColumn.QualifiedName & " ProfessorId",
                                       ProfDAL.SumarioApoioIndividual.GrupoColumn.QualifiedName & " GrupoApoio"
                                       }).From(ProfDAL.SumarioApoioIndividual.Schema). _
                                       InnerJoin(ProfDAL.AnoLectivoTempoLectivoTurma.Pk_AnoLectivoTempoLectivoColumn, ProfDAL.SumarioApoioIndividual.Fk_TempoLectivoColumn).BuildSqlStatement()

        sq &= " WHERE " & serviceUtils.SQLIsBetweenParam(ProfDAL.SumarioApoioIndividual.Columns.DataSumario, "dataInicio", "dataTermo")
        If idProfessor > 0 Then
            ' The professor id is written into the SQL as a number, so only the two date
            ' parameters are passed below.
            sq &= " AND " & ProfDAL.SumarioApoioIndividual.Columns.Fk_Professor & " = " & idProfessor
        End If

        Dim r = SQL.Q(BdItem.PROFISSIONAL, sq,
                        SQL.Parameter("dataInicio", dataInicio.Date),
                        SQL.Parameter("dataTermo", dataTermo.Date)
                        )

        Return New LookupSumariosApoios(r)

    End Function


End Class
End Namespace
