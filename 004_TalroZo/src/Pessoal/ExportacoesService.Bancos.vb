' Builds ISO 20022 pain.001.001.03 credit-transfer files, writes each one to disk, validates it
' against an XSD and returns the validation errors as text. Each Build function assembles a group
' header and one PmtInf block from the emitter arguments. It then asks a CreateTxLines helper for
' one CdtTrfTxInf element per employee line and appends those elements under PmtInf. After
' writing, both functions clear ListaErros and ListaErrosComXml, call ValidaXSD_SemGlobalTypes,
' close Reader and join the two lists into the returned string. The path, the excerpt size, the
' error lists and Reader are all instance members, so builds on the same object need to run one
' after another.
Imports System.Text
Imports SubSonic
Imports System.IO
Imports ServiceStack.Text
Imports System.Xml
Imports System.Xml.XPath
Imports TalroZo.GLOBAL_

Imports MilaLia.Core.Extensions

Namespace Pessoal

    Partial Public Class ExportacoesService

        'used to store the description of the erros found. 
        'used to store erros and the XML part where the error was found. 
        'Max number of xml lines that are presented for each error.

        Public Function BuildXml_SEPA_DGT_Angola(ByVal AnoVencimento As Integer, ByVal MesVencimento As Integer, _
                                        ByVal nomeEmissor As String, _
                                        ByVal ibanEmissor As String, _
                                        ByVal bicEmissor As String, _
                                        ByVal DataTransferencia As Date, _
                                        ByVal txOriginal As List(Of DALDTOsPESSOAL.DTOLinhaFicheiroBancoMultiMoeda), ByVal CaminhoFicheiro As String, ByVal CaminhoFicheiroXSD As String, ByVal CodigoDGT As String, ByVal NumeroFicheiro As String, ByVal FileNumber As Integer, ByVal IDFicheiro As String) As String

            'NumeroFicheiro -> Data e numero unico do ficheiro -> Criar um ID para o ficheiro

            Dim SeparadorDecimal As String = UtilService.DaCaracterSeparadorDecimal()

            ' VB treats Nothing as equal to "", so an empty or missing IDFicheiro is replaced here
            ' and a caller-supplied one is used unchanged. The ID only feeds PmtInfId and the
            ' per-transaction IDs; MsgId comes from NumeroFicheiro instead.
            If (IDFicheiro = "") Then
                IDFicheiro = String.Concat(If(System.DateTime.Now.Day < 10, "0", "") & System.DateTime.Now.Day, If(System.DateTime.Now.Month < 10, "0", ""), System.DateTime.Now.Month)
                IDFicheiro = String.Concat(IDFicheiro, System.DateTime.Now.Year)
                ' Hour is the 24-hour value, and each If adds a leading zero below 10, so the
                ' stamp is always fourteen digits before FileNumber is appended. For example, hour
                ' 9, minute 5 and second 0 add 090500, and FileNumber 3 then adds a final "3".
                IDFicheiro = String.Concat(IDFicheiro, If(System.DateTime.Now.Hour < 10, "0", "") & System.DateTime.Now.Hour, If(System.DateTime.Now.Minute < 10, "0", ""), System.DateTime.Now.Minute, If(System.DateTime.Now.Second < 10, "0", ""), System.DateTime.Now.Second)
                IDFicheiro &= FileNumber
            End If

            ' The output path and the excerpt size are stored on the instance before anything is
            ' written. They stay set after the call, so the next build on the same object
            ' overwrites them.
            Me.CaminhoFicheiroXML = CaminhoFicheiro
            Me.NumeroLinhasParaErrosXML = 10

            ' Sums _ValorReceber over every input line and rounds once to two decimals. The same
            ' value fills both CtrlSum elements, so the header and the payment block always agree.
            Dim TotalReceber As Double = UtilService.Arredonda(txOriginal.Sum(Function(t) t._ValorReceber), 2)
            'Se total = 0, nao gera XML
            If (TotalReceber = 0) Then
                ' Returns this fixed sentinel instead of error text. Nothing is written to
                ' CaminhoFicheiro and no validation runs, so callers must test for it before
                ' treating the result as errors. For example, lines of 50 and -50 sum to 0 and end
                ' here.
                Return "-99999999999999999"
            End If

            ' This declaration does not reach the disk as given, because XDocument.ToString()
            ' leaves it out. That is why the text written below adds its own declaration.
            Dim d = New XDocument(New XDeclaration("1.0", "UTF-8", Nothing))

            ' The xsi attribute in the xmlns namespace declares the xsi prefix, and the
            ' empty-named xmlns attribute sets the pain.001.001.03 default namespace, so elements
            ' serialize without prefixes. CreDtTm keeps the first 19 characters of the round-trip
            ' format, yyyy-MM-ddTHH:mm:ss, dropping fractional seconds and the offset. NbOfTxs
            ' counts every input line, zero amounts included. InitgPty takes the accent-stripped
            ' emitter name and CodigoDGT, each cut to 70 characters.
            d.Add(New XElement(XName.Get("Document", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                            New XAttribute(XName.Get("xsi", "http://www.w3.org/2000/xmlns/"), "http://www.w3.org/2001/XMLSchema-instance"), _
                            New XAttribute(XName.Get("xmlns", ""), "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                        New XElement(XName.Get("CstmrCdtTrfInitn", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                        New XElement(XName.Get("GrpHdr", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                            New XElement(XName.Get("MsgId", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                            NumeroFicheiro), _
                                        New XElement(XName.Get("CreDtTm", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), Mid(DateTime.Now.ToString("o"), 1, 19)), _
                                            New XElement(XName.Get("NbOfTxs", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), txOriginal.Count), _
                                            New XElement(XName.Get("CtrlSum", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                            Replace(UtilService.ColocaZerosNasCasasDecimais(TotalReceber, SeparadorDecimal), ",", ".")), _
                                            New XElement(XName.Get("InitgPty", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                New XElement(XName.Get("Nm", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), Mid(StringExt.StripAccents(nomeEmissor), 1, 70)), _
                                                New XElement(XName.Get("Id", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                             New XElement(XName.Get("PrvtId", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                                          New XElement(XName.Get("Othr", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                                                       New XElement(XName.Get("Id", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), Mid(StringExt.StripAccents(CodigoDGT), 1, 70))))))))))

            ' Appends the single PmtInf block under CstmrCdtTrfInitn after the header, so PmtInf
            ' follows GrpHdr in document order. PmtInfId is "P" plus the file ID, and ReqdExctnDt
            ' keeps the yyyy-MM-dd part of DataTransferencia. CtrlSum is formatted by
            ' ColocaZerosNasCasasDecimais and any comma becomes a dot, so text such as 1234,50 is
            ' written as 1234.50. The transactions from CreateTxLines_DGT_Angola are added last,
            ' after DbtrAgt.
            d.Element(XName.Get("Document", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")).Element(XName.Get("CstmrCdtTrfInitn", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")).Add(New XElement(XName.Get("PmtInf", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                        New XElement(XName.Get("PmtInfId", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), "P" & IDFicheiro), _
                                        New XElement(XName.Get("PmtMtd", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), "TRF"), _
                                        New XElement(XName.Get("NbOfTxs", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), txOriginal.Count), _
                                            New XElement(XName.Get("CtrlSum", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), Replace(UtilService.ColocaZerosNasCasasDecimais(TotalReceber, SeparadorDecimal), ",", ".")), _
                                            New XElement(XName.Get("PmtTpInf", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                            New XElement(XName.Get("CtgyPurp", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                            New XElement(XName.Get("Cd", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), "SALA"))), _
                                            New XElement(XName.Get("ReqdExctnDt", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), Mid(DataTransferencia.ToString("o"), 1, 10)), _
                                            New XElement(XName.Get("Dbtr", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                            New XElement(XName.Get("Nm", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), Mid(StringExt.StripAccents(nomeEmissor), 1, 70))), _
                                            New XElement(XName.Get("DbtrAcct", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                         New XElement(XName.Get("Id", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                                      New XElement(XName.Get("IBAN", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), ibanEmissor))), _
                                            New XElement(XName.Get("DbtrAgt", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                            New XElement(XName.Get("FinInstnId", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                         New XElement(XName.Get("BIC", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), bicEmissor))), _
                                                         CreateTxLines_DGT_Angola(IDFicheiro, txOriginal, SeparadorDecimal)))

            ' Holds the file text, not a path. The declaration is written by hand because
            ' XDocument.ToString() omits it. The Replace strips an empty default-namespace
            ' declaration that closes a start tag, so text like <X xmlns=""> becomes <X>.
            Dim xmlFilePath As String = "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbCrLf & Replace(d.ToString(), " xmlns="""">", ">")
            ' WriteAllText replaces any existing file at CaminhoFicheiro and writes UTF-8 without
            ' a byte-order mark, which matches the encoding named in the declaration.
            System.IO.File.WriteAllText(CaminhoFicheiro, xmlFilePath)

            ' Both error lists are emptied first so that messages from an earlier build on this
            ' instance are not returned again. ValidaXSD_SemGlobalTypes then checks the written
            ' file against CaminhoFicheiroXSD, and the loop below reads what the lists hold.
            ListaErros.Clear()
            ListaErrosComXml.Clear()
            ValidaXSD_SemGlobalTypes(CaminhoFicheiro, CaminhoFicheiroXSD)
            ' Reader is closed once validation has finished, before the collected errors are
            ' turned into text.
            Reader.Close()
            Dim erros As String = ""
            ' ListaErros and ListaErrosComXml are read with the same index, so each message is
            ' paired with the XML excerpt at the same position. The second list therefore needs at
            ' least as many items as the first. Each entry becomes the marker, the message, the
            ' excerpt and a blank line.
            For index = 0 To Me.ListaErros.Count - 1
                erros &= " » ERRO : " & Me.ListaErros.Item(index) & vbCrLf & Me.ListaErrosComXml.Item(index) & vbCrLf & vbCrLf
            Next

            ' An empty string means the file was written and passed validation. Any other text is
            ' the list of validation errors, except in the zero-total case, which returns the
            ' sentinel above.
            Return erros

        End Function

        ''' <summary>
        ''' Builds the same pain.001.001.03 layout as BuildXml_SEPA_DGT_Angola, with four
        ''' differences. It always generates its own ID and uses it as MsgId. It identifies the
        ''' initiating party by NIFEscola. It drops zero-value lines before counting and summing.
        ''' Finally, it has no zero-total exit, so the file is written and validated even when no
        ''' line remains.
        ''' </summary>
        Public Function BuildXml_SEPA_MultiMoeda(ByVal NIFEscola As String, _
                                        ByVal nomeEmissor As String, _
                                        ByVal ibanEmissor As String, _
                                        ByVal bicEmissor As String, _
                                        ByVal DataTransferencia As Date, _
                                        ByVal txOriginal As List(Of DALDTOsPESSOAL.DTOLinhaFicheiroBancoMultiMoeda), ByVal Moeda As String, ByVal CaminhoFicheiro As String, ByVal CaminhoFicheiroXSD As String, ByVal FileNumber As Integer) As String


            ' The separator is obtained once and passed to every formatting call, including the
            ' transaction builder. This way all amounts in the file start from the same format
            ' before commas become dots.
            Dim SeparadorDecimal As String = UtilService.DaCaracterSeparadorDecimal()

            'NumeroFicheiro -> Data e numero unico do ficheiro -> Criar um ID para o ficheiro
            Dim Identificacao As String = String.Concat(If(System.DateTime.Now.Day < 10, "0", "") & System.DateTime.Now.Day, If(System.DateTime.Now.Month < 10, "0", ""), System.DateTime.Now.Month)
            Identificacao = String.Concat(Identificacao, System.DateTime.Now.Year)
            Identificacao = String.Concat(Identificacao, If(System.DateTime.Now.Hour < 10, "0", "") & System.DateTime.Now.Hour, If(System.DateTime.Now.Minute < 10, "0", ""), System.DateTime.Now.Minute, If(System.DateTime.Now.Second < 10, "0", ""), System.DateTime.Now.Second)
            ' No caller-supplied ID is accepted here; the stamp is always rebuilt from the current
            ' time. Two calls in the same second therefore differ only if FileNumber differs. The
            ' value is MsgId and, prefixed with P, also PmtInfId.
            Identificacao &= FileNumber

            Me.CaminhoFicheiroXML = CaminhoFicheiro
            Me.NumeroLinhasParaErrosXML = 10

            ' Collects copies of the lines that will be paid. The header counts, the control sum
            ' and the transaction list all come from this list, never from txOriginal.
            Dim ListaFiltrada As List(Of DALDTOsPESSOAL.DTOLinhaFicheiroBancoMultiMoeda) = New List(Of DALDTOsPESSOAL.DTOLinhaFicheiroBancoMultiMoeda)
            For Each tx In txOriginal
                Dim TotalLinha As Double = 0
                Dim ValorEuros As Double = 0

                ' Only one amount is ever added, so the accumulator simply holds this line's
                ' _ValorReceber.
                ValorEuros += tx._ValorReceber

                ' Math.Round with two digits uses round-half-to-even. A line of 0.004 rounds to 0
                ' and is skipped, while 0.01 and negative amounts such as -5 are kept.
                TotalLinha = Math.Round(ValorEuros, 2)

                'Se total = 0, nao gera XML
                If (TotalLinha = 0) Then
                    ' Skipped lines do not count in either NbOfTxs and add nothing to CtrlSum.
                    Continue For
                End If

                ' The copy keeps the unrounded _ValorReceber and every other field, so later steps
                ' see the original amounts. Only the zero test used the rounded value.
                Dim t As DALDTOsPESSOAL.DTOLinhaFicheiroBancoMultiMoeda = New DALDTOsPESSOAL.DTOLinhaFicheiroBancoMultiMoeda(tx._PKLinhaFicheiro, tx._FKFicheiroBanco, tx._FKPessoal, tx._NumeroProcesso, tx._NomeFuncionario, tx._NIFFuncionario, tx._IBANFuncionario, tx._BICSWIFTFuncionario, tx._CodigoBanco, tx._NomeBanco, tx._Moeda, tx._ValorReceber, tx._RegistoManual, tx._ValorReceberAtual)

                ListaFiltrada.Add(t)

            Next

            ' Sums the kept lines' unrounded amounts and rounds once. For example, kept lines of
            ' 100.333 and 200.333 give 300.666, which is written as 300.67.
            Dim TotalReceber As Double = UtilService.Arredonda(ListaFiltrada.Sum(Function(t) t._ValorReceber), 2)

            Dim d = New XDocument(New XDeclaration("1.0", "UTF-8", Nothing))

            ' The header matches the Angola builder except in three places. MsgId is the generated
            ' Identificacao, NbOfTxs counts ListaFiltrada, and the InitgPty Id holds NIFEscola as
            ' given, without accent stripping or the 70-character cut.
            d.Add(New XElement(XName.Get("Document", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                            New XAttribute(XName.Get("xsi", "http://www.w3.org/2000/xmlns/"), "http://www.w3.org/2001/XMLSchema-instance"), _
                            New XAttribute(XName.Get("xmlns", ""), "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                        New XElement(XName.Get("CstmrCdtTrfInitn", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                        New XElement(XName.Get("GrpHdr", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                            New XElement(XName.Get("MsgId", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), Identificacao), _
                                        New XElement(XName.Get("CreDtTm", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), Mid(DateTime.Now.ToString("o"), 1, 19)), _
                                            New XElement(XName.Get("NbOfTxs", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), ListaFiltrada.Count), _
                                            New XElement(XName.Get("CtrlSum", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                            Replace(UtilService.ColocaZerosNasCasasDecimais(TotalReceber, SeparadorDecimal), ",", ".")), _
                                            New XElement(XName.Get("InitgPty", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                New XElement(XName.Get("Nm", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), Mid(StringExt.StripAccents(nomeEmissor), 1, 70)), _
                                                New XElement(XName.Get("Id", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                             New XElement(XName.Get("PrvtId", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                                          New XElement(XName.Get("Othr", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                                                       New XElement(XName.Get("Id", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), NIFEscola)))))))))

            ' The payment block mirrors the Angola one. Moeda is handed to
            ' CreateTxLines_MultiMoeda together with the filtered lines, so transactions come only
            ' from lines that passed the zero check.
            d.Element(XName.Get("Document", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")).Element(XName.Get("CstmrCdtTrfInitn", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03")).Add(New XElement(XName.Get("PmtInf", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                        New XElement(XName.Get("PmtInfId", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), "P" & Identificacao), _
                                        New XElement(XName.Get("PmtMtd", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), "TRF"), _
                                        New XElement(XName.Get("NbOfTxs", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), ListaFiltrada.Count), _
                                            New XElement(XName.Get("CtrlSum", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), Replace(UtilService.ColocaZerosNasCasasDecimais(TotalReceber, SeparadorDecimal), ",", ".")), _
                                            New XElement(XName.Get("PmtTpInf", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                            New XElement(XName.Get("CtgyPurp", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                            New XElement(XName.Get("Cd", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), "SALA"))), _
                                            New XElement(XName.Get("ReqdExctnDt", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), Mid(DataTransferencia.ToString("o"), 1, 10)), _
                                            New XElement(XName.Get("Dbtr", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                            New XElement(XName.Get("Nm", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), Mid(StringExt.StripAccents(nomeEmissor), 1, 70))), _
                                            New XElement(XName.Get("DbtrAcct", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                         New XElement(XName.Get("Id", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                                      New XElement(XName.Get("IBAN", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), ibanEmissor))), _
                                            New XElement(XName.Get("DbtrAgt", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                            New XElement(XName.Get("FinInstnId", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                         New XElement(XName.Get("BIC", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), bicEmissor))), _
                                                         CreateTxLines_MultiMoeda(Identificacao, Moeda, ListaFiltrada, SeparadorDecimal)))

            ' Serialized the same way as the Angola builder: a hand-written declaration plus the
            ' document text with empty xmlns declarations removed, written over any existing file.
            Dim xmlFilePath As String = "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbCrLf & Replace(d.ToString(), " xmlns="""">", ">")
            System.IO.File.WriteAllText(CaminhoFicheiro, xmlFilePath)

            ' Validation and error collection repeat the Angola builder's steps, so this function
            ' likewise returns an empty string when the file passes.
            ListaErros.Clear()
            ListaErrosComXml.Clear()
            ValidaXSD_SemGlobalTypes(CaminhoFicheiro, CaminhoFicheiroXSD)
            Reader.Close()
            Dim erros As String = ""
            For index = 0 To Me.ListaErros.Count - 1
                erros &= " » ERRO : " & Me.ListaErros.Item(index) & vbCrLf & Me.ListaErrosComXml.Item(index) & vbCrLf & vbCrLf
            Next

            Return erros

        End Function

#Region "Linhas"

        ''' <summary>
        ''' The amount is _ValorReceberAtual plus _ValorDescontos, and the currency is always EUR.
        ''' InstrId joins the file ID, "id" and _FKPessoal, so it is unique within the file only
        ''' when each employee appears once. EndToEndId repeats InstrId. Nm is cut to 70 characters
        ''' and Ustrd to 140.
        ''' </summary>
        Public Function CreateTxLines(idFicheiro As String, ByVal tx As List(Of TalroZo.DALDTOs.DTOLinhaFicheiroBanco), ByVal SeparadorDecimal As String) As List(Of XElement)

            Dim t As New List(Of XElement)

            tx.ForEach(Sub(tl)
                           ' Adds _ValorDescontos back to _ValorReceberAtual before formatting;
                           ' for example, 950 plus 50 is formatted from 1000. Commas in the
                           ' formatted text become dots below.
                           Dim Vencimento As String = UtilService.ColocaZerosNasCasasDecimais(tl._ValorReceberAtual + tl._ValorDescontos, SeparadorDecimal)

                           ' List.ForEach visits tx in order, so the elements come out in the same
                           ' order as the input lines. Within each CdtTrfTxInf the children keep
                           ' the fixed order PmtId, Amt, CdtrAgt, Cdtr, CdtrAcct, RmtInf. The Ccy
                           ' attribute has no namespace, so it is written unprefixed.
                           t.Add(New XElement(XName.Get("CdtTrfTxInf", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                     New XElement(XName.Get("PmtId", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                        New XElement(XName.Get("InstrId", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), idFicheiro & "id" & tl._FKPessoal), _
                                        New XElement(XName.Get("EndToEndId", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), idFicheiro & "id" & tl._FKPessoal)), _
                                     New XElement(XName.Get("Amt", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), New XElement(XName.Get("InstdAmt", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), New XAttribute(XName.Get("Ccy"), "EUR"), Replace(Vencimento, ",", "."))), _
                                     New XElement(XName.Get("CdtrAgt", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                        New XElement(XName.Get("FinInstnId", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                  New XElement(XName.Get("BIC", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                               tl._BICSWIFTFuncionario))), _
                                     New XElement(XName.Get("Cdtr", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                        New XElement(XName.Get("Nm", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), Mid(StringExt.StripAccents(tl._NomeFuncionario), 1, 70))), _
                                        New XElement(XName.Get("CdtrAcct", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                           New XElement(XName.Get("Id", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                  New XElement(XName.Get("IBAN", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), tl._IBANFuncionario))), _
                                        New XElement(XName.Get("RmtInf", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                            New XElement(XName.Get("Ustrd", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), Mid(StringExt.StripAccents(CType(tl._NumeroProcesso, String)), 1, 140)))))

                       End Sub)

            ' The elements have no parent yet, so the caller can add them under its own PmtInf. An
            ' empty tx yields an empty list.
            Return t

        End Function

        ''' <summary>
        ''' Builds the same transaction elements as CreateTxLines, from the same fields and with EUR
        ''' fixed. The difference is that InstrId and EndToEndId join idFicheiro and _FKPessoal with
        ''' no separator. For example, an ID of ABC and _FKPessoal 42 give ABC42 for both elements.
        ''' </summary>
        Public Function CreateTxLines_DGT(idFicheiro As String, ByVal tx As List(Of TalroZo.DALDTOs.DTOLinhaFicheiroBanco), ByVal SeparadorDecimal As String) As List(Of XElement)

            Dim t As New List(Of XElement)

            tx.ForEach(Sub(tl)
                           Dim Vencimento As String = UtilService.ColocaZerosNasCasasDecimais(tl._ValorReceberAtual + tl._ValorDescontos, SeparadorDecimal)

                           ' Apart from the ID format, the tree matches CreateTxLines. BIC, name,
                           ' IBAN and process number come from the line, and the process number is
                           ' converted to text before accent stripping.
                           t.Add(New XElement(XName.Get("CdtTrfTxInf", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                        New XElement(XName.Get("PmtId", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                        New XElement(XName.Get("InstrId", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), idFicheiro & tl._FKPessoal), New XElement(XName.Get("EndToEndId", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), idFicheiro & tl._FKPessoal)), _
                                        New XElement(XName.Get("Amt", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), New XElement(XName.Get("InstdAmt", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                          New XAttribute(XName.Get("Ccy"), "EUR"), Replace(Vencimento, ",", "."))), _
                                        New XElement(XName.Get("CdtrAgt", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                New XElement(XName.Get("FinInstnId", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                  New XElement(XName.Get("BIC", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), tl._BICSWIFTFuncionario))), _
                                        New XElement(XName.Get("Cdtr", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                New XElement(XName.Get("Nm", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), Mid(StringExt.StripAccents(tl._NomeFuncionario), 1, 70))), _
                                        New XElement(XName.Get("CdtrAcct", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                New XElement(XName.Get("Id", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                  New XElement(XName.Get("IBAN", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), tl._IBANFuncionario))), _
                                        New XElement(XName.Get("RmtInf", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                New XElement(XName.Get("Ustrd", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), Mid(StringExt.StripAccents(CType(tl._NumeroProcesso, String)), 1, 140)))))
                       End Sub)

            Return t

        End Function

        ''' <summary>
        ''' Called by BuildXml_SEPA_DGT_Angola with its file ID and the unfiltered input, so a line
        ''' whose _ValorReceber is 0 still gets a transaction. IDs are built as in
        ''' CreateTxLines_DGT, with no separator.
        ''' </summary>
        Public Function CreateTxLines_DGT_Angola(idFicheiro As String, ByVal tx As List(Of TalroZo.DALDTOsPESSOAL.DTOLinhaFicheiroBancoMultiMoeda), ByVal SeparadorDecimal As String) As List(Of XElement)

            Dim t As New List(Of XElement)

            tx.ForEach(Sub(tl)
                           ' Uses _ValorReceber alone, not the current-value-plus-discounts sum of
                           ' the other two builders. The amounts therefore come from the same
                           ' field the Angola builder summed for CtrlSum.
                           Dim ValorReceber As String = UtilService.ColocaZerosNasCasasDecimais(tl._ValorReceber, SeparadorDecimal)

                           ' Ccy comes from each line's _Moeda rather than a fixed code, so lines
                           ' in different currencies can share one file, and CtrlSum adds their
                           ' amounts together. The name is cut to 70 characters and Ustrd to 140
                           ' after accents are stripped.
                           t.Add(New XElement(XName.Get("CdtTrfTxInf", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                        New XElement(XName.Get("PmtId", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                        New XElement(XName.Get("InstrId", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), idFicheiro & tl._FKPessoal), _
                                        New XElement(XName.Get("EndToEndId", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), idFicheiro & tl._FKPessoal)), _
                                        New XElement(XName.Get("Amt", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), New XElement(XName.Get("InstdAmt", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                          New XAttribute(XName.Get("Ccy"), tl._Moeda), Replace(ValorReceber, ",", "."))), _
                                        New XElement(XName.Get("CdtrAgt", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                New XElement(XName.Get("FinInstnId", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                  New XElement(XName.Get("BIC", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), tl._BICSWIFTFuncionario))), _
                                        New XElement(XName.Get("Cdtr", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                New XElement(XName.Get("Nm", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), Mid(StringExt.StripAccents(tl._NomeFuncionario), 1, 70))), _
                                        New XElement(XName.Get("CdtrAcct", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                New XElement(XName.Get("Id", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                  New XElement(XName.Get("IBAN", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), tl._IBANFuncionario))), _
                                        New XElement(XName.Get("RmtInf", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), _
                                                New XElement(XName.Get("Ustrd", "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"), Mid(StringExt.StripAccents(CType(tl._NumeroProcesso, String)), 1, 140)))))
                       End Sub)

            ' One element is returned per input line, in input order; nothing is filtered here.
            Return t

        End Function

#End Region

    End Class

End Namespace
