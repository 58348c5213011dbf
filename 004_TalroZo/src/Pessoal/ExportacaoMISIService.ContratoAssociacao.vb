' Builds the school's personnel export as an XML document, saves it, checks it against the schema
' files it is given, and then zips it and either stops there or sends it. The document has a
' header, a block describing the school, and then one entry for each teaching and each
' non-teaching employee in the supplied list. Versao is decided by the first four characters of
' the school year. It switches a group of elements between two layouts. The validation step works
' through class-level state: ListaErros, ListaErrosComXml, CaminhoXML and Reader are set or read
' around the ValidaXSDVersao call. The outcome goes back to the caller as a dictionary of message
' lists keyed by result code.
Imports System.Xml
Imports InovarDal
Imports InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_

Namespace Pessoal
Partial Public Class ExportacaoMISIService


    ''' <summary>
    ''' Returns a dictionary keyed by outcome code, and every key holds a list of strings. Key 1
    ''' means the zip was sent. Key 2 holds the zip path. Key 3 holds error or status messages. Keys
    ''' 4 and 5 hold the two validation error lists. Lista supplies the employees, and only entries
    ''' whose Docente is "S" or "N" are exported. DadosExportacao supplies the contact details of
    ''' the person responsible. Caminho and NomeFicheiro give the folder and XML file name, and
    ''' FichStruct and GlobalStruct go straight to the schema validation. The XML file is written to
    ''' disk, and on most paths it is deleted again before returning.
    ''' </summary>
    Public Function ExportaMinisterioEducacaoContratoAssoc(ByVal Ano As Integer, Mes As Integer, AnoLect As String, TipoEnvio As Integer, ContratoAssociacao As Boolean, ExportarVencimentoUnico As Boolean, ByVal Caminho As String, NomeFicheiro As String, DadosExportacao As DTOExpPessoalMISI, Lista As List(Of DTODadosPessoalMISI), FichStruct As String, GlobalStruct As String, SoGerarFicheiro As Boolean) As Dictionary(Of Integer, List(Of String))
        Dim dic As New Dictionary(Of Integer, List(Of String))
        Dim StrSelect As String = ""
        Dim xmlDoc As XmlDocument = New XmlDocument
        Dim DadosEscola() As String = {"", "", ""}
        Dim aux_tab As DataTable
        Dim root As XmlElement
        Dim cabecalho As XmlElement
        Dim conteudo As XmlElement
        Dim Filho As XmlElement
        Dim Seccao As XmlElement
        Dim FilhoH As XmlElement
        Dim FilhoH2 As XmlElement
        Dim FilhoD As XmlElement
        Dim FilhoC As XmlElement
        Dim Ficheiro As XmlProcessingInstruction
        Dim CodEscolaNovo As String
        Dim ESCALAO As Integer
        Dim Versao As Boolean
        Dim sit As Integer
        Dim datasInicioFim() As String
        Dim ProvisorioEFinal() As String
        ' The string becomes a Date through VB's culture-dependent conversion, so the "dd-MM-yyyy"
        ' text only means 1 September when the current culture reads day first. For AnoLect
        ' "2011/2012", Mid(AnoLect, 1, 4) is "2011", which gives inicio 01-09-2011 and fim
        ' 31-12-2011. Later, inicio is put into the cargos query as text.
        Dim inicio As Date = "01-09-" & Mid(AnoLect, 1, 4)
        Dim fim As Date = "31-12-" & Mid(AnoLect, 1, 4)
        'Vencimento
        Dim inicio2 As Date = "01-01-" & (CType(Mid(AnoLect, 1, 4), Short) + 1)
        Dim fim2 As Date = "31-08-" & (CType(Mid(AnoLect, 1, 4), Short) + 1)

        Dim pessoalService As New PessoalService()
        pessoalService.DevDcInformacaoDescontosSegSocialPessoal()
        pessoalService.DevDcInformacaoDescontosCGAPessoal()
        pessoalService.DevIdDescontoCaixaReligiosa()
        pessoalService.DevDcDescontosNumBenef()

        Dim exportacaoService As New ExportacoesService()

        ' Versao is True only when the school year starts after 2010. For example, "2011/2012"
        ' gives True and "2010/2011" leaves it False. When Versao is True, the teacher's
        ' social-security numbers, NivelCCT, residence, weekly hours, pay and ContratoME elements
        ' are left out. Non-teaching staff then get their qualifications instead.
        If CType(Mid(AnoLect, 1, 4), Short) > 2010 Then
            Versao = True
        End If

        Dim dia As String
        Dim anoEdu As Integer
        Dim inicioAno As Date
        Dim fimAno As Date

        dia = If(Day(Today()) < 10, "0", "") & Day(Today())

        If Mes = 1 Then
            anoEdu = Ano - 1
        Else
            anoEdu = Mes - 1
        End If

        Select Case Mes
            Case 1, 2, 3, 4, 5, 6, 7, 8
                inicioAno = CType("01-09-" & (Ano - 1), Date)
                fimAno = CType("31-08-" & Ano, Date)
            Case Else
                inicioAno = CType("01-09-" & Ano, Date)
                fimAno = CType("31-08-" & (Ano + 1), Date)
        End Select

        Dim objEscola As DALVENC.Escola

        Dim lista_dados_educador As List(Of DTODadosPessoalMISI)

        ' The school record is built with the argument 1, and it supplies the name, address,
        ' contacts, NIF and NIB written below. It also gives the name and abbreviation passed to
        ' DaTempoServicoDocente for every employee.
        objEscola = New DALVENC.Escola(1)
        CodEscolaNovo = UtilService.VerificaTamanhoCampo(objEscola.Codigonovo, 7)

        ' The root element carries the xsi namespace declaration. The "xml" processing instruction
        ' is inserted before the first child, so it comes ahead of the root element when the
        ' document is saved.
        xmlDoc.LoadXml("<EscolaPrivada xmlns:xsi='http://www.w3.org/2001/XMLSchema-instance'/>")
        root = xmlDoc.DocumentElement
        Ficheiro = xmlDoc.CreateProcessingInstruction("xml", "version='1.0' encoding='iso-8859-1'")
        xmlDoc.InsertBefore(Ficheiro, xmlDoc.ChildNodes.Item(0))

        ' The header elements are appended in a fixed order: school code (sized to 7), NIF (sized
        ' to 9), economic year, school year, the TipoEnvio value as Momento, and a constant Tipo
        ' of "2". The schema check later in this method works on the document in this order.
        CriaLinha(xmlDoc, root, "CodEscola", CodEscolaNovo, False, True)
        CriaLinha(xmlDoc, root, "NIF", UtilService.VerificaTamanhoCampo(objEscola.Nc, 9), False, True)

        CriaLinha(xmlDoc, root, "AnoEconomico", CStr(Ano), False, True)

        CriaLinha(xmlDoc, root, "AnoLectivo", AnoLect, False, True)

        CriaLinha(xmlDoc, root, "Momento", CStr(TipoEnvio), False, True)
        CriaLinha(xmlDoc, root, "Tipo", "2", False, True)
        cabecalho = xmlDoc.CreateElement("Extraccao")
        root.AppendChild(cabecalho)

        ' Builds today's date as yyyy-MM-dd by padding month and day below 10 with a leading zero.
        ' For example, 5 March 2012 becomes "2012-03-05". The same padding pattern is used for
        ' every date written in this method.
        CriaLinha(xmlDoc, cabecalho, "DataExtraccao", Year(Today()) & "-" & IIf(Month(Today()) < 10, "0", "") & Month(Today()) & "-" & IIf(Day(Today()) < 10, "0", "") & Day(Today()), False, True)
        Dim Nome_Responsavel As String = DadosExportacao.Nome_Responsavel
        Dim Telefone_Responsavel As String = DadosExportacao.Telefone_Responsavel
        Dim Fax_Responsavel As String = DadosExportacao.Fax_Responsavel
        Dim Email_Responsavel As String = DadosExportacao.Email_Responsavel

        ' When the name or the email is empty, CriaLinha gets an empty value with True as its
        ' fifth argument. When a value is present, it gets False.
        If Nome_Responsavel <> "" Then
            CriaLinha(xmlDoc, cabecalho, "NomeResponsavel", Nome_Responsavel, False, True)
        Else
            CriaLinha(xmlDoc, cabecalho, "NomeResponsavel", "", True, True)
        End If

        If Email_Responsavel <> "" Then
            CriaLinha(xmlDoc, cabecalho, "EmailResponsavel", Email_Responsavel, False, True)
        Else
            CriaLinha(xmlDoc, cabecalho, "EmailResponsavel", "", True, True)
        End If

        ' The digits written come from the responsible's phone. An empty phone is sent as nine
        ' zeros, and the fax works the same way.
        If Telefone_Responsavel <> "" Then
            CriaLinha(xmlDoc, cabecalho, "TelefoneResponsavel", UtilService.VerificaTamanhoCampo(UtilService.RetiraLetrasDosNumeros(Telefone_Responsavel), 9), False, True)
        Else
            CriaLinha(xmlDoc, cabecalho, "TelefoneResponsavel", "000000000", False, True)
        End If
        ' An empty fax is written as nine zeros with True as the fifth argument. The empty phone
        ' branch above passes False in the same position.
        If Fax_Responsavel <> "" Then
            CriaLinha(xmlDoc, cabecalho, "FaxResponsavel", UtilService.VerificaTamanhoCampo(UtilService.RetiraLetrasDosNumeros(Fax_Responsavel), 9), False, True)
        Else
            CriaLinha(xmlDoc, cabecalho, "FaxResponsavel", "000000000", True, True)
        End If

        CriaLinha(xmlDoc, cabecalho, "Software_versao", "GestRecP 3.0 (2012.1.128)", False, True)

        'Dados Caracterização ENTIDADE EXPLORADORA
        conteudo = xmlDoc.CreateElement("Caracterizacao")
        root.AppendChild(conteudo)

        CriaLinha(xmlDoc, conteudo, "NomeEscola", objEscola.EscolaX, False, True)
        CriaLinha(xmlDoc, conteudo, "Morada", objEscola.Local, False, True)

        ' Reads the school table left-joined to the pedagogical-autonomy table. Only the first row
        ' returned is used, to supply the postal code id, NISS, CGA code, holder entity,
        ' authorisation data and lotação.
        Dim tabEscola As DataTable = DALVENC.DB.Select().From(DALVENC.Escola.Schema).LeftOuterJoin(DALVENC.Me_AutonomiaPedagogica.IdColumn, DALVENC.Escola.AutonomiaPedagogicaColumn).ExecuteDataSet().Tables(0)
        Dim CodPostalEntidadeExp As String = ""
        Dim rowEscola As DataRow
        ' Everything from CodigoPostal down to the Contrato elements is written only when that
        ' query returns a row. With no row, Caracterizacao holds just NomeEscola and Morada.
        If tabEscola.Rows.Count <> 0 Then
            rowEscola = tabEscola.Rows(0)
            If Not IsDBNull(rowEscola("ID_Codigo_Postal")) Then
                ' Builds the postal code as "Codigo-CP3 Localidade", and each part is added only
                ' when its column is not null. For example, "1000", "001" and "Lisboa" give
                ' "1000-001 Lisboa". If no postal code row matches, an empty CodigoPostal is still
                ' written.
                StrSelect = "SELECT Codigo, CP3, Localidade FROM T_CODIGOS_POSTAIS WHERE (ID_Codigo_Postal = " & rowEscola.Try(Of Integer)("ID_Codigo_Postal", 0) & ") GROUP BY Codigo, CP3, Localidade"
                aux_tab = SQL.Q(VencimentosP, StrSelect, SQL.EmptyParam)
                If aux_tab.Rows.Count <> 0 Then
                    If Not IsDBNull(aux_tab.Rows(0)("Codigo")) Then
                        CodPostalEntidadeExp = aux_tab.Rows(0).Try(Of String)("Codigo", "")
                    End If
                    If Not IsDBNull(aux_tab.Rows(0)("CP3")) Then CodPostalEntidadeExp &= "-" & aux_tab.Rows(0).Try(Of String)("CP3", "")
                    If Not IsDBNull(aux_tab.Rows(0)("Localidade")) Then CodPostalEntidadeExp &= " " & aux_tab.Rows(0).Try(Of String)("Localidade", "")
                End If
            End If

            CriaLinha(xmlDoc, conteudo, "CodigoPostal", CodPostalEntidadeExp, False, True)

            CriaLinha(xmlDoc, conteudo, "Email", objEscola.Email, False, True)
            CriaLinha(xmlDoc, conteudo, "Telefone", UtilService.VerificaTamanhoCampo(UtilService.RetiraLetrasDosNumeros(objEscola.Telefone), 9), False, True)
            CriaLinha(xmlDoc, conteudo, "Fax", UtilService.VerificaTamanhoCampo(UtilService.RetiraLetrasDosNumeros(objEscola.Fax), 9), False, True)
            CriaLinha(xmlDoc, conteudo, "NIF", UtilService.VerificaTamanhoCampo(objEscola.Nc, 9), False, True)
            CriaLinha(xmlDoc, conteudo, "NIB", UtilService.VerificaTamanhoCampo(objEscola.Nib, 21), False, True)
            ' A null NumeroSS is sent as eleven zeros, which matches the width of 11 used for a
            ' real value. A null CodigoCGA is likewise sent as six zeros, matching its width of 6.
            If IsDBNull(rowEscola.Item("NumeroSS")) Then
                CriaLinha(xmlDoc, conteudo, "NISS", "00000000000", False, True)
            Else
                CriaLinha(xmlDoc, conteudo, "NISS", UtilService.VerificaTamanhoCampo(rowEscola.Try(Of String)("NumeroSS", ""), 11), False, True)
            End If
            If IsDBNull(rowEscola.Item("CodigoCGA")) Then
                CriaLinha(xmlDoc, conteudo, "NCGA", "000000", False, True)
            Else
                CriaLinha(xmlDoc, conteudo, "NCGA", UtilService.VerificaTamanhoCampo(rowEscola.Try(Of String)("CodigoCGA", ""), 6), False, True)
            End If

            'entidade titular / autorizacao provisória / autonomia pedagogica / paralelismo pedagogico
            StrSelect = "SELECT CASE WHEN (EscolaAutonomiaPedagogico.IDAutonomia = 0) THEN CAST(EscolaAutonomiaPedagogico.IDAutonomia AS VARCHAR(10)) ELSE ME_AutonomiaPedagogica.CodAutonomia END AS CodAutonomia, NivelEnsino, DataAutonomia FROM EscolaAutonomiaPedagogico LEFT OUTER JOIN ME_AutonomiaPedagogica ON EscolaAutonomiaPedagogico.IDAutonomia = ME_AutonomiaPedagogica.ID"
            ' The CASE returns the text "0" for a row whose IDAutonomia is 0 and the catalogue
            ' code otherwise. The loop below relies on that "0" to choose between a bare element
            ' and one with attributes.
            aux_tab = SQL.Q(VencimentosP, StrSelect, SQL.EmptyParam)
            Dim aux As Integer = 0
            For Each rowAut As DataRow In aux_tab.Rows
                ' At most two AutonomiaPedagogica elements are written. The counter stops the loop
                ' once two rows have been processed, whatever kind they were.
                If aux = 2 Then Exit For
                If rowAut.Try(Of String)("CodAutonomia", "") = "0" Then
                    CriaLinha(xmlDoc, conteudo, "AutonomiaPedagogica", CStr(rowAut("CodAutonomia")), False, True)
                Else
                    ' The attribute string is built as name*value pairs joined by "#". Here it
                    ' gives NivelEnsinoAP and DataAutonomia, and the date is formatted as
                    ' yyyy-MM-dd. DataAutonomia is cast to Date directly, so it must be non-null
                    ' for any non-"0" row.
                    CriaLinhaComAtributos(xmlDoc, conteudo, "AutonomiaPedagogica", CStr(rowAut("CodAutonomia")), "NivelEnsinoAP*" & rowAut.Try(Of String)("NivelEnsino", "") & "#DataAutonomia*" & Year(CType(rowAut("DataAutonomia"), Date)) & "-" & IIf(Month(CType(rowAut("DataAutonomia"), Date)) < 10, "0", "") & Month(CType(rowAut("DataAutonomia"), Date)) & "-" & IIf(Day(CType(rowAut("DataAutonomia"), Date)) < 10, "0", "") & Day(CType(rowAut("DataAutonomia"), Date)))
                End If
                aux += 1
            Next

            ' Follows the same rules as the autonomy block above: "0" for an IDPararelismo of 0,
            ' at most two elements, and NivelEnsinoPP and DataParalelismo attributes for real
            ' codes.
            StrSelect = "SELECT CASE WHEN (EscolaParalelismoPedagogico.IDPararelismo = 0) THEN CAST(EscolaParalelismoPedagogico.IDPararelismo AS VARCHAR(50)) ELSE ME_ParalelismoPedagogico.CodParalelismo END AS CodParalelismo, NivelEnsino, DataParalelismo FROM EscolaParalelismoPedagogico LEFT OUTER JOIN ME_ParalelismoPedagogico ON EscolaParalelismoPedagogico.IDPararelismo = ME_ParalelismoPedagogico.ID"
            aux_tab = SQL.Q(VencimentosP, StrSelect, SQL.EmptyParam)
            Dim auxPar As Integer = 0
            For Each rowPar As DataRow In aux_tab.Rows
                If auxPar = 2 Then Exit For
                If rowPar.Try(Of String)("CodParalelismo", "") = "0" Then
                    CriaLinha(xmlDoc, conteudo, "ParalelismoPedagogico", CStr(rowPar("CodParalelismo")), False, True)
                Else
                    CriaLinhaComAtributos(xmlDoc, conteudo, "ParalelismoPedagogico", CStr(rowPar("CodParalelismo")), "NivelEnsinoPP*" & rowPar.Try(Of String)("NivelEnsino", "") & "#DataParalelismo*" & Year(CType(rowPar("DataParalelismo"), Date)) & "-" & IIf(Month(CType(rowPar("DataParalelismo"), Date)) < 10, "0", "") & Month(CType(rowPar("DataParalelismo"), Date)) & "-" & IIf(Day(CType(rowPar("DataParalelismo"), Date)) < 10, "0", "") & Day(CType(rowPar("DataParalelismo"), Date)))
                End If
                auxPar += 1
            Next

            ' EntidadeTitular is always written, and its Tipo attribute comes from
            ' TipoEntidadeTitular. When the type is null, Tipo is "0" and Designacao is empty.
            ' When the holder name is null, Designacao is also empty.
            If IsDBNull(rowEscola.Item("TipoEntidadeTitular")) Then
                Filho = xmlDoc.CreateElement("EntidadeTitular")
                conteudo.AppendChild(Filho)
                Filho.SetAttribute("Tipo", "0")
                CriaLinha(xmlDoc, Filho, "Designacao", "", False, False)
            Else
                Filho = xmlDoc.CreateElement("EntidadeTitular")
                conteudo.AppendChild(Filho)
                Filho.SetAttribute("Tipo", CStr(rowEscola("TipoEntidadeTitular")))
                If IsDBNull(rowEscola.Item("EntidadeTitular")) Then
                    CriaLinha(xmlDoc, Filho, "Designacao", "", False, False)
                Else
                    CriaLinha(xmlDoc, Filho, "Designacao", CStr(rowEscola("EntidadeTitular")), False, False)
                End If
                'se for condominio ou colectividade de utilidade publica
                If rowEscola.Try(Of Integer)("TipoEntidadeTitular", 0) = 2 Then
                    ' For holder type 2, every row of the holder-elements table becomes an
                    ' Elementos child. The query has no filter, so it takes all rows in the table.
                    Dim dtelem As DataTable = DALVENC.DB.Select().From(DALVENC.EscolaEntidadeElemento.Schema).ExecuteDataSet().Tables(0)
                    For Each rowR As DataRow In dtelem.Rows
                        CriaLinha(xmlDoc, Filho, "Elementos", rowR.Try(Of String)("Elemento", ""), False, True)
                    Next
                End If
            End If

            ' Autorizacao is always appended. Its children are optional: the first provisional
            ' authorisation date is written only when present, in yyyy-MM-dd form.
            Dim autorizacao As XmlElement = xmlDoc.CreateElement("Autorizacao")
            conteudo.AppendChild(autorizacao)
            If Not IsDBNull(rowEscola("Data1Autorizacao")) Then
                CriaLinha(xmlDoc, autorizacao, "Data1aAutorizProv", Year(CType(rowEscola("Data1Autorizacao"), Date)) & "-" & IIf(Month(CType(rowEscola("Data1Autorizacao"), Date)) < 10, "0", "") & Month(CType(rowEscola("Data1Autorizacao"), Date)) & "-" & IIf(Day(CType(rowEscola("Data1Autorizacao"), Date)) < 10, "0", "") & Day(CType(rowEscola("Data1Autorizacao"), Date)), False, True)
            End If
            ' NumAlvara is written only when the number is non-null and non-empty and DataAlvara
            ' is non-null. Its issue date goes in the DataEmissao attribute. NumAutorizDef below
            ' follows the same rule with NumAutorizacaoDef and DataAutorizacao.
            If Not IsDBNull(rowEscola("NumAlvara")) AndAlso (rowEscola.Try(Of String)("NumAlvara", "") <> "" And Not IsDBNull(rowEscola("DataAlvara"))) Then
                CriaLinhaComAtributos(xmlDoc, autorizacao, "NumAlvara", rowEscola.Try("NumAlvara"), "DataEmissao*" & Year(CType(rowEscola("DataAlvara"), Date)) & "-" & IIf(Month(CType(rowEscola("DataAlvara"), Date)) < 10, "0", "") & Month(CType(rowEscola("DataAlvara"), Date)) & "-" & IIf(Day(CType(rowEscola("DataAlvara"), Date)) < 10, "0", "") & Day(CType(rowEscola("DataAlvara"), Date)))
            End If
            If Not IsDBNull(rowEscola("NumAutorizacaoDef")) AndAlso (rowEscola.Try(Of String)("NumAutorizacaoDef", "") <> "" And Not IsDBNull(rowEscola("DataAutorizacao"))) Then
                CriaLinhaComAtributos(xmlDoc, autorizacao, "NumAutorizDef", rowEscola.Try("NumAutorizacaoDef"), "DataEmissao*" & Year(CType(rowEscola("DataAutorizacao"), Date)) & "-" & IIf(Month(CType(rowEscola("DataAutorizacao"), Date)) < 10, "0", "") & Month(CType(rowEscola("DataAutorizacao"), Date)) & "-" & IIf(Day(CType(rowEscola("DataAutorizacao"), Date)) < 10, "0", "") & Day(CType(rowEscola("DataAutorizacao"), Date)))
            End If

            ' LotacaoAutorizada comes from NumTurmas, and "0" is used when the column is null.
            If IsDBNull(rowEscola.Item("NumTurmas")) Then
                CriaLinha(xmlDoc, autorizacao, "LotacaoAutorizada", "0", False, True)
            Else
                CriaLinha(xmlDoc, autorizacao, "LotacaoAutorizada", rowEscola.Try(Of String)("NumTurmas", "0"), False, True)
            End If

            ''tipo contrato associacao
            StrSelect = "SELECT ME_ContratoME.CodContratoME FROM EscolaTipoContratoME INNER JOIN ME_ContratoME ON EscolaTipoContratoME.IDTipoContrato = ME_ContratoME.ID "
            ' Each contract type linked to the school adds one Contrato element under
            ' Caracterizacao, in the order the query returns them.
            aux_tab = SQL.Q(VencimentosP, StrSelect, SQL.EmptyParam)
            For Each rowContr As DataRow In aux_tab.Rows
                CriaLinha(xmlDoc, conteudo, "Contrato", CStr(rowContr("CodContratoME")), False, True)
            Next
        End If


        'Pessoal
        conteudo = xmlDoc.CreateElement("Pessoal")
        root.AppendChild(conteudo)

        ' 1 January 1900 is used as the "no date" value. Row.Try returns it for a null
        ' DataConclusao, so comparing against it tells a missing date from a real one.
        Dim DataNula As Date = New DateTime(1900, 1, 1)

        ' Teaching staff are the list entries with Docente "S", sorted by name. Entries with any
        ' other value are handled by the non-teaching loop only if that value is "N".
        lista_dados_educador = Lista.FindAll(Function(x) x.Docente = "S").OrderBy(Function(y) y.Nome).ToList()

        Dim FilhoPessoal As XmlElement = xmlDoc.CreateElement("PessoalDocente")
        conteudo.AppendChild(FilhoPessoal)

        ' Each teacher gets one Docente element. Its children are appended in a fixed order:
        ' identity, social security, qualifications, contract, service time, direction, hours,
        ' teaching activity, pay, contracts, substitution, situation and end date.
        For Each de As DTODadosPessoalMISI In lista_dados_educador

            Filho = xmlDoc.CreateElement("Docente")
            FilhoPessoal.AppendChild(Filho)
            CriaLinha(xmlDoc, Filho, "Nome", de.Nome, False, True)
            ' Spaces are removed from the identification number, and its type goes in the Tipo
            ' attribute.
            CriaLinhaComAtributos(xmlDoc, Filho, "DocIdent", de.DescrIdentificacao.Replace(" ", ""), "Tipo*" & de.TipoIdentificacao)
            CriaLinha(xmlDoc, Filho, "DataNascimento", Year(de.DataNas) & "-" & IIf(Month(de.DataNas) < 10, "0", "") & Month(de.DataNas) & "-" & IIf(Day(de.DataNas) < 10, "0", "") & Day(de.DataNas), False, True)
            CriaLinha(xmlDoc, Filho, "Sexo", de.Sexo, False, True)
            CriaLinha(xmlDoc, Filho, "NIF", UtilService.VerificaTamanhoCampo(de.CF, 9), False, True)

            ' This block is written only for school years starting in 2010 or earlier, when Versao
            ' is False.
            If Not Versao Then
                Seccao = xmlDoc.CreateElement("PSocial")
                Filho.AppendChild(Seccao)

                ' One NumPSocial is written per scheme, each sized to 11 characters: Tipo 2 for
                ' CGA, Tipo 1 for social security and Tipo 3 for the religious fund. CGA and
                ' social security are skipped only when the value is "0". The religious fund is
                ' also skipped when empty.
                If de.NumCGA <> "0" Then
                    CriaLinhaComAtributos(xmlDoc, Seccao, "NumPSocial", UtilService.VerificaTamanhoCampo(de.NumCGA, 11), "Tipo*2")
                End If
                If de.NumSS <> "0" Then
                    CriaLinhaComAtributos(xmlDoc, Seccao, "NumPSocial", UtilService.VerificaTamanhoCampo(de.NumSS, 11), "Tipo*1")
                End If
                If de.NumCaixaRel <> "0" And de.NumCaixaRel <> "" Then
                    CriaLinhaComAtributos(xmlDoc, Seccao, "NumPSocial", UtilService.VerificaTamanhoCampo(de.NumCaixaRel, 11), "Tipo*3")
                End If

                'vai buscar o codigo indice da tabela ME_CCT
                If Not IsDBNull(de.ESCALAO) Then
                    ' DaCodIndice turns the stored escalão into an index code, and True is passed
                    ' for teaching staff. A result of 0 means NivelCCT is left out.
                    ESCALAO = DaCodIndice(de.ESCALAO, True)
                    If Not ESCALAO = 0 Then
                        CriaLinha(xmlDoc, Filho, "NivelCCT", CStr(ESCALAO), False, True)
                    End If
                End If

                CriaLinha(xmlDoc, Filho, "FreguesiaResidencia", de.CodFreg, False, True)
            End If

            ' Qualifications are read per employee, ordered by completion date. Each row adds one
            ' Habilitacao under Habilitacoes. An employee with no rows gets an empty Habilitacoes
            ' element.
            FilhoH = xmlDoc.CreateElement("Habilitacoes")
            Filho.AppendChild(FilhoH)
            StrSelect = "SELECT PessoalHabilitacoes.CursoOutro, PessoalHabilitacoes.Classificacao, PessoalHabilitacoes.DataConclusao, ME_FormacaoAcademica.CodFormacao, ME_CursosSuperiores.CodCurso , PessoalHabilitacoes.Curso, PessoalHabilitacoes.Instituicao, ME_Universidades.Codigo, PessoalHabilitacoes.InstituicaoOutra "
            StrSelect &= "FROM PessoalHabilitacoes LEFT OUTER JOIN ME_Universidades ON PessoalHabilitacoes.Instituicao = ME_Universidades.ID LEFT OUTER JOIN ME_FormacaoAcademica ON PessoalHabilitacoes.Habilitacao = ME_FormacaoAcademica.ID LEFT OUTER JOIN ME_CursosSuperiores ON PessoalHabilitacoes.Curso = ME_CursosSuperiores.ID "
            StrSelect &= "WHERE (PessoalHabilitacoes.Fk_Pessoal = " & de.IdFuncionario & ") "
            StrSelect &= "ORDER BY PessoalHabilitacoes.DataConclusao"
            aux_tab = SQL.Q(VencimentosP, StrSelect, SQL.EmptyParam)
            For Each rowHab As DataRow In aux_tab.Rows
                FilhoH2 = xmlDoc.CreateElement("Habilitacao")
                FilhoH.AppendChild(FilhoH2)

                ' When the row has no academic-training code, only an empty FormacaoAcademica is
                ' written. The university, course, grade and date are then skipped for that row.
                If IsDBNull(rowHab("CodFormacao")) Then
                    CriaLinha(xmlDoc, FilhoH2, "FormacaoAcademica", "", False, True)
                Else
                    CriaLinha(xmlDoc, FilhoH2, "FormacaoAcademica", rowHab.Try(Of String)("CodFormacao", ""), False, True)
                    If IsDBNull(rowHab("Codigo")) Then
                        ' Without a university catalogue code, the stored institution value and
                        ' the free-text InstituicaoOutra are joined with a space. DesignacaoCurso
                        ' below falls back the same way, using Curso and CursoOutro.
                        CriaLinha(xmlDoc, FilhoH2, "Universidade_Faculdade", rowHab.Try(Of String)("Instituicao", "") & " " & rowHab.Try(Of String)("InstituicaoOutra", ""), False, True)
                    Else
                        CriaLinha(xmlDoc, FilhoH2, "Universidade_Faculdade", rowHab.Try(Of String)("Codigo", ""), False, True)
                    End If
                    If IsDBNull(rowHab("CodCurso")) Then
                        CriaLinha(xmlDoc, FilhoH2, "DesignacaoCurso", rowHab.Try(Of String)("Curso", "") & " " & rowHab.Try(Of String)("CursoOutro", ""), False, True)
                    Else
                        CriaLinha(xmlDoc, FilhoH2, "DesignacaoCurso", rowHab.Try(Of String)("CodCurso", ""), False, True)
                    End If
                    If IsDBNull(rowHab("Classificacao")) Then
                        CriaLinha(xmlDoc, FilhoH2, "ClassificacaoCurso", "", False, False)
                    Else
                        CriaLinha(xmlDoc, FilhoH2, "ClassificacaoCurso", rowHab.Try(Of String)("Classificacao", ""), False, False)
                    End If

                    ' A null DataConclusao comes back as 1900-01-01 and is sent as an empty
                    ' element. Any other date is written as yyyy-MM-dd.
                    If rowHab.Try(Of Date)("DataConclusao", New DateTime(1900, 1, 1)) = DataNula Then
                        CriaLinha(xmlDoc, FilhoH2, "DataConclusao", "", False, True)
                    Else
                        CriaLinha(xmlDoc, FilhoH2, "DataConclusao", Year(rowHab.Try(Of Date)("DataConclusao", New DateTime(1900))) & "-" & IIf(Month(rowHab.Try(Of Date)("DataConclusao", New DateTime(1900, 1, 1))) < 10, "0", "") & Month(rowHab.Try(Of Date)("DataConclusao", New DateTime(1900, 1, 1))) & "-" & IIf(Day(rowHab.Try(Of Date)("DataConclusao", New DateTime(1900, 1, 1))) < 10, "0", "") & Day(rowHab.Try(Of Date)("DataConclusao", New DateTime(1900, 1, 1))), False, True)
                    End If
                End If

            Next

            Dim dataEmProfissionalizacao As Date = New DateTime(1900, 1, 1)
            CriaLinha(xmlDoc, Filho, "HabDocencia", de.CodHabDocencia.ToString, False, True)
            ' A professional-training completion date equal to the 1900-01-01 value counts as
            ' still in training, so EmProfissionalizacao becomes "true". Any real date gives
            ' "false".
            If de.DataConcProf = dataEmProfissionalizacao Then
                CriaLinha(xmlDoc, Filho, "EmProfissionalizacao", "true", False, True)
            Else
                CriaLinha(xmlDoc, Filho, "EmProfissionalizacao", "false", False, True)
            End If
            CriaLinha(xmlDoc, Filho, "GrupoDocencia", de.GR, False, True)
            CriaLinha(xmlDoc, Filho, "Acumulacao", de.TipoAcumulacao.ToString, False, True)

            'contrato trabalho
            Seccao = xmlDoc.CreateElement("ContratoTrabalho")
            Filho.AppendChild(Seccao)
            ' Maps the stored contract type to the exported code: 8 becomes 1, 9 and 10 become 2,
            ' 12 becomes 4, and every other value becomes 3.
            Select Case de.Vinculo
                Case 8
                    CriaLinha(xmlDoc, Seccao, "Vinculo", "1", False, True)
                Case 9, 10
                    CriaLinha(xmlDoc, Seccao, "Vinculo", "2", False, True)
                Case 12
                    CriaLinha(xmlDoc, Seccao, "Vinculo", "4", False, True)
                Case Else
                    CriaLinha(xmlDoc, Seccao, "Vinculo", "3", False, True)
            End Select

            CriaLinha(xmlDoc, Seccao, "Inicio", Year(de.InicioVinculo) & "-" & IIf(Month(de.InicioVinculo) < 10, "0", "") & Month(de.InicioVinculo) & "-" & IIf(Day(de.InicioVinculo) < 10, "0", "") & Day(de.InicioVinculo), False, True)
            ' Termo is written only when the contract end date is not the 1900-01-01 value.
            ' Open-ended contracts therefore carry only Inicio.
            If de.TermoVinculo <> dataEmProfissionalizacao Then
                CriaLinha(xmlDoc, Seccao, "Termo", Year(de.TermoVinculo) & "-" & IIf(Month(de.TermoVinculo) < 10, "0", "") & Month(de.TermoVinculo) & "-" & IIf(Day(de.TermoVinculo) < 10, "0", "") & Day(de.TermoVinculo), False, True)
            End If

            'tempo serviço
            Seccao = xmlDoc.CreateElement("TempoServico")
            Filho.AppendChild(Seccao)
            ' DaTempoServicoDocente returns "#"-separated fields. The first is written as
            ' Estabelecimento and the second as Ensino, so the string must have at least two
            ' fields or the index access fails.
            Dim tempo_aux As String = DaTempoServicoDocente(de.IdFuncionario, objEscola.EscolaX, objEscola.Abreviatura)
            datasInicioFim = Split(tempo_aux, "#")
            CriaLinha(xmlDoc, Seccao, "Estabelecimento", datasInicioFim(0), False, True)
            CriaLinha(xmlDoc, Seccao, "Ensino", datasInicioFim(1), False, True)


            ' DireccaoPedagogica is always written, as "true" or "false", depending on whether the
            ' employee is pedagogical director in the economic year Ano.
            Dim ehDirector As Boolean = VerificaDirectorPedagógico(de.IdFuncionario, Ano)
            If ehDirector Then
                CriaLinha(xmlDoc, Filho, "DireccaoPedagogica", "true", False, True)
            Else
                CriaLinha(xmlDoc, Filho, "DireccaoPedagogica", "false", False, True)
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If Not Versao Then
                ' HorasSemanais is appended even when the employee has no weekly-hours row. In
                ' that case it stays empty.
                Seccao = xmlDoc.CreateElement("HorasSemanais")
                Filho.AppendChild(Seccao)

                StrSelect = "SELECT * FROM PessoalHorasSemanais WHERE (IDFuncionario = " & de.IdFuncionario & ")"
                aux_tab = SQL.Q(VencimentosP, StrSelect, SQL.EmptyParam)
                ' Only the first PessoalHorasSemanais row for the employee is used. Any missing
                ' column falls back to "0".
                If aux_tab.Rows.Count <> 0 Then
                    Dim rowHoras As DataRow = aux_tab.Rows(0)

                    FilhoH = xmlDoc.CreateElement("Lectivas")
                    Seccao.AppendChild(FilhoH)

                    FilhoD = xmlDoc.CreateElement("Totais1")
                    FilhoH.AppendChild(FilhoD)

                    FilhoH2 = xmlDoc.CreateElement("Diurnas")
                    FilhoD.AppendChild(FilhoH2)
                    CriaLinha(xmlDoc, FilhoH2, "Contrato", rowHoras.Try(Of String)("HorasLectivasDC", "0"), False, True)
                    CriaLinha(xmlDoc, FilhoH2, "Totais", rowHoras.Try(Of String)("HorasLectivasDT", "0"), False, True)

                    FilhoH2 = xmlDoc.CreateElement("Nocturnas")
                    FilhoD.AppendChild(FilhoH2)
                    ' Removing the "/" turns the school year into an eight-digit number. For
                    ' example, "2009/2010" gives 20092010, which is below 20102011, so the night
                    ' hours are written as stored. For "2010/2011", the comma becomes a dot and
                    ' the one-decimal formatter is applied.
                    If CInt(Replace(AnoLect, "/", "", 1, -1, CompareMethod.Binary)) < 20102011 Then
                        CriaLinha(xmlDoc, FilhoH2, "Contrato", rowHoras.Try(Of String)("HorasLectivasNC", "0"), False, True)
                        CriaLinha(xmlDoc, FilhoH2, "Totais", rowHoras.Try(Of String)("HorasLectivasNT", "0"), False, True)

                    Else
                        CriaLinha(xmlDoc, FilhoH2, "Contrato", UtilService.ColocaZerosNasCasasDecimais_1CasaDecimal(Replace(rowHoras.Try(Of String)("HorasLectivasNC", "0"), ",", ".", 1, -1, CompareMethod.Binary)), False, True)
                        CriaLinha(xmlDoc, FilhoH2, "Totais", UtilService.ColocaZerosNasCasasDecimais_1CasaDecimal(Replace(rowHoras.Try(Of String)("HorasLectivasNT", "0"), ",", ".", 1, -1, CompareMethod.Binary)), False, True)
                    End If


                    FilhoD = xmlDoc.CreateElement("Totais2")
                    FilhoH.AppendChild(FilhoD)

                    ' Totais2 carries the theoretical, practical and PCT lesson hours, each
                    ' defaulting to "0".
                    CriaLinha(xmlDoc, FilhoD, "Teoricas", rowHoras.Try(Of String)("HorasLectivasTeor", "0"), False, True)
                    CriaLinha(xmlDoc, FilhoD, "Praticas", rowHoras.Try(Of String)("HorasLectivasPrat", "0"), False, True)
                    CriaLinha(xmlDoc, FilhoD, "PraticasCT", rowHoras.Try(Of String)("HorasLectivasPCT", "0"), False, True)

                    FilhoH = xmlDoc.CreateElement("DesportoEscolar")
                    Seccao.AppendChild(FilhoH)

                    ' DesportoC and DesportoT are read with the untyped Try, unlike the
                    ' neighbouring fields that pass "0" as the default.
                    CriaLinha(xmlDoc, FilhoH, "Contrato", rowHoras.Try("DesportoC"), False, True)
                    CriaLinha(xmlDoc, FilhoH, "Totais", rowHoras.Try("DesportoT"), False, True)

                    FilhoH = xmlDoc.CreateElement("Cargos")
                    Seccao.AppendChild(FilhoH)

                    StrSelect = "SELECT Cargo, HorasContratoME, HorasSemanais "
                    StrSelect &= "FROM PessoalOutrasActividades "
                    ' Only roles with positive weekly hours and an appointment on or after inicio
                    ' (1 September of the starting year) are listed. SQL Server reads inicio with
                    ' style 105, dd-mm-yyyy, so its text form must match that order. The GROUP BY
                    ' collapses identical role rows.
                    StrSelect &= "WHERE (Fk_Pessaol = " & de.IdFuncionario & ") AND (HorasSemanais > 0) AND (Nomeacao >= CONVERT(DATETIME, '" & inicio & "', 105)) "
                    StrSelect &= "GROUP BY Cargo, HorasContratoME, HorasSemanais "
                    Dim dt_cargos As DataTable = SQL.Q(VencimentosP, StrSelect, SQL.EmptyParam)
                    For Each row As DataRow In dt_cargos.Rows
                        FilhoC = xmlDoc.CreateElement("Cargo")
                        FilhoH.AppendChild(FilhoC)
                        If CInt(Replace(AnoLect, "/", "", 1, -1, CompareMethod.Binary)) < 20102011 Then
                            ' The hour columns are cast to Short before being written, so their
                            ' values must be non-null and fit in that range. Years before
                            ' 2010/2011 get a single Horas element. Later years get HorasTotais
                            ' and HorasContrato.
                            CriaLinha(xmlDoc, FilhoC, "Horas", CType(row("HorasContratoME"), Short), False, True)
                        Else
                            CriaLinha(xmlDoc, FilhoC, "HorasTotais", CType(row("HorasSemanais"), Short), False, True)
                            CriaLinha(xmlDoc, FilhoC, "HorasContrato", CType(row("HorasContratoME"), Short), False, True)
                        End If

                        CriaLinha(xmlDoc, FilhoC, "Designacao", CType(row("Cargo"), String), False, True)
                    Next

                    FilhoH = xmlDoc.CreateElement("DispensasSituacoes")
                    Seccao.AppendChild(FilhoH)

                    StrSelect = "SELECT ME_DispensaSituacao_PD.CodSituacao, PessoalDispensasSituacoes.HorasContrato, PessoalDispensasSituacoes.HorasTotal "
                    StrSelect &= "FROM PessoalDispensasSituacoes INNER JOIN ME_DispensaSituacao_PD ON PessoalDispensasSituacoes.IDMEDispensaSituacoes = ME_DispensaSituacao_PD.ID "
                    StrSelect &= "WHERE (PessoalDispensasSituacoes.IDFuncionario = " & de.IdFuncionario & ")"
                    Dim dt_disp As DataTable = SQL.Q(VencimentosP, StrSelect, SQL.EmptyParam)
                    ' Each exemption or situation row adds a DispensaSituacao. Its catalogue code
                    ' goes in the CodSituacao attribute, and the contract and total hours go in
                    ' child elements.
                    For Each rowDisp As DataRow In dt_disp.Rows
                        FilhoC = xmlDoc.CreateElement("DispensaSituacao")
                        FilhoH.AppendChild(FilhoC)
                        FilhoC.SetAttribute("CodSituacao", rowDisp.Try(Of String)("CodSituacao", "0"))
                        CriaLinha(xmlDoc, FilhoC, "Contrato", rowDisp.Try(Of String)("HorasContrato", "0"), False, True)
                        CriaLinha(xmlDoc, FilhoC, "Totais", rowDisp.Try(Of String)("HorasTotal", "0"), False, True)
                    Next

                    ' The director hours close the HorasSemanais block and come from the same
                    ' first weekly-hours row.
                    FilhoH = xmlDoc.CreateElement("DireccaoPedagogica")
                    Seccao.AppendChild(FilhoH)

                    CriaLinha(xmlDoc, FilhoH, "Contrato", rowHoras.Try(Of String)("DireccaoC", "0"), False, True)
                    CriaLinha(xmlDoc, FilhoH, "Totais", rowHoras.Try(Of String)("DireccaoT", "0"), False, True)
                End If
            End If

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '''''''''''''''''''''''''''''''''''''MUDANCA_04072012
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Seccao = xmlDoc.CreateElement("ActividadeLectiva")
            ' ActividadeLectiva is always appended. It is filled from two queries: regular and
            ' recurrent courses first, then CEF, EFA and professional courses. ListIDAlo remembers
            ' the row ids taken by the first query.
            Filho.AppendChild(Seccao)

            Dim ListDisciplina As New List(Of DTOAtividadesLetivas)
            Dim ListIDAlo As New List(Of Integer)

            'Verifica nova tabela PessoalDadosLetivos

            StrSelect = "SELECT ME_EnsinoRegular_ou_Recorrente.Codigo AS CodCurso, PessoalActivLectiva.Turma, PessoalActivLectiva.IDCurso, PessoalActivLectiva.ID AS IdLetiva "
            StrSelect &= "FROM PessoalActivLectiva INNER JOIN ME_EnsinoRegular_ou_Recorrente ON PessoalActivLectiva.IDCurso = ME_EnsinoRegular_ou_Recorrente.ID "
            StrSelect &= "WHERE (PessoalActivLectiva.IDFuncionario = " & de.IdFuncionario & ") AND (AnoLectivo = '" & Replace(AnoLect, "'", "''") & "')"
            StrSelect &= "GROUP BY ME_EnsinoRegular_ou_Recorrente.Codigo, PessoalActivLectiva.Turma, PessoalActivLectiva.IDCurso, PessoalActivLectiva.ID  "
            StrSelect &= "ORDER BY PessoalActivLectiva.Turma"
            Dim dt_AtLet As DataTable = SQL.Q(VencimentosP, StrSelect, SQL.EmptyParam)
            ' Every row id goes into ListIDAlo, but ListDisciplina keeps only one entry per class
            ' and course pair, holding the first row's id. For example, rows (10A, course 3, id
            ' 41), (10A, course 3, id 42) and (9B, course 5, id 43) give two entries and three
            ' remembered ids.
            For Each row As DataRow In dt_AtLet.Rows
                Dim idLet As Integer = row.Try(Of Integer)("IdLetiva", 0)
                Dim idCurso As Integer = row.Try(Of Integer)("IDCurso", 0)
                Dim turmaAux As String = row.Try(Of String)("Turma", "")
                ListIDAlo.Add(idLet)
                If Not ListDisciplina.Exists(Function(p) p.Turma = turmaAux And p.IDCurso = idCurso) Then
                    Dim penc As New DTOAtividadesLetivas
                    penc.Turma = turmaAux
                    penc.CodCurso = row.Try(Of Integer)("CodCurso", 0)
                    penc.IDCurso = idCurso
                    penc.Id = idLet
                    ListDisciplina.Add(penc)
                End If
            Next

            'Apresenta as outras turmas que nao deram aulas mas onde ele é responsavel
            'pelos alunos
            'Verifica se existe alguem que é responsavel pelo aluno, i.é o registo na
            'tabela PessoalActivLectiva no campo Turma esta preenchido

            StrSelect = "SELECT ME_CursosCEF_EFA_Profissional.CodCurso, PessoalActivLectiva.Turma, PessoalActivLectiva.IDCurso "
            StrSelect &= "FROM PessoalActivLectiva INNER JOIN ME_CursosCEF_EFA_Profissional ON PessoalActivLectiva.IDCurso = ME_CursosCEF_EFA_Profissional.ID "
            StrSelect &= "WHERE (PessoalActivLectiva.IDFuncionario = " & de.IdFuncionario & ") AND (AnoLectivo = '" & Replace(AnoLect, "'", "''") & "') "
            ' The ids already taken are excluded from the second query. A PessoalActivLectiva row
            ' is therefore not listed again as a CEF, EFA or professional course. When the list is
            ' empty, the filter is left out.
            If ListIDAlo.Count > 0 Then
                StrSelect &= " AND (PessoalActivLectiva.ID NOT IN " & UtilService.BuildIN(ListIDAlo, "") & ") "
            End If
            StrSelect &= "GROUP BY ME_CursosCEF_EFA_Profissional.CodCurso, PessoalActivLectiva.Turma, PessoalActivLectiva.IDCurso  "
            StrSelect &= "ORDER BY PessoalActivLectiva.Turma"
            Dim dt_cef As DataTable = SQL.Q(VencimentosP, StrSelect, SQL.EmptyParam)
            ' Rows from the second query are added without the class and course duplicate check,
            ' and their Id is set to 0.
            For Each row As DataRow In dt_cef.Rows
                Dim penc As New DTOAtividadesLetivas
                penc.Turma = row.Try(Of String)("Turma", "")
                penc.CodCurso = row.Try(Of Integer)("CodCurso", 0)
                penc.IDCurso = row.Try(Of Integer)("IDCurso", 0)
                penc.Id = 0
                ListDisciplina.Add(penc)
            Next

            'ordena por ordem alfabética
            ListDisciplina = ListDisciplina.OrderBy(Function(x) x.Turma).ToList()
            ' The list has just been sorted by class name. Because OrderBy is stable, entries with
            ' the same class keep their order, so regular and recurrent courses come before the
            ' others.
            For Each row As DTOAtividadesLetivas In ListDisciplina
                FilhoH = xmlDoc.CreateElement("Turma")
                Seccao.AppendChild(FilhoH)

                CriaLinha(xmlDoc, FilhoH, "Turma_ID", row.Turma, False, True)
                CriaLinha(xmlDoc, FilhoH, "Curso", row.CodCurso.ToString, False, True)

                ' For each class and course, the subjects are read per employee, class, school
                ' year and course id. Each subject row becomes a Disciplina element, with its code
                ' and three hour counts defaulting to "0".
                StrSelect = "SELECT CodDisc, HorasTeoricas, HorasPraticas, HorasPCT "
                StrSelect &= "FROM PessoalActivLectiva INNER JOIN ME_Tab_Completa_Disciplinas ON PessoalActivLectiva.IDDisciplina = ME_Tab_Completa_Disciplinas.ID "
                StrSelect &= "WHERE (IDFuncionario = " & de.IdFuncionario & ") AND (Turma = '" & Replace(row.Turma, "'", "''") & "') AND (AnoLectivo = '" & Replace(AnoLect, "'", "''") & "') AND (IDCurso = " & row.IDCurso & ")"
                Dim dtDisc As DataTable = SQL.Q(VencimentosP, StrSelect, SQL.EmptyParam)
                For Each rowDisc As DataRow In dtDisc.Rows
                    FilhoD = xmlDoc.CreateElement("Disciplina")
                    FilhoH.AppendChild(FilhoD)

                    If IsDBNull(rowDisc("CodDisc")) Then
                        CriaLinha(xmlDoc, FilhoD, "Designacao", "", False, True)
                    Else
                        CriaLinha(xmlDoc, FilhoD, "Designacao", rowDisc.Try("CodDisc"), False, True)
                    End If

                    CriaLinha(xmlDoc, FilhoD, "Hteoricas", rowDisc.Try(Of String)("HorasTeoricas", "0"), False, True)
                    CriaLinha(xmlDoc, FilhoD, "Hpraticas", rowDisc.Try(Of String)("HorasPraticas", "0"), False, True)
                    CriaLinha(xmlDoc, FilhoD, "HpraticasCT", rowDisc.Try(Of String)("HorasPCT", "0"), False, True)

                Next

            Next


            ' Pay data is written only when the employee is flagged for export and Versao is
            ' False. DaDadosVencimento must return at least ten "#"-separated fields: a Boolean
            ' flag followed by nine amounts.
            If de.ExportarMEVencimento And Versao = False Then
                ' ''''''''''''''''''
                ProvisorioEFinal = Split(DaDadosVencimento(de.IdFuncionario, AnoLect, TipoEnvio, Mes, Ano, ExportarVencimentoUnico), "#")
                ' When the first field is False, no RemuneracaoMensal element is written at all.
                If CType(ProvisorioEFinal(0), Boolean) Then
                    Seccao = xmlDoc.CreateElement("RemuneracaoMensal")
                    Filho.AppendChild(Seccao)
                    ' Each amount has its decimal comma turned into a dot before going to
                    ' ColocaZerosNasCasasDecimais. For example, "1234,5" is passed on as "1234.5".
                    ' The fields go in order: weekly hour, gross total, meal, Christmas, holiday,
                    ' social security, CGA, religious fund and insurance.
                    CriaLinha(xmlDoc, Seccao, "HoraSemanal", UtilService.ColocaZerosNasCasasDecimais(Replace(ProvisorioEFinal(1), ",", ".", 1, -1, CompareMethod.Binary)), False, True)

                    CriaLinha(xmlDoc, Seccao, "TotalIliquido", UtilService.ColocaZerosNasCasasDecimais(Replace(ProvisorioEFinal(2), ",", ".", 1, -1, CompareMethod.Binary)), False, True)
                    CriaLinha(xmlDoc, Seccao, "Refeicao", UtilService.ColocaZerosNasCasasDecimais(Replace(ProvisorioEFinal(3), ",", ".", 1, -1, CompareMethod.Binary)), False, True)
                    CriaLinha(xmlDoc, Seccao, "Natal", UtilService.ColocaZerosNasCasasDecimais(Replace(ProvisorioEFinal(4), ",", ".", 1, -1, CompareMethod.Binary)), False, True)

                    CriaLinha(xmlDoc, Seccao, "Ferias", UtilService.ColocaZerosNasCasasDecimais(Replace(ProvisorioEFinal(5), ",", ".", 1, -1, CompareMethod.Binary)), False, True)
                    CriaLinha(xmlDoc, Seccao, "SegSocial", UtilService.ColocaZerosNasCasasDecimais(Replace(ProvisorioEFinal(6), ",", ".", 1, -1, CompareMethod.Binary)), False, True)
                    CriaLinha(xmlDoc, Seccao, "CGA", UtilService.ColocaZerosNasCasasDecimais(Replace(ProvisorioEFinal(7), ",", ".", 1, -1, CompareMethod.Binary)), False, True)
                    CriaLinha(xmlDoc, Seccao, "ConfReligiosa", UtilService.ColocaZerosNasCasasDecimais(Replace(ProvisorioEFinal(8), ",", ".", 1, -1, CompareMethod.Binary)), False, True)
                    CriaLinha(xmlDoc, Seccao, "Seguro", UtilService.ColocaZerosNasCasasDecimais(Replace(ProvisorioEFinal(9), ",", ".", 1, -1, CompareMethod.Binary)), False, True)
                End If
            End If

            ' When Versao is False, each distinct contract code linked to the employee adds a
            ' ContratoME element.
            If Versao = False Then
                StrSelect = "SELECT ME_ContratoME.CodContratoME "
                StrSelect &= "FROM PessoalContratoME INNER JOIN ME_ContratoME ON PessoalContratoME.IDTipoContratoME = ME_ContratoME.ID "
                StrSelect &= "Where (PessoalContratoME.Processo = " & de.IdFuncionario & ") "
                StrSelect &= "GROUP BY ME_ContratoME.CodContratoME "
                aux_tab = SQL.Q(VencimentosP, StrSelect, SQL.EmptyParam)
                For Each rowCont As DataRow In aux_tab.Rows
                    CriaLinha(xmlDoc, Filho, "ContratoME", rowCont.Try(Of String)("CodContratoME", "0"), False, True)
                Next
            End If
            'substituicao temporaria
            If de.SubstituicaoTemporaria = False Then
                CriaLinha(xmlDoc, Filho, "SubstituicaoTemporaria", "0", False, True)
            Else
                ' With the substitution flag set, only the first substitution row is used. When no
                ' row exists, no SubstituicaoTemporaria element is written. When the flag is
                ' clear, the element is written with "0".
                StrSelect = "SELECT * FROM PessoalSubstituicaoTemporaria WHERE (IDFuncionario = " & de.IdFuncionario & ")"
                aux_tab = SQL.Q(VencimentosP, StrSelect, SQL.EmptyParam)
                If aux_tab.Rows.Count <> 0 Then
                    Dim rowSubs As DataRow = aux_tab.Rows(0)

                    ' The substitute's NIF is converted to Integer, so it must be non-null. A
                    ' nine-digit NIF fits that range.
                    Dim niffunc As Integer = CType(rowSubs("NIFSubstituto"), Integer)
                    Dim dtsubs As String = Year(rowSubs.Try(Of Date)("DataInicio", New DateTime(1900, 1, 1))) & "-" & IIf(Month(rowSubs.Try(Of Date)("DataInicio", New DateTime(1900, 1, 1))) < 10, "0", "") & Month(rowSubs.Try(Of Date)("DataInicio", New DateTime(1900, 1, 1))) & "-" & IIf(Day(rowSubs.Try(Of Date)("DataInicio", New DateTime(1900, 1, 1))) < 10, "0", "") & Day(rowSubs.Try(Of Date)("DataInicio", New DateTime(1900, 1, 1)))
                    Dim dtfim As String = Year(rowSubs.Try(Of Date)("DataFim", New DateTime(1900, 1, 1))) & "-" & IIf(Month(rowSubs.Try(Of Date)("DataFim", New DateTime(1900, 1, 1))) < 10, "0", "") & Month(rowSubs.Try(Of Date)("DataFim", New DateTime(1900, 1, 1))) & "-" & IIf(Day(rowSubs.Try(Of Date)("DataFim", New DateTime(1900, 1, 1))) < 10, "0", "") & Day(rowSubs.Try(Of Date)("DataFim", New DateTime(1900, 1, 1)))

                    ' Writes "1" with three attributes: NIFSubs, and Inicio and Fim formatted as
                    ' yyyy-MM-dd. A null date comes out as "1900-01-01".
                    CriaLinhaComAtributos(xmlDoc, Filho, "SubstituicaoTemporaria", "1", "NIFSubs*" & niffunc & "#" & "Inicio*" & dtsubs & "#" & "Fim*" & dtfim & "")
                End If
            End If

            ' DaCodSituacaoMISI maps the stored situation to an export code. For teachers, only
            ' the codes listed are written, and every other code adds nothing. DescricaoSituacao
            ' follows only when it is not blank after trimming.
            sit = DaCodSituacaoMISI(de.Situacao)
            Select Case sit
                Case 1060, 1071, 1072, 1073, 1074, 1075, 1076, 1077, 1080, 1090, 1101, 1102, 1103, 1104
                    CriaLinha(xmlDoc, Filho, "Situacao", CStr(sit), False, True)
                    If Trim(de.DescricaoSituacao) <> "" Then
                        CriaLinha(xmlDoc, Filho, "DescricaoSituacao", de.DescricaoSituacao, False, True)
                    End If
                Case Else
            End Select

            ' DataCessouFuncoes is written only when it differs from the 1900-01-01 value.
            If de.DataCessouFuncoes <> dataEmProfissionalizacao Then
                CriaLinha(xmlDoc, Filho, "DataCessouFuncoes", Year(de.DataCessouFuncoes) & "-" & IIf(Month(de.DataCessouFuncoes) < 10, "0", "") & Month(de.DataCessouFuncoes) & "-" & IIf(Day(de.DataCessouFuncoes) < 10, "0", "") & Day(de.DataCessouFuncoes), False, True)
            End If

        Next

        ' Non-teaching staff are the entries with Docente "N", sorted by name. They go under
        ' PessoalNaoDocente, which is appended after PessoalDocente inside the same Pessoal
        ' element.
        Dim lista_nao_docente As List(Of DTODadosPessoalMISI) = Lista.FindAll(Function(x) x.Docente = "N").OrderBy(Function(y) y.Nome).ToList()

        FilhoPessoal = xmlDoc.CreateElement("PessoalNaoDocente")
        conteudo.AppendChild(FilhoPessoal)

        Dim j As Integer
        For Each row As DTODadosPessoalMISI In lista_nao_docente
            j = j + 1
            Filho = xmlDoc.CreateElement("NaoDocente")
            FilhoPessoal.AppendChild(Filho)

            CriaLinha(xmlDoc, Filho, "Nome", row.Nome, False, True)

            CriaLinhaComAtributos(xmlDoc, Filho, "DocIdent", row.DescrIdentificacao.Replace(" ", ""), "Tipo*" & row.TipoIdentificacao)

            CriaLinha(xmlDoc, Filho, "DataNascimento", Year(row.DataNas) & "-" & IIf(Month(row.DataNas) < 10, "0", "") & Month(row.DataNas) & "-" & IIf(Day(row.DataNas) < 10, "0", "") & Day(row.DataNas), False, True)
            CriaLinha(xmlDoc, Filho, "Sexo", Trim(row.Sexo), False, True)
            CriaLinha(xmlDoc, Filho, "NIF", UtilService.VerificaTamanhoCampo(row.CF, 9), False, True)

            'conforme neste caso é num documento à parte (fora o contrato de ass) e só
            'se faz qd existem lacunas de docentes então pas será necessario mandar
            ' estes dados
            If Versao Then
                ' Non-teaching qualifications are written only when Versao is True. The row
                ' handling matches the teaching block: an empty FormacaoAcademica when there is no
                ' code, text fallbacks for institution and course, and an empty DataConclusao for
                ' a null date.
                FilhoH = xmlDoc.CreateElement("Habilitacoes")
                Filho.AppendChild(FilhoH)

                StrSelect = "SELECT PessoalHabilitacoes.CursoOutro, PessoalHabilitacoes.Classificacao, PessoalHabilitacoes.DataConclusao, ME_FormacaoAcademica.CodFormacao, ME_CursosSuperiores.CodCurso , PessoalHabilitacoes.Curso, PessoalHabilitacoes.Instituicao, ME_Universidades.Codigo, PessoalHabilitacoes.InstituicaoOutra "
                StrSelect &= "FROM PessoalHabilitacoes LEFT OUTER JOIN ME_Universidades ON PessoalHabilitacoes.Instituicao = ME_Universidades.ID LEFT OUTER JOIN ME_FormacaoAcademica ON PessoalHabilitacoes.Habilitacao = ME_FormacaoAcademica.ID LEFT OUTER JOIN ME_CursosSuperiores ON PessoalHabilitacoes.Curso = ME_CursosSuperiores.ID "
                StrSelect &= "WHERE (PessoalHabilitacoes.Fk_Pessoal = " & row.IdFuncionario & ") "
                StrSelect &= "ORDER BY PessoalHabilitacoes.DataConclusao"
                Dim dt_hab As DataTable = SQL.Q(VencimentosP, StrSelect, SQL.EmptyParam)
                For Each rowR As DataRow In dt_hab.Rows
                    FilhoH2 = xmlDoc.CreateElement("Habilitacao")
                    FilhoH.AppendChild(FilhoH2)
                    If IsDBNull(rowR("CodFormacao")) Then
                        CriaLinha(xmlDoc, FilhoH2, "FormacaoAcademica", "", False, True)
                    Else
                        CriaLinha(xmlDoc, FilhoH2, "FormacaoAcademica", rowR.Try("CodFormacao"), False, True)
                        If IsDBNull(rowR("Codigo")) Then
                            CriaLinha(xmlDoc, FilhoH2, "Universidade_Faculdade", rowR.Try("Instituicao") & " " & rowR.Try("InstituicaoOutra"), False, True)
                        Else
                            CriaLinha(xmlDoc, FilhoH2, "Universidade_Faculdade", rowR.Try("Codigo"), False, True)
                        End If
                        If IsDBNull(rowR("CodCurso")) Then
                            CriaLinha(xmlDoc, FilhoH2, "DesignacaoCurso", rowR.Try("Curso") & " " & rowR.Try("CursoOutro"), False, True)
                        Else
                            CriaLinha(xmlDoc, FilhoH2, "DesignacaoCurso", rowR.Try("CodCurso"), False, True)
                        End If
                        If IsDBNull(rowR("Classificacao")) Then
                            CriaLinha(xmlDoc, FilhoH2, "ClassificacaoCurso", "", False, False)
                        Else
                            CriaLinha(xmlDoc, FilhoH2, "ClassificacaoCurso", rowR.Try("Classificacao"), False, False)
                        End If
                        If rowR.Try(Of Date)("DataConclusao", New DateTime(1900, 1, 1)) = DataNula Then
                            CriaLinha(xmlDoc, FilhoH2, "DataConclusao", "", False, True)
                        Else
                            CriaLinha(xmlDoc, FilhoH2, "DataConclusao", Year(rowR.Try(Of Date)("DataConclusao", New DateTime(1900, 1, 1))) & "-" & IIf(Month(rowR.Try(Of Date)("DataConclusao", New DateTime(1900, 1, 1))) < 10, "0", "") & Month(rowR.Try(Of Date)("DataConclusao", New DateTime(1900, 1, 1))) & "-" & IIf(Day(rowR.Try(Of Date)("DataConclusao", New DateTime(1900, 1, 1))) < 10, "0", "") & Day(rowR.Try(Of Date)("DataConclusao", New DateTime(1900, 1, 1))), False, True)
                        End If
                    End If
                Next

            End If

            ' When Versao is False, NivelCCT is written for non-teaching staff, with False passed
            ' to DaCodIndice. A result of 0 again means the element is left out.
            If Not Versao AndAlso Not IsDBNull(row.ESCALAO) Then
                ESCALAO = DaCodIndice(row.ESCALAO, False)
                If Not ESCALAO = 0 Then
                    CriaLinha(xmlDoc, Filho, "NivelCCT", CStr(ESCALAO), False, True)
                End If
            End If
            Seccao = xmlDoc.CreateElement("ContratoTrabalho")
            Filho.AppendChild(Seccao)
            ' The contract-type mapping is the same as for teachers: 8 becomes 1, 9 and 10 become
            ' 2, 12 becomes 4, and anything else becomes 3.
            Select Case row.Vinculo
                Case 8
                    CriaLinha(xmlDoc, Seccao, "Vinculo", "1", False, True)
                Case 9, 10
                    CriaLinha(xmlDoc, Seccao, "Vinculo", "2", False, True)
                Case 12
                    CriaLinha(xmlDoc, Seccao, "Vinculo", "4", False, True)
                Case Else
                    CriaLinha(xmlDoc, Seccao, "Vinculo", "3", False, True)
            End Select

            CriaLinha(xmlDoc, Seccao, "Inicio", Year(row.InicioVinculo) & "-" & IIf(Month(row.InicioVinculo) < 10, "0", "") & Month(row.InicioVinculo) & "-" & IIf(Day(row.InicioVinculo) < 10, "0", "") & Day(row.InicioVinculo), False, True)

            ' The same 1900-01-01 value marks a missing end-of-contract date and a missing
            ' cessation date for non-teaching staff.
            Dim data1 As Date = New DateTime(1900, 1, 1)
            If row.TermoVinculo <> data1 Then
                CriaLinha(xmlDoc, Seccao, "Termo", Year(row.TermoVinculo) & "-" & IIf(Month(row.TermoVinculo) < 10, "0", "") & Month(row.TermoVinculo) & "-" & IIf(Day(row.TermoVinculo) < 10, "0", "") & Day(row.TermoVinculo), False, True)
            End If

            'tempo serviço
            Dim tempo_aux1 As String = DaTempoServicoDocente(row.IdFuncionario, objEscola.EscolaX, objEscola.Abreviatura)
            Dim datasInicioFim1() As String = Split(tempo_aux1, "#")
            ' Non-teaching staff get a single TempoServico element holding only the first "#"
            ' field of the service-time string. They have no Estabelecimento or Ensino children.
            CriaLinha(xmlDoc, Filho, "TempoServico", datasInicioFim1(0), False, True)

            ' Non-teaching staff get the same teaching-activity build as teachers: regular and
            ' recurrent courses deduplicated by class and course, CEF rows excluded by id, the
            ' list sorted by class, and the subjects read per class.
            Seccao = xmlDoc.CreateElement("ActividadeLectiva")
            Filho.AppendChild(Seccao)

            'Verifica nova tabela PessoalDadosLetivos
            StrSelect = "SELECT ME_EnsinoRegular_ou_Recorrente.Codigo AS CodCurso, PessoalActivLectiva.Turma, PessoalActivLectiva.IDCurso, PessoalActivLectiva.ID AS IdLetiva "
            StrSelect &= "FROM PessoalActivLectiva INNER JOIN ME_EnsinoRegular_ou_Recorrente ON PessoalActivLectiva.IDCurso = ME_EnsinoRegular_ou_Recorrente.ID "
            StrSelect &= "WHERE (PessoalActivLectiva.IDFuncionario = " & row.IdFuncionario & ") AND (AnoLectivo = '" & Replace(AnoLect, "'", "''") & "')"
            StrSelect &= "GROUP BY ME_EnsinoRegular_ou_Recorrente.Codigo, PessoalActivLectiva.Turma, PessoalActivLectiva.IDCurso, PessoalActivLectiva.ID  "
            StrSelect &= "ORDER BY PessoalActivLectiva.Turma"
            Dim dt_AtLet As DataTable = SQL.Q(VencimentosP, StrSelect, SQL.EmptyParam)

            Dim ListDisciplina As New List(Of DTOAtividadesLetivas)
            Dim ListIDAlo As New List(Of Integer)
            For Each row1 As DataRow In dt_AtLet.Rows
                Dim idLet As Integer = row1.Try(Of Integer)("IdLetiva", 0)
                Dim idCurso As Integer = row1.Try(Of Integer)("IDCurso", 0)
                Dim turmaAux As String = row1.Try(Of String)("Turma", "")
                ListIDAlo.Add(idLet)
                If Not ListDisciplina.Exists(Function(p) p.Turma = turmaAux And p.IDCurso = idCurso) Then
                    Dim penc As New DTOAtividadesLetivas
                    penc.Turma = turmaAux
                    penc.CodCurso = row1.Try(Of Integer)("CodCurso", 0)
                    penc.IDCurso = idCurso
                    penc.Id = idLet
                    ListDisciplina.Add(penc)
                End If
            Next

            StrSelect = "SELECT ME_CursosCEF_EFA_Profissional.CodCurso, PessoalActivLectiva.Turma, PessoalActivLectiva.IDCurso "
            StrSelect &= "FROM PessoalActivLectiva INNER JOIN ME_CursosCEF_EFA_Profissional ON PessoalActivLectiva.IDCurso = ME_CursosCEF_EFA_Profissional.ID "
            StrSelect &= "WHERE (PessoalActivLectiva.IDFuncionario = " & row.IdFuncionario & ") AND (AnoLectivo = '" & Replace(AnoLect, "'", "''") & "') "
            If ListIDAlo.Count > 0 Then
                StrSelect &= " AND (PessoalActivLectiva.ID NOT IN " & UtilService.BuildIN(ListIDAlo, "") & ") "
            End If
            StrSelect &= "GROUP BY ME_CursosCEF_EFA_Profissional.CodCurso, PessoalActivLectiva.Turma, PessoalActivLectiva.IDCurso  "
            StrSelect &= "ORDER BY PessoalActivLectiva.Turma"
            Dim dt_cef As DataTable = SQL.Q(VencimentosP, StrSelect, SQL.EmptyParam)
            For Each row1 As DataRow In dt_cef.Rows
                Dim penc As New DTOAtividadesLetivas
                penc.Turma = row1.Try(Of String)("Turma", "")
                penc.CodCurso = row1.Try(Of Integer)("CodCurso", 0)
                penc.IDCurso = row1.Try(Of Integer)("IDCurso", 0)
                penc.Id = 0
                ListDisciplina.Add(penc)
            Next

            ListDisciplina = ListDisciplina.OrderBy(Function(x) x.Turma).ToList()
            For Each row1 As DTOAtividadesLetivas In ListDisciplina
                FilhoH = xmlDoc.CreateElement("Turma")
                Seccao.AppendChild(FilhoH)

                CriaLinha(xmlDoc, FilhoH, "Turma_ID", row1.Turma, False, True)
                CriaLinha(xmlDoc, FilhoH, "Curso", row1.CodCurso.ToString, False, True)

                StrSelect = "SELECT CodDisc, HorasTeoricas, HorasPraticas, HorasPCT "
                StrSelect &= "FROM PessoalActivLectiva INNER JOIN ME_Tab_Completa_Disciplinas ON PessoalActivLectiva.IDDisciplina = ME_Tab_Completa_Disciplinas.ID "
                StrSelect &= "WHERE (IDFuncionario = " & row.IdFuncionario & ") AND (Turma = '" & Replace(row1.Turma, "'", "''") & "') AND (AnoLectivo = '" & Replace(AnoLect, "'", "''") & "') AND (IDCurso = " & row1.IDCurso & ")"
                Dim dtDisc As DataTable = SQL.Q(VencimentosP, StrSelect, SQL.EmptyParam)
                For Each rowDisc As DataRow In dtDisc.Rows
                    FilhoD = xmlDoc.CreateElement("Disciplina")
                    FilhoH.AppendChild(FilhoD)

                    If IsDBNull(rowDisc("CodDisc")) Then
                        CriaLinha(xmlDoc, FilhoD, "Designacao", "", False, True)
                    Else
                        CriaLinha(xmlDoc, FilhoD, "Designacao", rowDisc.Try(Of String)("CodDisc", ""), False, True)
                    End If

                    CriaLinha(xmlDoc, FilhoD, "Hteoricas", rowDisc.Try(Of String)("HorasTeoricas", "0"), False, True)
                    CriaLinha(xmlDoc, FilhoD, "Hpraticas", rowDisc.Try(Of String)("HorasPraticas", "0"), False, True)
                    CriaLinha(xmlDoc, FilhoD, "HpraticasCT", rowDisc.Try(Of String)("HorasPCT", "0"), False, True)
                Next
            Next

            ' Pay for non-teaching staff follows the same rules as for teachers: it needs the
            ' export flag, Versao False and a True first field, and the amounts are taken from
            ' fields 1 to 9.
            If row.ExportarMEVencimento And Versao = False Then
                ProvisorioEFinal = Split(DaDadosVencimento(row.IdFuncionario, AnoLect, TipoEnvio, Mes, Ano, ExportarVencimentoUnico), "#")
                If CType(ProvisorioEFinal(0), Boolean) Then
                    Seccao = xmlDoc.CreateElement("RemuneracaoMensal")
                    Filho.AppendChild(Seccao)

                    CriaLinha(xmlDoc, Seccao, "HoraSemanal", UtilService.ColocaZerosNasCasasDecimais(Replace(ProvisorioEFinal(1), ",", ".", 1, -1, CompareMethod.Binary)), False, True)

                    CriaLinha(xmlDoc, Seccao, "TotalIliquido", UtilService.ColocaZerosNasCasasDecimais(Replace(ProvisorioEFinal(2), ",", ".", 1, -1, CompareMethod.Binary)), False, True)
                    CriaLinha(xmlDoc, Seccao, "Refeicao", UtilService.ColocaZerosNasCasasDecimais(Replace(ProvisorioEFinal(3), ",", ".", 1, -1, CompareMethod.Binary)), False, True)
                    CriaLinha(xmlDoc, Seccao, "Natal", UtilService.ColocaZerosNasCasasDecimais(Replace(ProvisorioEFinal(4), ",", ".", 1, -1, CompareMethod.Binary)), False, True)

                    CriaLinha(xmlDoc, Seccao, "Ferias", UtilService.ColocaZerosNasCasasDecimais(Replace(ProvisorioEFinal(5), ",", ".", 1, -1, CompareMethod.Binary)), False, True)
                    CriaLinha(xmlDoc, Seccao, "SegSocial", UtilService.ColocaZerosNasCasasDecimais(Replace(ProvisorioEFinal(6), ",", ".", 1, -1, CompareMethod.Binary)), False, True)
                    CriaLinha(xmlDoc, Seccao, "CGA", UtilService.ColocaZerosNasCasasDecimais(Replace(ProvisorioEFinal(7), ",", ".", 1, -1, CompareMethod.Binary)), False, True)
                    CriaLinha(xmlDoc, Seccao, "ConfReligiosa", UtilService.ColocaZerosNasCasasDecimais(Replace(ProvisorioEFinal(8), ",", ".", 1, -1, CompareMethod.Binary)), False, True)
                    CriaLinha(xmlDoc, Seccao, "Seguro", UtilService.ColocaZerosNasCasasDecimais(Replace(ProvisorioEFinal(9), ",", ".", 1, -1, CompareMethod.Binary)), False, True)
                End If
            End If

            If Versao = False Then
                StrSelect = "SELECT ME_ContratoME.CodContratoME "
                StrSelect &= "FROM PessoalContratoME INNER JOIN ME_ContratoME ON PessoalContratoME.IDTipoContratoME = ME_ContratoME.ID "
                StrSelect &= "Where (PessoalContratoME.Processo = " & row.IdFuncionario & ") "
                StrSelect &= "GROUP BY ME_ContratoME.CodContratoME "
                Dim dt_aux_me As DataTable = SQL.Q(VencimentosP, StrSelect, SQL.EmptyParam)
                For Each rowR As DataRow In dt_aux_me.Rows
                    CriaLinha(xmlDoc, Filho, "ContratoME", rowR.Try(Of String)("CodContratoME", ""), False, True)
                Next

                ' AfectoCantina is written only for non-teaching staff and only when Versao is
                ' False.
                CriaLinha(xmlDoc, Filho, "AfectoCantina", IIf(row.AfectoCantina = True, "true", "false"), False, True)
            End If

            ' Non-teaching staff accept a smaller set of situation codes than teachers: 1070 and
            ' 1101 to 1104. Any other code writes nothing.
            sit = DaCodSituacaoMISI(row.Situacao)
            Select Case sit
                Case 1070, 1101, 1102, 1103, 1104
                    CriaLinha(xmlDoc, Filho, "Situacao", CStr(sit), False, True)
                    If Trim(row.DescricaoSituacao) <> "" Then
                        CriaLinha(xmlDoc, Filho, "DescricaoSituacao", row.DescricaoSituacao, False, True)
                    End If
                Case Else

            End Select

            If row.DataCessouFuncoes <> data1 Then
                CriaLinha(xmlDoc, Filho, "DataCessouFuncoes", Year(row.DataCessouFuncoes) & "-" & IIf(Month(row.DataCessouFuncoes) < 10, "0", "") & Month(row.DataCessouFuncoes) & "-" & IIf(Day(row.DataCessouFuncoes) < 10, "0", "") & Day(row.DataCessouFuncoes), False, True)
            End If

        Next

        ' This single list object may be stored under more than one key. Later additions therefore
        ' show up under every key that holds it.
        Dim listaAuxEms As New List(Of String)
        ' The two error lists are recreated before validation. Any count read after
        ' ValidaXSDVersao therefore reflects only this document.
        ListaErros = New List(Of String)
        ListaErrosComXml = New List(Of String)

        CaminhoXML = IO.Path.Combine(Caminho, NomeFicheiro)
        ' The XML is saved to Caminho and NomeFicheiro, and CaminhoXML keeps that path at class
        ' level. Validation runs on the saved file, not on the document held in memory.
        xmlDoc.Save(CaminhoXML)
        ValidaXSDVersao(CaminhoXML, FichStruct, GlobalStruct)
        Reader.Close() 'fica lock no ficheiro
        ' When the schema check reports errors, they are returned under key 4, and the errors with
        ' their XML context under key 5. A fixed failure message goes under key 3. The XML file is
        ' deleted and no zip is produced.
        If ListaErros.Count <> 0 Then
            'não Valida o XSD
            dic.Add(4, ListaErros)
            dic.Add(5, ListaErrosComXml)
            ' A failure to delete the XML is ignored, so the error lists still reach the caller.
            Try
                System.IO.File.Delete(CaminhoXML)
            Catch ex As Exception

            End Try
            listaAuxEms.Add("Falhou a Validação do Ficheiro XML")
            dic.Add(3, listaAuxEms)
            Return dic
        Else
            'Valida o XSD
            'Compacta o ficheiro xml
            Dim NovoficheiroZip As String

            ' The zip name is the XML name with ".xml" replaced by ".zip". NomeFicheiro must
            ' contain ".xml", otherwise both names are the same file.
            NovoficheiroZip = IO.Path.Combine(Caminho, NomeFicheiro.Replace(".xml", ".zip"))

            ' Any previous zip with this name is removed first. File.Delete does nothing when the
            ' file is absent.
            System.IO.File.Delete(NovoficheiroZip)

            Try
                ' Compresses the XML from Caminho into the zip, using the given password.
                Zip.Compress(Caminho, NomeFicheiro, NomeFicheiro.Replace(".xml", ".zip"), "ZIP_PASSWORD_PLACEHOLDER")
            Catch ex As Exception
                listaAuxEms.Add("Erro ao Compactar o Ficheiro")
                ' If compression fails, the message is put under key 3 and the method returns at
                ' once. The XML file is left on disk in this case.
                If Not dic.ContainsKey(3) Then
                    dic.Add(3, listaAuxEms)
                Else
                    dic(3) = listaAuxEms
                End If
                Return dic

            End Try

            ' Once the zip exists, its path is stored under key 2. The list object stored there is
            ' the same one used by the branches below.
            listaAuxEms.Add(NovoficheiroZip)
            dic.Add(2, listaAuxEms)

            'Gera só o ficheiro
            If SoGerarFicheiro = True Then
                ' In generate-only mode, the XML is deleted and the zip is kept. The zip path is
                ' added to the shared list a second time, and key 2 is already present, so it is
                ' not added again.
                Try
                    System.IO.File.Delete(CaminhoXML)
                Catch ex As Exception
                End Try
                listaAuxEms.Add(NovoficheiroZip)
                If Not dic.ContainsKey(2) Then dic.Add(2, listaAuxEms)
                Return dic
            Else
                'Envia
                Dim ret() As String = Split(EnviaFicheiroPessoal(NovoficheiroZip), "#")
                ' EnviaFicheiroPessoal returns a "#"-separated string. Its first field is parsed
                ' as a Boolean success flag, and on failure the second field carries the message.
                If CType(ret(0), Boolean) = True Then
                    Try
                        System.IO.File.Delete(CaminhoXML)
                    Catch ex As Exception
                    End Try
                    ' On a successful send, key 1 is added with the same list as key 2, so both
                    ' show the zip path.
                    dic.Add(1, listaAuxEms)
                    Return dic
                Else
                    Try
                        System.IO.File.Delete(CaminhoXML)
                    Catch ex As Exception
                    End Try
                    ' On a failed send, the message returned by the send call is appended to the
                    ' shared list. That list is stored under key 3, so keys 2 and 3 both show the
                    ' zip path followed by the message.
                    listaAuxEms.Add(ret(1))
                    dic.Add(3, listaAuxEms)
                    Return dic
                End If
            End If
        End If

    End Function

End Class
End Namespace
