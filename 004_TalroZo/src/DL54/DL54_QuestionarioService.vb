Imports InovarDal.QuestionariosCommonObjects

Namespace DL54

    ''' <summary>
    ''' The questionnaires (RTP, PEI, PIT) of a DL 54 process as they are printed: the default form of the process's
    ''' school year (DefaultQuestionarioRTP/PEI/PIT), the RTP's measure sections holding one question per measure
    ''' of the process (ids by DefaultQuestionarioRTP.GetIDPerguntaMedida, as its answers are keyed).
    ''' </summary>
    Public Class DL54_QuestionarioService

        Private Shared Function AnoLetivo(processo As DL54_ProcessoCompleto) As Integer
            Return If(processo Is Nothing OrElse processo.Sinalizacao Is Nothing, 0, processo.Sinalizacao.AnoLetivo)
        End Function

        ''' <summary>The RTP form, its selective (category 2) and additional (category 3) measure sections listing the process's proposed or decided measures, in their order.</summary>
        Public Shared Function GetQuestionarioRTP(processo As DL54_ProcessoCompleto) As QQuestionario
            Dim q = DefaultQuestionarioRTP.GetQuestionario(AnoLetivo(processo))
            Dim medidas = If(processo Is Nothing OrElse processo.Medidas Is Nothing, New List(Of DL54_ProcessoMedidas), processo.Medidas).
                Where(Function(m) m.Proposta OrElse m.Decidida).OrderBy(Function(m) m.Ordem).ToList()
            For Each s In q.Seccoes
                Dim categoria As Integer = If(s.ID = DefaultQuestionarioRTP.SeccaoMedidasSeletivas.ID, DL54_Medida_Categoria.Seletivas.Id,
                                           If(s.ID = DefaultQuestionarioRTP.SeccaoMedidasAdicionais.ID, DL54_Medida_Categoria.Adicionais.Id, 0))
                If categoria = 0 Then Continue For
                Dim ordem = 1
                For Each m In medidas.Where(Function(x) x.IdCategoria = categoria)
                    s.AddPergunta(DefaultQuestionarioRTP.GetIDPerguntaMedida(m.IdMedida), ordem, m.Descricao)
                    ordem += 1
                Next
            Next
            Return q
        End Function

        ''' <summary>The PEI form of the process's school year.</summary>
        Public Shared Function GetQuestionarioPEI(processo As DL54_ProcessoCompleto) As QQuestionario
            Return DefaultQuestionarioPEI.GetQuestionario(AnoLetivo(processo))
        End Function

        ''' <summary>
        ''' The PIT form of the process's school year; without comEstagios its internships section (filled from the
        ''' process's internships, not from answers) is left out.
        ''' </summary>
        Public Shared Function GetQuestionarioPIT(processo As DL54_ProcessoCompleto, comEstagios As Boolean) As QQuestionario
            Dim q = DefaultQuestionarioPIT.GetQuestionario(AnoLetivo(processo))
            ' every caller passes True (EB209f prints the internships)
            If Not comEstagios Then q.Seccoes.RemoveAll(Function(s) s.ID = DefaultQuestionarioPIT.SeccaoEstagios.ID)
            Return q
        End Function

    End Class
End Namespace
