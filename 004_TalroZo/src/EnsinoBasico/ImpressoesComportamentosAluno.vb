Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared

Namespace EnsinoBasico

    ''' <summary>The behaviour records of the students of classes as the EB113 prints list them (ComportamentoAlunoService's records).</summary>
    Public Class ImpressoesComportamentosAluno

        ''' <summary>One behaviour record of a student as printed.</summary>
        Public Class LinhaComportamento
            Public Property Data As String
            Public Property TurmaAno As String
            Public Property Turma As String
            Public Property NumProcesso As String
            Public Property Aluno As String
            Public Property Docente As String
            Public Property TextoComportamento As String
            Public Property Grau As String
            Public Property LegendaGraus As String
        End Class

        ''' <summary>The printed records of the classes.</summary>
        Public Class PautaComportamentos
            Public Property Comportamentos As New List(Of LinhaComportamento)
        End Class

        ''' <summary>
        ''' The records of the classes of the school year between the dates (of the grades given, all with an empty
        ''' list), newest first, as ImprimirMapa113 lists them; the texts only with comComportamentos. Each line
        ''' carries the legend of the grades listed ("grade - description; ...").
        ''' </summary>
        Public Function ImprimirComportamentoAluno_EB113(pksTurmas As List(Of Integer), dataInicio As Date, dataTermo As Date, anoLetivo As Integer, comComportamentos As Boolean, graus As List(Of Integer), app As AppItem) As PautaComportamentos
            Dim lista = (New GLOBAL_.ComportamentoAlunoService).GetComportamentosAluno(app, pksTurmas, dataInicio, dataTermo, If(graus IsNot Nothing AndAlso graus.Count > 0, graus, Nothing)).
                Where(Function(x) anoLetivo <= 0 OrElse x.AnoLetivo = 0 OrElse x.AnoLetivo = anoLetivo).
                OrderByDescending(Function(x) x.Data).ToList()
            Dim legenda = String.Join("; ", lista.Where(Function(x) Not String.IsNullOrWhiteSpace(x.Grau_Descricao)).
                                              Select(Function(x) x.Grau & " - " & x.Grau_Descricao).Distinct().OrderBy(Function(x) x))
            Dim res As New PautaComportamentos
            For Each item In lista
                res.Comportamentos.Add(New LinhaComportamento With {
                    .Data = item.Data.To_ddmmyyyy_ZeroPadded,
                    .TurmaAno = Replace(If(item.TurmaAno, ""), " ano", ""),
                    .Turma = item.Turma,
                    .NumProcesso = item.AlunoProcesso.ToString(),
                    .Aluno = item.AlunoNome,
                    .Docente = item.ProfessorNome,
                    .TextoComportamento = If(comComportamentos, item.Comportamento, ""),
                    .Grau = item.Grau.ToString(),
                    .LegendaGraus = legenda})
            Next
            Return res
        End Function

    End Class
End Namespace
