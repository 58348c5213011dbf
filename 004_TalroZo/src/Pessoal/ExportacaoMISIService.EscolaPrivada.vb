' Builds the EscolaPrivada XML export of a private school and its staff, saves it under Caminho,
' validates it, zips it and, unless SoGerarFicheiro is set, sends the zip. The header and
' Caracterizacao come from the Escola built with 1 and from direct SQL lookups. The Pessoal
' section walks the supplied list, splitting teachers from non-teaching staff and querying
' qualifications, weekly hours, classes and subjects for each person. Validation results reach the
' method through the class members ListaErros and ListaErrosComXml. The outcome comes back as a
' dictionary whose integer key marks the stage reached.
Imports InovarDal
Imports InovarDal.DALVENC
Imports MilaLia.Core.Extensions.Data
Imports System.IO
Imports System.Xml
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs

Namespace Pessoal

    Partial Public Class ExportacaoMISIService

        ''' <summary>
        ''' Result keys: 1 means the zip was sent, 2 holds the zip path, 3 holds failure text, and 4
        ''' and 5 hold ListaErros and ListaErrosComXml after a failed validation. AnoLect must begin
        ''' with a four-digit year, because its first four characters are converted with CShort.
        ''' </summary>
        Public Function ExportaMinisterioEducacaoContratoAssoc_V2(ByVal Ano As Integer, ByVal Mes As Integer, ByVal AnoLect As String, ByVal TipoEnvio As Integer,
                                                                       ByVal ContratoAssociacao As Boolean, ByVal ExportarVencimentoUnico As Boolean,
                                                                        ByVal Caminho As String, ByVal NomeFicheiro As String, ByVal DadosExportacao As DTOExpPessoalMISI,
                                                                        ByVal Lista As List(Of DTODadosPessoalMISI), ByVal FichStruct As String, ByVal GlobalStruct As String, ByVal SoGerarFicheiro As Boolean) As Dictionary(Of Integer, List(Of String))

            ' Each return path hands back this same dictionary. The caller tells the outcome by
            ' which keys are present.
            Dim ListaDeErros As New Dictionary(Of Integer, List(Of String))
            Dim TabCompleta As DataTable
            Dim Q As String = ""
            Dim Doc As New XmlDocument
            Dim Elementos() As String = {"", "", ""}
            ' Counts the non-teaching staff processed and starts at 0.
            Dim daLinha As Integer
            Dim ElementoTotWB, SpecElementWB, ElementoSecond, ElementoTerc As XmlElement
            Dim ElementoQuart, ElementoQuint As XmlElement
            Dim XmlRoot, Elemento As XmlElement

            ' DataLimite and DataFimCGA bracket the school year named by AnoLect. With AnoLect
            ' starting with year Y they span 1 September of Y to 31 August of Y+1 and bound each
            ' teacher's pedagogical-management check. The String-to-Date conversion follows the
            ' current culture, so these day-first literals need a culture that reads the day
            ' first.
            Dim DataLimite As Date = "01-09-" & Mid(AnoLect, 1, 4)
            Dim DataIniCGA As Date = "31-12-" & Mid(AnoLect, 1, 4)
            ' In VB, + binds tighter than &, so the year is incremented before the concatenation
            ' and this yields 1 January of the following year.
            Dim DataIniCGAF As Date = "01-01-" & CShort(Mid(AnoLect, 1, 4)) + 1
            Dim DataFimCGA As Date = "31-08-" & CShort(Mid(AnoLect, 1, 4)) + 1

            Dim service As New PessoalService
            service.DevDcInformacaoDescontosSegSocialPessoal()
            service.DevDcInformacaoDescontosCGAPessoal()

            service.DevIdDescontoCaixaReligiosa()

            service.DevDcDescontosNumBenef()


            Dim MinisteriosService As New ExportacoesService
            ' Two-digit day of the month, for example day 7 gives "07".
            Dim DataDaExportacao As String = If(Day(Today) < 10, "0", "") & Day(Today)


            Dim AnoX As Integer
            Dim MesX As Integer

            ' Steps back one month: Mes 5 gives AnoX = Ano and MesX = 4, while Mes 1 gives AnoX =
            ' Ano - 1 and MesX = 1.
            If Mes = 1 Then
                AnoX = Ano - 1
                MesX = 1
            Else
                AnoX = Ano
                MesX = Mes - 1
            End If


            ' Months 1 to 8 fall in the school year that began the previous September. For
            ' example, Mes 3 gives 1 September of Ano-1 to 31 August of Ano, and Mes 10 gives 1
            ' September of Ano to 31 August of Ano+1. Each pair is declared inside its own Case
            ' and is scoped to it.
            Select Case Mes
                Case 1, 2, 3, 4, 5, 6, 7, 8
                    Dim dIni As Date = "01-09-" + CStr(Ano - 1).ToString
                    Dim dFim As Date = "31-08-" + CStr(Ano).ToString
                Case Else
                    Dim dIni As Date = "01-09-" + CStr(Ano).ToString
                    Dim dFim As Date = "31-08-" + CStr(Ano + 1).ToString
            End Select
            ' TabEntidade supplies the school's code, NIF, name, address, email, phone and fax.
            ' Its EscolaX and Abreviatura are also passed to DaTempoServicoDocente for every staff
            ' member.
            Dim TabEntidade As Escola = New Escola(1)
            Dim NovoCod As String
            Dim Tamanho As Integer = 7
            NovoCod = VerificaTamanhoCampo(TabEntidade.Codigonovo, Tamanho)

            ' The root declares the xsi namespace, and every later section is appended beneath it
            ' in the order the code runs.
            Doc.LoadXml("<EscolaPrivada xmlns:xsi='http://www.w3.org/2001/XMLSchema-instance'/>")
            XmlRoot = Doc.DocumentElement
            Dim xDoc1 As XmlProcessingInstruction

            ' The XML declaration is inserted before the root so that it becomes the first node of
            ' the saved file.
            xDoc1 = Doc.CreateProcessingInstruction("xml", "version='1.0' encoding='iso-8859-1'")
            Doc.InsertBefore(xDoc1, Doc.ChildNodes.Item(0))

            ' Header children are written in call order (CodEscola, NIF, AnoEconomico, AnoLectivo,
            ' Momento, Tipo), and the schema validation at the end sees them in exactly that
            ' order.
            CriaLinha(Doc, XmlRoot, "CodEscola", NovoCod, False, True)
            Dim NovoTam As String
            Tamanho = 9
            NovoTam = VerificaTamanhoCampo(TabEntidade.Nc, Tamanho)
            CriaLinha(Doc, XmlRoot, "NIF", NovoTam, False, True)

            CriaLinha(Doc, XmlRoot, "AnoEconomico", CStr(Ano), False, True)

            CriaLinha(Doc, XmlRoot, "AnoLectivo", AnoLect, False, True)
            CriaLinha(Doc, XmlRoot, "Momento", CStr(TipoEnvio), False, True)
            ' The Tipo value is fixed at "2" for this export.
            CriaLinha(Doc, XmlRoot, "Tipo", "2", False, True)

            'Element Extração '

            Elemento = Doc.CreateElement("Extraccao")

            'nó adicionado ao elemento XmlRoot
            XmlRoot.AppendChild(Elemento)

            'Atributos do elemento Extração
            CriaLinha(Doc, Elemento, "DataExtraccao", Year(Today).ToString() & "-" & (If(Month(Today) < 10, "0", "") & Month(Today).ToString() & "-" & (If(Day(Today) < 10, "0", "") & Day(Today).ToString())), False, True)


            ' Contact details of the person responsible come from DadosExportacao. An empty name
            ' or email still produces its element, with the fourth argument set to True. An empty
            ' phone or fax is written as nine zeros.
            Dim NomeResponsavel As String = DadosExportacao.Nome_Responsavel
            Dim TelResponsavel As String = DadosExportacao.Telefone_Responsavel
            Dim FAxResponsavel As String = DadosExportacao.Fax_Responsavel
            Dim EmailResponsavel As String = DadosExportacao.Email_Responsavel
            If NomeResponsavel <> "" Then
                CriaLinha(Doc, Elemento, "NomeResponsavel", NomeResponsavel, False, True)
            Else
                CriaLinha(Doc, Elemento, "NomeResponsavel", "", True, True)
            End If
            If EmailResponsavel <> "" Then
                CriaLinha(Doc, Elemento, "EmailResponsavel", EmailResponsavel, False, True)
            Else
                CriaLinha(Doc, Elemento, "EmailResponsavel", "", True, True)
            End If
            If TelResponsavel <> "" Then
                ' Letters are stripped before sizing to 9, so "Tel 212345678" contributes only its
                ' digits.
                CriaLinha(Doc, Elemento, "TelefoneResponsavel", VerificaTamanhoCampo(RetiraLetrasDosNumeros(TelResponsavel), 9), False, True)
            Else
                CriaLinha(Doc, Elemento, "TelefoneResponsavel", "000000000", False, True)
            End If
            If FAxResponsavel <> "" Then
                CriaLinha(Doc, Elemento, "FaxResponsavel", VerificaTamanhoCampo(RetiraLetrasDosNumeros(FAxResponsavel), 9), False, True)
            Else
                ' For an empty fax the fourth argument is True, whereas an empty phone passes
                ' False.
                CriaLinha(Doc, Elemento, "FaxResponsavel", "000000000", True, True)
            End If
            ' Fixed software identification string written with every export.
            CriaLinha(Doc, Elemento, "Software_versao", "DRALAVO GestRecP 3.0 (2021.1.1", False, True)

            'Element Caracterzação'

            Elemento = Doc.CreateElement("Caracterizacao")
            ' Caracterizacao is always appended, but only NomeEscola and Morada are written
            ' unconditionally.
            XmlRoot.AppendChild(Elemento)
            CriaLinha(Doc, Elemento, "NomeEscola", TabEntidade.EscolaX, False, True)
            CriaLinha(Doc, Elemento, "Morada", TabEntidade.Local, False, True)

            ' Reads every Escola row left-joined to its pedagogical-autonomy row, and only the
            ' first row is used. If the table is empty, everything after Morada in Caracterizacao
            ' is skipped, yet Pessoal is still built.
            TabCompleta = DB.Select().From(Escola.Schema).LeftOuterJoin(Me_AutonomiaPedagogica.IdColumn, Escola.AutonomiaPedagogicaColumn).ExecuteDataSet().Tables(0)
            Dim Outro As String = ""

            If TabCompleta.Rows.Count <> 0 Then
                Dim dr = TabCompleta.Rows(0)
                If IsDBNull(dr("ID_Codigo_Postal")) = False Then
                    ' GROUP BY collapses repeated postal rows for the same id, and only the first
                    ' result row is read.
                    Q = "SELECT Codigo, CP3, Localidade FROM T_CODIGOS_POSTAIS WHERE (ID_Codigo_Postal = " & dr.Try("ID_Codigo_Postal", 0) & ") GROUP BY Codigo, CP3, Localidade"
                    Dim TabCodPostal As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Q, MilaLia.Core.SQL.EmptyParam)
                    ' Produces "Codigo-CP3 Localidade", for example "1000", "100" and "Lx" give
                    ' "1000-100 Lx". A null part is skipped, so a null Codigo with CP3 "100"
                    ' starts with "-100". With no postal row the element is written empty.
                    If TabCodPostal.Rows.Count <> 0 Then
                        If IsDBNull(TabCodPostal.Rows(0)("Codigo")) = False Then
                            Outro = TabCodPostal.Rows(0).Try("Codigo", "")
                        End If
                        If IsDBNull(TabCodPostal.Rows(0)("CP3")) = False Then
                            Outro += "-" + TabCodPostal.Rows(0).Try("CP3", "")
                        End If
                        If IsDBNull(TabCodPostal.Rows(0)("Localidade")) = False Then
                            Outro += " " + TabCodPostal.Rows(0).Try("Localidade", "")
                        End If
                    End If
                End If
                CriaLinha(Doc, Elemento, "CodigoPostal", Outro, False, True)


                CriaLinha(Doc, Elemento, "Email", TabEntidade.Email, False, True)
                ' Phone and fax are reduced to digits and sized to 9, the same treatment as the
                ' responsible person's numbers.
                NovoTam = RetiraLetrasDosNumeros(TabEntidade.Telefone)
                NovoCod = VerificaTamanhoCampo(NovoTam, 9)
                CriaLinha(Doc, Elemento, "Telefone", NovoCod, False, True)
                NovoTam = RetiraLetrasDosNumeros(TabEntidade.Fax)
                NovoCod = VerificaTamanhoCampo(NovoTam, 9)
                CriaLinha(Doc, Elemento, "Fax", NovoCod, False, True)

                NovoTam = TabEntidade.Nc
                NovoCod = VerificaTamanhoCampo(NovoTam, 9)
                CriaLinha(Doc, Elemento, "NIF", NovoCod, False, True)


                ' Whenever a school row exists, EntidadeTitular is emitted. With no stored type it
                ' gets Tipo "0" and an empty Designacao; otherwise it carries the stored type and
                ' designation.
                If IsDBNull(dr("TipoEntidadeTitular")) = True Then
                    ElementoTerc = Doc.CreateElement("EntidadeTitular")
                    Elemento.AppendChild(ElementoTerc)
                    ElementoTerc.SetAttribute("Tipo", "0")
                    CriaLinha(Doc, ElementoTerc, "Designacao", "", False, False)
                Else
                    ElementoTerc = Doc.CreateElement("EntidadeTitular")
                    Elemento.AppendChild(ElementoTerc)
                    ElementoTerc.SetAttribute("Tipo", CStr(dr("TipoEntidadeTitular")))

                    If IsDBNull(dr("EntidadeTitular")) = True Then
                        CriaLinha(Doc, ElementoTerc, "Designacao", "", False, False)
                    Else
                        CriaLinha(Doc, ElementoTerc, "Designacao", CStr(dr("EntidadeTitular")), False, False)
                    End If

                    ' Elementos are listed only for type 2: one per row of EscolaEntidadeElemento,
                    ' with no filter applied.
                    If dr.Try("TipoEntidadeTitular", 0) = 2 Then
                        Dim TabEscolaEntidadeElemento = DB.Select().From(EscolaEntidadeElemento.Schema).ExecuteDataSet().Tables(0)
                        For Each drEE As DataRow In TabEscolaEntidadeElemento.Rows
                            CriaLinha(Doc, ElementoTerc, "Elementos", drEE.Try("Elemento", ""), False, True)
                        Next

                    End If

                End If
                ' Autorizacao sits under Caracterizacao, and each of its children below is
                ' optional.
                ElementoTotWB = Doc.CreateElement("Autorizacao")
                Elemento.AppendChild(ElementoTotWB)
                If IsDBNull(dr("Data1Autorizacao")) = False Then
                    ' Dates are built as YYYY-MM-DD by zero-padding month and day, so month 3 and
                    ' day 9 give "-03-09". The same pattern is repeated for every date in the
                    ' file.
                    CriaLinha(Doc, ElementoTotWB, "Data1aAutorizProv", CStr(Year(dr("Data1Autorizacao"))).ToString() & "-" & (If(Month(dr("Data1Autorizacao")) < 10, "0", "") & Month(dr("Data1Autorizacao")).ToString() & "-" & (If(Day(dr("Data1Autorizacao")) < 10, "0", "") & Day(dr("Data1Autorizacao")).ToString())), False, True)
                End If

                ' NumAlvara is written only when the number is non-null and non-empty and a
                ' DataAlvara exists. Its DataEmissao attribute is passed in the name*value form
                ' that CriaLinhaComAtributos receives throughout.
                If IsDBNull(dr("NumAlvara")) = False AndAlso (dr.Try("NumAlvara", "") <> "" And IsDBNull(dr("DataAlvara")) = False) Then
                    NovoCod = dr.Try("NumAlvara")
                    NovoTam = "DataEmissao*" & CStr(Year(dr("DataAlvara"))).ToString() & "-" & (If(Month(dr("DataAlvara")) < 10, "0", "") & Month(dr("DataAlvara")).ToString() & "-" & (If(Day(dr("DataAlvara")) < 10, "0", "") & Day(dr("DataAlvara")).ToString()))
                    CriaLinhaComAtributos(Doc, ElementoTotWB, "NumAlvara", NovoCod, NovoTam)
                End If

                ' Same rule as NumAlvara: a non-empty definitive authorisation number together
                ' with its date, written as NumAutorizDef.
                If IsDBNull(dr("NumAutorizacaoDef")) = False AndAlso (dr.Try("NumAutorizacaoDef", "") <> "" And IsDBNull(dr("DataAutorizacao")) = False) Then
                    NovoCod = dr.Try("NumAutorizacaoDef")
                    NovoTam = "DataEmissao*" & CStr(Year(dr("DataAutorizacao"))).ToString() & "-" & (If(Month(dr("DataAutorizacao")) < 10, "0", "") & Month(dr("DataAutorizacao")).ToString() & "-" & (If(Day(dr("DataAutorizacao")) < 10, "0", "") & Day(dr("DataAutorizacao")).ToString()))
                    CriaLinhaComAtributos(Doc, ElementoTotWB, "NumAutorizDef", NovoCod, NovoTam)
                End If

                ' LotacaoAutorizada is taken from NumTurmas, and is "0" when that column is null.
                If IsDBNull(dr("NumTurmas")) = True Then
                    CriaLinha(Doc, ElementoTotWB, "LotacaoAutorizada", "0", False, True)
                Else
                    CriaLinha(Doc, ElementoTotWB, "LotacaoAutorizada", dr.Try("NumTurmas", "0"), False, True)
                End If

                ' Every EscolaTipoContratoME row that joins to a contract code becomes a Contrato
                ' element. These are appended to Caracterizacao itself, after Autorizacao.
                Q = "SELECT ME_ContratoME.CodContratoME FROM EscolaTipoContratoME INNER JOIN ME_ContratoME ON EscolaTipoContratoME.IDTipoContrato = ME_ContratoME.ID "
                Dim dt = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Q, MilaLia.Core.SQL.EmptyParam)

                For Each row As DataRow In dt.Rows
                    CriaLinha(Doc, Elemento, "Contrato", CStr(row("CodContratoME")), False, True)
                Next


                ' Both NIFs fall back to "0" when missing.
                ElementoSecond = Doc.CreateElement("Direcao")
                Elemento.AppendChild(ElementoSecond)
                CriaLinha(Doc, ElementoSecond, "Diretor", dr.Try("NIFDiretor", "0"), False, False)
                CriaLinha(Doc, ElementoSecond, "DiretorPedagogico", dr.Try("NIFDiretorPedagogico", "0"), False, False)


            End If
            Elemento = Doc.CreateElement("Pessoal")
            XmlRoot.AppendChild(Elemento)
            ' 1 January 1900 serves as the "no date" sentinel. Try returns it for a null
            ' DataConclusao, and the staff fields DataConcProf, TermoVinculo and DataCessouFuncoes
            ' are compared against the same value.
            Dim DataRefFixa As New Date(1900, 1, 1)
            ' Only entries with Docente "S" are teachers, ordered by Nome. Entries with "N" are
            ' handled later, and any other value appears in neither section.
            Dim PessoalDocente As List(Of DTODadosPessoalMISI) = Lista.FindAll(Function(x) x.Docente = "S").OrderBy(Function(y) y.Nome).ToList
            ElementoTotWB = Doc.CreateElement("PessoalDocente")
            Elemento.AppendChild(ElementoTotWB)
            For Each pDoc As DTODadosPessoalMISI In PessoalDocente

                ElementoSecond = Doc.CreateElement("Docente")
                ElementoTotWB.AppendChild(ElementoSecond)
                CriaLinha(Doc, ElementoSecond, "Nome", pDoc.Nome, False, True)
                ' When GetDadosBI returns an empty second item, the whole identification is
                ' written without spaces and with only the Tipo attribute. Otherwise its first
                ' item is written with DigitosControlo and Tipo attributes.
                Dim tup As Tuple(Of String, String) = GetDadosBI(pDoc.TipoIdentificacao, pDoc.DescrIdentificacao)
                If tup.Item2 = "" Then
                    CriaLinhaComAtributos(Doc, ElementoSecond, "DocIdent", pDoc.DescrIdentificacao.Replace(" ", ""), "Tipo" & "*" & pDoc.TipoIdentificacao)
                Else
                    CriaLinhaComAtributos(Doc, ElementoSecond, "DocIdent", tup.Item1.Replace(" ", ""), "DigitosControlo" & "*" & tup.Item2 & "#" & "Tipo" & "*" & CStr(pDoc.TipoIdentificacao))
                End If
                CriaLinha(Doc, ElementoSecond, "DataNascimento", CStr(Year(pDoc.DataNas)).ToString() & "-" & (If(Month(pDoc.DataNas) < 10, "0", "") & Month(pDoc.DataNas).ToString() & "-" & (If(Day(pDoc.DataNas) < 10, "0", "") & Day(pDoc.DataNas).ToString())), False, True)
                CriaLinha(Doc, ElementoSecond, "Sexo", pDoc.Sexo, False, True)
                ' The NIF comes from CF sized to 9.
                CriaLinha(Doc, ElementoSecond, "NIF", VerificaTamanhoCampo(pDoc.CF, 9), False, True)

                ElementoQuart = Doc.CreateElement("Habilitacoes")
                ElementoSecond.AppendChild(ElementoQuart)

                ' Qualifications are read for this person ordered by DataConclusao. The left joins
                ' leave the code columns null when a stored value has no ministry mapping.
                Q = "SELECT PessoalHabilitacoes.CursoOutro, PessoalHabilitacoes.Classificacao, " _
                    + "PessoalHabilitacoes.DataConclusao, ME_FormacaoAcademica.CodFormacao, ME_CursosSuperiores.CodCurso , " _
                    + "PessoalHabilitacoes.Curso, PessoalHabilitacoes.Instituicao, ME_Universidades.Codigo, " _
                    + "PessoalHabilitacoes.InstituicaoOutra "
                Q += "FROM PessoalHabilitacoes LEFT OUTER JOIN " _
                   + "ME_Universidades ON PessoalHabilitacoes.Instituicao = ME_Universidades.ID LEFT OUTER JOIN " _
                   + "ME_FormacaoAcademica ON PessoalHabilitacoes.Habilitacao = ME_FormacaoAcademica.ID LEFT OUTER JOIN " _
                   + "ME_CursosSuperiores ON PessoalHabilitacoes.Curso = ME_CursosSuperiores.ID "
                Q += "WHERE (PessoalHabilitacoes.Fk_Pessoal = " & pDoc.IdFuncionario & ") "
                Q += "ORDER BY PessoalHabilitacoes.DataConclusao"

                Dim TabHabilitacoes As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Q, MilaLia.Core.SQL.EmptyParam)

                For Each drHab As DataRow In TabHabilitacoes.Rows
                    SpecElementWB = Doc.CreateElement("Habilitacao")
                    ElementoQuart.AppendChild(SpecElementWB)
                    ' A null CodFormacao writes only an empty FormacaoAcademica, and every other
                    ' child of that Habilitacao is skipped.
                    If IsDBNull(drHab("CodFormacao")) = True Then
                        CriaLinha(Doc, SpecElementWB, "FormacaoAcademica", "", False, True)
                    Else
                        CriaLinha(Doc, SpecElementWB, "FormacaoAcademica", drHab.Try("CodFormacao", ""), False, True)
                        'Elemento adicionado ao elemento FormacaoAcademica
                        If IsDBNull(drHab("Codigo")) = True Then
                            ' An unmapped institution falls back to the free text Instituicao, a
                            ' space, then InstituicaoOutra.
                            CriaLinha(Doc, SpecElementWB, "Universidade_Faculdade", drHab.Try("Instituicao", "") + " " + drHab.Try("InstituicaoOutra", ""), False, True)
                        Else
                            CriaLinha(Doc, SpecElementWB, "Universidade_Faculdade", drHab.Try("Codigo", ""), False, True)
                        End If

                        'Elemento adicionado a Formação Academica
                        If IsDBNull(drHab("CodCurso")) = True Then
                            ' An unmapped course likewise falls back to Curso, a space, then
                            ' CursoOutro.
                            CriaLinha(Doc, SpecElementWB, "DesignacaoCurso", drHab.Try("Curso", "") + " " + drHab.Try("CursoOutro", ""), False, True)
                        Else
                            CriaLinha(Doc, SpecElementWB, "DesignacaoCurso", drHab.Try("CodCurso", ""), False, True)
                        End If
                        If IsDBNull(drHab("Classificacao")) = True Then
                            CriaLinha(Doc, SpecElementWB, "ClassificacaoCurso", "", False, False)
                        Else
                            CriaLinha(Doc, SpecElementWB, "ClassificacaoCurso", drHab.Try("Classificacao", ""), False, False)
                        End If
                        ' A null or sentinel conclusion date yields an empty DataConclusao element
                        ' instead of 1900-01-01.
                        If drHab.Try("DataConclusao", New DateTime(1900, 1, 1)) = DataRefFixa Then
                            CriaLinha(Doc, SpecElementWB, "DataConclusao", "", False, True)
                        Else
                            CriaLinha(Doc, SpecElementWB, "DataConclusao", CStr(Year(drHab.Try("DataConclusao", New DateTime(1900)))).ToString() & "-" & (If(Month(drHab.Try("DataConclusao", New DateTime(1900, 1, 1))) < 10, "0", "") & Month(drHab.Try("DataConclusao", New DateTime(1900, 1, 1))).ToString() & "-" & (If(Day(drHab.Try("DataConclusao", New DateTime(1900, 1, 1))) < 10, "0", "") & Day(drHab.Try("DataConclusao", New DateTime(1900, 1, 1))).ToString())), False, True)

                        End If
                    End If

                Next
                Dim DataZeros As New Date(1900, 1, 1)
                ' HabDocencia follows all Habilitacao entries, because the Habilitacoes element
                ' was appended before it.
                CriaLinha(Doc, ElementoSecond, "HabDocencia", pDoc.CodHabDocencia.ToString(), False, True)
                ' A DataConcProf still at the sentinel means the teacher is reported as in
                ' professionalisation.
                If pDoc.DataConcProf = DataZeros Then
                    CriaLinha(Doc, ElementoSecond, "EmProfissionalizacao", "true", False, True)
                Else
                    CriaLinha(Doc, ElementoSecond, "EmProfissionalizacao", "false", False, True)
                End If
                CriaLinha(Doc, ElementoSecond, "GrupoDocencia", pDoc.GR, False, True)
                ' A code must be longer than one character to be written, so empty and
                ' single-character music or dance codes are omitted.
                If Len(pDoc._CodGrupoMusica) > 1 Then
                    CriaLinha(Doc, ElementoSecond, "GrupoMusica", pDoc._CodGrupoMusica, False, True)
                End If
                If Len(pDoc._CodGrupoDanca) > 1 Then
                    CriaLinha(Doc, ElementoSecond, "GrupoDanca", pDoc._CodGrupoDanca, False, True)
                End If
                CriaLinha(Doc, ElementoSecond, "Acumulacao", pDoc.TipoAcumulacao.ToString(), False, True)

                ElementoQuart = Doc.CreateElement("ContratoTrabalho")
                ElementoSecond.AppendChild(ElementoQuart)
                ' Maps Vinculo to the exported code: 8 gives 1, 9 or 10 give 2, 12 gives 4, and
                ' any other value gives 3.
                Select Case pDoc.Vinculo
                    Case 8
                        CriaLinha(Doc, ElementoQuart, "Vinculo", "1", False, True)
                    Case 9, 10
                        CriaLinha(Doc, ElementoQuart, "Vinculo", "2", False, True)
                    Case 12
                        CriaLinha(Doc, ElementoQuart, "Vinculo", "4", False, True)
                    Case Else
                        CriaLinha(Doc, ElementoQuart, "Vinculo", "3", False, True)
                End Select

                CriaLinha(Doc, ElementoQuart, "Inicio", CStr(Year(pDoc.InicioVinculo)).ToString() & "-" & (If(Month(pDoc.InicioVinculo) < 10, "0", "") & Month(pDoc.InicioVinculo).ToString() & "-" & (If(Day(pDoc.InicioVinculo) < 10, "0", "") & Day(pDoc.InicioVinculo).ToString())), False, True)
                ' Termo is omitted for open-ended contracts left at the sentinel date.
                If pDoc.TermoVinculo <> DataZeros Then
                    CriaLinha(Doc, ElementoQuart, "Termo", CStr(Year(pDoc.TermoVinculo)).ToString() & "-" & (If(Month(pDoc.TermoVinculo) < 10, "0", "") & Month(pDoc.TermoVinculo).ToString() & "-" & (If(Day(pDoc.TermoVinculo) < 10, "0", "") & Day(pDoc.TermoVinculo).ToString())), False, True)
                End If

                ElementoQuart = Doc.CreateElement("TempoServico")
                ElementoSecond.AppendChild(ElementoQuart)
                ' DaTempoServicoDocente returns "#"-separated text. For teachers the first part is
                ' Estabelecimento and the second is Ensino, so a result without a "#" makes
                ' TempDoc(1) throw IndexOutOfRangeException.
                Dim TempDoc As String() = Split(DaTempoServicoDocente(pDoc.IdFuncionario, TabEntidade.EscolaX, TabEntidade.Abreviatura), "#")


                CriaLinha(Doc, ElementoQuart, "Estabelecimento", TempDoc(0), False, True)
                CriaLinha(Doc, ElementoQuart, "Ensino", TempDoc(1), False, True)
                ' CargoGestaoPedagogica is appended to Docente, so it follows TempoServico. The
                ' check runs over the school-year window derived from AnoLect.
                If VerificaDirectorPedagógico_V2(pDoc.IdFuncionario, DataLimite.Date, DataFimCGA.Date) Then
                    CriaLinha(Doc, ElementoSecond, "CargoGestaoPedagogica", "true", False, True)
                Else
                    CriaLinha(Doc, ElementoSecond, "CargoGestaoPedagogica", "false", False, True)
                End If

                ElementoQuart = Doc.CreateElement("Horario")
                ElementoSecond.AppendChild(ElementoQuart)


                Dim TabHorasSemanais As DataTable
                Dim dRHorasSemana As DataRow
                Dim ComponenteLectivaContratadaHS As Integer = 0

                ' Only the first PessoalHorasSemanais row of the person is read.
                Q = "SELECT * FROM PessoalHorasSemanais WHERE (IDFuncionario = " & pDoc.IdFuncionario & ")"

                TabHorasSemanais = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Q, MilaLia.Core.SQL.EmptyParam)

                If TabHorasSemanais.Rows.Count <> 0 Then

                    dRHorasSemana = TabHorasSemanais.Rows(0)

                    ' Sums the four weekly components, for example 10 + 4 + 2 + 0 gives 16.
                    ComponenteLectivaContratadaHS = dRHorasSemana.Try("HorasLectivasDC", 0) + _
                                                                dRHorasSemana.Try("HorasLectivasNC", 0) + _
                                                                dRHorasSemana.Try("HorasLectivasPrat", 0) + _
                                                                dRHorasSemana.Try("HorasLectivasPCT", 0)
                End If


                ' Falls back to HorasLectivas when the weekly row is missing or sums to 0.
                If ComponenteLectivaContratadaHS = 0 Then
                    ComponenteLectivaContratadaHS = pDoc.HorasLectivas
                End If


                Dim ComponenteLectivaContratada As Integer = pDoc._CLHorasPre + pDoc._CLHoras1C + pDoc._CLHoras2C + pDoc._CLHoras3C + pDoc._CLHorasSec
                ' If both sources are 0, the per-level total is used. For example, with no weekly
                ' row, HorasLectivas 0 and levels 0, 0, 6, 8, 0, the value is 14. CShort throws
                ' OverflowException above 32767.
                CriaLinha(Doc, ElementoQuart, "HorasLetivasContratadas", CStr(CShort(If(ComponenteLectivaContratadaHS = 0, ComponenteLectivaContratada, ComponenteLectivaContratadaHS))), False, True)
                ' The element value is the per-level sum, with one attribute per level. Levels 0,
                ' 0, 6, 8, 0 give value 14 with PE*0, EB1*0, EB2*6, EB3*8 and ES*0.
                CriaLinhaComAtributos(Doc, ElementoQuart, "ComponenteLetiva", CStr(CShort(ComponenteLectivaContratada)), "PE" & "*" & pDoc._CLHorasPre & "#" & "EB1" & "*" & pDoc._CLHoras1C & "#" & "EB2" & "*" & pDoc._CLHoras2C & "#" & "EB3" & "*" & pDoc._CLHoras3C & "#" & "ES" & "*" & pDoc._CLHorasSec)

                ElementoQuart = Doc.CreateElement("ActividadeLectiva")
                ElementoSecond.AppendChild(ElementoQuart)
                ' Regular or recurrent courses for AnoLect, one row per PessoalActivLectiva ID.
                ' Apostrophes in AnoLect are doubled so the literal stays intact.
                Q = "SELECT ME_EnsinoRegular_ou_Recorrente.Codigo AS CodCurso, PessoalActivLectiva.Turma, PessoalActivLectiva.IDCurso, PessoalActivLectiva.ID AS IdLetiva, PessoalActivLectiva.DiretorDeTurma "
                Q += "FROM PessoalActivLectiva INNER JOIN ME_EnsinoRegular_ou_Recorrente ON PessoalActivLectiva.IDCurso = ME_EnsinoRegular_ou_Recorrente.ID "
                Q += "WHERE (PessoalActivLectiva.IDFuncionario = " & pDoc.IdFuncionario & ") AND (AnoLectivo = '" & Replace(AnoLect, "'", "''") & "')"
                Q += "GROUP BY ME_EnsinoRegular_ou_Recorrente.Codigo, PessoalActivLectiva.Turma, PessoalActivLectiva.IDCurso, PessoalActivLectiva.ID, PessoalActivLectiva.DiretorDeTurma  "
                Q += "ORDER BY PessoalActivLectiva.Turma"


                Dim TabActLectivas As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Q, MilaLia.Core.SQL.EmptyParam)


                Dim lstAtividadeLetiva As New List(Of DTOAtividadesLetivas)
                Dim lstIdNaoRepetir As New List(Of Integer)
                ' Every matched ID is recorded for exclusion from the next query. Only the first
                ' row for each Turma and IDCurso pair becomes a class entry, so its CodCurso and
                ' DiretorDeTurma win.
                For Each drLet As DataRow In TabActLectivas.Rows
                    Dim IdCurso As Integer = drLet.Try("IdLetiva", 0)
                    Dim IDCursoX As Integer = drLet.Try("IDCurso", 0)
                    Dim Turma As String = drLet.Try("Turma", "")

                    lstIdNaoRepetir.Add(IdCurso)
                    If Not lstAtividadeLetiva.Exists(Function(x) x.Turma = Turma And x.IDCurso = IDCursoX) Then
                        Dim AtvL As New DTOAtividadesLetivas

                        AtvL.Turma = Turma
                        AtvL.CodCurso = drLet.Try("CodCurso", 0)
                        AtvL.IDCurso = IDCursoX
                        AtvL.Id = IdCurso
                        AtvL._DiretorTurma = drLet.Try(PessoalActivLectiva.Columns.DiretorDeTurma, False)

                        lstAtividadeLetiva.Add(AtvL)

                    End If


                Next
                ' Professional-course rows that the first query did not already match. With no IDs
                ' recorded, the NOT IN filter is left out.
                Q = "SELECT ME_CursosCEF_EFA_Profissional.CodCurso, PessoalActivLectiva.Turma, PessoalActivLectiva.IDCurso, PessoalActivLectiva.DiretorDeTurma "
                Q += "FROM PessoalActivLectiva INNER JOIN ME_CursosCEF_EFA_Profissional ON PessoalActivLectiva.IDCurso = ME_CursosCEF_EFA_Profissional.ID "
                Q += "WHERE (PessoalActivLectiva.IDFuncionario = " & pDoc.IdFuncionario & ") AND (AnoLectivo = '" & Replace(AnoLect, "'", "''") & "') "
                If lstIdNaoRepetir.Count > 0 Then
                    Q += " AND (PessoalActivLectiva.ID NOT IN " & BuildIN(lstIdNaoRepetir, "") & ") "
                End If

                Q += "GROUP BY ME_CursosCEF_EFA_Profissional.CodCurso, PessoalActivLectiva.Turma, PessoalActivLectiva.IDCurso, PessoalActivLectiva.DiretorDeTurma  "
                Q += "ORDER BY PessoalActivLectiva.Turma"
                Dim TabActLectivasPROF As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Q, MilaLia.Core.SQL.EmptyParam)
                ' These rows are not deduplicated and carry Id 0.
                For Each drLet As DataRow In TabActLectivasPROF.Rows
                    Dim AtvL As New DTOAtividadesLetivas

                    AtvL.Turma = drLet.Try("Turma", "")
                    AtvL.CodCurso = drLet.Try("CodCurso", 0)
                    AtvL.IDCurso = drLet.Try("IDCurso", 0)
                    AtvL.Id = 0
                    AtvL._DiretorTurma = drLet.Try(PessoalActivLectiva.Columns.DiretorDeTurma, False)

                    lstAtividadeLetiva.Add(AtvL)

                Next

                ' OrderBy is stable, so classes with the same Turma keep
                ' regular-before-professional order.
                lstAtividadeLetiva = lstAtividadeLetiva.OrderBy(Function(x) x.Turma).ToList
                For Each tLet As DTOAtividadesLetivas In lstAtividadeLetiva

                    SpecElementWB = Doc.CreateElement("Turma")
                    ElementoQuart.AppendChild(SpecElementWB)
                    CriaLinha(Doc, SpecElementWB, "Turma_ID", tLet.Turma, False, True)
                    CriaLinha(Doc, SpecElementWB, "DiretorTurma", CStr(If(tLet._DiretorTurma = True, 1, 0)), False, True)
                    CriaLinha(Doc, SpecElementWB, "Curso", tLet.CodCurso.ToString(), False, True)

                    'Disciplinas
                    Q = "SELECT CodDisc, HorasTeoricas, HorasPraticas, HorasPCT "
                    Q += "FROM PessoalActivLectiva INNER JOIN ME_Tab_Completa_Disciplinas ON PessoalActivLectiva.IDDisciplina = ME_Tab_Completa_Disciplinas.ID "
                    ' Selects every activity row of this person, class, year and course. Each row
                    ' becomes one Disciplina, whichever course table matched the class.
                    Q += "WHERE (IDFuncionario = " & pDoc.IdFuncionario & ") AND (Turma = '" & Replace(tLet.Turma, "'", "''") & "') AND (AnoLectivo = '" & Replace(AnoLect, "'", "''") & "') AND (IDCurso = " & tLet.IDCurso & ")"


                    Dim TabDisciplinas As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Q, MilaLia.Core.SQL.EmptyParam)

                    For Each drDisc As DataRow In TabDisciplinas.Rows
                        ElementoQuint = Doc.CreateElement("Disciplina")
                        SpecElementWB.AppendChild(ElementoQuint)
                        ' A null CodDisc gives an empty Designacao, and missing hour columns
                        ' default to "0".
                        If IsDBNull(drDisc("CodDisc")) = True Then
                            CriaLinha(Doc, ElementoQuint, "Designacao", "", False, True)

                        Else
                            CriaLinha(Doc, ElementoQuint, "Designacao", drDisc.Try("CodDisc"), False, True)
                        End If

                        CriaLinha(Doc, ElementoQuint, "Hteoricas", drDisc.Try("HorasTeoricas", "0"), False, True)
                        CriaLinha(Doc, ElementoQuint, "Hpraticas", drDisc.Try("HorasPraticas", "0"), False, True)

                        CriaLinha(Doc, ElementoQuint, "HpraticasCT", drDisc.Try("HorasPCT", "0"), False, True)


                    Next

                Next
                ' Without substitution a plain "0" is written. With the flag set but no
                ' PessoalSubstituicaoTemporaria row, no SubstituicaoTemporaria element is written
                ' at all.
                If pDoc.SubstituicaoTemporaria = False Then
                    CriaLinha(Doc, ElementoSecond, "SubstituicaoTemporaria", "0", False, True)
                Else
                    Q = "SELECT * FROM PessoalSubstituicaoTemporaria WHERE (IDFuncionario = " & pDoc.IdFuncionario & ")"

                    TabHorasSemanais = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Q, MilaLia.Core.SQL.EmptyParam)

                    If TabHorasSemanais.Rows.Count <> 0 Then

                        dRHorasSemana = TabHorasSemanais.Rows(0)

                        ' CInt throws InvalidCastException when NIFSubstituto is DBNull. Null
                        ' start and end dates fall back to the sentinel, which is formatted as
                        ' 1900-01-01.
                        Dim PessoalSubstituto As Integer = CInt(dRHorasSemana("NIFSubstituto"))
                        Dim DataIni As String = CStr(Year(dRHorasSemana.Try("DataInicio", New DateTime(1900, 1, 1)))).ToString() & "-" & (If(Month(dRHorasSemana.Try("DataInicio", New DateTime(1900, 1, 1))) < 10, "0", "") & Month(dRHorasSemana.Try("DataInicio", New DateTime(1900, 1, 1))).ToString() & "-" & (If(Day(dRHorasSemana.Try("DataInicio", New DateTime(1900, 1, 1))) < 10, "0", "") & Day(dRHorasSemana.Try("DataInicio", New DateTime(1900, 1, 1))).ToString()))
                        Dim DataFim As String = CStr(Year(dRHorasSemana.Try("DataFim", New DateTime(1900, 1, 1))).ToString & "-" & (If(Month(dRHorasSemana.Try("DataFim", New DateTime(1900, 1, 1))) < 10, "0", "") & Month(dRHorasSemana.Try("DataFim", New DateTime(1900, 1, 1))).ToString() & "-" & (If(Day(dRHorasSemana.Try("DataFim", New DateTime(1900, 1, 1))) < 10, "0", "") & Day(dRHorasSemana.Try("DataFim", New DateTime(1900, 1, 1))).ToString())))

                        CriaLinhaComAtributos(Doc, ElementoSecond, "SubstituicaoTemporaria", "1", "NIFSubs" & "*" & CStr(PessoalSubstituto) & "#" & "Inicio" & "*" & DataIni & "#" & "Fim" & "*" & DataFim & "")
                    End If
                End If
                ' Situacao is written only when the mapped code is one of the teacher codes
                ' listed. For any other code, DescricaoSituacao is skipped as well.
                Dim Situacao = DaCodSituacaoMISI(pDoc.Situacao)

                Select Case Situacao

                    Case 1060, 1071, 1072, 1073, 1074, 1075, 1076, 1077, 1080, 1090, 1101, 1102, 1103, 1104
                        CriaLinha(Doc, ElementoSecond, "Situacao", CStr(Situacao), False, True)
                        ' A description that is blank after trimming is omitted.
                        If Trim(pDoc.DescricaoSituacao) <> "" Then
                            CriaLinha(Doc, ElementoSecond, "DescricaoSituacao", pDoc.DescricaoSituacao, False, True)
                        End If
                End Select

                ' DataCessouFuncoes is written only for staff whose cessation date is not the
                ' sentinel.
                If pDoc.DataCessouFuncoes <> DataZeros Then
                    CriaLinha(Doc, ElementoSecond, "DataCessouFuncoes", CStr(Year(pDoc.DataCessouFuncoes)).ToString() & "-" & (If(Month(pDoc.DataCessouFuncoes) < 10, "0", "") & Month(pDoc.DataCessouFuncoes).ToString() & "-" & (If(Day(pDoc.DataCessouFuncoes) < 10, "0", "") & Day(pDoc.DataCessouFuncoes).ToString())), False, True)
                End If
            Next


            ' Non-teaching staff, Docente "N", ordered by Nome and appended inside the same
            ' Pessoal element.
            Dim PessoalNaoDocente As List(Of DTODadosPessoalMISI) = Lista.FindAll(Function(x) x.Docente = "N").OrderBy(Function(y) y.Nome).ToList

            ElementoTotWB = Doc.CreateElement("PessoalNaoDocente")
            Elemento.AppendChild(ElementoTotWB)
            For Each pNDoc As DTODadosPessoalMISI In PessoalNaoDocente
                ' Tracks how many non-teaching entries have been processed.
                daLinha += 1


                ElementoSecond = Doc.CreateElement("NaoDocente")
                ElementoTotWB.AppendChild(ElementoSecond)
                CriaLinha(Doc, ElementoSecond, "Nome", pNDoc.Nome, False, True)
                Dim tup As Tuple(Of String, String) = GetDadosBI(pNDoc.TipoIdentificacao, pNDoc.DescrIdentificacao)
                If tup.Item2 = "" Then
                    CriaLinhaComAtributos(Doc, ElementoSecond, "DocIdent", pNDoc.DescrIdentificacao.Replace(" ", ""), "Tipo" & "*" & pNDoc.TipoIdentificacao)
                Else
                    CriaLinhaComAtributos(Doc, ElementoSecond, "DocIdent", tup.Item1.Replace(" ", ""), "DigitosControlo" & "*" & tup.Item2 & "#" & "Tipo" & "*" & CStr(pNDoc.TipoIdentificacao))
                End If


                CriaLinha(Doc, ElementoSecond, "DataNascimento", CStr(Year(pNDoc.DataNas)).ToString() & "-" & (If(Month(pNDoc.DataNas) < 10, "0", "") & Month(pNDoc.DataNas).ToString() & "-" & (If(Day(pNDoc.DataNas) < 10, "0", "") & Day(pNDoc.DataNas).ToString())), False, True)
                ' Unlike the teacher branch, Sexo is trimmed here.
                CriaLinha(Doc, ElementoSecond, "Sexo", Trim(pNDoc.Sexo), False, True)
                CriaLinha(Doc, ElementoSecond, "NIF", VerificaTamanhoCampo(pNDoc.CF, 9), False, True)

                ElementoQuart = Doc.CreateElement("Habilitacoes")
                ElementoSecond.AppendChild(ElementoQuart)

                ' Same qualification query and output rules as for teachers.
                Q = "SELECT PessoalHabilitacoes.CursoOutro, PessoalHabilitacoes.Classificacao, " _
            + "PessoalHabilitacoes.DataConclusao, ME_FormacaoAcademica.CodFormacao, ME_CursosSuperiores.CodCurso , " _
            + "PessoalHabilitacoes.Curso, PessoalHabilitacoes.Instituicao, ME_Universidades.Codigo, " _
            + "PessoalHabilitacoes.InstituicaoOutra "
                Q += "FROM PessoalHabilitacoes LEFT OUTER JOIN " _
                   + "ME_Universidades ON PessoalHabilitacoes.Instituicao = ME_Universidades.ID LEFT OUTER JOIN " _
                   + "ME_FormacaoAcademica ON PessoalHabilitacoes.Habilitacao = ME_FormacaoAcademica.ID LEFT OUTER JOIN " _
                   + "ME_CursosSuperiores ON PessoalHabilitacoes.Curso = ME_CursosSuperiores.ID "
                Q += "WHERE (PessoalHabilitacoes.Fk_Pessoal = " & pNDoc.IdFuncionario & ") "
                Q += "ORDER BY PessoalHabilitacoes.DataConclusao"

                Dim TabHabilitacoes As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Q, MilaLia.Core.SQL.EmptyParam)

                For Each drHab As DataRow In TabHabilitacoes.Rows

                    SpecElementWB = Doc.CreateElement("Habilitacao")
                    ElementoQuart.AppendChild(SpecElementWB)

                    If IsDBNull(drHab("CodFormacao")) = True Then
                        CriaLinha(Doc, SpecElementWB, "FormacaoAcademica", "", False, True)
                    Else
                        ' These Try calls pass no default, unlike the teacher branch.
                        CriaLinha(Doc, SpecElementWB, "FormacaoAcademica", drHab.Try("CodFormacao"), False, True)
                        'Elemento adicionado ao elemento FormacaoAcademica
                        If IsDBNull(drHab("Codigo")) = True Then
                            CriaLinha(Doc, SpecElementWB, "Universidade_Faculdade", drHab.Try("Instituicao") + " " + drHab.Try("InstituicaoOutra"), False, True)
                        Else
                            CriaLinha(Doc, SpecElementWB, "Universidade_Faculdade", drHab.Try("Codigo"), False, True)
                        End If

                        'Elemento adicionado a Formação Academica
                        If IsDBNull(drHab("CodCurso")) = True Then
                            CriaLinha(Doc, SpecElementWB, "DesignacaoCurso", drHab.Try("Curso") + " " + drHab.Try("CursoOutro"), False, True)
                        Else
                            CriaLinha(Doc, SpecElementWB, "DesignacaoCurso", drHab.Try("CodCurso"), False, True)
                        End If
                        If IsDBNull(drHab("Classificacao")) = True Then
                            CriaLinha(Doc, SpecElementWB, "ClassificacaoCurso", "", False, False)
                        Else
                            CriaLinha(Doc, SpecElementWB, "ClassificacaoCurso", drHab.Try("Classificacao"), False, False)
                        End If
                        If drHab.Try("DataConclusao", New DateTime(1900, 1, 1)) = DataRefFixa Then
                            CriaLinha(Doc, SpecElementWB, "DataConclusao", "", False, True)
                        Else
                            CriaLinha(Doc, SpecElementWB, "DataConclusao", CStr(Year(drHab.Try("DataConclusao", New DateTime(1900, 1, 1)))).ToString() & "-" & (If(Month(drHab.Try("DataConclusao", New DateTime(1900, 1, 1))) < 10, "0", "") & Month(drHab.Try("DataConclusao", New DateTime(1900, 1, 1))).ToString() & "-" & (If(Day(drHab.Try("DataConclusao", New DateTime(1900, 1, 1))) < 10, "0", "") & Day(drHab.Try("DataConclusao", New DateTime(1900, 1, 1))).ToString())), False, True)

                        End If
                    End If

                Next


                ' Same Vinculo mapping as for teachers.
                ElementoQuart = Doc.CreateElement("ContratoTrabalho")
                ElementoSecond.AppendChild(ElementoQuart)
                Select Case pNDoc.Vinculo
                    Case 8
                        CriaLinha(Doc, ElementoQuart, "Vinculo", "1", False, True)
                    Case 9, 10
                        CriaLinha(Doc, ElementoQuart, "Vinculo", "2", False, True)
                    Case 12
                        CriaLinha(Doc, ElementoQuart, "Vinculo", "4", False, True)
                    Case Else
                        CriaLinha(Doc, ElementoQuart, "Vinculo", "3", False, True)
                End Select

                CriaLinha(Doc, ElementoQuart, "Inicio", CStr(Year(pNDoc.InicioVinculo)).ToString() & "-" & (If(Month(pNDoc.InicioVinculo) < 10, "0", "") & Month(pNDoc.InicioVinculo).ToString() & "-" & (If(Day(pNDoc.InicioVinculo) < 10, "0", "") & Day(pNDoc.InicioVinculo).ToString())), False, True)
                Dim DataZeros As New Date(1900, 1, 1)
                If pNDoc.TermoVinculo <> DataZeros Then
                    CriaLinha(Doc, ElementoQuart, "Termo", CStr(Year(pNDoc.TermoVinculo)).ToString() & "-" & (If(Month(pNDoc.TermoVinculo) < 10, "0", "") & Month(pNDoc.TermoVinculo).ToString() & "-" & (If(Day(pNDoc.TermoVinculo) < 10, "0", "") & Day(pNDoc.TermoVinculo).ToString())), False, True)
                End If

                ' Only the first "#" part is used, and it is written as a plain TempoServico
                ' directly under NaoDocente rather than nested like the teachers' element.
                Dim tempo As String() = Split(DaTempoServicoDocente(pNDoc.IdFuncionario, TabEntidade.EscolaX, TabEntidade.Abreviatura), "#")

                CriaLinha(Doc, ElementoSecond, "TempoServico", tempo(0), False, True)

                Dim TabHorasSemanais As DataTable
                Dim dRHorasSemana As DataRow

                ' Only the first weekly row is used, and only its DC and NC components count here.
                Q = "SELECT * FROM PessoalHorasSemanais WHERE (IDFuncionario = " & pNDoc.IdFuncionario & ")"

                TabHorasSemanais = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Q, MilaLia.Core.SQL.EmptyParam)
                Dim ComponenteLectivaContratadaH As Integer = 0

                If TabHorasSemanais.Rows.Count <> 0 Then

                    dRHorasSemana = TabHorasSemanais.Rows(0)
                    ComponenteLectivaContratadaH = dRHorasSemana.Try("HorasLectivasDC", 0) + _
                                                                dRHorasSemana.Try("HorasLectivasNC", 0)
                End If
                Dim ComponenteLectivaContratada As Integer = pNDoc._CLHorasPre + pNDoc._CLHoras1C + pNDoc._CLHoras2C + pNDoc._CLHoras3C + pNDoc._CLHorasSec

                ' Horario appears only when weekly plus per-level hours exceed 0. With DC 5, NC 0
                ' and all levels 0, it shows HorasLetivasContratadas 5 and ComponenteLetiva 0.
                ' With everything 0, the element is omitted.
                If ComponenteLectivaContratadaH + ComponenteLectivaContratada > 0 Then
                    ElementoQuart = Doc.CreateElement("Horario")
                    ElementoSecond.AppendChild(ElementoQuart)
                    CriaLinha(Doc, ElementoQuart, "HorasLetivasContratadas", CStr(CShort(If(ComponenteLectivaContratadaH = 0, ComponenteLectivaContratada, ComponenteLectivaContratadaH))), False, True)
                    CriaLinhaComAtributos(Doc, ElementoQuart, "ComponenteLetiva", CStr(CShort(ComponenteLectivaContratada)), "PE" & "*" & pNDoc._CLHorasPre & "#" & "EB1" & "*" & pNDoc._CLHoras1C & "#" & "EB2" & "*" & pNDoc._CLHoras2C & "#" & "EB3" & "*" & pNDoc._CLHoras3C & "#" & "ES" & "*" & pNDoc._CLHorasSec)
                End If
                ' ActividadeLectiva is appended even when the person has no classes, and stays
                ' empty in that case.
                ElementoQuart = Doc.CreateElement("ActividadeLectiva")
                ElementoSecond.AppendChild(ElementoQuart)


                ' Same two-query class collection as for teachers, excluding professional rows
                ' already matched by ID.
                Q = "SELECT ME_EnsinoRegular_ou_Recorrente.Codigo AS CodCurso, PessoalActivLectiva.Turma, PessoalActivLectiva.IDCurso, PessoalActivLectiva.ID AS IdLetiva, PessoalActivLectiva.DiretorDeTurma "
                Q += "FROM PessoalActivLectiva INNER JOIN ME_EnsinoRegular_ou_Recorrente ON PessoalActivLectiva.IDCurso = ME_EnsinoRegular_ou_Recorrente.ID "
                Q += "WHERE (PessoalActivLectiva.IDFuncionario = " & pNDoc.IdFuncionario & ") AND (AnoLectivo = '" & Replace(AnoLect, "'", "''") & "')"
                Q += "GROUP BY ME_EnsinoRegular_ou_Recorrente.Codigo, PessoalActivLectiva.Turma, PessoalActivLectiva.IDCurso, PessoalActivLectiva.ID, PessoalActivLectiva.DiretorDeTurma  "
                Q += "ORDER BY PessoalActivLectiva.Turma"

                Dim TabActLectivas As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Q, MilaLia.Core.SQL.EmptyParam)

                Dim lstAtividadeLetiva As New List(Of DTOAtividadesLetivas)
                Dim lstIdNaoRepetir As New List(Of Integer)
                For Each drLet As DataRow In TabActLectivas.Rows
                    Dim IdCurso As Integer = drLet.Try("IdLetiva", 0)
                    Dim IDCursoX As Integer = drLet.Try("IDCurso", 0)
                    Dim Turma As String = drLet.Try("Turma", "")

                    lstIdNaoRepetir.Add(IdCurso)
                    If Not lstAtividadeLetiva.Exists(Function(x) x.Turma = Turma And x.IDCurso = IDCursoX) Then
                        Dim AtvL As New DTOAtividadesLetivas

                        AtvL.Turma = Turma
                        AtvL.CodCurso = drLet.Try("CodCurso", 0)
                        AtvL.IDCurso = IDCursoX
                        AtvL.Id = IdCurso
                        AtvL._DiretorTurma = drLet.Try("DiretorDeTurma", False)

                        lstAtividadeLetiva.Add(AtvL)

                    End If


                Next
                Q = "SELECT ME_CursosCEF_EFA_Profissional.CodCurso, PessoalActivLectiva.Turma, PessoalActivLectiva.IDCurso, PessoalActivLectiva.DiretorDeTurma "
                Q += "FROM PessoalActivLectiva INNER JOIN ME_CursosCEF_EFA_Profissional ON PessoalActivLectiva.IDCurso = ME_CursosCEF_EFA_Profissional.ID "
                Q += "WHERE (PessoalActivLectiva.IDFuncionario = " & pNDoc.IdFuncionario & ") AND (AnoLectivo = '" & Replace(AnoLect, "'", "''") & "') "
                If lstIdNaoRepetir.Count > 0 Then
                    Q += " AND (PessoalActivLectiva.ID NOT IN " & BuildIN(lstIdNaoRepetir, "") & ") "
                End If

                Q += "GROUP BY ME_CursosCEF_EFA_Profissional.CodCurso, PessoalActivLectiva.Turma, PessoalActivLectiva.IDCurso, PessoalActivLectiva.DiretorDeTurma  "
                Q += "ORDER BY PessoalActivLectiva.Turma"
                Dim TabActLectivasPROF As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Q, MilaLia.Core.SQL.EmptyParam)
                For Each drLet As DataRow In TabActLectivasPROF.Rows
                    Dim AtvL As New DTOAtividadesLetivas

                    AtvL.Turma = drLet.Try("Turma", "")
                    AtvL.CodCurso = drLet.Try("CodCurso", 0)
                    AtvL.IDCurso = drLet.Try("IDCurso", 0)
                    AtvL.Id = 0
                    AtvL._DiretorTurma = drLet.Try("DiretorDeTurma", False)

                    lstAtividadeLetiva.Add(AtvL)

                Next

                lstAtividadeLetiva = lstAtividadeLetiva.OrderBy(Function(x) x.Turma).ToList
                For Each tLet As DTOAtividadesLetivas In lstAtividadeLetiva

                    SpecElementWB = Doc.CreateElement("Turma")
                    ElementoQuart.AppendChild(SpecElementWB)
                    CriaLinha(Doc, SpecElementWB, "Turma_ID", tLet.Turma, False, True)

                    CriaLinha(Doc, SpecElementWB, "DiretorTurma", CStr(If(tLet._DiretorTurma = True, 1, 0)), False, True)

                    CriaLinha(Doc, SpecElementWB, "Curso", tLet.CodCurso.ToString(), False, True)

                    'Disciplinas
                    Q = "SELECT CodDisc, HorasTeoricas, HorasPraticas, HorasPCT "
                    Q += "FROM PessoalActivLectiva INNER JOIN ME_Tab_Completa_Disciplinas ON PessoalActivLectiva.IDDisciplina = ME_Tab_Completa_Disciplinas.ID "
                    Q += "WHERE (IDFuncionario = " & pNDoc.IdFuncionario & ") AND (Turma = '" & Replace(tLet.Turma, "'", "''") & "') AND (AnoLectivo = '" & Replace(AnoLect, "'", "''") & "') AND (IDCurso = " & tLet.IDCurso & ")"


                    Dim TabDisciplinas As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Q, MilaLia.Core.SQL.EmptyParam)

                    For Each drDisc As DataRow In TabDisciplinas.Rows
                        ElementoQuint = Doc.CreateElement("Disciplina")
                        SpecElementWB.AppendChild(ElementoQuint)
                        If IsDBNull(drDisc("CodDisc")) = True Then
                            CriaLinha(Doc, ElementoQuint, "Designacao", "", False, True)

                        Else
                            CriaLinha(Doc, ElementoQuint, "Designacao", drDisc.Try("CodDisc", ""), False, True)
                        End If

                        CriaLinha(Doc, ElementoQuint, "Hteoricas", drDisc.Try("HorasTeoricas", "0"), False, True)
                        CriaLinha(Doc, ElementoQuint, "Hpraticas", drDisc.Try("HorasPraticas", "0"), False, True)

                        CriaLinha(Doc, ElementoQuint, "HpraticasCT", drDisc.Try("HorasPCT", "0"), False, True)
                    Next
                Next
                ' Non-teaching staff accept a different list of situation codes than teachers do.
                Dim Situacao = DaCodSituacaoMISI(pNDoc.Situacao)
                Select Case Situacao
                    Case 1070, 1101, 1102, 1103, 1104
                        CriaLinha(Doc, ElementoSecond, "Situacao", CStr(Situacao), False, True)
                        If Trim(pNDoc.DescricaoSituacao) <> "" Then
                            CriaLinha(Doc, ElementoSecond, "DescricaoSituacao", pNDoc.DescricaoSituacao, False, True)
                        End If
                End Select
                If pNDoc.DataCessouFuncoes <> DataZeros Then
                    CriaLinha(Doc, ElementoSecond, "DataCessouFuncoes", CStr(Year(pNDoc.DataCessouFuncoes)).ToString() & "-" & (If(Month(pNDoc.DataCessouFuncoes) < 10, "0", "") & Month(pNDoc.DataCessouFuncoes).ToString() & "-" & (If(Day(pNDoc.DataCessouFuncoes) < 10, "0", "") & Day(pNDoc.DataCessouFuncoes).ToString())), False, True)
                End If
            Next

            ' Identificadores collects the zip path and failure texts. The same list object is
            ' later stored under more than one key.
            Dim Identificadores As New List(Of String)
            ' These class-level lists are cleared before validation and read straight after it.
            ' Any entry they hold at that point fails the export.
            ListaErros = New List(Of String)
            ListaErrosComXml = New List(Of String)

            Dim xmlNome As String = NomeFicheiro
            ' CaminhoXML is a class member. Doc.Save overwrites an existing file of that name.
            CaminhoXML = Path.Combine(Caminho, xmlNome)
            Doc.Save(CaminhoXML)

            ' Validates the saved file against the FichStruct and GlobalStruct schema files.
            ValidaXSDVersao(CaminhoXML, FichStruct, GlobalStruct)

            ' Reader is a class member, closed after validation and before the XML file may be
            ' deleted.
            Reader.Close()


            ' Validation failure: errors go under keys 4 and 5, the XML is removed, and key 3
            ' carries the message.
            If ListaErros.Count <> 0 Then
                ListaDeErros.Add(4, ListaErros)
                ListaDeErros.Add(5, ListaErrosComXml)

                Try
                    ' A failed delete is ignored so the error report is still returned.
                    File.Delete(CaminhoXML)
                Catch ex As Exception
                    'nada a fazer
                End Try

                Identificadores.Add("Falhou a Validação do Ficheiro XML")
                ListaDeErros.Add(3, Identificadores)
                Return ListaDeErros
            End If

            ' This line and the Compress call both replace ".xml", so they name the same zip.
            Dim FicheiroComp = Path.Combine(Caminho, NomeFicheiro.Replace(".xml", ".zip"))

            ' Removes any earlier zip of the same name first. File.Delete does not throw when the
            ' file is absent, but it sits outside a Try.
            File.Delete(FicheiroComp)

            Try
                ' Arguments are the folder, the XML file name inside it, and the zip name.
                Zip.Compress(Caminho, NomeFicheiro, NomeFicheiro.Replace(".xml", ".zip"), "<ZIP_PASSWORD>")

            Catch ex As Exception
                ' On a compression failure the XML file is left on disk, and only key 3 is
                ' returned.
                Identificadores.Add("Erro ao Compactar o Ficheiro")

                If Not ListaDeErros.ContainsKey(3) Then
                    ListaDeErros.Add(3, Identificadores)
                Else
                    ListaDeErros(3) = Identificadores
                End If

                Return ListaDeErros
            End Try


            ' Key 2 now holds the zip path. The same list is later reused for key 1 or key 3.
            Identificadores.Add(FicheiroComp)
            ListaDeErros.Add(2, Identificadores)
            ' Generate-only mode keeps the zip, deletes the XML and returns without sending.
            If SoGerarFicheiro Then
                Try
                    File.Delete(CaminhoXML)
                Catch ex As Exception
                    'nada a fazer
                End Try

                Identificadores.Add(FicheiroComp)

                If Not ListaDeErros.ContainsKey(2) Then
                    ListaDeErros.Add(2, Identificadores)
                End If

                Return ListaDeErros

            End If

            ' EnviaFicheiroPessoal returns "#"-separated text: the first part is the success flag
            ' and the second is the message used on failure.
            Dim EnvFich As String() = Split(EnviaFicheiroPessoal(FicheiroComp), "#")

            If EnvFich(0) = True Then

                Try
                    File.Delete(CaminhoXML)
                Catch ex As Exception
                    'nada a fazer
                End Try

                ' On success, keys 1 and 2 reference the same list, which holds the zip path.
                ListaDeErros.Add(1, Identificadores)
                Return ListaDeErros

            Else
                Try
                    File.Delete(CaminhoXML)
                Catch ex As Exception
                    'nada a fazer
                End Try
                ' The send message is appended to the shared list, so keys 2 and 3 both show the
                ' zip path followed by that message.
                Identificadores.Add(EnvFich(1))
                ListaDeErros.Add(3, Identificadores)
                Return ListaDeErros

            End If

        End Function

    End Class
End Namespace
