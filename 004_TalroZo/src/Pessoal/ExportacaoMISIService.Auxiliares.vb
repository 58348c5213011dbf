' Helper members for the staff export: SQL lookups on the VencimentosP connection that return
' codes, flags or '#'-joined strings of service time and pay totals; builders that append XML
' elements; schema validation of the produced XML; identity-document check-digit helpers; a SOAP
' upload of the zipped file; and saving a report record of an export. EnviaFicheiroPessoal and
' DaDadosVencimento return '#'-separated strings whose first field is 'true' or 'false', with the
' details in the later fields. ValidaXSDVersao stores its reader in the class-level Reader so that
' ValidacaoXSD can read the current line number while filling ListaErros and ListaErrosComXml.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Logging
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports TalroZo.ISIS
Imports TalroZo.Local
Imports TalroZo.MISI
Imports TalroZo.Orientacoes
Imports ManageExcel
Imports System.Data
Imports System.IO
Imports System.Xml
Imports System.Xml.Schema

Namespace Pessoal
    Partial Public Class ExportacaoMISIService


        ''' <summary>
        ''' Reads the zip file at Caminho, wraps its bytes with an authentication token in a
        ''' sendPrivadas request and sends it through the SOAP client. Returns "true#" when the
        ''' response has no errorDetail, or "false#" followed by the detail text or the full
        ''' exception text.
        ''' </summary>
        Private Function EnviaFicheiroPessoal(Caminho As String) As String

            ' Autenticação
            Dim UserInfo = New AuthenticationToken()
            UserInfo.userID = "USER_ID_PLACEHOLDER"
            UserInfo.passwordHash = "PASSWORD_HASH_PLACEHOLDER"

            ' Ficheiro
            Dim ZipFile As Byte() = My.Computer.FileSystem.ReadAllBytes(Caminho)

            ' Parametros
            Dim Parameters = New PrivadasInput()
            Parameters.zipFile = ZipFile

            Dim Request = New sendPrivadas(UserInfo, Parameters)
            Dim Client = New UploadSoapClient()

            Try
                ' The Nothing check below decides success, so a response with an empty but
                ' non-Nothing errorDetail still yields "false#".
                Dim Resp As String = Client.SendPrivadas(Request).sendPrivadasResult.errorDetail
                If Resp Is Nothing Then
                    Return "true#"
                Else
                    Return "false#" & Resp
                End If

            Catch ex As Exception
                Return "false#" & ex.ToString
            Finally
                ' Close can throw when the channel is faulted, so Abort is the fallback that still
                ' releases the client.
                Try
                    Client.Close()
                Catch
                    Client.Abort()
                End Try
            End Try

        End Function


        Public Function DaResultadoExportacao(ByRef CaminhoFicheiros As String) As String

            Return ""

        End Function


        Public Function GravaRelatorioExportacao(ByVal Tipo As String, ByVal Ano As Integer, ByVal Mes As Integer, ByVal Sucesso As Boolean, ByVal erro As String, ByVal Data As String, ByVal Hora As String, ByVal Caminho As String, ByVal CodEscolaAgrup As String, ByVal NomeResponsavel As String,
                                                    ByVal TelefResponsavel As String, ByVal FaxResponsavel As String, ByVal EmailResponsavel As String, ByVal Obs As String, ByVal Utilizador As String) As Integer

            Dim ObjExpService As New ExportacoesService
            ' The record's Id comes from the export registered for this year and month, so the
            ' report is tied to that export row.
            Dim Id As Integer = ObjExpService.DaIdExportacaoPessoalMISI(Ano, Mes)
            Dim Relatorio As New InovarDal.DALVENC.RelatorioExportacaoFicheiro(Id) With {
                .Tipo = Tipo,
                .Ano = Ano,
                .Mes = Mes,
                .Sucesso = Sucesso,
                .Erro = erro,
                .Data = Data,
                .Hora = Hora,
                .Caminho = Caminho,
                .CodigoEscolaAgrupamento = CodEscolaAgrup,
                .NomeResponsavel = NomeResponsavel,
                .TelefoneResponsavel = TelefResponsavel,
                .FaxResponsavel = FaxResponsavel,
                .EmailResponsavel = EmailResponsavel,
                .Observacoes = Obs
            }
            ' Returns Relatorio.Id as it stands after Save, so the caller gets the identifier of
            ' the record just written.
            Relatorio.Save(Utilizador)

            Return Relatorio.Id

        End Function

        ''' <summary>
        ''' Returns "school#total" service time for one employee. School time is the sum of the
        ''' Escola and EscolaAcumulado subquery columns, and total is the sum of AntigTotal over all
        ''' of the employee's rows. For example, Escola 100, EscolaAcumulado 50 and Total 400 give
        ''' "150#400".
        ''' </summary>
        Private Function DaTempoServicoDocente(ByRef IdFuncionario As Integer, ByVal NomeEscola As String, ByVal AbrvEscola As String) As String

            Dim TextoSql As String = "SELECT SUM(AntigTotal) AS Total, "
            ' The CASE turns a NULL sum into 0 when no row matches. Rows flagged CalculoAutomatico
            ' count towards the school whatever their Escola value.
            TextoSql &= "(SELECT CASE WHEN (SUM(AntigTotal) IS NULL) THEN 0 ELSE SUM(AntigTotal) END "
            TextoSql &= "FROM RegistoBiografico "
            TextoSql &= "WHERE (Funcionario = " & IdFuncionario & ") AND ((Escola = '" & NomeEscola.EscapeToSql & "') OR (Escola = '" & AbrvEscola.EscapeToSql & "') OR (ISNULL(CalculoAutomatico,0) <> 0))) AS Escola, "
            ' Accumulated rows (Ano = 'Acumulado') keep the school in Observacoes1, not in Escola,
            ' so this subquery matches on that column instead.
            TextoSql &= "(SELECT CASE WHEN (SUM(AntigTotal) IS NULL) THEN 0 ELSE SUM(AntigTotal) END "
            TextoSql &= "FROM RegistoBiografico "
            TextoSql &= "WHERE (Funcionario = " & IdFuncionario & ") AND (Ano = 'Acumulado') AND ((Observacoes1 = '" & NomeEscola.EscapeToSql & "') OR (Observacoes1 = '" & AbrvEscola.EscapeToSql & "') OR (ISNULL(CalculoAutomatico,0) <> 0))) AS EscolaAcumulado "
            TextoSql &= "FROM RegistoBiografico "
            TextoSql &= "WHERE (Funcionario = " & IdFuncionario & ") "

            Dim Tabela As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, TextoSql, SQL.EmptyParam)
            If Tabela.Rows.Count = 0 Then
                Return "0#0"
            Else
                With Tabela.Rows(0)
                    ' In VB + binds tighter than &, so the two school sums are added before the
                    ' '#' and the total are appended.
                    Return .Try(Of Integer)("Escola", 0) + .Try(Of Integer)("EscolaAcumulado", 0) & "#" & .Try(Of Integer)("Total", 0)
                End With
            End If

        End Function

        ''' <summary>
        ''' Looks up CodSit for the given situation ID. GROUP BY collapses duplicate codes, the
        ''' first row is used, and 0 means no row was found.
        ''' </summary>
        Private Function DaCodSituacaoMISI(ByRef ID As Integer) As Integer

            Dim SqlSit As String = "SELECT CodSit FROM ME_Situacao_PD WHERE (ID = " & ID & ") GROUP BY CodSit"
            Dim DtSit As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SqlSit, SQL.EmptyParam)
            If DtSit.Rows.Count = 0 Then
                Return 0
            Else
                Return DtSit.Rows(0).Try(Of Integer)("CodSit", 0)
            End If

        End Function

        ''' <summary>
        ''' True when the employee has a cargo with CodCargo 12 whose Nomeacao date falls in
        ''' calendar year Ano. Both bounds are built as dd-mm-yyyy text and parsed with style 105.
        ''' </summary>
        Private Function VerificaDirectorPedagógico(ByRef IdFuncionario As Integer, ByRef Ano As Integer) As Boolean

            Dim TextoSql As String = "SELECT PessoalOutrasActividades.Fk_Pessoal "
            TextoSql &= "FROM PessoalOutrasActividades INNER JOIN ME_Cargo_PD ON PessoalOutrasActividades.CodME = ME_Cargo_PD.ID "
            TextoSql &= "WHERE (ME_Cargo_PD.CodCargo = 12) AND (PessoalOutrasActividades.Nomeacao BETWEEN " _
              & "CONVERT(DATETIME, '01-01-" & Ano & "', 105) " _
              & "AND CONVERT(DATETIME, '31-12-" & Ano & "', 105)) "
            TextoSql &= "GROUP BY PessoalOutrasActividades.Fk_Pessoal "
            ' GROUP BY and HAVING reduce the result to at most one row for this employee, so any
            ' row at all means the check passed.
            TextoSql &= "HAVING (PessoalOutrasActividades.Fk_Pessoal = " & IdFuncionario & ") "

            Dim Tabela As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, TextoSql, SQL.EmptyParam)
            If Tabela.Rows.Count = 0 Then
                Return False
            Else
                Return True
            End If

        End Function


        ''' <summary>
        ''' Same check as VerificaDirectorPedagógico, but over an arbitrary period and for codes 10
        ''' and 12. Only the date parts of DataInicio and DataFim are passed to SQLIsBetween, so the
        ''' time of day is ignored.
        ''' </summary>
        Private Function VerificaDirectorPedagógico_V2(ByRef IdFuncionario As Integer, ByRef DataInicio As DateTime, ByVal DataFim As DateTime) As Boolean

            Dim U As New UtilService
            Dim TextoSql As String = "SELECT PessoalOutrasActividades.Fk_Pessoal "
            TextoSql &= "FROM PessoalOutrasActividades INNER JOIN ME_Cargo_PD ON PessoalOutrasActividades.CodME = ME_Cargo_PD.ID "
            TextoSql &= "WHERE (ME_Cargo_PD.CodCargo IN (10, 12)) AND (" & ' Presidente (10) ou Director Pedagógico (12) do CP e Conselho Geral
            U.SQLIsBetween(InovarDal.DALVENC.PessoalOutrasActividade.NomeacaoColumn.QualifiedName, DataInicio.Date, DataFim.Date) & ") "
            TextoSql &= "GROUP BY PessoalOutrasActividades.Fk_Pessoal "
            TextoSql &= "HAVING (PessoalOutrasActividades.Fk_Pessoal = " & IdFuncionario & ") "

            Dim Tabela As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, TextoSql, SQL.EmptyParam)
            If Tabela.Rows.Count = 0 Then
                Return False
            Else
                Return True
            End If

        End Function

        ''' <summary>
        ''' Maps an Escalao label to its CodIndice. Docente selects the teaching (PD) or
        ''' non-teaching (PND) private index table. Quotes are doubled so the label fits in the
        ''' literal, and the result is 0 when the label is not found.
        ''' </summary>
        Private Function DaCodIndice(ByRef Escalao As String, ByRef Docente As Boolean) As Integer

            Dim TextoSql As String = "SELECT CodIndice "

            If Docente = True Then
                TextoSql &= "FROM ME_Indice_PD_Privado "
                TextoSql &= "WHERE (Indice_PD = '" & Replace(Escalao, "'", "''") & "') "
            Else
                TextoSql &= "FROM ME_Indice_PND_Privado "
                TextoSql &= "WHERE (Indice_PND = '" & Replace(Escalao, "'", "''") & "') "
            End If
            TextoSql &= "GROUP BY CodIndice"

            Dim TabelaIndice As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, TextoSql, SQL.EmptyParam)
            If TabelaIndice.Rows.Count = 0 Then
                Return 0
            Else
                Return TabelaIndice.Rows(0).Try(Of Integer)("CodIndice", 0)
            End If

        End Function

        ''' <summary>
        ''' Collects the Vencimentos IDs to export, then sums their contract pay lines. Returns
        ''' "true#" followed by nine figures: ValorHora, Iliquido, Refeicao, Natal, Ferias, SS, CGA,
        ''' Religiosa and Seguro. The false result has the same ten-field shape, so callers can
        ''' split either one at the same positions.
        ''' </summary>
        Private Function DaDadosVencimento(ByRef Processo As Integer, ByRef AnoLectivo As String, ByRef TipoEnvio As Integer, ByRef Mes As Integer, ByRef Ano As Integer, ByRef ExportarVencimentoUnico As Boolean) As String

            Dim IliquidoC As Double
            Dim SocialC As Double
            Dim RefeicaoC As Double
            Dim NatalC As Double
            Dim FeriasC As Double
            Dim CGAC As Double
            Dim CaixaReligC As Double
            Dim SeguroC As Double

            Dim IDsVenc As String = ""
            Dim SqlAux = ""

            ' ID das mensalidades
            IDsVenc = "(-1"
            ' A single-salary export uses the Mes and Ano arguments and ignores TipoEnvio.
            If ExportarVencimentoUnico = True Then

                SqlAux = "SELECT ID FROM Vencimentos WHERE (IDFuncionario = " & Processo & ") AND (Mes = " & Mes & ") AND (Ano = " & Ano & ")"
                Dim Tab As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SqlAux, SQL.EmptyParam)
                For Each R As DataRow In Tab.Rows
                    IDsVenc &= ", " & R.Try(Of Integer)("ID", 0)
                Next
            Else
                Select Case TipoEnvio
                    Case 1 ' uma mensalidade (Setembro)

                        ' AnoLectivo is read by position: its first four characters are the autumn
                        ' year and characters six to nine are the following year.
                        SqlAux = "SELECT ID FROM Vencimentos WHERE (IDFuncionario = " & Processo & ") AND (Mes = 9) AND (Ano = " & Mid(AnoLectivo, 1, 4) & ")"
                        Dim Tab As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SqlAux, SQL.EmptyParam)
                        For Each R As DataRow In Tab.Rows
                            IDsVenc &= ", " & R.Try(Of Integer)("ID", 0)
                        Next

                    Case 2 ' 4 mensalidades

                        SqlAux = "SELECT ID FROM Vencimentos WHERE (IDFuncionario = " & Processo & ") AND (Mes IN (9, 10, 11, 12)) AND (Ano = " & Mid(AnoLectivo, 1, 4) & ")"
                        Dim Tab As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SqlAux, SQL.EmptyParam)
                        For Each R As DataRow In Tab.Rows
                            IDsVenc &= ", " & R.Try(Of Integer)("ID", 0)
                        Next

                    Case 3 ' 12 mensalidades

                        SqlAux = "SELECT ID FROM Vencimentos WHERE (IDFuncionario = " & Processo & ") AND (Mes IN (9, 10, 11, 12)) AND (Ano = " & Mid(AnoLectivo, 1, 4) & ")"
                        Dim Tab As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SqlAux, SQL.EmptyParam)
                        For Each R As DataRow In Tab.Rows
                            IDsVenc &= ", " & R.Try(Of Integer)("ID", 0)
                        Next

                        ' Type 3 adds January to August of the second year, giving the twelve
                        ' months of the school year. A TipoEnvio outside 1–3 leaves only -1 in the
                        ' list.
                        SqlAux = "SELECT ID FROM Vencimentos WHERE (IDFuncionario = " & Processo & ") AND (Mes IN (1, 2, 3, 4, 5, 6, 7, 8)) AND (Ano = " & Mid(AnoLectivo, 6, 4) & ")"
                        Dim Tab1 As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SqlAux, SQL.EmptyParam)
                        For Each R As DataRow In Tab1.Rows
                            IDsVenc &= ", " & R.Try(Of Integer)("ID", 0)
                        Next

                End Select

            End If

            IDsVenc &= ")"

            ' Verifica se é possível calcular o indice pela remuneração ilíquida nas mensalidades exportadas. 
            ' O indice é o que se encontra na mensalidade que tinha o valor hora mais alto
            SqlAux = "SELECT MAX(ValorHora) AS ValorHora, SUM(TotalIliquido) AS Iliquido, SUM(Refeicao) AS Refeicao, SUM(Natal) AS Natal, SUM(Ferias) AS Ferias, SUM(SegurancaSocial) AS SS, SUM(CGA) AS CGA, SUM(CaixaReligiosa) AS Religiosa, SUM(Seguro) AS Seguro "
            SqlAux &= "FROM VencimentosContratoME "
            SqlAux &= "WHERE (IDVencimento IN " & IDsVenc & ")"

            Dim TabelaVenc As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, SqlAux, SQL.EmptyParam)
            ' When only -1 is listed, the aggregates come back as a single row of NULLs, so the
            ' NULL Iliquido check below is the one that yields the false result.
            If TabelaVenc.Rows.Count = 0 Then
                Return "false#0#0#0#0#0#0#0#0#0"
            Else
                If IsDBNull(TabelaVenc.Rows(0)("Iliquido")) Then
                    Return "false#0#0#0#0#0#0#0#0#0"
                Else
                    With TabelaVenc.Rows(0)
                        Dim ValorIndice As Double

                        ' Each figure is rounded to two decimals. A NULL aggregate leaves its
                        ' variable at the Double default of 0.
                        If IsDBNull(.Item("ValorHora")) = False Then
                            ValorIndice = Math.Round(.Try(Of Double)("ValorHora", 0), 2)
                        End If


                        If IsDBNull(.Item("Iliquido")) = False Then
                            IliquidoC = Math.Round(.Try(Of Double)("Iliquido", 0), 2)
                        End If


                        If IsDBNull(.Item("Refeicao")) = False Then
                            RefeicaoC = Math.Round(.Try(Of Double)("Refeicao", 0), 2)
                        End If

                        If IsDBNull(.Item("Natal")) = False Then
                            NatalC = Math.Round(.Try(Of Double)("Natal", 0), 2)
                        End If

                        If IsDBNull(.Item("Ferias")) = False Then
                            FeriasC = Math.Round(.Try(Of Double)("Ferias", 0), 2)
                        End If

                        If IsDBNull(.Item("SS")) = False Then
                            SocialC = Math.Round(.Try(Of Double)("SS", 0), 2)
                        End If

                        If IsDBNull(.Item("CGA")) = False Then
                            CGAC = Math.Round(.Try(Of Double)("CGA", 0), 2)
                        End If

                        If IsDBNull(.Item("Religiosa")) = False Then
                            CaixaReligC = Math.Round(.Try(Of Double)("Religiosa", 0), 2)
                        End If

                        If IsDBNull(.Item("Seguro")) = False Then
                            SeguroC = Math.Round(.Try(Of Double)("Seguro", 0), 2)
                        End If

                        ' Concatenating a Double uses the current culture's decimal separator.
                        Return "true#" & ValorIndice & "#" & IliquidoC & "#" & RefeicaoC & "#" & NatalC & "#" & FeriasC & "#" & SocialC & "#" & CGAC & "#" & CaixaReligC & "#" & SeguroC

                    End With
                End If

            End If

        End Function

        ''' <summary>
        ''' Appends an element named NomeLinha with ValorLinha as its text. The element gets
        ''' xsi:nil="true" when Nulo is set, or when the value is empty and ColocaNil (default True)
        ''' is set; with ColocaNil False an empty value gives an empty element.
        ''' </summary>
        Private Sub CriaLinha(ByRef Xd As XmlDocument, ByRef NodoPrincipal As XmlElement, ByRef NomeLinha As String, ByRef ValorLinha As String, Optional ByRef Nulo As Boolean = False, Optional ByRef ColocaNil As Boolean = True)

            Dim Nodo As Xml.XmlElement = Xd.CreateElement(NomeLinha) : Nodo.InnerText = ValorLinha
            If Nulo <> True Then
                If ValorLinha = "" Then
                    If ColocaNil = True Then
                        Nodo.SetAttribute("xsi:nil", "true")
                    End If
                End If
            Else
                Nodo.SetAttribute("xsi:nil", "true")
            End If
            NodoPrincipal.AppendChild(Nodo)

        End Sub

        ''' <summary>
        ''' Atributos has the form "name*value#name*value"; "tipo*A#cod*3" gives tipo="A" and
        ''' cod="3". Each '#' segment must contain a '*', or Separador2(1) is out of range.
        ''' </summary>
        Private Sub CriaLinhaComAtributos(ByRef Xd As XmlDocument, ByRef NodoPrincipal As XmlElement, ByRef NomeLinha As String, ByRef ValorLinha As String, ByRef Atributos As String)

            Dim Separador1 As String() = Split(Atributos, "#")
            Dim Nodo As Xml.XmlElement = Xd.CreateElement(NomeLinha) : Nodo.InnerText = ValorLinha
            For i = 0 To UBound(Separador1)
                Dim Separador2 As String() = Split(Separador1(i), "*")
                Nodo.SetAttribute(Separador2(0), Separador2(1))
            Next
            NodoPrincipal.AppendChild(Nodo)

        End Sub

        Private Function ValidaXSDVersao(XMLPath As String, FichStruct As String, FichGlobalTypes As String) As Boolean

            ' The reader is kept in the class field so that ValidacaoXSD can report
            ' Reader.LineNumber. With XmlResolver set to Nothing, the reader does not resolve
            ' external resources.
            Reader = New XmlTextReader(XMLPath)
            Reader.XmlResolver = Nothing
            Dim esquemaOk As Boolean = True

            Dim sr As New StreamReader(FichStruct)
            Dim sr2 As New StreamReader(FichGlobalTypes)

            ' Cria um schema (Estrutura XSD)
            Dim esquema As New XmlSchema
            Dim esquema2 As New XmlSchema
            ' Errors found while reading the schema files also go to ValidacaoXSD, but they do not
            ' clear esquemaOk.
            esquema = XmlSchema.Read(sr, AddressOf ValidacaoXSD)
            esquema2 = XmlSchema.Read(sr2, AddressOf ValidacaoXSD)
            sr.Close()
            sr2.Close()

            ' Opções de Validações 
            Dim validador As New XmlReaderSettings

            ' Tipo de validações
            validador.ValidationType = ValidationType.Schema

            ' Adicionar Schemas para validar
            validador.Schemas.Add(esquema)
            validador.Schemas.Add(esquema2)

            ' Para capturar os erros da validação
            AddHandler validador.ValidationEventHandler, AddressOf ValidacaoXSD
            ' The second handler turns any validation event into a False result, while the first
            ' one records the details.
            AddHandler validador.ValidationEventHandler, Sub(s, e) esquemaOk = False

            ' Cria XmlReader já previamente validado
            Dim leitor As XmlReader = XmlReader.Create(Reader, validador)

            ' Percorrer o XML para validar
            Do
            Loop While leitor.Read

            ' Validation only happens as nodes are read, so the empty loop drives the reader to
            ' the end before esquemaOk is returned.
            Return esquemaOk

        End Function

        Private Sub ValidacaoXSD(sender As Object, e As ValidationEventArgs)
            ' ListaErrosComXml grows by one per call, so recording stops once it holds 20 entries.
            ' ListaErros stops at the same time.
            If ListaErrosComXml.Count <> 20 Then
                ListaErros.Add(e.Message)
                Dim LinhaErro As Integer = Reader.LineNumber
                Dim LinhaInicio As Integer = LinhaErro
                ' The context window starts NumeroLinhasParaErrosXML lines before the error line
                ' and ends 10 lines after it; near the top of the file it starts at the error line
                ' itself.
                If LinhaErro - NumeroLinhasParaErrosXML >= 0 Then
                    LinhaInicio = LinhaErro - NumeroLinhasParaErrosXML
                End If
                Dim TextoXML As String() = System.IO.File.ReadAllLines(CaminhoXML)
                Dim Codigo As String = ""
                For i = LinhaInicio To LinhaErro + 10
                    Try
                        ' Reader.LineNumber is 1-based and the array is 0-based, so index i shows
                        ' line i+1. With LineNumber 15 and a window of 5, indexes 10 to 25 are
                        ' shown and index 14 is wrapped in "##".
                        If i + 1 = LinhaErro Then
                            Codigo &= "## " & TextoXML(i) & " ##" & vbNewLine
                        Else
                            Codigo &= TextoXML(i) & vbNewLine
                        End If
                    Catch ex As Exception

                    End Try

                Next
                ListaErrosComXml.Add(Codigo)
            End If

        End Sub

        ''' <summary>
        ''' Returns (document number, check digit). For a BI the digit is computed from the number
        ''' and can be "-1" when the number is invalid. For a CC both parts come from DaControloCC.
        ''' Other types get an empty digit.
        ''' </summary>
        Private Function GetDadosBI(TipoBI As Integer, NumeroBI As String) As Tuple(Of String, String)
            If TipoBI = BuscaDadosPessoal.TipoDocumentoPessoal.BI Then
                Dim Num As String = NumeroBI
                Dim DigCont As String = DaDigitoBI(Num)
                Return Tuple.Create(Num, DigCont)
            ElseIf TipoBI = BuscaDadosPessoal.TipoDocumentoPessoal.CC Then
                Dim Lista As List(Of String) = DaControloCC(NumeroBI)
                Dim DigCont = Lista.First
                Return Tuple.Create(Lista.Last, DigCont)
            Else
                Return Tuple.Create(NumeroBI, "")
            End If
        End Function

        ''' <summary>
        ''' Check digit for a BI number. The digits from the right are weighted 2, 3, 4 and so on,
        ''' and the result is the distance from the sum up to the next multiple of 11, with 10 or 11
        ''' becoming 0. Returns -1 when the trimmed length is not 8 or 9, or when a character is not
        ''' a digit.
        ''' </summary>
        Public Function DaDigitoBI(ByVal bi As String) As Integer

            Dim numeros As Integer
            Dim contador As Integer
            Dim soma As Integer = 0
            Dim multiplicador As Integer
            Dim num As String
            Dim tmp As String

            tmp = Trim(bi)

            If tmp.Length < 8 OrElse tmp.Length > 9 Then Return -1

            For contador = 0 To tmp.Length - 1
                num = tmp(tmp.Length - (contador + 1))
                If Not IsNumeric(num) Then Return -1
                multiplicador = contador + 2
                numeros = CInt(num)
                soma += numeros * multiplicador
            Next

            ' Example: "12345678" weighs to 156; floor(156/11)+1 = 15, and 165−156 = 9. A sum of
            ' 154 gives 11, which becomes 0.
            Dim resto As Double = (Math.Floor(soma / 11) + 1) * 11 - soma

            Return If(resto > 9, 0, resto)

        End Function

        ''' <summary>
        ''' Splits a CC number into {control, number}; GetDadosBI reads the control with First and
        ''' the number with Last. Inputs shorter than 12 characters after trimming return an empty
        ''' control and the trimmed text.
        ''' </summary>
        Public Function DaControloCC(nDoc As String) As List(Of String)

            Dim nDocTrim As String = nDoc.Trim
            If nDocTrim.Length < 12 Then
                Return {"", nDocTrim}.ToList
            End If

            Dim nDocSemEspacos As String = nDocTrim.Replace(" ", "")
            ' After removing spaces, the last four characters are the control part. For
            ' "123456789ZZ1", DigCC is "9ZZ1" and removing that text leaves "12345678".
            Dim DigCC As String = Right(nDocSemEspacos, 4)
            Dim nCC As String = nDocSemEspacos.Replace(DigCC, "")

            Return New String() {DigCC, nCC}.ToList

        End Function

    End Class

End Namespace
