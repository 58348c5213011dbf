Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml
Imports TalroZo.EnsinoBasico
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace Importacao.MatriculaElectronica
Public Class MatriculasBaseV2
    Inherits MatriculasBase

    Sub New()

    End Sub

    ''' <summary>
    ''' Stores the import context and creates the empty _dados schema. AcceptChanges leaves the
    ''' table with no pending changes.
    ''' </summary>
    Sub New(doc As Xml.XmlElement, lIdMatricEletronicas As Dictionary(Of String, DadosMatriculaImportar), _xls As DataSet, _anoLetivo As Int32, ByVal pkAnoLetivo As Integer, _user As String, _ip As String, ByVal _escolaID As Integer, ByVal _ano As Integer, _userId As Integer)
        Me._doc = doc
        lIdMatricElecStr = lIdMatricEletronicas
        Me.xls = _xls
        Me.AnoLetivo = _anoLetivo
        Me.PK_AnoLetivo = pkAnoLetivo
        Me.FkAno = _ano
        Me.user = _user
        Me.IP = _ip
        Me.EscolaID = _escolaID
        Me.userId = _userId
        ldto = New List(Of DTO.Matricula)
        Cursos = New List(Of DTOCurso)

        Me._dados = New DataTable()
        Me._dados.Columns.Add("Processo", GetType(Integer))
        Me._dados.Columns.Add("Doc", GetType(String))
        Me._dados.Columns.Add("Nome", GetType(String))
        Me._dados.Columns.Add("Escola", GetType(String))
        Me._dados.Columns.Add("CodEscola", GetType(Integer))
        Me._dados.Columns.Add("Preferencia", GetType(Integer))
        Me._dados.Columns.Add("AlunoExiste", GetType(Boolean))
        Me._dados.Columns.Add("ID", GetType(String))
        Me._dados.Columns.Add("CodCurso", GetType(Integer))
        Me._dados.Columns.Add("Curso", GetType(String))
        Me._dados.Columns.Add("Turma", GetType(String))
        Me._dados.Columns.Add("Matricular", GetType(Boolean))
        Me._dados.Columns.Add("PK_Matricula", GetType(Integer))
        Me._dados.Columns.Add("PK_Aluno", GetType(Integer))
        Me._dados.Columns.Add("WhereBuilded", GetType(String))
        Me._dados.Columns.Add("PK_Turma", GetType(Integer))
        Me._dados.AcceptChanges()

    End Sub

    ''' <summary>
    ''' Builds one DTO.Matricula per XML record that is both in the dictionary and in the given
    ''' spreadsheet rows. The DTOs are collected in ldto, and unknownStudents and updatedIdentities
    ''' are reset on each call.
    ''' </summary>
    Public Sub Import(rs As DataRow(), _cursos As List(Of DTOCurso))
        Me.Cursos = _cursos
        Dim iCountAlunos As Integer = 0

        Dim dqhlpTipoDoc As Dictionary(Of Integer, Integer) = DaTipoDoc()
        Dim dqhlpNivelAcad As Dictionary(Of Integer, Integer) = DaNivelAcad()
        Dim dqhlpNivelAcadDesignacao As Dictionary(Of String, Integer) = DaNivelAcadDesignacao()

        updatedIdentities = New List(Of Integer)
        unknownStudents = New List(Of String)

        ' Only the first "Matricula" node is inspected. If its "MatriculaT" child has content, the
        ' records are that node's "MatriculaT" children; otherwise they are the "Matricula" nodes
        ' themselves.
        Dim nodeList As XmlNodeList = _doc.SelectNodes("Matricula")

        For Each node As XmlNode In nodeList
            Dim e As XmlElement = node("MatriculaT")
            If (Not e Is Nothing AndAlso e.HasChildNodes) Then
                nodeList = node.SelectNodes("MatriculaT")
            End If
            Exit For
        Next
        Dim aluno_ID_Matricula_Str As String
        Dim lstAluno_ID_Matricula_Str As New List(Of String)

        For Each _aluno As XmlNode In nodeList
            aluno_ID_Matricula_Str = Nothing


            Dim dadosPessoais As XmlElement = _aluno("Aluno")
            Dim nomeAluno As String = TryGetInnerText(dadosPessoais("NomeProprio"), "").Trim() + " " + TryGetInnerText(dadosPessoais("Apelido"), "").Trim()

            aluno_ID_Matricula_Str = TryGetInnerText(_aluno("IdMatricula"), "")

            ' Records are keyed by IdMatricula. A repeated key is skipped, so the first occurrence
            ' in the file wins.
            If (lstAluno_ID_Matricula_Str.Contains(aluno_ID_Matricula_Str)) Then
                Continue For
            End If
            lstAluno_ID_Matricula_Str.Add(aluno_ID_Matricula_Str)


            ' Records absent from the dictionary are skipped silently and are not reported in
            ' unknownStudents. A Nothing dictionary skips every record.
            If lIdMatricElecStr Is Nothing Then
                Continue For
            End If
            If Not lIdMatricElecStr.ContainsKey(aluno_ID_Matricula_Str) Then
                Continue For
            End If
            ' Matches on the spreadsheet "ID" column as text. Only the first matching row is used.
            Dim rowAluno = rs.Where(Function(x) x("ID").ToString() = aluno_ID_Matricula_Str)
            ' Only records present in the dictionary but missing from the spreadsheet are
            ' reported, by the joined first name and surname.
            If rowAluno.Count() = 0 Then
                unknownStudents.Add(nomeAluno)
                Continue For
            End If
            iCountAlunos = iCountAlunos + 1

            Dim dto As New DTO.Matricula()

            dto.Aluno_ID_Matricula_Str = aluno_ID_Matricula_Str

            dto.Aluno_PK_Matricula = CInteger(CStr(rowAluno(0)("PK_Matricula")))
            dto.Pk_Turma = rowAluno(0).Try("PK_Turma", 0)

            ' A PK_Matricula of 0 marks a new enrolment. Any other value is an existing one and is
            ' listed in updatedIdentities.
            Dim matAid As Boolean = (dto.Aluno_PK_Matricula = 0)

            If Not matAid Then
                updatedIdentities.Add(dto.Aluno_PK_Matricula)
            End If
            dto.Aluno_PK_Aluno = CInteger(CStr(rowAluno(0)("PK_Aluno")))

            dto.Aluno_Processo = CInteger(CStr(rowAluno(0)("Processo")))
            dto.Aluno_NomeProprio = nomeAluno
            ' Sexo is read with no fallback, so every record must carry it.
            dto.Aluno_Sexo = dadosPessoais("Sexo").InnerText
            dto.Aluno_DataNascimento = TryGetInnerText(dadosPessoais("DataNascimento"), "")

            ' Photo, guardian relationship and course name come from the dictionary entry, not
            ' from the XML.
            dto.Aluno_FotoByte = lIdMatricElecStr.Item(aluno_ID_Matricula_Str).Foto
            dto.Aluno_CodConcelho = TryGetInnerText(dadosPessoais("ConcelhoMorada"), "")
            dto.Aluno_NaturalidadePaisSigla = Trim(TryGetInnerText(dadosPessoais("Naturalidade"), ""))
            dto.Aluno_NacionalidadeSigla = Trim(TryGetInnerText(dadosPessoais("Nacionalidade"), ""))

            dto.Aluno_CP3 = TrataCP3(TryGetInnerText(dadosPessoais("Cp3"), ""))
            dto.Aluno_CP4 = TrataCP4(TryGetInnerText(dadosPessoais("Cp4"), ""))
            dto.Aluno_CPLocalidade = TryGetInnerText(dadosPessoais("LocalPostal"), "")

            dto.Aluno_Residencia = TrataMorada(dadosPessoais)

            ' NumDoc has no fallback either and must be present.
            dto.Aluno_Doc = dadosPessoais("NumDoc").InnerText
            dto.Aluno_NIF = CInteger(TryGetInnerText(dadosPessoais("NumNif"), "0"), 0)
            dto.Aluno_NumBeneficiario = TrataTexto(TryGetInnerText(dadosPessoais("NumSns"), ""), 20)

            Dim numNiss As String = TryGetInnerText(dadosPessoais("NumNiss"), "")
            Dim numCGA As String = TryGetInnerText(dadosPessoais("NumCGA"), "")
            ' The subsidy type defaults to 1. NISS (2) takes precedence over CGA (3) when both are
            ' filled.
            dto.Aluno_IDTipoSubsidio = 1
            If (Not String.IsNullOrWhiteSpace(numNiss)) Then
                dto.Aluno_NumSubsidio = numNiss
                dto.Aluno_IDTipoSubsidio = 2
            ElseIf (Not String.IsNullOrWhiteSpace(numCGA)) Then
                dto.Aluno_NumSubsidio = numCGA
                dto.Aluno_IDTipoSubsidio = 3
            End If

            'Processar o nº do documento
            Dim val As Integer? = GetTipoDoc(dto.Aluno_Doc, TryGetInnerText(dadosPessoais("TipoDoc"), "0"), dqhlpTipoDoc)
            ' When the document type is not resolved, Aluno_ID_Doc keeps its default.
            If val.HasValue Then
                dto.Aluno_ID_Doc = val.Value
            End If

            dto.Aluno_ValidadeDoc = TryGetInnerText(dadosPessoais("DataValidadeDoc"), "")
            dto.Aluno_AnosFrequentados = CInteger(TryGetInnerText(dadosPessoais("AnosFrequentadosPreEscolar"), "0"))

            dto.Aluno_Email = TryGetInnerText(dadosPessoais("Email"), "")

            dto.Aluno_Telm = TryGetInnerText(dadosPessoais("ContactoEmergencia"), "").Replace(" ", "")
            dto.Aluno_Telf = TryGetInnerText(dadosPessoais("Telefone"), "").Replace(" ", "")

            dto.Aluno_CEI = StringToBool(TryGetInnerText(dadosPessoais("Pei"), ""))

            Dim anoAnterior As Xml.XmlElement = _aluno("AnoAnterior")
            If anoAnterior IsNot Nothing Then
                Dim motivoTransferencia As XmlElement = anoAnterior("MotivoTransferencia")
                If anoAnterior IsNot Nothing Then
                    dto.Aluno_Observacao = TryGetInnerText(motivoTransferencia, "")
                End If
            End If

            ' dadosPessoais is reused from here on for the guardian, medical and additional
            ' sections.
            dadosPessoais = _aluno("EncarregadoEducacao")
            If dadosPessoais IsNot Nothing Then
                dto.EncEdc_Parentesco = lIdMatricElecStr.Item(aluno_ID_Matricula_Str).IdParentescoEE
                ' NomeProprio, Apelido and Sexo are required whenever EncarregadoEducacao is
                ' present.
                dto.EncEdc_NomeProprio = dadosPessoais("NomeProprio").InnerText & " " & dadosPessoais("Apelido").InnerText
                dto.EncEdc_Sexo = TryGetSexoEE(dadosPessoais("Sexo").InnerText, dto.EncEdc_Parentesco, dto.Aluno_Sexo)
                dto.EncEdc_DataNascimento = TryGetInnerText(dadosPessoais("DataNascimento"), "")
                dto.EncEdc_NaturalidadePaisSigla = TryGetInnerText(dadosPessoais("Naturalidade"), "")
                dto.EncEdc_NacionalidadeSigla = TryGetInnerText(dadosPessoais("Nacionalidade"), "")

                dto.EncEdc_CP3 = TrataCP3(TryGetInnerText(dadosPessoais("Cp3Residencia"), ""))
                dto.EncEdc_CP4 = TrataCP4(TryGetInnerText(dadosPessoais("Cp4Residencia"), ""))
                dto.EncEdc_CPLocalidade = TryGetInnerText(dadosPessoais("LocalPostalResidencia"), "")


                dto.EncEdc_CodDistrito = TryGetInnerText(dadosPessoais("DistritoMorada"), "")
                dto.EncEdc_CodConcelho = TryGetInnerText(dadosPessoais("ConcelhoMorada"), "")
                dto.EncEdc_Residencia = TryGetInnerText(dadosPessoais("MoradaResidencia"), "")
                ' A blank residence falls back to the postal locality.
                If String.IsNullOrWhiteSpace(dto.EncEdc_Residencia) Then
                    dto.EncEdc_Residencia = dto.EncEdc_CPLocalidade
                End If

                dto.EncEdc_Doc = TryGetInnerText(dadosPessoais("NumDoc"), "")

                val = GetTipoDoc(dto.EncEdc_Doc, TryGetInnerText(dadosPessoais("TipoDoc"), "0"), dqhlpTipoDoc)
                If val.HasValue Then
                    dto.EncEdc_ID_Doc = val.Value
                End If

                dto.EncEdc_NIF = TryGetInnerText(dadosPessoais("NumNif"), "")
                dto.EncEdc_CodProfissao = TryGetInnerText(dadosPessoais("Profissao"), "")
                dto.EncEdc_ID_SituacaoProfissao = TrataSituacaoEmprego(CInteger(TryGetInnerText(dadosPessoais("SituacaoEmprego"), "0")), matAid)

                dto.EncEdc_Email = TryGetInnerText(dadosPessoais("Email"), "")

                dto.EncEdc_Telf = ""
                dto.EncEdc_Telm = ""
                ' A non-blank "Telefonico" fills only one of the two fields. For example, "912 345
                ' 678" becomes Telm "912345678" and Telf stays "". Any other first digit goes to
                ' Telf.
                Dim telFixo As String = TryGetInnerText(dadosPessoais("Telefonico"), "").Replace(" ", "")
                If dadosPessoais("Telefonico") IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(telFixo) Then
                    If telFixo.StartsWith("9") Then
                        dto.EncEdc_Telm = telFixo
                    Else
                        dto.EncEdc_Telf = telFixo
                    End If
                Else
                    dto.EncEdc_Telf = TryGetInnerText(dadosPessoais("TelfFixo"), "").Replace(" ", "")
                    dto.EncEdc_Telm = TryGetInnerText(dadosPessoais("Telemovel"), "").Replace(" ", "")
                End If

                Dim idNvlAcad As Integer = CInteger(TryGetInnerText(dadosPessoais("FormacaoAcademica"), "0"))
                ' An unknown academic-level code leaves EncEdc_ID_Nivel unset.
                If dqhlpNivelAcad.ContainsKey(idNvlAcad) Then
                    dto.EncEdc_ID_Nivel = dqhlpNivelAcad(idNvlAcad)
                End If

                dto.EncEdc_Niss = TryGetInnerText(dadosPessoais("NumNiss"), "")
            End If

            dto.EncEdc_Consentimentos = ParseConsentimentosFromXml(_aluno)

            'attributos existentes nas componenetes do xls
            dto.Aluno_Cod_Escola = CStr(rowAluno(0)("CodEscola"))

            'info médica
            dadosPessoais = _aluno("InformacaoMedica")
            If dadosPessoais IsNot Nothing Then
                dto.Aluno_VacinasEmDia = StringToBool(TryGetInnerText(dadosPessoais("TemVacinasEmDia"), ""))
            End If

            dadosPessoais = _aluno("InformacaoAdicional")
            If dadosPessoais IsNot Nothing Then
                dto.EscalaoAbonoFamilia = TryGetInnerText(dadosPessoais("EscalaoAbonoFamilia"), "")
                dto.Aluno_TemComputador = StringToBoolNullable(dadosPessoais, "TemComputador")
                dto.Aluno_AcessoInternet = StringToBoolNullable(dadosPessoais, "TemAcessoInternet")
                dto.Aluno_NEE = StringToBool(TryGetInnerText(dadosPessoais("NecessEspecificas"), ""))

                ' MotivoPai and MotivoMae are read from the record itself, not from
                ' InformacaoAdicional. They are still evaluated only when InformacaoAdicional
                ' exists. A value of 1 or 2 marks the parent as unknown; a missing element gives
                ' False.
                dto.Pai_Desconhecido = CInteger(TryGetInnerText(_aluno("MotivoPai"), "0")).IsIn(1, 2)
                dto.Mae_Desconhecido = CInteger(TryGetInnerText(_aluno("MotivoMae"), "0")).IsIn(1, 2)

                ' The designation is trimmed and lower-cased before lookup, so it matches only
                ' keys stored that way.
                Dim nvlAcadHlp As String = Trim(TryGetInnerText(dadosPessoais("HabilitacoesLiterariasPai"), "")).ToLower()
                If dqhlpNivelAcadDesignacao.ContainsKey(nvlAcadHlp) Then dto.Pai_ID_Nivel = dqhlpNivelAcadDesignacao(nvlAcadHlp)

                nvlAcadHlp = Trim(TryGetInnerText(dadosPessoais("HabilitacoesLiterariasMae"), "")).ToLower()
                If dqhlpNivelAcadDesignacao.ContainsKey(nvlAcadHlp) Then dto.Mae_ID_Nivel = dqhlpNivelAcadDesignacao(nvlAcadHlp)
            End If

            Dim cursoSigla As String = lIdMatricElecStr.Item(aluno_ID_Matricula_Str).NomeCurso
            dto.NomeCurso = cursoSigla

            ldto.Add(dto)
        Next

        _dados.AcceptChanges()

    End Sub
End Class
End Namespace
