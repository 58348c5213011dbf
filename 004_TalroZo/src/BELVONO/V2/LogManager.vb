' Carries one log summary per AnoLetivo and Agrupamento between Inicio and Fim, as name lists and
' per-type totals; HasLogs says whether any entries were gathered.
Imports Newtonsoft.Json
Imports System.Web.Hosting
Namespace BELVONO.V2

Public Class LogManager

    Public Property AnoLetivo As Integer

    Public Property Agrupamento As String

    Public Property Inicio As Date

    Public Property Fim As Date

    ''' <summary>
    ''' Starts empty, so HasLogs can call Any without a null check unless a caller assigns Nothing.
    ''' </summary>
    Public Property Cursos As New List(Of String)

    Public Property Freguesias As New List(Of String)

    Public Property Escolas As New List(Of String)

    Public Property TotalAlunosPorTipoEnsino As New Dictionary(Of String, Integer)

    Public ReadOnly Property HasLogs As Boolean
        Get
            ' Only Cursos and Freguesias count here, so entries in just Escolas or
            ' TotalAlunosPorTipoEnsino still give False.
            Return Cursos.Any OrElse Freguesias.Any
        End Get
    End Property

End Class

End Namespace
