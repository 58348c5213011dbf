' Turns a teacher-staff export object into XML: one Docente element for each staff member flagged
' for export, built from identification, contact, qualifications, professional situation and
' professional activity sections. There are three public entry points: the base one, _2014 and
' _2021. All three share the qualification, entity, remuneration, absence and salary-rubric
' helpers. They differ in which identification, contact, situation and schedule builders they
' call. Values that are absent are written as empty elements marked with the xsi:nil attribute
' from the namespace imported here. Long texts are cut with Mid to fixed maximum lengths.
' DaDigitoBI and DaControloCC are public and produce the control digits written by the 2021
' identification section.
Imports <xmlns:xsi="http://www.w3.org/2001/XMLSchema-instance">
Imports TalroZo.DALDTOs


Public Module InfoPessoalDocente

    ''' <summary>
    ''' Base variant. It returns one Docente element for each entry of D.Pessoal_Docente whose
    ''' Exportar_Funcionario is True, in the input order, with Numero_Processo as the Codigo
    ''' attribute. An empty staff list, or one where no entry is flagged, gives an empty list.
    ''' </summary>
    Function XMLPessoal_Docente(D As DTOExpPessoalMISI) As List(Of XElement)
        Dim LR As New List(Of XElement)

        For Each rJ As DTOExpPessoalMISIFuncionario In D.Pessoal_Docente
            ' The GoTo jumps to the label just before Next, so an unflagged staff member produces
            ' nothing and the loop continues with the next one.
            If rJ.Exportar_Funcionario = False Then GoTo seguinte
            'Identificacao
            Dim xIdent As XElement = Identificacao(rJ)
            'Contacto
            Dim xContacto As XElement = Contacto(rJ)
            'Habilitações
            Dim xHabilitacoes As XElement = Habilitacoes(rJ.Habilitacoes_Academicas, rJ.Qualificacoes_Profissionais)
            'SitProfissional
            Dim xSitProf As XElement = SituacaoProfissional(rJ)
            'Actividade profissional
            Dim xActProf As XElement = ActividadeProfissional(rJ, D.Ano_Exportacao)


            'ROOT
            Dim Root As XElement =
                                     <Docente Codigo=<%= rJ.Numero_Processo %>>
                                         <%= xIdent %>
                                         <%= xContacto %>
                                         <%= xHabilitacoes %>
                                         <%= xSitProf %>
                                         <%= xActProf %>
                                     </Docente>

            LR.Add(Root)
' The label must stay directly before Next so that skipped entries fall through to the next
' iteration without reaching LR.Add.
seguinte:
        Next

        Return LR
    End Function

    ''' <summary>
    ''' Same shape as the base variant. The situation section also carries music and dance group
    ''' codes, and the schedule lists the extra hour categories.
    ''' </summary>
    Function XMLPessoal_Docente_2014(D As DTOExpPessoalMISI) As List(Of XElement)
        Dim LR As New List(Of XElement)

        For Each rJ As DTOExpPessoalMISIFuncionario In D.Pessoal_Docente
            If rJ.Exportar_Funcionario = False Then GoTo seguinte
            'Identificacao
            Dim xIdent As XElement = Identificacao(rJ)
            'Contacto
            Dim xContacto As XElement = Contacto(rJ)
            'Habilitações
            Dim xHabilitacoes As XElement = Habilitacoes(rJ.Habilitacoes_Academicas, rJ.Qualificacoes_Profissionais)
            'SitProfissional
            Dim xSitProf As XElement = SituacaoProfissional_2014(rJ)
            'Actividade profissional
            Dim xActProf As XElement = ActividadeProfissional_2014(rJ, D.Ano_Exportacao)


            'ROOT
            Dim Root As XElement =
                                     <Docente Codigo=<%= rJ.Numero_Processo %>>
                                         <%= xIdent %>
                                         <%= xContacto %>
                                         <%= xHabilitacoes %>
                                         <%= xSitProf %>
                                         <%= xActProf %>
                                     </Docente>

            LR.Add(Root)
seguinte:
        Next

        Return LR
    End Function

    ''' <summary>
    ''' The identification section adds control digits and the SNS number. The address carries a
    ''' structured postal code. The 2014 situation builder is reused, and the schedule is the 2021
    ''' one, which has no vocational hours.
    ''' </summary>
    Function XMLPessoal_Docente_2021(D As DTOExpPessoalMISI) As List(Of XElement)
        Dim LR As New List(Of XElement)

        For Each rJ As DTOExpPessoalMISIFuncionario In D.Pessoal_Docente
            If rJ.Exportar_Funcionario = False Then GoTo seguinte
            'Identificacao
            Dim xIdent As XElement = Identificacao_2021(rJ)

            'Contacto
            Dim xContacto As XElement = Contacto_2021(rJ)
            'Habilitações
            Dim xHabilitacoes As XElement = Habilitacoes(rJ.Habilitacoes_Academicas, rJ.Qualificacoes_Profissionais)
            'SitProfissional
            Dim xSitProf As XElement = SituacaoProfissional_2014(rJ)
            'Actividade profissional
            Dim xActProf As XElement = ActividadeProfissional_2021(rJ, D.Ano_Exportacao)


            'ROOT
            Dim Root As XElement =
                                     <Docente Codigo=<%= rJ.Numero_Processo %>>
                                         <%= xIdent %>
                                         <%= xContacto %>
                                         <%= xHabilitacoes %>
                                         <%= xSitProf %>
                                         <%= xActProf %>
                                     </Docente>

            LR.Add(Root)
