Partial Public Class EBBM00

    Partial Public Class Formula
        ''' <summary>The guardian's framing options the form lists (its legend: id and description).</summary>
        Public Property Enquadramentos As List(Of Relatorios.Profissional.SubLegenda.Legenda) = New List(Of Relatorios.Profissional.SubLegenda.Legenda)
    End Class

    ''' <summary>
    ''' The questionnaire's questions the caller put in each part of the form, in the order added.
    ''' </summary>
    Public ReadOnly Property Questionarios As New Dictionary(Of Formula.ReportEnum, List(Of SubQuestionarios_Perguntas.Formula))

    ''' <summary>The parts whose questions start on a page of their own.</summary>
    Public ReadOnly Property PartesEmPaginaSeparada As New HashSet(Of Formula.ReportEnum)

    ''' <summary>Adds questions to a part of the form (after those it has).</summary>
    Public Sub AddQuestionario(parte As Formula.ReportEnum, perguntas As IEnumerable(Of SubQuestionarios_Perguntas.Formula), paginaSeparada As Boolean)
        If Not Questionarios.ContainsKey(parte) Then Questionarios(parte) = New List(Of SubQuestionarios_Perguntas.Formula)
        Questionarios(parte).AddRange(perguntas)
        If paginaSeparada Then PartesEmPaginaSeparada.Add(parte)
    End Sub

End Class
