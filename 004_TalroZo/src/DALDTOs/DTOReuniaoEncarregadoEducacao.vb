Imports MilaLia.Core.Shared

Namespace DALDTOs

    ''' <summary>A meeting of a class with the students' guardians, with what its minutes (EB199) print.</summary>
    Public Class DTOReuniaoEncarregadoEducacao
        Public Property PK_ReuniaoEncarregadoDeEducacao As Integer
        Public Property Data As Date
        Public Property FK_Turma As Integer
        Public Property FK_Sala As Integer
        Public Property NumAta As Integer
        Public Property TextoAta As String
        Public Property Aplicacao As AppItem
        Public Property Ficheiros As New List(Of DTOReuniaoEncEdcFicheiro)
    End Class

    ''' <summary>An attachment of a meeting's minutes: its number and description.</summary>
    Public Class DTOReuniaoEncEdcFicheiro
        Public Property Num As Integer
        Public Property Descricao As String
    End Class

    ''' <summary>An item of a meeting's agenda (ReuniaoEncarregadoEducacaoOrdemTrabalho).</summary>
    Public Class DTOReuniaoEncEdcOrdemTrabalho
        Public Property PK_ReuniaoEncEdcOrdemTrabalho As Integer
        Public Property FK_ReuniaoEncarregadoEducacao As Integer
        Public Property OrdemTrabalho As String
    End Class

End Namespace
