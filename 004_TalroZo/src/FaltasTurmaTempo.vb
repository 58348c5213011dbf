' Records the absences for one class on a given day and time slot. Absent pupils are kept as
' process number mapped to name. The map can be turned into a two-column table for binding or
' display.
Imports System.Data

Public Class FaltasTurmaTempo
    Public Property Turma As Integer
    Public Property Dia As DateTime
    Public Property HoraInicio As String
    Public Property HoraTermo As String
    ''' <summary>
    ''' Created empty in the constructor, so callers can add entries straight away. Keys are unique,
    ''' so a pupil appears at most once.
    ''' </summary>
    Public Property ListaAlunosQueFaltaram As Dictionary(Of Integer, String)

    Public Sub New()
        ListaAlunosQueFaltaram = New Dictionary(Of Integer, String)
    End Sub

    ''' <summary>
    ''' Builds a fresh table on each call, with one row per map entry in the dictionary's
    ''' enumeration order. An empty map yields a table with columns and no rows.
    ''' </summary>
    Public Function AlunosToDataTable() As DataTable
        Dim temp As New DataTable

        temp.Columns.Add("NumProcesso", GetType(System.Int32))
        temp.Columns.Add("Nome", GetType(System.String))
        temp.AcceptChanges()

        For Each aluno As KeyValuePair(Of Integer, String) In ListaAlunosQueFaltaram
            temp.Rows.Add(aluno.Key, aluno.Value)
        Next

        Return temp
    End Function

End Class
