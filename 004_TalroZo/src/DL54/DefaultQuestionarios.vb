' Builds the default structure of three questionnaires, titled PEI, PIT and RTP, for the year
' passed in as anoLetivo. Each public GetQuestionario first calls its private GetOnlyQuestionario
' to get an empty header with a fixed ID, Tipo, order 0 and active flag. It then appends QSeccao
' objects in display order, either built inline with AddPergunta or through QSeccao builder
' helpers. Nested classes expose shared ID fields beside their GetSeccao or GetPergunta factories,
' so those section and question IDs can be referenced from outside without building the whole
' questionnaire. No state is kept between calls, and each call returns a new object graph.
Imports InovarDal
Imports InovarDal.QuestionariosCommonObjects

Namespace DL54

''' <summary>
''' Default PEI questionnaire with nine sections, ordered 1 to 9.
''' </summary>
Public Class DefaultQuestionarioPEI


    ''' <summary>
    ''' Returns a new PEI questionnaire with all its sections attached, ready for anoLetivo.
    ''' </summary>
    Public Shared Function GetQuestionario(ByVal anoLetivo As Integer) As DL54_Questionario

        ' Order 0 and active True are the only values any public caller of this class receives.
        Dim q = GetOnlyQuestionario(anoLetivo, 0, True)
        Dim s As QSeccao
        ' Section 1 is assembled by hand because it holds six questions, while the builder helpers
        ' used below each create a section with one question.
        s = New QSeccao() With {.Ordem = 1, .Nome = "Identificação e operacionalização das adaptações curriculares significativas", .ID = "0FDC0A48-7682-4B72-9D0F-6583660DDF8E"}

        s.AddPergunta("8948EF4F-7536-4772-A72B-1568173078D0", 1, "Disciplinas/módulos/UFCD")
        s.AddPergunta("BD3A6532-9333-4819-B481-ACEC1CAD00B2", 2, "Competências e aprendizagens a desenvolver (conhecimentos, capacidades e atitudes)")
        s.AddPergunta("E730E97E-079E-4E4B-BD72-6E075B37A7F2", 3, "Estratégias de ensino")
        s.AddPergunta("D499E620-E1A0-4A9C-BDCA-C6CC842DDBD9", 4, "Adaptações no processo de avaliação")
        s.AddPergunta("E2883C07-F7D0-4B5A-8378-EB1C6451F027", 5, "Contextos/ intervenientes")
        s.AddPergunta("45C2FA30-A19D-412A-AAEC-CED87DA12ACC", 6, "Carga horária semanal")

        ' Sections are added in the same order as their Ordem values, so list position and Ordem
        ' agree here.
        q.Seccoes.Add(s)
        ' The last two string arguments are the fixed section ID and question ID, and the empty
        ' string is an empty observation or hint text.
        q.Seccoes.Add(QSeccao.BuildSeccaoComPergunta(2, "Outras medidas de suporte à aprendizagem e à inclusão", "", "5DA15329-B750-4F2F-8AEA-5E46C91A59D4", "D7AAE843-ED52-40CC-9427-85B6168F50CA"))
        q.Seccoes.Add(QSeccao.BuildSeccaoComPergunta(3, "Competências transversais a serem desenvolvidas por todos os intervenientes", "", "5EBBF953-C4CB-4009-B9E8-6EE0BC33EE33", "6AA8D41A-8382-4AF5-ABF6-4B2D4A3326ED"))
        q.Seccoes.Add(QSeccao.BuildSeccaoComPergunta(4, "Critérios de avaliação e de progressão", "", "9CCF948B-B218-4512-91C0-9BFF29A4F1A8", "DD5F7D25-96ED-4013-8D66-E9E9D3927770"))
        ' Yes/no variant with an explanatory hint. The final False is passed the same way for
        ' every yes/no section in this file except the PIT one.
        q.Seccoes.Add(QSeccao.BuildSeccaoComPerguntaComSimNao(5, "Necessidade de produtos de apoio para o acesso e participação no currículo", "(Em caso afirmativo identificar os produtos necessários, o porquê dessa necessidade bem como contextos da sua utilização.)", "14255C23-B6F7-4AFB-9C50-23FA86EEB4C7", "D0E5FE99-A7CC-4C93-99AE-7F37A76E5ACE", False))

        ' The section definition comes from the nested factory so that its IDs stay in one place
        ' and can be read from outside.
        q.Seccoes.Add(SeccaoPIT.GetSeccao(6))
        q.Seccoes.Add(QSeccao.BuildSeccaoComPerguntaComSimNao(7, "Plano Individual de Intervenção Precoce", "(Em caso afirmativo, indicar de que forma é garantida a coerência, articulação e comunicação com o PEI)", "761B6DDC-B213-4A89-9327-E8EFC26B6FAB", "F92A701F-C432-4A30-B75A-F92E77490A6C", False))

        ' Section 8 comes from a nested factory like section 6, but it is built with the ordinary
        ' yes/no builder rather than the read-only one.
        q.Seccoes.Add(SeccaoPlanoSaudeInvidual.GetSeccao(8))

        q.Seccoes.Add(QSeccao.BuildSeccaoComPergunta(9, "Estratégias para o processo de transição entre ciclos de educação e ensino", "", "912DB544-5031-4641-97B9-E90FD5D011D0", "98D1BCF4-C38B-424B-9C20-EB4DAE6A48D7"))

        Return q
    End Function

    ''' <summary>
    ''' Creates the PEI header only, with Tipo 2 and no sections.
    ''' </summary>
    Private Shared Function GetOnlyQuestionario(ByVal anoLetivo As Integer, ByVal ordem As Integer, ByVal ativo As Boolean) As DL54_Questionario
        ' The questionnaire ID is constant, so every PEI built for any year carries the same ID.
        Dim q = New DL54_Questionario() With {.ID = "AB565ECC-9BEB-441E-9A39-B37847F019D4", .Tipo = 2, .Ordem = ordem}
        q.Titulo = "PEI"
        q.Ativo = ativo
        q.AnoLetivo = anoLetivo
        Return q
    End Function

    ''' <summary>
    ''' Section on the individual transition plan. Its shared ID and IDperguntaSimNao identify the
    ''' section and its yes/no question.
    ''' </summary>
    Public Class SeccaoPIT
        Public Shared Function GetSeccao(ByVal ordem As Integer) As QSeccao
            Dim nome As String = "Plano Individual de Transição"
            ' Only this section uses the read-only yes/no builder, and it passes True where the
            ' other yes/no sections pass False.
            Return QSeccao.BuildSeccaoComPerguntaComSimNaoReadonly(ordem, nome, SeccaoPIT.ID, SeccaoPIT.IDperguntaSimNao, True)
        End Function
        ''' <summary>
        ''' Public shared fields, readable without an instance, that hold the section ID passed to
        ''' the builder above.
        ''' </summary>
        Public Shared ID As String = "C932C1C6-7C9A-4EA4-9F9C-D7CEF32F99B4"
        Public Shared IDperguntaSimNao As String = "BD8AB82E-B9CB-4BB3-890B-D4EAEDD060BF"
    End Class


    ''' <summary>
    ''' Section on the individual health plan, with its own shared section and yes/no question IDs.
    ''' </summary>
    Public Class SeccaoPlanoSaudeInvidual
        Public Shared Function GetSeccao(ByVal ordem As Integer) As QSeccao
            Dim nome As String = "Plano de Saúde individual"
            Return QSeccao.BuildSeccaoComPerguntaComSimNao(ordem, nome, "(Em caso afirmativo, indicar de que forma é garantida a coerência, articulação e comunicação com o PEI)", SeccaoPlanoSaudeInvidual.ID, SeccaoPlanoSaudeInvidual.IDperguntaSimNao, False)

        End Function
        Public Shared ID As String = "E6E620CB-01E2-4DF6-AB15-ADA74F3131D0"
        Public Shared IDperguntaSimNao As String = "9CE2ED3A-9569-4ADC-9845-96497485B995"
    End Class


