Imports InovarDal.QuestionariosCommonObjects

Namespace MatriculaQuestionarios

    ''' <summary>
    ''' The default questionnaire of the enrolment's extra data, which each level's default questionnaire
    ''' (DefaultQuestionario2Ciclo, 3Ciclo, Secundario, Professional) builds for its level. Built as DL54's
    ''' DefaultQuestionarioPEI builds its form: fixed ids, so every year's copy carries the same questionnaire,
    ''' section and question ids.
    ''' </summary>
    Public MustInherit Class DefaultQuestionarioBase

        ' The questionnaire's id of each level: the UIDDEFAULT each level's class holds.
        Private Shared ReadOnly IdsPorNivel As New Dictionary(Of EnsinoBasico.NivelEnsino, String) From {
            {EnsinoBasico.NivelEnsino.SegCiclo, "375A5EF9-9972-42FD-9475-D40166E1F2F6"},
            {EnsinoBasico.NivelEnsino.TerCiclo, "83C92178-ED4E-42EF-B740-D944870C3694"},
            {EnsinoBasico.NivelEnsino.Secundario, "44824412-3412-444D-A4B0-84DC2B7EBA2F"},
            {EnsinoBasico.NivelEnsino.Profissional, "0D34D9D8-0E63-4C6D-9D6D-C032AE90D258"}}

        ''' <summary>
        ''' The level's questionnaire with its default sections. ordem and ativo as DL54's GetOnlyQuestionario takes them
        ''' (every level passes 0 and True). A level with no questionnaire of its own gets an id of its level's number.
        ''' </summary>
        Protected Shared Function GetQuestionarioComSeccoesDefault(nivelEnsino As EnsinoBasico.NivelEnsino, anoLectivo As Integer,
                                                                   ordem As Integer, ativo As Boolean) As MatriculaDadosExtraQuestionario
            Dim id As String = Nothing
            If Not IdsPorNivel.TryGetValue(nivelEnsino, id) Then id = "DADOSEXTRA-" & CInt(nivelEnsino)
            Dim q As New MatriculaDadosExtraQuestionario With {.ID = id, .Titulo = "Dados extra da matrícula", .Ordem = ordem, .Ativo = ativo,
                                                               .AnoLetivo = anoLectivo, .NivelEnsino = nivelEnsino, .DataCriacao = Now}
            q.Seccoes.Add(SeccaoEncarregadoEducacao.GetSeccao(1))
            Return q
        End Function

        ''' <summary>The guardian's home and work addresses and postal codes.</summary>
        Public Class SeccaoEncarregadoEducacao
            Public Shared ID As String = "46AE69CB-CA8B-466E-B97E-966162D32F41"

            Public Shared Function GetSeccao(ordem As Integer) As QSeccao
                Dim s As New QSeccao With {.Ordem = ordem, .Nome = "Encarregado de Educação", .ID = ID}
                For Each p In {DefaultPerguntas.PerguntaEEMorada, DefaultPerguntas.PerguntaEECodPostal,
                               DefaultPerguntas.PerguntaEEMoradaTrabalho, DefaultPerguntas.PerguntaEECodPostalTrabalho}
                    s.AddPergunta(p.ID, p.Ordem, p.Texto)
                Next
                Return s
            End Function
        End Class

    End Class

    ''' <summary>The default questions whose answers the services read by id.</summary>
    Public Class DefaultPerguntas
        Public Shared ReadOnly Property PerguntaEEMorada As QPergunta
            Get
                Return New QPergunta("CEE0AE1A-5024-42D6-8124-6721AA93BE2D", 1, "Morada", DefaultQuestionarioBase.SeccaoEncarregadoEducacao.ID)
            End Get
        End Property
        Public Shared ReadOnly Property PerguntaEECodPostal As QPergunta
            Get
                Return New QPergunta("09CE7B7B-CB59-489C-ADB1-2002A6BEC955", 2, "Código postal", DefaultQuestionarioBase.SeccaoEncarregadoEducacao.ID)
            End Get
        End Property
        Public Shared ReadOnly Property PerguntaEEMoradaTrabalho As QPergunta
            Get
                Return New QPergunta("8521A9B8-64D0-4DF0-8767-F5FDED4BFF5F", 3, "Morada do local de trabalho", DefaultQuestionarioBase.SeccaoEncarregadoEducacao.ID)
            End Get
        End Property
        Public Shared ReadOnly Property PerguntaEECodPostalTrabalho As QPergunta
            Get
                Return New QPergunta("1FA09B33-55D0-401D-ABFD-4D0C6DB51C3B", 4, "Código postal do local de trabalho", DefaultQuestionarioBase.SeccaoEncarregadoEducacao.ID)
            End Get
        End Property
    End Class

End Namespace
