' Turns an XML batch of electronic enrolments into Matricula objects, matching each one against
' spreadsheet rows and a dictionary of enrolments chosen for import. A constructor stores the base
' settings and the selection dictionary, then hands the XML element to InitXml. Import then walks
' each Matricula node and fills student, guardian, medical, extra and attachment data. Lookups
' come from the base class and the "Tipo anexos" sheet. Finished objects go to ldto, while
' updatedIdentities and unknownStudents record existing enrolments and unmatched names.
Imports System.Xml
Imports TalroZo.Importacao.MatriculaElectronica.DTO
Imports TalroZo.EnsinoBasico
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace Importacao.MatriculaElectronica
    ''' <summary>
    ''' Abstract, so a derived class must be created. Import reads only lIdMatricElec, so the
    ''' Int32-keyed constructor is the one whose selection Import filters on.
    ''' </summary>
    Public MustInherit Class MatriculasBase
        Inherits MatriculasBaseBase
        Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Base settings are passed to Init before the XML is handled, so InitXml runs with school,
        ''' year and user already set.
        ''' </summary>
        Sub New(doc As XmlElement, lIdMatricEletronicas As Dictionary(Of Int32, DadosMatriculaImportar), _xls As DataSet, _anoLetivo As Integer, pkAnoLetivo As Integer, _user As String, _ip As String, _escolaID As Integer, _ano As Integer, _userId As Integer)
            MyBase.Init(_xls, _anoLetivo, pkAnoLetivo, _user, _ip, _escolaID, _ano, _userId)
            lIdMatricElec = lIdMatricEletronicas
            InitXml(doc)
        End Sub

        ''' <summary>
        ''' Same order as the Int32 overload, but the selection goes into lIdMatricElecStr, which
        ''' Import never reads.
        ''' </summary>
        Sub New(doc As XmlElement, lIdMatricEletronicas As Dictionary(Of String, DadosMatriculaImportar), _xls As DataSet, _anoLetivo As Integer, pkAnoLetivo As Integer, _user As String, _ip As String, _escolaID As Integer, _ano As Integer, _userId As Integer)
            MyBase.Init(_xls, _anoLetivo, pkAnoLetivo, _user, _ip, _escolaID, _ano, _userId)
            lIdMatricElecStr = lIdMatricEletronicas
            InitXml(doc)
        End Sub

        ''' <summary>
        ''' Each selected node is matched to the rs row whose ID equals its IdMatricula. Matched
        ''' nodes become Matricula objects in ldto; unmatched ones add the student's name to
        ''' unknownStudents.
        ''' </summary>
        Public Sub Import(rs As DataRow(), _cursos As List(Of DTOCurso))
            MyBase.Cursos = _cursos
            Dim count As Integer = 0
            Dim tipoAnexos As New DataTable
            ' If the spreadsheet has no "Tipo anexos" sheet, the table stays empty and no
            ' attachments are read below.
            If xls IsNot Nothing AndAlso xls.Tables.Contains("Tipo anexos") Then tipoAnexos = xls.Tables("Tipo anexos")
            ' DaTipoDoc's map goes to GetTipoDoc for both the student's and the guardian's
            ' document type.
            Dim parentescos As Dictionary(Of Int32, Int32) = DaTipoDoc()
            Dim escolas As Dictionary(Of Int32, Int32) = DaNivelAcad()
            Dim _labs As Dictionary(Of String, Int32) = DaNivelAcadDesignacao()
            ' Both lists are recreated on each call, so they reflect only the latest import.
            updatedIdentities = New List(Of Int32)
            unknownStudents = New List(Of String)

            ' XPath "Matricula" selects only direct children of _doc with that name.
            For Each x As XmlNode In _doc.SelectNodes("Matricula")

                Dim aluno As XmlElement = x("Aluno")
                ' Each part is trimmed before joining, so missing name elements still leave a
                ' single space between the parts.
                Dim name As String = TryGetInnerText(aluno("NomeProprio"), "").Trim + " " + TryGetInnerText(aluno("Apelido"), "").Trim
                Dim idMatric As Int32 = x("IdMatricula").InnerText.CInteger

                ' Nodes whose id is not a key of lIdMatricElec are skipped and not reported
                ' anywhere.
                If Not lIdMatricElec.ContainsKey(idMatric) Then

                Else
                    ' The row ID is compared as text converted to an integer, so "00042" in the
                    ' sheet matches IdMatricula 42. Only the first match is used below.
                    Dim rsAluno = rs.Where(Function(row) row("ID").ToString.CInteger = idMatric)
                    If rsAluno.Count = 0 Then
                        'Disponibilizar o nome do aluno quem nao foi encontrado.
                        unknownStudents.Add(name)
                    Else
                        count += 1
                        Dim m As New Matricula(idMatric)
                        m.Aluno_PK_Matricula = rsAluno(0)("PK_Matricula").ToString.CInteger
                        m.Pk_Turma = rsAluno(0).Try("PK_Turma", 0)
                        ' A PK_Matricula of 0 marks a new enrolment. Any other value is an
                        ' existing one and is recorded in updatedIdentities.
                        Dim isNew = m.Aluno_PK_Matricula = 0
                        If Not isNew Then updatedIdentities.Add(m.Aluno_PK_Matricula)
                        m.Aluno_PK_Aluno = rsAluno(0)("PK_Aluno").ToString.CInteger
                        m.Aluno_Processo = rsAluno(0)("Processo").ToString.CInteger
                        m.Aluno_NomeProprio = name
                        ' Sexo and NumDoc are read without a fallback, so a node lacking either
                        ' element fails here.
                        m.Aluno_Sexo = aluno("Sexo").InnerText
                        m.Aluno_DataNascimento = TryGetInnerText(aluno("DataNascimento"), "")
                        m.Aluno_Foto = TryGetInnerText(aluno("Foto"), "")
                        m.Aluno_CodConcelho = TryGetInnerText(aluno("ConcelhoMorada"), "")
                        m.Aluno_NaturalidadePaisSigla = Trim(TryGetInnerText(aluno("Naturalidade"), ""))
                        m.Aluno_NacionalidadeSigla = Trim(TryGetInnerText(aluno("Nacionalidade"), ""))
                        m.Aluno_CP3 = TrataCP3(TryGetInnerText(aluno("Cp3"), ""))
                        m.Aluno_CP4 = TrataCP4(TryGetInnerText(aluno("Cp4"), ""))
                        m.Aluno_CPLocalidade = TryGetInnerText(aluno("LocalPostal"), "")
                        m.Aluno_Residencia = TrataMorada(aluno)
                        m.Aluno_Doc = aluno("NumDoc").InnerText

                        ' The NIF falls back to "0", and CInteger gets 0 as its default.
                        m.Aluno_NIF = TryGetInnerText(aluno("NumNif"), "0").CInteger(0)
                        m.Aluno_NumBeneficiario = TrataTexto(TryGetInnerText(aluno("NumSns"), ""), 20)
                        Dim xNiss As String = TryGetInnerText(aluno("NumNiss"), "")
                        Dim xCga As String = TryGetInnerText(aluno("NumCGA"), "")

                        ' Type 1 means no subsidy number. NISS wins over CGA: with NumNiss "111"
                        ' and NumCGA "222", the type is 2 and the number "111".
                        m.Aluno_IDTipoSubsidio = 1
                        If Not String.IsNullOrWhiteSpace(xNiss) Then
                            m.Aluno_NumSubsidio = xNiss
                            m.Aluno_IDTipoSubsidio = 2
                        ElseIf Not String.IsNullOrWhiteSpace(xCga) Then
                            m.Aluno_NumSubsidio = xCga
                            m.Aluno_IDTipoSubsidio = 3
                        End If

                        ' If the lookup yields no value, Aluno_ID_Doc keeps whatever the new
                        ' Matricula started with.
                        Dim tipoDoc = GetTipoDoc(m.Aluno_Doc, TryGetInnerText(aluno("TipoDoc"), "0"), parentescos)
                        If tipoDoc.HasValue Then m.Aluno_ID_Doc = tipoDoc.Value
                        m.Aluno_ValidadeDoc = TryGetInnerText(aluno("DataValidadeDoc"), "")
                        m.Aluno_AnosFrequentados = TryGetInnerText(aluno("AnosFrequentadosPreEscolar"), "0").CInteger
                        m.Aluno_Email = TryGetInnerText(aluno("Email"), "")
                        m.Aluno_Telm = TryGetInnerText(aluno("ContactoEmergencia"), "").Replace(" ", "")
                        m.Aluno_Telf = TryGetInnerText(aluno("Telefone"), "").Replace(" ", "")
                        m.Aluno_CEI = TryGetInnerText(aluno("Pei"), "0").CBoolean

                        ' The aluno variable is reused for the guardian, medical and extra
                        ' sections, so from here on it no longer points to the student element.
                        aluno = x("EncarregadoEducacao")

                        If Not aluno Is Nothing Then
                            ' The guardian's relationship comes from the selection dictionary, not
                            ' from the XML, and TryGetSexoEE also receives it.
                            m.EncEdc_Parentesco = lIdMatricElec(idMatric).IdParentescoEE
                            m.EncEdc_NomeProprio = aluno("NomeProprio").InnerText & " " & aluno("Apelido").InnerText
                            ' The guardian's sex is worked out from the XML value, the
                            ' relationship and the student's sex together.
                            m.EncEdc_Sexo = TryGetSexoEE(aluno("Sexo").InnerText, m.EncEdc_Parentesco, m.Aluno_Sexo)
                            m.EncEdc_DataNascimento = TryGetInnerText(aluno("DataNascimento"), "")
                            m.EncEdc_NaturalidadePaisSigla = TryGetInnerText(aluno("Naturalidade"), "")
                            m.EncEdc_NacionalidadeSigla = TryGetInnerText(aluno("Nacionalidade"), "")

                            m.EncEdc_CP3 = TrataCP3(TryGetInnerText(aluno("Cp3Residencia"), ""))
                            m.EncEdc_CP4 = TrataCP4(TryGetInnerText(aluno("Cp4Residencia"), ""))
                            m.EncEdc_CPLocalidade = TryGetInnerText(aluno("LocalPostalResidencia"), "")
                            m.EncEdc_CodDistrito = TryGetInnerText(aluno("DistritoMorada"), "")
                            m.EncEdc_CodConcelho = TryGetInnerText(aluno("ConcelhoMorada"), "")
                            m.EncEdc_Residencia = TryGetInnerText(aluno("MoradaResidencia"), "")
                            ' A blank residence address is replaced by the postal locality.
                            If String.IsNullOrWhiteSpace(m.EncEdc_Residencia) Then m.EncEdc_Residencia = m.EncEdc_CPLocalidade


                            m.EncEdc_Doc = TryGetInnerText(aluno("NumDoc"), "")

                            Dim tipoDocEE = GetTipoDoc(m.EncEdc_Doc, TryGetInnerText(aluno("TipoDoc"), "0"), parentescos)
                            If tipoDocEE.HasValue Then m.EncEdc_ID_Doc = tipoDocEE.Value

                            m.EncEdc_NIF = TryGetInnerText(aluno("NumNif"), "")
                            m.EncEdc_CodProfissao = TryGetInnerText(aluno("Profissao"), "")
                            ' isNew is passed along so the job situation can be handled
                            ' differently for new and existing enrolments.
                            m.EncEdc_ID_SituacaoProfissao = TrataSituacaoEmprego(TryGetInnerText(aluno("SituacaoEmprego"), "0").CInteger, isNew)
                            m.EncEdc_Email = TryGetInnerText(aluno("Email"), "")
                            m.EncEdc_Telf = TryGetInnerText(aluno("TelfFixo"), "").Replace(" ", "")
                            m.EncEdc_Telm = TryGetInnerText(aluno("Telemovel"), "").Replace(" ", "")

                            Dim emFormacao = TryGetInnerText(aluno("FormacaoAcademica"), "0").CInteger()
                            ' Education codes not found in the DaNivelAcad map leave
                            ' EncEdc_ID_Nivel unset.
                            If escolas.ContainsKey(emFormacao) Then m.EncEdc_ID_Nivel = escolas(emFormacao)

                            m.EncEdc_Niss = TryGetInnerText(aluno("NumNiss"), "")
                        End If

                        ' Consents are parsed from the whole Matricula node, so they are read even
                        ' when there is no guardian element.
                        m.EncEdc_Consentimentos = ParseConsentimentosFromXml(x)

                        ' CStr fails if CodEscola in the matched row is DBNull.
                        m.Aluno_Cod_Escola = CStr(rsAluno(0)("CodEscola"))

                        aluno = x("InformacaoMedica")
                        If Not aluno Is Nothing Then
                            ' When InformacaoMedica is present, TemVacinasEmDia is required.
                            m.Aluno_VacinasEmDia = aluno("TemVacinasEmDia").InnerText.CBoolean
                        End If

                        aluno = x("InformacaoAdicional")
                        If Not aluno Is Nothing Then
                            m.EscalaoAbonoFamilia = TryGetInnerText(aluno("EscalaoAbonoFamilia"), "")
                            m.Aluno_TemComputador = GetNullableBoolean(aluno, "TemComputador")
                            m.Aluno_AcessoInternet = GetNullableBoolean(aluno, "TemAcessoInternet")
                            m.Aluno_NEE = TryGetInnerText(aluno("NecessEspecificas"), "0").CBoolean

                            ' MotivoPai and MotivoMae are read from the Matricula node, not from
                            ' InformacaoAdicional, but only when that element exists. A value of 1
                            ' or 2 marks the parent as unknown.
                            m.Pai_Desconhecido = CInteger(TryGetInnerText(x("MotivoPai"), "0")).IsIn({1, 2})
                            m.Mae_Desconhecido = CInteger(TryGetInnerText(x("MotivoMae"), "0")).IsIn({1, 2})

                            ' Parent education is matched by trimmed, lowercased text against
                            ' DaNivelAcadDesignacao. Text not found there leaves the level unset.
                            Dim stHabPai As String = Trim(TryGetInnerText(aluno("HabilitacoesLiterariasPai"), "")).ToLower
                            If _labs.ContainsKey(stHabPai) Then m.Pai_ID_Nivel = _labs(stHabPai)
                            Dim stHabMae As String = Trim(TryGetInnerText(aluno("HabilitacoesLiterariasMae"), "")).ToLower
                            If _labs.ContainsKey(stHabMae) Then m.Mae_ID_Nivel = _labs(stHabMae)
                        End If

                        Dim _anexos As New List(Of Anexo)


                        ' Each Anexo node is base64-decoded. Its TipoAnexo code is looked up in
                        ' the CODIGO column to get DESIGNACAO.
                        If tipoAnexos.Rows.Count > 0 Then
                            For Each anexo As XmlNode In x.SelectNodes("Anexo")
                                ' Quotes are doubled to escape them inside the DataTable filter.
                                ' Select(...)(0) fails if no row has that code.
                                _anexos.Add(New Anexo(Convert.FromBase64String(anexo("Anexo").InnerText), CStr(tipoAnexos.Select("CODIGO = '" & TryGetInnerText(anexo("TipoAnexo"), "").Replace("'", "''") & "'")(0)("DESIGNACAO")), anexo("NomeAnexo").InnerText))
                            Next
                        End If

                        'Buscar sempre o nome do curso mais recente, as vezes os alunos mudam de turma e era buscar 
                        'o nome do curso na linha do aluno do excel, que depois verificavams e havia mais do que uma 
                        'ficavam muitos alunos por importar.
                        Dim nomeCurso = lIdMatricElec(idMatric).NomeCurso
                        m.NomeCurso = nomeCurso

                        m.Aluno_Anexos = _anexos
                        ' Only matched and fully built enrolments reach ldto.
                        ldto.Add(m)
                    End If
                End If

            Next

            ' Pending row changes in _dados are committed once, after every node has been
            ' processed.
            _dados.AcceptChanges()

        End Sub

    End Class
End Namespace
