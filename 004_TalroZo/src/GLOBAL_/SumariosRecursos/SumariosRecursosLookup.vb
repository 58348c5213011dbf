' Loads the resources of a batch of summaries in one call to
' SumariosRecursosService.GetRecursosSumarios and indexes them for repeated lookups. Every
' constructor reduces its input to a list of summary ids and a list of joint-lesson keys. Init
' then fetches the rows and groups them by id and by key. GetRecursos checks the key index first,
' falls back to the id index, and otherwise returns an empty list; HasRecursos is built on it.
Option Strict On
Option Infer On

Imports i9.Services
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Shared

Namespace GLOBAL_.SumariosRecursos
Public Class SumariosRecursosLookup

    ''' <summary>
    ''' Both dictionaries are filled once in Init. A row with both a positive IdSumario and a
    ''' non-blank IdAulasConjuntas is placed in both.
    ''' </summary>
    Private _byId As Dictionary(Of Integer, List(Of SumarioRecurso))
    Private _byKey As Dictionary(Of String, List(Of SumarioRecurso))

    ' Inicialização a partir de listas já conhecidas
    Public Sub New(idsSumario As List(Of Integer),
                   keysAulasConjuntas As List(Of String),
                   tipoSumario As TipoSumarioEnum,
                   appItem As AppItem)
        Init(idsSumario, keysAulasConjuntas, tipoSumario, appItem)
    End Sub

    ' Conveniência: só ids
    Public Sub New(idsSumario As List(Of Integer),
                   tipoSumario As TipoSumarioEnum,
                   appItem As AppItem)
        Init(idsSumario, New List(Of String), tipoSumario, appItem)
    End Sub

    ' Conveniência: a partir de um DataTable com colunas de id/key
    Public Sub New(rows As DataTable,
                   idSumarioColumn As String,
                   keyAulasConjuntasColumn As String,
                   tipoSumario As TipoSumarioEnum,
                   appItem As AppItem)

        Dim ids As New HashSet(Of Integer)
        Dim keys As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        ' A row with a non-blank key contributes only its key, never its id. Rows with neither a
        ' key nor an id above 0 are dropped. The sets remove duplicates, and keys are compared
        ' regardless of case.
        For Each r As DataRow In rows.Rows
            Dim key = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(r, keyAulasConjuntasColumn, "")
            If Not String.IsNullOrWhiteSpace(key) Then
                keys.Add(key)
            Else
                Dim id = MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(r, idSumarioColumn, 0)
                If id > 0 Then ids.Add(id)
            End If
        Next

        Init(ids.ToList(), keys.ToList(), tipoSumario, appItem)
    End Sub

    ' Conveniência: a partir da lista de DTOSumarios
    Public Sub New(sumarios As IEnumerable(Of DTOSumarios),
                   tipoSumario As TipoSumarioEnum,
                   appItem As AppItem)

        Dim ids As New HashSet(Of Integer)
        Dim keys As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        ' Same rule as the DataTable constructor: a non-blank SumarioAulasConjuntas takes
        ' precedence over PK_ProfessorSumario, which counts only when above 0.
        For Each s In sumarios
            If Not String.IsNullOrWhiteSpace(s.SumarioAulasConjuntas) Then
                keys.Add(s.SumarioAulasConjuntas)
            ElseIf s.PK_ProfessorSumario > 0 Then
                ids.Add(s.PK_ProfessorSumario)
            End If
        Next

        Init(ids.ToList(), keys.ToList(), tipoSumario, appItem)
    End Sub

    Private Sub Init(idsSumario As List(Of Integer),
                     keysAulasConjuntas As List(Of String),
                     tipoSumario As TipoSumarioEnum,
                     appItem As AppItem)

        Dim rows = SumariosRecursosService.GetRecursosSumarios(
        appItem,
        tipoSumario,
        idsSumario,
        keysAulasConjuntas
    )

        _byId = rows _
        .Where(Function(r) r.IdSumario > 0) _
        .GroupBy(Function(r) r.IdSumario) _
        .ToDictionary(Function(g) g.Key, Function(g) g.ToList())

        ' The dictionary uses a case-insensitive comparer, so lookups for "abc" and "ABC" reach
        ' the same entry.
        _byKey = rows _
        .Where(Function(r) Not String.IsNullOrWhiteSpace(r.IdAulasConjuntas)) _
        .GroupBy(Function(r) r.IdAulasConjuntas) _
        .ToDictionary(Function(g) g.Key,
                      Function(g) g.ToList(),
                      StringComparer.OrdinalIgnoreCase)
    End Sub

    ''' <summary>
    ''' Example: GetRecursos(12, "k1") returns the rows for key k1 if any were loaded, else those
    ''' for summary 12, else a new empty list. A found list is the one held in the index, so
    ''' changing it changes what later calls return.
    ''' </summary>
    Public Function GetRecursos(idSumario As Integer,
                            Optional keyAulasConjuntas As String = Nothing) As List(Of SumarioRecurso)

        If Not String.IsNullOrWhiteSpace(keyAulasConjuntas) Then
            Dim l As List(Of SumarioRecurso) = Nothing
            If _byKey.TryGetValue(keyAulasConjuntas, l) Then
                Return l
            End If
        End If

        Dim lg As List(Of SumarioRecurso) = Nothing
        If _byId.TryGetValue(idSumario, lg) Then
            Return lg
        End If

        Return New List(Of SumarioRecurso)
    End Function

    Public Function HasRecursos(idSumario As Integer,
                            Optional keyAulasConjuntas As String = Nothing) As Boolean
        ' When nothing is found, an empty list is allocated only to test Any.
        Return GetRecursos(idSumario, keyAulasConjuntas).Any()
    End Function


End Class


End Namespace