End Class

''' <summary>
''' Default PIT questionnaire. Its sections are ordered 1 to 6 and then 50 and 51.
''' </summary>
Public Class DefaultQuestionarioPIT

    ''' <summary>
    ''' Returns a new PIT questionnaire for anoLetivo with its eight sections attached.
    ''' </summary>
    Public Shared Function GetQuestionario(ByVal anoLetivo As Integer) As DL54_Questionario

        ' The header is built the same way as in the PEI class but has its own ID and Tipo.
        Dim q = GetOnlyQuestionario(anoLetivo, 0, True)
        q.Seccoes.Add(QSeccao.BuildSeccaoComPergunta(1, "Aspirações, interesses, expetativas e potencialidades", "", "522A2B49-7676-4D48-8B49-085FCFDBBD2F", "BF41B3CD-6680-45C2-89AD-E04762A4FD23"))
        q.Seccoes.Add(QSeccao.BuildSeccaoComPergunta(2, "Aspirações, interesses e expetativas quanto à vida pós-escolar", "", "902EDF3A-5850-4A88-86BD-D7128232268B", "8BA12286-5CCB-47C4-81AF-1F9E483A759A"))
        q.Seccoes.Add(QSeccao.BuildSeccaoComPergunta(3, "Tomada de decisão", "", "8EED3F3A-E83D-405D-A612-576C014E73F4", "AA9F250D-D848-4534-B53F-B47FADA0B5D2"))
        q.Seccoes.Add(QSeccao.BuildSeccaoComPergunta(4, "Etapas e ações a desenvolver", "", "8E378FBA-B454-4DCB-93BB-947B1C5EECC3", "1C005428-DB96-4D26-B582-25EAE9CE26F8"))
        ' Section 5 is assembled by hand because it holds four questions.
        Dim s As QSeccao
        s = New QSeccao() With {.Ordem = 5, .Nome = "Competências a adquirir", .ID = "A42240BE-F14B-4EA7-88B2-64B3015CDD19"}
        s.AddPergunta("CA15C833-91DE-4FD9-8C99-F8944342B50C", 1, "Académicas")
        s.AddPergunta("F6AA56E2-0021-49CA-9BC6-45E4124A24BB", 2, "Pessoais")
        s.AddPergunta("68BA1838-306F-44CA-A765-DDA63F46AC47", 3, "Sociais")
        s.AddPergunta("AAF283F8-BE73-4F64-8706-0B1B97F69C32", 4, "Laborais/Ocupacionais")
        q.Seccoes.Add(s)
        ' Returns a section that has only an ID, an empty name and an order, with no questions
        ' added.
        q.Seccoes.Add(SeccaoEstagios.GetSeccao(6))
        ' The orders jump from 6 to 50, so any sort by Ordem keeps these two sections last.
        q.Seccoes.Add(QSeccao.BuildSeccaoComPergunta(50, "Monitorização e avaliação do PIT", "", "A25EA5E2-062A-4476-B372-1F4811DFA73E", "91DE0EC2-ECE8-42BC-B52D-7903E77550DA"))
        q.Seccoes.Add(QSeccao.BuildSeccaoComPergunta(51, "Observações", "", "F9C88A11-5F9B-429D-B50F-262DFFCC88D5", "336A7DE4-AB9D-4231-A246-0061BC3A5C25"))


        Return q
    End Function
    ''' <summary>
    ''' Creates the PIT header only, with Tipo 3 and no sections.
    ''' </summary>
    Private Shared Function GetOnlyQuestionario(ByVal anoLetivo As Integer, ByVal ordem As Integer, ByVal ativo As Boolean) As DL54_Questionario
        Dim q = New DL54_Questionario() With {.ID = "D7EEF675-8C89-439E-AFF4-D287A1A42B30", .Tipo = 3, .Ordem = ordem}
        q.Titulo = "PIT"
        q.Ativo = ativo
        q.AnoLetivo = anoLetivo
        Return q
    End Function

    ''' <summary>
    ''' Factory for the section ordered 6 in PIT. Its shared ID is the only thing that identifies
    ''' it.
    ''' </summary>
    Public Class SeccaoEstagios
        Public Shared Function GetSeccao(ByVal ordem As Integer) As QSeccao
            Dim ss As New QSeccao
            ss.ID = SeccaoEstagios.ID
            ' The name is left as an empty string, unlike the other sections in this file.
            ss.Nome = ""
            ss.Ordem = ordem
            Return ss
        End Function
        Public Shared ID As String = "307C7D7B-D0EA-43A9-B930-7CF902D6B9E3"

    End Class

End Class



''' <summary>
''' Default RTP questionnaire with fifteen sections, ordered 1 to 15, built partly inline and partly
''' through nested factories.
''' </summary>
Public Class DefaultQuestionarioRTP

    ''' <summary>
    ''' Returns a new RTP questionnaire for anoLetivo.
    ''' </summary>
    Public Shared Function GetQuestionario(ByVal anoLetivo As Integer) As DL54_Questionario


        Dim q = GetOnlyQuestionario(anoLetivo, 0, True)


        ' Sections 1 and 2 hold one question each and no hint text.
        q.Seccoes.Add(QSeccao.BuildSeccaoComPergunta(1, "Situação atual e antecedentes escolares relevantes", "", "02219C96-2203-4E2A-A2FA-898F27D3FD44", "AF3DB167-6722-4F8F-B24A-586A8E6F473D"))
        q.Seccoes.Add(QSeccao.BuildSeccaoComPergunta(2, "Potencialidades, expetativas e necessidades na perspetiva do aluno e família", "", "2F452D45-F2E4-4CE1-9D46-F2FF866EBA00", "92A74A46-9A93-4CF4-8D8A-96D5F7EB016F"))
        ' s holds section 3, s3 holds section 12 and s2 holds section 14.
        Dim s, s2, s3 As QSeccao
        s = New QSeccao() With {.Ordem = 3, .Nome = "Fatores que, de forma significativa, afetam o progresso e o desenvolvimento do aluno", .ID = "71D0BC86-8152-4C6B-8A91-7AD2952A3882"}

        s.AddPergunta("4BD38782-9F0A-4702-A9E6-0C09C7970EA7", 1, "Fatores da escola que podem facilitar")
        s.AddPergunta("FC7DC16C-8175-4F86-95D4-0C1309E1A4BC", 2, "Fatores da escola que podem dificultar")
        s.AddPergunta("B93CB105-7150-4A4D-BE8F-8183F9080BD7", 3, "Fatores do contexto familiar que podem facilitar")
        s.AddPergunta("A8376653-EF56-4ACA-8B46-F94A73CFB24D", 4, "Fatores do contexto familiar que podem dificultar")
        s.AddPergunta("55EA8349-1CA2-425D-A62E-FC5E4D7DA561", 5, "Fatores individuais que podem facilitar")
        s.AddPergunta("7755896B-573D-4691-857A-493831F19ED6", 6, "Fatores individuais que podem dificultar")
        q.Seccoes.Add(s)
        ' Sections 4 to 8 come from nested factories, so their IDs are exposed as shared fields.
        q.Seccoes.Add(SeccaoMedidasSeletivas.GetSeccao(4))
        q.Seccoes.Add(SeccaoInsuficienciaMedidas.GetSeccao(5))
        q.Seccoes.Add(SeccaoMedidasAdicionais.GetSeccao(6))
        q.Seccoes.Add(SeccaoCriteriosProgressao.GetSeccao(7))
        q.Seccoes.Add(SeccaoMobilizacaoMedidas.GetSeccao(8))
        q.Seccoes.Add(QSeccao.BuildSeccaoComPergunta(9, "Áreas curriculares específicas", "", "05F2A1C7-6330-45F7-A1C5-01CF61DCE7DB", "91021DD4-D6FD-4D89-B94E-5D273A4FF6E8"))
        q.Seccoes.Add(SeccaoReducaoTurma.GetSeccao(10))
        ' Yes/no section whose hint asks for interim evaluation points when the answer is yes.
        q.Seccoes.Add(QSeccao.BuildSeccaoComPerguntaComSimNao(11, "Implementação plurianual de medidas", "(em caso afirmativo, definir momentos intercalares de avaliação da sua eficácia)", "4A24D3CB-CCC6-4C1F-BC4E-2396B6B0FA4D", "02D0B5E9-D81F-4BF9-BF19-E01D73A72BD9", False))
        s3 = New QSeccao() With {.Ordem = 12, .Nome = "Recursos específicos de apoio à aprendizagem e à inclusão a mobilizar", .ID = "5E4378CF-5C62-4F3C-AAE7-59891894C6FB"}
        s3.AddPergunta("E765887C-0EFF-443B-947D-D8AA3A73EFDA", 1, "Recursos humanos")
        s3.AddPergunta("F6D22C96-36A7-4122-8B69-4C054B199747", 2, "Recursos organizacionais")
        s3.AddPergunta("82A2A237-74A6-4986-8543-ACDC5B5FEDE6", 3, "Recursos da comunidade")
        q.Seccoes.Add(s3)
        ' Section 13 is a yes/no question whose hint asks for details of the adaptations.
        q.Seccoes.Add(QSeccao.BuildSeccaoComPerguntaComSimNao(13, "Adaptações ao processo de avaliação", "(em caso afirmativo explicitar, de forma clara, as adaptações a aplicar, em que contextos, por quem, quando e de que modo)", "FB3ED4E4-34DA-417B-9122-EF9F0C02DDEE", "38FABC05-3AD7-4443-8D62-7A5F789215CE", False))


        s2 = New QSeccao() With {.Ordem = 14, .Nome = "Procedimentos de avaliação", .ID = "456DF2AF-7E82-440B-A101-0FB22981520B"}

        s2.AddPergunta("586F1F95-79C6-4EDE-942F-42B811D41B8B", 1, "Eficácia das medidas de suporte à aprendizagem e à inclusão")
        ' The section name passed in is that of s2, the section the question belongs to.
        s2.AddPergunta(PerguntaMonitorizacaoAvaliacaoPEI.GetPergunta(2, s2.Nome), False)
        q.Seccoes.Add(s2)
        ' Variant with an observations field, named Observações by the last argument. The third
        ' argument is the descriptive text shown under the section name.
        q.Seccoes.Add(QSeccao.BuildSeccaoComPerguntaComObs(15, "Envolvimento, participação e acompanhamento dos pais/encarregados de educação e do aluno", "Procedimentos e estratégias adotadas na tomada de decisão e implementação das medidas", "0FC2CF1E-13CE-4C40-9833-89B623A0B59C", "55C54F36-242F-4270-A232-21496D94AE71", "Observações"))

        Return q
    End Function


    ''' <summary>
    ''' Creates the RTP header only, with Tipo 1 and no sections.
    ''' </summary>
    Private Shared Function GetOnlyQuestionario(ByVal anoLetivo As Integer, ByVal ordem As Integer, ByVal ativo As Boolean) As DL54_Questionario
        Dim q = New DL54_Questionario() With {.ID = "22A489CD-4F12-4878-B307-0B0CAF8F096D", .Tipo = 1, .Ordem = ordem}
        q.Titulo = "RTP"
        q.Ativo = ativo
        q.AnoLetivo = anoLetivo
        Return q

    End Function

    ''' <summary>
    ''' Builds a question ID from a measure number by appending it to a fixed prefix. For example, 7
    ''' gives MEDIDA##_7 and -3 gives MEDIDA##_-3. The result has no GUID form, so it cannot clash
    ''' with the fixed GUID IDs above.
    ''' </summary>
    Public Shared Function GetIDPerguntaMedida(ByVal idMedida As Integer) As String
        Return "MEDIDA##_" & idMedida.ToString()
    End Function

    ''' <summary>
    ''' Factory for the second question of section 14. It takes the section name as its last
    ''' argument so the question records which section it belongs to.
    ''' </summary>
    Public Class PerguntaMonitorizacaoAvaliacaoPEI
        Public Shared Function GetPergunta(ByVal ordem As Integer, ByVal seccao As String) As QPergunta
            ' Every call returns a new question with the same shared ID, and only the order and
            ' section name change.
            Return New GalmelioDal.QuestionariosCommonObjects.QPergunta(ID, ordem, "Termos de monitorização e avaliação do Programa Educativo Individual", seccao)

        End Function
        Public Shared ID As String = "3900231F-58FE-42AA-AF70-7181A5049BCD"
    End Class


    ''' <summary>
    ''' Yes/no section on forming a smaller group or class. The hint asks for a justification when
    ''' the answer is yes.
    ''' </summary>
    Public Class SeccaoReducaoTurma

        Public Shared Function GetSeccao(ByVal ordem As Integer) As QSeccao
            Dim nome As String = "Necessidade de se constituir um grupo/turma com número de crianças/alunos inferior ao limite legal"
            Dim observacoes As String = "(em caso afirmativo fundamentar)"
            Return QSeccao.BuildSeccaoComPerguntaComSimNao(ordem, nome, observacoes, SeccaoReducaoTurma.ID, SeccaoReducaoTurma.IDperguntaSimNao, False)
        End Function

        Public Shared ID As String = "243E398A-4CB7-434E-AB1B-FBD4F218B29F"
        Public Shared IDperguntaSimNao As String = "F116CC9F-5FCB-45AB-8928-4007B4480AC0"
    End Class

    ''' <summary>
    ''' Returns a section with a name and an order but no questions. Only its shared ID identifies
    ''' it.
    ''' </summary>
    Public Class SeccaoMedidasSeletivas

        Public Shared Function GetSeccao(ByVal ordem As Integer) As QSeccao
            Dim ss As New QSeccao
            ss.ID = SeccaoMedidasSeletivas.ID
            ss.Nome = "Medidas seletivas de suporte à aprendizagem e à inclusão (modo de operacionalização e indicadores de resultados)"
            ss.Ordem = ordem
            Return ss

        End Function
        Public Shared ID As String = "12DBB581-094E-4361-A924-B60BEE4BA2FA"
    End Class

    ''' <summary>
    ''' Built the same way as the selective-measures section, with a name and no questions, but with
    ''' its own ID.
    ''' </summary>
    Public Class SeccaoMedidasAdicionais


        Public Shared Function GetSeccao(ByVal ordem As Integer) As QSeccao
            Dim ss As New QSeccao
            ss.ID = SeccaoMedidasAdicionais.ID
            ss.Nome = "Medidas adicionais de suporte à aprendizagem e à inclusão (modo de operacionalização e indicadores de resultados)"
            ss.Ordem = ordem
            Return ss
        End Function
        Public Shared ID As String = "EE807C05-CAE3-4C7F-98F2-8311ED9863B5"
    End Class

    ''' <summary>
    ''' One-question section whose section ID and question ID are both exposed as shared fields.
    ''' </summary>
    Public Class SeccaoInsuficienciaMedidas


        Public Shared Function GetSeccao(ByVal ordem As Integer) As QSeccao
            Return QSeccao.BuildSeccaoComPergunta(ordem, "Razões que determinaram a insuficiência das medidas universais e seletivas", "", SeccaoInsuficienciaMedidas.ID, SeccaoInsuficienciaMedidas.IDPergunta)
        End Function
        Public Shared ID As String = "B9CA145E-DD22-4B09-95A5-F350DC789589"
        Public Shared IDPergunta As String = "88188A25-8F45-4034-9250-43C69F551773"
    End Class

    ''' <summary>
    ''' Section whose single question has order 1 and no text.
    ''' </summary>
    Public Class SeccaoCriteriosProgressao
        Public Shared Function GetSeccao(ByVal ordem As Integer) As QSeccao
            Dim s = New QSeccao
            s.ID = SeccaoCriteriosProgressao.ID
            s.Nome = "Critérios de progressão do aluno"
            s.Ordem = ordem
            ' Assigns a new list rather than calling AddPergunta, so the section ends up with
            ' exactly this one question.
            s.Perguntas = New List(Of QPergunta) From {New QPergunta(1, "")}
            Return s
        End Function
        Public Shared ID As String = "1AE2251C-8BED-4A80-8466-F29D244761E4"
    End Class

    ''' <summary>
    ''' Section for the complementary answer in the learning support centre, with an observations
    ''' field.
    ''' </summary>
    Public Class SeccaoMobilizacaoMedidas
        Public Shared Function GetSeccao(ByVal ordem As Integer) As QSeccao
            Dim s = QSeccao.BuildSeccaoComPerguntaComObs(ordem, "Resposta complementar, no Centro de Apoio à Aprendizagem, sobre as medidas mobilizadas", "Especificar frequência, intensidade e tipo de apoio, recursos materiais e humanos e outros aspetos relevantes", SeccaoMobilizacaoMedidas.ID, "CE3F9C6E-CD24-4235-901D-DE8F658F8AB9", "Observações")
            ' The ID is set again after building, so the returned section carries
            ' SeccaoMobilizacaoMedidas.ID however the builder used that argument.
            s.ID = SeccaoMobilizacaoMedidas.ID
            Return s
        End Function
        Public Shared ID As String = "DCBEC105-0D35-47D3-B8DF-70576B917BE7"
    End Class


End Class

End Namespace
