Imports ServiceStack.DataAnnotations

Namespace IdentOrmModel

    ''' <summary>A link (or a LusoInfo resource) attached to a lesson summary.</summary>
    Public Class SumarioRecursoLink
        Inherits OrmBase

        Public Property IdSumario As Integer
        Public Property SumarioAulasConjuntas As String
        Public Property TipoSumario As Integer
        Public Property App As Integer
        Public Property Descricao As String
        Public Property IsLusoInfo As Boolean
        Public Property Link As String
        Public Property Data As Date
        Public Property Origem As String
        Public Property ThumbnailBase64 As String
    End Class

    ''' <summary>An addendum to a lesson summary of an application (Aplicacao).</summary>
    <[Alias]("S_SumarioAdenda")>
    Public Class SumarioAdenda
        Inherits OrmBase

        Public Property IdSumario As Integer
        Public Property Aplicacao As Integer
        Public Property Tipo As Integer
        Public Property Texto As String
    End Class

    ''' <summary>When a student read an addendum.</summary>
    <[Alias]("S_SumarioAdendaConsulta")>
    Public Class SumarioAdendaConsulta
        Inherits OrmBase

        Public Property IdSumarioAdenda As Integer
        Public Property IdAluno As Integer
        Public Property DataConsulta As Date?
        Public Property Extra As Boolean
    End Class

End Namespace
