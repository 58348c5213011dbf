' Builds an in-memory index of non-teaching activity summaries for a date range, filtered by
' origin application and optionally by professor. The constructor runs the query itself, always on
' the INOVAR database, and stores each row under a text key. The key is made of professor, day,
' times, class, activity and the professor-activity link. As in LookupSumariosApoios, each row is
' also stored under professor 0, so the overloads without a professor match any professor. GetIds
' returns the distinct summary ids.
Imports System.Data.SqlClient
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.Consulta

Namespace GLOBAL_.MonitorizacaoSumarios
Public Class LookupSumariosNaoLetivos

    ''' <summary>
    ''' Composite slot key to summary; the first row read for a key keeps it.
    ''' </summary>
    Private _hash As New Dictionary(Of String, SumarioSimples)

#Region "Init Inovar"
    ''' <summary>
    ''' The query always runs on BdItem.INOVAR whatever app is given. Only the origin filter depends
    ''' on app.
    ''' </summary>
    Public Sub New(dataInicio As Date, dataTermo As Date, app As AppItem, Optional idProfessor As Integer = 0)
        Dim serviceUtils = New UtilService()

        Dim sq = DB.Select(New String() {
                                       SumariosActividadesNaoLectiva.Pk_SumarioActividadeNaoLectivaColumn.QualifiedName & " Id",
                                       SumariosActividadesNaoLectiva.SemNumeracaoColumn.QualifiedName & " SemNumeracao",
                                       SumariosActividadesNaoLectiva.DescricaoSumarioColumn.QualifiedName & " Descricao",
                                       SumariosActividadesNaoLectiva.Fk_TurmaColumn.QualifiedName & " TurmaId",
                                       SumariosActividadesNaoLectiva.DataSumarioColumn.QualifiedName & " Dia",
                                       SumariosActividadesNaoLectiva.HoraInicioColumn.QualifiedName & " HoraInicio",
                                       SumariosActividadesNaoLectiva.HoraTermoColumn.QualifiedName & " HoraTermo",
                 SumariosActividadesNaoLectiva.Fk_ProfessorColumn.QualifiedName & " ProfessorId",
                 SumariosActividadesNaoLectiva.Fk_ActividadeNaoLectivaColumn.QualifiedName & " ActividadeNaoLectivaId",
                 SumariosActividadesNaoLectiva.Fk_ProfessorActividadeNaoLectiva_NewColumn.QualifiedName & " ProfessorActividadeNaoLectivaId"
                 }).From(SumariosActividadesNaoLectiva.Schema).BuildSqlStatement()

        sq &= " WHERE " & serviceUtils.SQLIsBetweenParam(SumariosActividadesNaoLectiva.Columns.DataSumario, "dataInicio", "dataTermo")
        ' INOVAR accepts rows whose origin is 0 or its own value, and PROFISSIONAL accepts only
        ' its own. Any other app adds no origin condition, so every origin is returned.
        If app = AppItem.INOVAR Then
            sq &= " AND " & SumariosActividadesNaoLectiva.Columns.AplicacaoOrigem & " IN (0, " & app & ") "
        ElseIf app = AppItem.PROFISSIONAL Then
            sq &= " AND " & SumariosActividadesNaoLectiva.Columns.AplicacaoOrigem & " =  " & app
        End If

        ' A professor of 0 or less leaves the professor unfiltered. The parameter below is still
        ' passed either way.
        If idProfessor > 0 Then
            sq &= " AND " & SumariosActividadesNaoLectiva.Columns.Fk_Professor & " = @idProfessor"
        End If

        Dim r = SQL.Q(BdItem.INOVAR, sq, SQL.Parameter("dataInicio", dataInicio.Date), _
                                SQL.Parameter("dataTermo", dataTermo.Date), _
                                SQL.Parameter("idProfessor", idProfessor) _
                        )

        For Each dr As DataRow In r.Rows
            ' Named idProfessor2 because idProfessor is the constructor's filter argument. Missing
            ' columns fall back to 0 or Date.MinValue.
            Dim idProfessor2 = dr.Try("ProfessorId", 0) ' Não devia ser 0 .. é proteção
            Dim dia = dr.Try(Of Date)("Dia", Date.MinValue)
            Dim horaInicio As String = dr.Try("HoraInicio")
            Dim horaTermo As String = dr.Try("HoraTermo")
            Dim idTurma = dr.Try("TurmaId", 0)
            Dim idAtividadeNaoLetiva = dr.Try("ActividadeNaoLectivaId", 0)
            Dim _idProfessorActividadeNaoLectiva = dr.Try("ProfessorActividadeNaoLectivaId", 0)
            Dim sm = New SumarioSimples(dr)

            Dim key = GetKey(idProfessor2, dia, horaInicio, horaTermo, idTurma, idAtividadeNaoLetiva, _idProfessorActividadeNaoLectiva)
            ' Later rows with the same key are ignored rather than overwriting it.
            If Not _hash.ContainsKey(key) Then _hash.Add(key, sm)

            ' The professor-agnostic entry holds the first row read for the slot. It is skipped
            ' when the row's professor is already 0.
            Dim key2 = GetKey(0, dia, horaInicio, horaTermo, idTurma, idAtividadeNaoLetiva, _idProfessorActividadeNaoLectiva)
            If Not _hash.ContainsKey(key2) Then _hash.Add(key2, sm)
        Next
    End Sub
#End Region


    ''' <summary>
    ''' For example, professor 5, class 3, activity 9, link 0 and times "10:00" to "11:00" give
    ''' "5#&lt;day&gt;#10:00#11:00#3#9#0". Every part must match exactly, including time text.
    ''' </summary>
    Private Function GetKey(idProfessor As Integer, dia As Date, horaInicio As String, horaTermo As String, idTurma As Integer, idAtividadeNaoLetiva As Integer, idProfessorActividadeNaoLectiva As Integer) As String
        Return String.Join("#", idProfessor, dia.ToSqlDate(), horaInicio, horaTermo, idTurma, idAtividadeNaoLetiva, idProfessorActividadeNaoLectiva)
    End Function

    Public Function TemSumario(idProfessor As Integer, dia As Date, horaInicio As String, horaTermo As String, idTurma As Integer, idAtividadeNaoLetiva As Integer, idProfessorActividadeNaoLectiva As Integer) As Boolean
        Dim key As String = GetKey(idProfessor, dia, horaInicio, horaTermo, idTurma, idAtividadeNaoLetiva, idProfessorActividadeNaoLectiva)
        Return _hash.ContainsKey(key)

    End Function
    ''' <summary>
    ''' Delegates with professor 0 to reach the professor-agnostic entries.
    ''' </summary>
    Public Function TemSumario(dia As Date, horaInicio As String, horaTermo As String, idTurma As Integer, idAtividadeNaoLetiva As Integer, idProfessorActividadeNaoLectiva As Integer) As Boolean
        Return TemSumario(0, dia, horaInicio, horaTermo, idTurma, idAtividadeNaoLetiva, idProfessorActividadeNaoLectiva)

    End Function
    Public Function GetSumario(idProfessor As Integer, dia As Date, horaInicio As String, horaTermo As String, idTurma As Integer, idAtividadeNaoLetiva As Integer, idProfessorActividadeNaoLectiva As Integer) As SumarioSimples
        Dim key As String = GetKey(idProfessor, dia, horaInicio, horaTermo, idTurma, idAtividadeNaoLetiva, idProfessorActividadeNaoLectiva)
        ' Returns Nothing when no summary is stored under the key.
        Return _hash.Try(key, Nothing)
    End Function


    ''' <summary>
    ''' A summary stored under both keys appears twice in Values, so Distinct keeps each id once.
    ''' </summary>
    Public Function GetIds() As List(Of Integer)
        Return _hash.Values.Select(Function(x) x.Id).Distinct().ToList()
    End Function

End Class
End Namespace
