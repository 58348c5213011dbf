' Carries one summary entry: start and end text, a description, the summary text, its type, a
' Faltas dictionary keyed by integer, and the discipline, class and shift keys.
Namespace DALDTOs
Public Class DTOSumarioGeral

    Public Property Inicio As String
    Public Property Fim As String
    Public Property Descricao As String
    Public Property Sumario As String
    Public Property TipoSumario As TipoSumario
    Public Property Faltas As Dictionary(Of Int32, String)

    ''' <summary>
    ''' Rebuilt on every read: entries sorted by ascending key become "key (value)" and are joined
    ''' with ", ". For example, {7: "b", 3: "a"} gives "3 (a), 7 (b)". An empty dictionary gives "",
    ''' and a Nothing Faltas throws.
    ''' </summary>
    Public ReadOnly Property FaltasDescricao As String
        Get
            Dim desc As List(Of String) = New List(Of String)

            For Each f In Faltas.OrderBy(Function(x) x.Key)
                desc.Add(f.Key & " (" & f.Value & ")")
            Next

            Return String.Join(", ", desc)
        End Get
    End Property

    Public Property PK_Disciplina As Integer
    Public Property PK_Turma As Integer
    Public Property PK_OfertaTurno As Integer
    Public Property Disciplina As String

    Public Sub New(inicio As String, fim As String, actividade As String, sumario As String, tipo As TipoSumario, faltas As Dictionary(Of Int32, String),
                   pkDisciplina As Integer, pkTurma As Integer, pkOfertaTurno As Integer, disciplina As String)
        Me.Inicio = inicio
        Me.Fim = fim
        ' In VB a Nothing string compares equal to "", so a missing or empty actividade falls back
        ' to the disciplina text.
        Me.Descricao = If(actividade = "", disciplina, actividade)
        Me.Sumario = sumario
        Me.TipoSumario = tipo
        Me.Faltas = faltas
        Me.PK_Disciplina = pkDisciplina
        Me.PK_Turma = pkTurma
        Me.PK_OfertaTurno = pkOfertaTurno
        Me.Disciplina = disciplina
    End Sub

End Class
End Namespace
