Imports InovarDal

Namespace EnsinoBasico
    ''' <summary>
    ''' The lesson slots (TempoLectivoTurma) of one or more classes, read once, to name the slots a lesson takes.
    ''' </summary>
    Public Class TempoLectivoService

        Private ReadOnly _tempos As New Dictionary(Of Integer, List(Of DALENSINOBASICO.TempoLectivoTurma))

        Public Sub New(pkTurma As Integer)
            Me.New({pkTurma})
        End Sub

        Public Sub New(pksTurmas As IEnumerable(Of Integer))
            Dim ids = If(pksTurmas, Enumerable.Empty(Of Integer)()).Distinct().ToList()
            If ids.Count = 0 Then Return
            Dim col = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.TempoLectivoTurma.Schema) _
                      .Where(DALENSINOBASICO.TempoLectivoTurma.Columns.Fk_Turma).In(ids) _
                      .ExecuteAsCollection(Of DALENSINOBASICO.TempoLectivoTurmaCollection)()
            For Each t In col
                If Not _tempos.ContainsKey(t.Fk_Turma) Then _tempos(t.Fk_Turma) = New List(Of DALENSINOBASICO.TempoLectivoTurma)
                _tempos(t.Fk_Turma).Add(t)
            Next
        End Sub

        ''' <summary>
        ''' The numbers of the class's slots that lie within the lesson from horaInicio to horaTermo ("3" or "3, 4");
        ''' "horaInicio - horaTermo" when none does (or a time is no time).
        ''' </summary>
        Public Function DaTempo(pkTurma As Integer, horaInicio As String, horaTermo As String) As String
            Return DaTempo(If(_tempos.ContainsKey(pkTurma), _tempos(pkTurma).Select(Function(t) Tuple.Create(t.Tempo, t.HoraInicio, t.HoraTermo)), Nothing), horaInicio, horaTermo)
        End Function

        ''' <summary>
        ''' The numbers of the slots (number, start, end) that lie within the lesson, in order.
        ''' </summary>
        Public Shared Function DaTempo(tempos As IEnumerable(Of Tuple(Of Integer, String, String)), horaInicio As String, horaTermo As String) As String
            Dim sem = horaInicio & " - " & horaTermo
            Dim ini, fim As TimeSpan
            If Not TimeSpan.TryParse(If(horaInicio, ""), ini) OrElse Not TimeSpan.TryParse(If(horaTermo, ""), fim) Then Return sem
            Dim dentro As New List(Of Integer)
            For Each t In If(tempos, Enumerable.Empty(Of Tuple(Of Integer, String, String))()).OrderBy(Function(x) x.Item1)
                Dim tIni, tFim As TimeSpan
                If TimeSpan.TryParse(If(t.Item2, ""), tIni) AndAlso TimeSpan.TryParse(If(t.Item3, ""), tFim) AndAlso tIni >= ini AndAlso tFim <= fim Then dentro.Add(t.Item1)
            Next
            Return If(dentro.Count = 0, sem, String.Join(", ", dentro))
        End Function

    End Class
End Namespace