seguinte:
        Next

        Return LR
    End Function

    '----------------------------------------------------

    Private Function Identificacao(D As DTOExpPessoalMISIFuncionario) As XElement
        ' The name is cut to 128 characters and the identification number to 32. Mid returns
        ' shorter strings unchanged. The birth date string goes through CDateMinha before
        ' FormataData, so its format must be one CDateMinha accepts.
        Return <Identificacao>
                   <Nome><%= Mid(D.Nome_Funcionario, 1, 128) %></Nome>
                   <BI Tipo=<%= D.Tipo_Identificacao %>><%= Mid(D.Numero_Identificacao, 1, 32) %></BI>
                   <DataNascimento><%= UtilXml.FormataData(GLOBAL_.UtilService.CDateMinha(D.Data_Nascimento)) %></DataNascimento>
                   <Nacionalidade><%= D.Sigla_Nacionalidade %></Nacionalidade>
                   <Sexo><%= D.Sexo_Funcionario %></Sexo>
                   <NIF><%= D.NIF_Funcionario %></NIF>
               </Identificacao>
    End Function

    ''' <summary>
    ''' DigitosControlo depends on Tipo_Identificacao. Type 1 gets the single check digit from
    ''' DaDigitoBI. Type 5 splits the document number with DaControloCC into its trailing control
    ''' part and the remaining number. Any other type leaves Dig empty and writes the number as
    ''' given.
    ''' </summary>
    Private Function Identificacao_2021(D As DTOExpPessoalMISIFuncionario) As XElement
        Dim Dig As String = ""
        Dim num As String = D.Numero_Identificacao
        If D.Tipo_Identificacao = 1 Then
            ' DaDigitoBI returns -1 for a number of the wrong length or with non-digits, so the
            ' attribute can read "-1".
            Dig = DaDigitoBI(D.Numero_Identificacao).ToString
        ElseIf D.Tipo_Identificacao = 5 Then
            ' DaControloCC puts the control part first and the number second. For input shorter
            ' than 12 characters after trimming, the control part is empty and the number is the
            ' trimmed input, so Dig is written empty.
            Dim L As List(Of String) = DaControloCC(D.Numero_Identificacao)
            num = L.Last
            Dig = L.First
        End If

        ' Spaces are removed from the number before it is cut to 32 characters. A blank SNS number
        ' is written as the fixed placeholder 999999999; otherwise its spaces are stripped.
        Return <Identificacao>
                   <Nome><%= Mid(D.Nome_Funcionario, 1, 128) %></Nome>
                   <BI Tipo=<%= D.Tipo_Identificacao %> DigitosControlo=<%= Dig %>><%= Mid(Replace(num, " ", ""), 1, 32) %></BI>
                   <DataNascimento><%= UtilXml.FormataData(GLOBAL_.UtilService.CDateMinha(D.Data_Nascimento)) %></DataNascimento>
                   <Nacionalidade><%= D.Sigla_Nacionalidade %></Nacionalidade>
                   <Sexo><%= D.Sexo_Funcionario %></Sexo>
                   <NIF><%= D.NIF_Funcionario %></NIF>
                   <NumSNS><%= If(Trim(D._NumSNS) = "", "999999999", Replace(D._NumSNS, " ", "")) %></NumSNS>
               </Identificacao>
    End Function

    ''' <summary>
    ''' The postal code is one string: CP4, then "-" and CP3 only when CP3 is exactly 3 characters,
    ''' then a space and the locality. Example: CP4 "1000", CP3 "001", locality "LOCAL" gives
    ''' "1000-001 LOCAL". With CP3 "01" it gives "1000 LOCAL".
    ''' </summary>
    Private Function Contacto(D As DTOExpPessoalMISIFuncionario) As XElement
        Dim CPostal As String = D.CodigoPostal_CP4
        ' Len of a Nothing string is 0 in Visual Basic, so a missing CP3 is skipped like a short
        ' one.
        If Len(D.CodigoPostal_CP3) = 3 Then CPostal = CPostal & "-" & D.CodigoPostal_CP3
        CPostal = CPostal & " " & D.CodigoPostal_Localidade

        '--------
        Dim xTelefone As XElement = <Telefone xsi:nil="true"></Telefone>
        ' Telefone and Email start as nil elements. They are replaced only when the value is
        ' longer than one character, so a single character counts as absent. The email is also cut
        ' to 64 characters.
        Dim xEmail As XElement = <Email xsi:nil="true"></Email>

        If Len(D.Telefone_Funcionario) > 1 Then xTelefone = <Telefone><%= D.Telefone_Funcionario %></Telefone>
        If Len(D.Email_Funcionario) > 1 Then xEmail = <Email><%= Mid(D.Email_Funcionario, 1, 64) %></Email>

        ' The street address is cut to 256 characters. Parish, municipality and district codes are
        ' written as given, with no nil fallback in this variant.
        Return <Contacto>
                   <Residencia>
                       <Morada><%= Mid(D.Morada_Funcionario, 1, 256) %></Morada>
                       <CodigoPostal><%= CPostal %></CodigoPostal>
                       <Freguesia><%= D.Codigo_Freguesia %></Freguesia>
                       <Concelho><%= D.Codigo_Concelho %></Concelho>
                       <Distrito><%= D.Codigo_Distrito %></Distrito>
                   </Residencia>
                   <%= xTelefone %>
                   <%= xEmail %>
               </Contacto>
    End Function

    ''' <summary>
    ''' Unlike Contacto, the postal code is split into CP4, CP3 and CPLocal children. Freguesia
    ''' becomes nil unless its code is valid. Telephone and email follow the same length-over-one
    ''' rule as Contacto.
    ''' </summary>
    Private Function Contacto_2021(D As DTOExpPessoalMISIFuncionario) As XElement
        '--------
        Dim xTelefone As XElement = <Telefone xsi:nil="true"></Telefone>
        Dim xEmail As XElement = <Email xsi:nil="true"></Email>
        Dim xFre As XElement = <Freguesia xsi:nil="true"></Freguesia>

        If Len(D.Telefone_Funcionario) > 1 Then xTelefone = <Telefone><%= D.Telefone_Funcionario %></Telefone>
        If Len(D.Email_Funcionario) > 1 Then xEmail = <Email><%= Mid(D.Email_Funcionario, 1, 64) %></Email>
        ' Only a parish code of exactly 6 characters is written; any other length leaves the nil
        ' element.
        If Len(D.Codigo_Freguesia) = 6 Then xFre = <Freguesia><%= D.Codigo_Freguesia %></Freguesia>
        ' CP4 and CP3 are trimmed, cut to at most 4 and 3 characters, and passed to
        ' ColocaZerosAEsquerda with those widths. A 4-digit CP4 therefore goes through unchanged
        ' in length.
        Return <Contacto>
                   <Residencia>
                       <Morada><%= Mid(D.Morada_Funcionario, 1, 256) %></Morada>
                       <CodigoPostal>
                           <CP4><%= UtilXml.ColocaZerosAEsquerda(Microsoft.VisualBasic.Left(Trim(D.CodigoPostal_CP4), 4), 4) %></CP4>
                           <CP3><%= UtilXml.ColocaZerosAEsquerda(Microsoft.VisualBasic.Left(Trim(D.CodigoPostal_CP3), 3), 3) %></CP3>
                           <CPLocal><%= D.CodigoPostal_Localidade %></CPLocal>
                       </CodigoPostal>
                       <%= xFre %>
                       <Concelho><%= D.Codigo_Concelho %></Concelho>
                       <Distrito><%= D.Codigo_Distrito %></Distrito>
                   </Residencia>
                   <%= xTelefone %>
                   <%= xEmail %>
               </Contacto>
    End Function

    ''' <summary>
    ''' Both child containers are always written. An empty qualification or internship list leaves
    ''' its container with no children.
    ''' </summary>
    Private Function Habilitacoes(LH As List(Of DTOExpPessoalMISIHabilitacao), LE As List(Of DTOExpPessoalMISIEstagio)) As XElement
        Return <Habilitacoes>
                   <HabilitacoesAcademicas><%= HabilitacoesAcademicas(LH) %></HabilitacoesAcademicas>
                   <QualificacaoProfissional><%= EstagioCurso(LE) %></QualificacaoProfissional>
               </Habilitacoes>
    End Function

    ''' <summary>
    ''' One Habilitacao element is built per entry. A university code of 9991 or more has its
    ''' description appended and the result cut to 64 characters. A course code of 9999 or more has
    ''' its description appended with no length limit. Example: university "9991" with description
    ''' "X" becomes "9991 X".
    ''' </summary>
    Private Function HabilitacoesAcademicas(LH As List(Of DTOExpPessoalMISIHabilitacao)) As List(Of XElement)
        Dim Lr As New List(Of XElement)

        For Each rh As DTOExpPessoalMISIHabilitacao In LH

            Dim Uni As String = rh.Codigo_Universidade
            Dim Cu As String = rh.Codigo_Curso
            ' CInt needs both codes to be numeric text. An empty or non-numeric code raises an
            ' exception and stops the whole export.
            If CInt(rh.Codigo_Universidade) >= 9991 Then Uni = Mid(rh.Codigo_Universidade & " " & rh.Descricao_Universidade, 1, 64)
            If CInt(rh.Codigo_Curso) >= 9999 Then Cu = rh.Codigo_Curso & " " & rh.Descricao_Curso

            Dim Dt As String = ""
            ' With no completion date, DataConclusao is written as an empty element, not a nil
            ' one.
            If rh.Data_Conclusao <> "" Then Dt = UtilXml.FormataData(GLOBAL_.UtilService.CDateMinha(rh.Data_Conclusao))

            Dim Root As XElement =
                  <Habilitacao>
                      <FormacaoAcademica><%= rh.Codigo_FormacaoAcademica %></FormacaoAcademica>
                      <DesignacaoCurso><%= Cu %></DesignacaoCurso>
                      <Universidade_Faculdade><%= Uni %></Universidade_Faculdade>
                      <ClassificacaoCurso><%= Mid(rh.Classificacao_Curso, 1, 32) %></ClassificacaoCurso>
                      <DataConclusao><%= Dt %></DataConclusao>
                  </Habilitacao>

            Lr.Add(Root)

        Next
        Return Lr
    End Function

    ''' <summary>
    ''' Code "1" produces an Estagio_Curso element holding only Tipo. Every other code adds
    ''' designation (128 characters), classification (32), completion date and entity (64).
    ''' </summary>
    Private Function EstagioCurso(LE As List(Of DTOExpPessoalMISIEstagio)) As List(Of XElement)
        Dim Lr As New List(Of XElement)

        For Each rE As DTOExpPessoalMISIEstagio In LE
            Dim Dt As String = ""
            ' The date is converted for every entry, including code "1" where it is not written,
            ' so an unparsable date still matters there.
            If rE.DataConclusao_Estagio <> "" Then Dt = UtilXml.FormataData(GLOBAL_.UtilService.CDateMinha(rE.DataConclusao_Estagio))

            ' This is a plain string comparison: values such as "01" or " 1" take the detailed
            ' branch.
            If rE.Codigo_Estagio = "1" Then
                Dim Root As XElement =
                      <Estagio_Curso>
                          <Tipo><%= rE.Codigo_Estagio %></Tipo>
                      </Estagio_Curso>
                Lr.Add(Root)
            Else
                Dim Root As XElement =
                      <Estagio_Curso>
                          <Tipo><%= rE.Codigo_Estagio %></Tipo>
                          <Designacao><%= Mid(rE.Descricao_Estagio, 1, 128) %></Designacao>
                          <Classificacao><%= Mid(rE.Classificacao_Estagio, 1, 32) %></Classificacao>
                          <DataConclusao><%= Dt %></DataConclusao>
                          <Entidade><%= Mid(rE.Entidade_Estagio, 1, 64) %></Entidade>
                      </Estagio_Curso>
                Lr.Add(Root)

            End If
        Next
        Return Lr
    End Function

    ''' <summary>
    ''' A Contrato element is built only for the listed category codes. For any other category Ct
    ''' stays Nothing, and an embedded Nothing adds no node, so Contrato is left out. DataInicio is
    ''' empty when there is no start date. DataFim appears only when an end date exists.
    ''' </summary>
    Private Function SituacaoProfissional(D As DTOExpPessoalMISIFuncionario) As XElement
        Dim Ct As XElement = Nothing
        Select Case D.Codigo_CategoriaProf
            Case "5", "6", "11", "12", "17", "18", "23", "24"
                Dim SC As String = ""
                If D.Data_InicioContrato <> "" Then SC = UtilXml.FormataData(GLOBAL_.UtilService.CDateMinha(D.Data_InicioContrato))
                If D.Data_FimContrato = "" Then
                    Ct = <Contrato>
                             <DataInicio><%= SC %></DataInicio>
                         </Contrato>
                Else
                    Ct = <Contrato>
                             <DataInicio><%= SC %></DataInicio>
                             <DataFim><%= UtilXml.FormataData(GLOBAL_.UtilService.CDateMinha(D.Data_FimContrato)) %></DataFim>
                         </Contrato>
                End If
            Case Else

        End Select

        ' Escalao and provision codes count as present only when longer than one character;
        ' otherwise the nil element is written. DataEscalao is filled whenever the date string is
        ' non-empty.
        Dim Es As XElement = <Escalao xsi:nil="true"></Escalao>
        Dim dEs As XElement = <DataEscalao xsi:nil="true"></DataEscalao>
        Dim Prov As XElement = <CodigoES_QZP_ProvimentoActual xsi:nil="true"></CodigoES_QZP_ProvimentoActual>

        If Len(D.Codigo_Escalao) > 1 Then Es = <Escalao><%= D.Codigo_Escalao %></Escalao>
        If D.Data_Escalao <> "" Then dEs = <DataEscalao><%= UtilXml.FormataData(GLOBAL_.UtilService.CDateMinha(D.Data_Escalao)) %></DataEscalao>
        If Len(D.Codigo_Provimento) > 1 Then Prov = <CodigoES_QZP_ProvimentoActual><%= D.Codigo_Provimento %></CodigoES_QZP_ProvimentoActual>
        '----------------
        Return <SituacaoProfissional>
                   <Categoria><%= D.Codigo_CategoriaProf %></Categoria>
                   <%= Es %>
                   <%= dEs %>
                   <GrupoDocencia><%= D.Codigo_GrupoDocencia %></GrupoDocencia>
                   <TempoServico>
                       <Aposentacao><%= D.TempoServico_Aposentacao %></Aposentacao>
                       <Antiguidade><%= D.TempoServico_Antiguidade %></Antiguidade>
                       <Progressao><%= D.TempoServico_Progressao %></Progressao>
                       <Concurso>
                           <AntesProfissionalizacao><%= D.TemposServico_ConcursoAntes %></AntesProfissionalizacao>
                           <AposProfissionalizacao><%= D.TempoServico_ConcursoDepois %></AposProfissionalizacao>
                       </Concurso>
                   </TempoServico>
                   <%= Prov %>
                   <%= Ct %>
               </SituacaoProfissional>
    End Function

    ''' <summary>
    ''' Same contract and scale rules as SituacaoProfissional. GrupoMusica and GrupoDanca are added
    ''' after GrupoDocencia.
    ''' </summary>
    Private Function SituacaoProfissional_2014(D As DTOExpPessoalMISIFuncionario) As XElement
        Dim Ct As XElement = Nothing
        Select Case D.Codigo_CategoriaProf
            Case "5", "6", "11", "12", "17", "18", "23", "24"
                Dim SC As String = ""
                If D.Data_InicioContrato <> "" Then SC = UtilXml.FormataData(GLOBAL_.UtilService.CDateMinha(D.Data_InicioContrato))
                If D.Data_FimContrato = "" Then
                    Ct = <Contrato>
                             <DataInicio><%= SC %></DataInicio>
                         </Contrato>
                Else
                    Ct = <Contrato>
                             <DataInicio><%= SC %></DataInicio>
                             <DataFim><%= UtilXml.FormataData(GLOBAL_.UtilService.CDateMinha(D.Data_FimContrato)) %></DataFim>
                         </Contrato>
                End If
            Case Else

        End Select

        Dim Es As XElement = <Escalao xsi:nil="true"></Escalao>
        Dim dEs As XElement = <DataEscalao xsi:nil="true"></DataEscalao>
        Dim Prov As XElement = <CodigoES_QZP_ProvimentoActual xsi:nil="true"></CodigoES_QZP_ProvimentoActual>

        Dim Grupo_Musica As XElement = <GrupoMusica xsi:nil="true"></GrupoMusica>
        Dim Grupo_Danca As XElement = <GrupoDanca xsi:nil="true"></GrupoDanca>

        If Len(D.Codigo_Escalao) > 1 Then Es = <Escalao><%= D.Codigo_Escalao %></Escalao>
        If D.Data_Escalao <> "" Then dEs = <DataEscalao><%= UtilXml.FormataData(GLOBAL_.UtilService.CDateMinha(D.Data_Escalao)) %></DataEscalao>
        If Len(D.Codigo_Provimento) > 1 Then Prov = <CodigoES_QZP_ProvimentoActual><%= D.Codigo_Provimento %></CodigoES_QZP_ProvimentoActual>

        ' A music or dance code must be longer than one character. When it is not, the IIf in the
        ' returned element yields Nothing and the element is left out entirely rather than written
        ' as nil.
        If Len(D.Codigo_GrupoMusica) > 1 Then Grupo_Musica = <GrupoMusica><%= D.Codigo_GrupoMusica %></GrupoMusica>
        If Len(D.Codigo_GrupoDanca) > 1 Then Grupo_Danca = <GrupoDanca><%= D.Codigo_GrupoDanca %></GrupoDanca>
        '----------------

        Return <SituacaoProfissional>
                   <Categoria><%= D.Codigo_CategoriaProf %></Categoria>
                   <%= Es %>
                   <%= dEs %>
                   <GrupoDocencia><%= D.Codigo_GrupoDocencia %></GrupoDocencia>
                   <%= IIf(Len(D.Codigo_GrupoMusica) > 1, Grupo_Musica, Nothing) %>
                   <%= IIf(Len(D.Codigo_GrupoDanca) > 1, Grupo_Danca, Nothing) %>
                   <TempoServico>
                       <Aposentacao><%= D.TempoServico_Aposentacao %></Aposentacao>
                       <Antiguidade><%= D.TempoServico_Antiguidade %></Antiguidade>
                       <Progressao><%= D.TempoServico_Progressao %></Progressao>
                       <Concurso>
                           <AntesProfissionalizacao><%= D.TemposServico_ConcursoAntes %></AntesProfissionalizacao>
                           <AposProfissionalizacao><%= D.TempoServico_ConcursoDepois %></AposProfissionalizacao>
                       </Concurso>
                   </TempoServico>
                   <%= Prov %>
                   <%= Ct %>
               </SituacaoProfissional>
    End Function

    ''' <summary>
    ''' The order is Entidade, Horario, Remuneracao. Ano is only forwarded to Remuneracao, where it
    ''' selects the salary rubric rule.
    ''' </summary>
    Private Function ActividadeProfissional(D As DTOExpPessoalMISIFuncionario, Ano As Integer) As XElement
        Return <ActividadeProfissional>
                   <%= Entidade(D) %>
                   <%= Horario(D) %>
                   <%= Remuneracao(D, Ano) %>
               </ActividadeProfissional>

    End Function

    ''' <summary>
    ''' Differs from ActividadeProfissional only in using Horario_2014.
    ''' </summary>
    Private Function ActividadeProfissional_2014(D As DTOExpPessoalMISIFuncionario, Ano As Integer) As XElement
        Return <ActividadeProfissional>
                   <%= Entidade(D) %>
                   <%= Horario_2014(D) %>
                   <%= Remuneracao(D, Ano) %>
               </ActividadeProfissional>

    End Function

    ''' <summary>
    ''' Differs from ActividadeProfissional only in using Horario_2021.
    ''' </summary>
    Private Function ActividadeProfissional_2021(D As DTOExpPessoalMISIFuncionario, Ano As Integer) As XElement
        Return <ActividadeProfissional>
                   <%= Entidade(D) %>
                   <%= Horario_2021(D) %>
                   <%= Remuneracao(D, Ano) %>
               </ActividadeProfissional>

    End Function

    ''' <summary>
    ''' Fills the entity section. Situation code "9999" writes the school code and leaves Situacao
    ''' and DescricaoSituacao nil. Any other code writes Situacao, plus the description when it is
    ''' non-empty, and leaves Escola_onde_lecciona nil. Entry date and accumulation are optional.
    ''' </summary>
    Private Function Entidade(D As DTOExpPessoalMISIFuncionario) As XElement
        Dim xEsc As XElement = <Escola_onde_lecciona xsi:nil="true"></Escola_onde_lecciona>
        Dim xDt As XElement = <DataEntrada xsi:nil="true"></DataEntrada>
        Dim xSitua As XElement = <Situacao xsi:nil="true"></Situacao>
        Dim xDescri As XElement = <DescricaoSituacao xsi:nil="true"></DescricaoSituacao>
        Dim xAcuma As XElement = <Acumulacao xsi:nil="true"></Acumulacao>

        ' Exactly one of Escola_onde_lecciona and Situacao receives a value; the other remains
        ' nil.
        If D.Codigo_Situacao = "9999" Then
            xEsc = <Escola_onde_lecciona><%= D.CodigoEscola_Exerce %></Escola_onde_lecciona>
        Else
            xSitua = <Situacao><%= D.Codigo_Situacao %></Situacao>
            If D.Descricao_Situacao <> "" Then
                xDescri = <DescricaoSituacao><%= D.Descricao_Situacao %></DescricaoSituacao>
            End If
        End If

        If D.Data_Entrada <> "" Then xDt = <DataEntrada><%= UtilXml.FormataData(GLOBAL_.UtilService.CDateMinha(D.Data_Entrada)) %></DataEntrada>
        ' Accumulation text must be longer than one character to replace the nil element.
        If Len(D.Descricao_Acumulacao) > 1 Then
            xAcuma = <Acumulacao><%= D.Descricao_Acumulacao %></Acumulacao>
        End If

        ' The text is 0 without a temporary substitution. With one it is 1, with the replaced
        ' teacher's NIF and the start and end dates as attributes. A missing date becomes an empty
        ' attribute.
        Dim xSubs = <SubstituicaoTemporaria>0</SubstituicaoTemporaria>
        If D.Substituicao_Temporaria Then
            Dim si As String = ""
            If D.Inicio_Substituicao <> "" Then si = UtilXml.FormataData(GLOBAL_.UtilService.CDateMinha(D.Inicio_Substituicao))
            Dim sf As String = ""
            If D.Fim_Substituicao <> "" Then sf = UtilXml.FormataData(GLOBAL_.UtilService.CDateMinha(D.Fim_Substituicao))

            xSubs = <SubstituicaoTemporaria NIFSubs=<%= D.NIF_DocenteSubstituido %> Inicio=<%= si %> Fim=<%= sf %>>1</SubstituicaoTemporaria>
        End If

        ' Here ApoioEducativo is only a 0/1 flag. The per-cycle hours of the same support are
        ' written separately by the Horario builders.
        Dim xApoio = <ApoioEducativo>0</ApoioEducativo>
        If D.Apoio_Educativo Then xApoio = <ApoioEducativo>1</ApoioEducativo>


        ' Stays nil unless a cessation date exists. In that case the reason code goes into the
        ' MotivoCessouFuncoes attribute.
        Dim xDtSai = <DataCessouFuncoes xsi:nil="true"></DataCessouFuncoes>
        If D.Data_CessouFuncoes <> "" Then
            xDtSai = <DataCessouFuncoes MotivoCessouFuncoes=<%= D.Codigo_CessouFuncoes %>><%= UtilXml.FormataData(GLOBAL_.UtilService.CDateMinha(D.Data_CessouFuncoes)) %></DataCessouFuncoes>
        End If

        ' The element order is fixed. CargosSituacoes is always written, and has no children when
        ' Cargos_Exercidos is empty.
        Return <Entidade>
                   <%= xEsc %>
                   <%= xDt %>
                   <%= xSitua %>
                   <%= xDescri %>
                   <%= xSubs %>
                   <%= xAcuma %>
                   <%= xApoio %>
                   <CargosSituacoes>
                       <%= CargosSituacoes(D.Cargos_Exercidos) %>
                   </CargosSituacoes>
                   <%= xDtSai %>
               </Entidade>
    End Function

    ''' <summary>
    ''' HorasCargo gets the hours only when Nao_ECargo is False; otherwise it is nil. ReducaoCL is
    ''' written for every entry.
    ''' </summary>
    Private Function CargosSituacoes(LC As List(Of DTOExpPessoalMISICargos)) As List(Of XElement)
        Dim Lr As New List(Of XElement)

        For Each rC As DTOExpPessoalMISICargos In LC

            Dim xHor As XElement = <HorasCargo xsi:nil="true"></HorasCargo>
            If rC.Nao_ECargo = False Then
                xHor = <HorasCargo><%= rC.Horas_Cargo %></HorasCargo>
            End If

            Dim Root As XElement =
                  <CargoSituacao>
                      <Designacao><%= rC.Codigo_Cargo %></Designacao>
                      <%= xHor %>
                      <ReducaoCL><%= rC.HorasReducao_CL %></ReducaoCL>
                  </CargoSituacao>

            Lr.Add(Root)


        Next
        Return Lr
    End Function


    ''' <summary>
    ''' ComponenteLectiva carries the five per-cycle teaching hours as attributes Ciclo0 to Ciclo4.
    ''' Its text is those five values combined with +. ApoioEducativo follows the same pattern for
    ''' support hours, and is left out when Apoio_Educativo is False because xApoio stays Nothing.
    ''' </summary>
    Private Function Horario(D As DTOExpPessoalMISIFuncionario) As XElement
        Dim xApoio As XElement = Nothing

        If D.Apoio_Educativo Then
            xApoio = <ApoioEducativo Ciclo0=<%= D.Apoio_PRE %> Ciclo1=<%= D.Apoio_1Ciclo %> Ciclo2=<%= D.Apoio_2Ciclo %> Ciclo3=<%= D.Apoio_3Ciclo %> Ciclo4=<%= D.Apoio_SEC %>><%= D.Apoio_PRE + D.Apoio_1Ciclo + D.Apoio_2Ciclo + D.Apoio_3Ciclo + D.Apoio_SEC %></ApoioEducativo>
        End If

        Return <Horario>
                   <HorasSemanaVencimento><%= D.Horario_Semanal %></HorasSemanaVencimento>
                   <HorarioDoCiclo><%= D._HorarioDoCiclo %></HorarioDoCiclo>
                   <TotalReducaoCL><%= D.Total_ReducaoCL %></TotalReducaoCL>
                   <ComponenteLectiva Ciclo0=<%= D.Horas_PreEscolar %> Ciclo1=<%= D.Horas_1Ciclo %> Ciclo2=<%= D.Horas_2Ciclo %> Ciclo3=<%= D.Horas_3Ciclo %> Ciclo4=<%= D.Horas_Secundario %>><%= D.Horas_PreEscolar + D.Horas_1Ciclo + D.Horas_2Ciclo + D.Horas_3Ciclo + D.Horas_Secundario %></ComponenteLectiva>
                   <ComponenteNaoLectivaEstabelecimento><%= D.Horas_NaoLectivas %></ComponenteNaoLectivaEstabelecimento>
                   <%= xApoio %>
               </Horario>
    End Function

    ''' <summary>
    ''' Same as Horario, with eight extra hour categories placed between ComponenteLectiva and
    ''' ComponenteNaoLectivaEstabelecimento.
    ''' </summary>
    Private Function Horario_2014(D As DTOExpPessoalMISIFuncionario) As XElement
        Dim xApoio As XElement = Nothing

        If D.Apoio_Educativo Then
            xApoio = <ApoioEducativo Ciclo0=<%= D.Apoio_PRE %> Ciclo1=<%= D.Apoio_1Ciclo %> Ciclo2=<%= D.Apoio_2Ciclo %> Ciclo3=<%= D.Apoio_3Ciclo %> Ciclo4=<%= D.Apoio_SEC %>><%= D.Apoio_PRE + D.Apoio_1Ciclo + D.Apoio_2Ciclo + D.Apoio_3Ciclo + D.Apoio_SEC %></ApoioEducativo>
        End If

        Return <Horario>
                   <HorasSemanaVencimento><%= D.Horario_Semanal %></HorasSemanaVencimento>
                   <HorarioDoCiclo><%= D._HorarioDoCiclo %></HorarioDoCiclo>
                   <TotalReducaoCL><%= D.Total_ReducaoCL %></TotalReducaoCL>
                   <ComponenteLectiva Ciclo0=<%= D.Horas_PreEscolar %> Ciclo1=<%= D.Horas_1Ciclo %> Ciclo2=<%= D.Horas_2Ciclo %> Ciclo3=<%= D.Horas_3Ciclo %> Ciclo4=<%= D.Horas_Secundario %>><%= D.Horas_PreEscolar + D.Horas_1Ciclo + D.Horas_2Ciclo + D.Horas_3Ciclo + D.Horas_Secundario %></ComponenteLectiva>
                   <HorasAEC><%= D._HorasAEC %></HorasAEC>
                   <HorasCoadjuvacao><%= D._HorasCoadjuvacao %></HorasCoadjuvacao>
                   <HorasCEF><%= D._HorasCEF %></HorasCEF>
                   <HorasEFA><%= D._HorasEFA %></HorasEFA>
                   <HorasProfissional><%= D._HorasProfissional %></HorasProfissional>
                   <HorasVocacional><%= D._HorasVocacional %></HorasVocacional>
                   <HorasCQEP><%= D._HorasCQEP %></HorasCQEP>
                   <HorasPIEF><%= D._HorasPIEF %></HorasPIEF>
                   <ComponenteNaoLectivaEstabelecimento><%= D.Horas_NaoLectivas %></ComponenteNaoLectivaEstabelecimento>
                   <%= xApoio %>
               </Horario>
    End Function

    ''' <summary>
    ''' Same as Horario_2014 except that HorasVocacional is not written.
    ''' </summary>
    Private Function Horario_2021(D As DTOExpPessoalMISIFuncionario) As XElement
        Dim xApoio As XElement = Nothing

        If D.Apoio_Educativo Then
            xApoio = <ApoioEducativo Ciclo0=<%= D.Apoio_PRE %> Ciclo1=<%= D.Apoio_1Ciclo %> Ciclo2=<%= D.Apoio_2Ciclo %> Ciclo3=<%= D.Apoio_3Ciclo %> Ciclo4=<%= D.Apoio_SEC %>><%= D.Apoio_PRE + D.Apoio_1Ciclo + D.Apoio_2Ciclo + D.Apoio_3Ciclo + D.Apoio_SEC %></ApoioEducativo>
        End If

        Return <Horario>
                   <HorasSemanaVencimento><%= D.Horario_Semanal %></HorasSemanaVencimento>
                   <HorarioDoCiclo><%= D._HorarioDoCiclo %></HorarioDoCiclo>
                   <TotalReducaoCL><%= D.Total_ReducaoCL %></TotalReducaoCL>
                   <ComponenteLectiva Ciclo0=<%= D.Horas_PreEscolar %> Ciclo1=<%= D.Horas_1Ciclo %> Ciclo2=<%= D.Horas_2Ciclo %> Ciclo3=<%= D.Horas_3Ciclo %> Ciclo4=<%= D.Horas_Secundario %>><%= D.Horas_PreEscolar + D.Horas_1Ciclo + D.Horas_2Ciclo + D.Horas_3Ciclo + D.Horas_Secundario %></ComponenteLectiva>
                   <HorasAEC><%= D._HorasAEC %></HorasAEC>
                   <HorasCoadjuvacao><%= D._HorasCoadjuvacao %></HorasCoadjuvacao>
                   <HorasCEF><%= D._HorasCEF %></HorasCEF>
                   <HorasEFA><%= D._HorasEFA %></HorasEFA>
                   <HorasProfissional><%= D._HorasProfissional %></HorasProfissional>
                   <HorasCQEP><%= D._HorasCQEP %></HorasCQEP>
                   <HorasPIEF><%= D._HorasPIEF %></HorasPIEF>
                   <ComponenteNaoLectivaEstabelecimento><%= D.Horas_NaoLectivas %></ComponenteNaoLectivaEstabelecimento>
                   <%= xApoio %>
               </Horario>
    End Function

    ''' <summary>
    ''' Writes salary index, activity and overtime. Attendance follows, with absences of the
    ''' previous month and accumulated absences. The salary rubrics come last, and their coding
    ''' depends on Ano.
    ''' </summary>
    Private Function Remuneracao(D As DTOExpPessoalMISIFuncionario, Ano As Integer) As XElement

        Return <Remuneracao>
                   <Indice><%= D.Indice_Vencimento %></Indice>
                   <Actividade><%= D.Actividade_Vencimento %></Actividade>
                   <HorasExtraordinariasMensais><%= D.Horas_Extraordinarias %></HorasExtraordinariasMensais>
                   <Assiduidade>
                       <FaltasMesAnterior>
                           <%= FaltasMesAnterior(D.Faltas_MesAnterior) %>
                       </FaltasMesAnterior>
                       <Acumulado>
                           <%= FaltasAcumuladas(D.Faltas_Acumuladas) %>
                       </Acumulado>
                   </Assiduidade>
                   <Vencimento>
                       <%= RubricasVencimento(D.Rubricas_Vencimento, Ano) %>
                   </Vencimento>
               </Remuneracao>
    End Function


    ''' <summary>
    ''' One Falta element per absence. Absence types "01", "06" and "07" add CedulaMedico with the
    ''' health service as an attribute. For other types rCedula stays Nothing and no element is
    ''' written.
    ''' </summary>
    Private Function FaltasMesAnterior(LF As List(Of DTOExpPessoalMISIFaltas)) As List(Of XElement)
        Dim Lr As New List(Of XElement)

        For Each rF As DTOExpPessoalMISIFaltas In LF
            Dim rCedula As XElement = Nothing
            Select Case rF.Tipo_Falta
                Case "01", "06", "07"
                    rCedula = <CedulaMedico CSaude=<%= rF.Servico_Saude %>><%= rF.Cedula_Medica %></CedulaMedico>
                Case Else

            End Select

            Dim Root As XElement = <Falta>
                                       <TipoFalta><%= rF.Tipo_Falta %></TipoFalta>
                                       <%= rCedula %>
                                       <Dias><%= rF.Numero_Dias %></Dias>
                                       <Tempos><%= rF.Numero_Tempos %></Tempos>
                                   </Falta>

            Lr.Add(Root)
        Next
        Return Lr
    End Function

    ''' <summary>
    ''' Same per-entry fields as FaltasMesAnterior, without the medical certificate, under
    ''' PorTipoFalta.
    ''' </summary>
    Private Function FaltasAcumuladas(LF As List(Of DTOExpPessoalMISIFaltas)) As List(Of XElement)
        Dim Lr As New List(Of XElement)

        For Each rF As DTOExpPessoalMISIFaltas In LF

            Dim rPor As XElement =
                <PorTipoFalta>
                    <TipoFalta><%= rF.Tipo_Falta %></TipoFalta>
                    <Dias><%= rF.Numero_Dias %></Dias>
                    <Tempos><%= rF.Numero_Tempos %></Tempos>
                </PorTipoFalta>

            Lr.Add(rPor)
        Next
        Return Lr
    End Function

    ''' <summary>
    ''' Each rubric's text is economic classification, alinea and sub-alinea joined, then a space
    ''' and the value. If CStr renders a comma decimal separator, it is replaced by a dot. FFinanc
    ''' takes the first 3 characters of the funding source.
    ''' </summary>
    Private Function RubricasVencimento(LR As List(Of DTOExpPessoalMISIVencimento), Ano As Integer) As List(Of XElement)
        Dim Lista As New List(Of XElement)

        For Each rV As DTOExpPessoalMISIVencimento In LR
            Dim aln As String = rV.Classif_Alinea
            ' Before 2020, rubric "010308" has its alinea forced to "00"; from 2020 on the stored
            ' alinea is kept. Example: classification "010308", alinea "05", sub-alinea "01",
            ' value 123,45, year 2019 gives "0103080001 123.45". Year 2020 gives "0103080501
            ' 123.45".
            If Ano < 2020 Then
                If rV.Classif_Economica = "010308" Then aln = "00"
            Else

            End If

            Dim rub As XElement =
                <RubricaVenc FFinanc=<%= Microsoft.VisualBasic.Left(rV.Fonte_Financiamento, 3) %>><%= rV.Classif_Economica & aln & rV.Classif_SubAlinea & " " & Replace(CStr(rV.Valor_Rubrica), ",", ".") %></RubricaVenc>

            Lista.Add(rub)

        Next
        Return Lista
    End Function

    ''' <summary>
    ''' Returns the check digit of an identity number. It returns -1 unless the trimmed input is 8
    ''' or 9 characters long and every character is numeric.
    ''' </summary>
    Public Function DaDigitoBI(bi As String) As Integer
        Dim Num As String = Trim(bi)
        If Num.Length < 8 OrElse Num.Length > 9 Then Return -1

        Dim digito As Integer = 0

        ' Digits are read from right to left with weights starting at 2. Example: "12345678" gives
        ' 8*2+7*3+6*4+5*5+4*6+3*7+2*8+1*9 = 156.
        For i As Integer = 0 To Num.Length - 1
            Dim NumA As String = Num(Num.Length - (i + 1)).ToString
            If Not IsNumeric(NumA) Then Return -1
            digito += CInt(NumA) * (i + 2)
        Next
        ' This equals 11 minus the remainder of the sum divided by 11. For 156: floor(156/11)=14,
        ' (14+1)*11-156 = 9. A remainder of 0 gives 11 and a remainder of 1 gives 10; both exceed
        ' 9 and are returned as 0.
        Dim valor As Double = (Math.Floor(digito / 11) + 1) * 11 - digito
        Return CInt(If(valor > 9, 0, valor))
    End Function

    ''' <summary>
    ''' Returns a two-item list: the control part first, the base number second. Identification_2021
    ''' relies on that order through First and Last.
    ''' </summary>
    Public Function DaControloCC(nDoc As String) As List(Of String)
        Dim Num As String = nDoc.Trim
        ' The length test runs on the trimmed text before inner spaces are removed. Shorter input
        ' returns an empty control part with the trimmed text unchanged.
        If Num.Length < 12 Then
            Dim r As New List(Of String)
            r.Add("")
            r.Add(Num)
            Return r
        End If

        ' Example: "12345678 9ZZ1" becomes "123456789ZZ1". The last four characters "9ZZ1" are the
        ' control part, and Replace removes that text to leave "12345678".
        Dim numero As String = Num.Replace(" ", "")
        Dim controlo As String = Microsoft.VisualBasic.Right(numero, 4)
        Dim BI As String = numero.Replace(controlo, "")
        Dim retorno As New List(Of String)
        retorno.Add(controlo)
        retorno.Add(BI)

        Return retorno
    End Function

End Module
