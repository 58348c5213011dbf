' Builds the XML fragments that describe one student for an export, using Visual Basic XML
' literals over LINQ to XML. Each builder returns one section: identification, contact, a parent,
' or enrolment data read through a data-layer object. Raiz_Privado then nests those sections into
' a single Aluno element. The _2021 and _2024 variants split the postal code into parts and add
' document control digits, while the unsuffixed builders pass those values through whole. Any
' section or optional child that is Nothing is left out of the output, because LINQ to XML ignores
' null content.
Imports System.IO.Compression
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports InovarDal.ResultadosEscolaresPrivados.CalculosPrivados
Imports InovarDal
Imports InovarDal.ResultadosEscolaresPrivados.Modelos.Privados20232024
Imports InovarDal.ResultadosEscolaresPrivados.Classes
Imports InovarDal.Dal20232024_periodo3

Partial Public Module AlunoPrivado

#Region "DadosAluno"

    ''' <summary>
    ''' Builds the InformacaoEscolar section for an enrolment. It takes an annotation date and a
    ''' situation code from the MatriculaDecLei357 data object and the course modality element from
    ''' RegularDecLei357, then wraps them with fixed default fields. The situation code starts at 1
    ''' and changes only when an end-of-course date exists. For example, an enrolment with
    ''' DataMatricula and DataFinalCurso set but no approval flag gets the end date and code 5.
    ''' </summary>
    Private Function MatriculaDecLei357(ByVal MomentoExportacao As Integer, ByVal AnoLectivo As Integer, ByVal IDMatricula As Integer, ByVal IDModalidade As Integer,
           ByVal CodigoTurmaMisi As String, ByVal DataMaxima As String, ByVal DataLimiteMomentoZero As String) As XElement
        '' ----------------------------------------------------
        '' Dados de Matricula
        '' ----------------------------------------------------

        Dim NumeroMatricula As Integer = 1
        ' This list is set to Nothing and never filled, so the InscricaoTurmas element is always
        ' emitted with no children.
        Dim ListXmlInscTurmasIntegracao As List(Of XElement)
        Dim DataAnotacaoInternato As String = ""
        Dim Momento As String = ""

        ' Maps export moments 1 to 3 to "P1" to "P3". Any other value leaves Momento as an empty
        ' string.
        Select Case MomentoExportacao
            Case 1 : Momento = "P1"
            Case 2 : Momento = "P2"
            Case 3 : Momento = "P3"
        End Select

        ' InternatoPME stays Nothing, so the literal below emits no internato element for it.
        Dim SituacaoActual As XElement = Nothing
        Dim InternatoPME As XElement = Nothing
        Dim SituacaoFinalPME As Integer = 1

        ' The data object is built from IDMatricula. Its HasValue flags decide which dates and
        ' approval data are used below.
        Dim m As New InovarDal.DALENSINOBASICO.MatriculaDecLei357(IDMatricula)
        ' The enrolment date is first turned into text by the shared date helper, because every
        ' candidate date is kept as a string until it is parsed once when the element is built.
        If m.DataMatriculaHasValue Then DataAnotacaoInternato = MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(m.DataMatricula)
        ' Falls back to the moment-zero limit date when the enrolment has no date of its own. The
        ' caller must pass that string in a form CDateMinha can parse.
        If DataAnotacaoInternato = "" Then DataAnotacaoInternato = DataLimiteMomentoZero
        ' An end-of-course date takes precedence over the enrolment date. The order is end date,
        ' then enrolment date, then DataLimiteMomentoZero.
        If m.DataFinalCursoHasValue Then
            DataAnotacaoInternato = MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(m.DataFinalCurso)

            If m.AprovadoHasValue Then
                ' Approved maps to 4 and not approved maps to 5.
                SituacaoFinalPME = If(m.Aprovado, 4, 5)
            Else
                ' A finished course with no approval flag is treated as not approved (5), not as
                ' still enrolled (1).
                SituacaoFinalPME = 5
            End If
        End If

        ' The date string is parsed back with CDateMinha and cut to its date part, then formatted
        ' by UtilXml.FormataData for the attribute. The situation code becomes the element text.
        SituacaoActual = <SituacaoActual DataAnotacao=<%= UtilXml.FormataData(GLOBAL_.UtilService.CDateMinha(DataAnotacaoInternato).Date) %>>
                                 <%= SituacaoFinalPME %>
                             </SituacaoActual>
        ListXmlInscTurmasIntegracao = Nothing

        ' The course modality element comes from TalroZo.AlunosMISI.RegularDecLei357, looked up
        ' only by IDModalidade.
        Dim ListaModalidadeCurso As XElement = Nothing
        ListaModalidadeCurso = TalroZo.AlunosMISI.RegularDecLei357(IDModalidade)


        ' Child order here sets the order in the output. NumeroMatriculas is fixed at 1,
        ' TrabEstudante and NecessidadesEspeciais are always false, and BeneficiarioSASE is always
        ' "0". A modality or situation that is Nothing simply produces no element.
        Return <InformacaoEscolar>
                       <%= ListaModalidadeCurso %>
                       <NumeroMatriculas><%= NumeroMatricula %></NumeroMatriculas>
                       <%= SituacaoActual %>
                       <%= InternatoPME %>
                       <TrabEstudante><%= UtilXml.ConvertBooleanParaTexto(False) %></TrabEstudante>
                       <BeneficiarioSASE><%= "0" %></BeneficiarioSASE>
                       <NecessidadesEspeciais><%= UtilXml.ConvertBooleanParaTexto(False) %></NecessidadesEspeciais>
                       <InscricaoTurmas><%= ListXmlInscTurmasIntegracao %></InscricaoTurmas>
                   </InformacaoEscolar>
    End Function


    ''' <summary>
    ''' Assembles the full Aluno element from sections built elsewhere, in the order identification,
    ''' contact, Filiacao, enrolment, extras. Any argument that is Nothing is dropped. Filiacao is
    ''' still emitted, possibly empty, even when pai, mae and encarregadoEducacao are all Nothing.
    ''' </summary>
    Public Function Raiz_Privado(ByVal identificacao As XElement,
                          ByVal contacto As XElement,
                          ByVal pai As XElement,
                          ByVal mae As XElement,
                          ByVal encarregadoEducacao As XElement,
                          ByVal matricula As XElement,
                          ByVal extras As XElement) As XElement

        'XElement Dados Aluno
        Dim DadosAluno As XElement = <Aluno>
                                             <%= identificacao %>
                                             <%= contacto %>
                                             <Filiacao>
                                                 <%= pai %>
                                                 <%= mae %>
                                                 <%= encarregadoEducacao %>
                                             </Filiacao>

                                             <%= matricula %>
                                             <%= extras %>
                                         </Aluno>

        Return DadosAluno

    End Function

    ''' <summary>
    ''' Builds the Contacto section in its simplest form, with the postal code and locality written
    ''' as a single untouched CodigoPostal value.
    ''' </summary>
    Public Function Contacto_Privado(
                          ByVal morada As String,
                          ByVal codigoPostalLocalidade As String,
                          ByVal telefone As String,
                          ByVal email As String) As XElement


        '' ----------------------------------------------------
        '' Contato
        '' ----------------------------------------------------

        Dim DadosEncarregadoTelefone As XElement = Nothing
        Dim DadosEncarregadoEmail As XElement = Nothing

        ' The phone is kept only when its trimmed form is numeric and exactly 9 characters. For
        ' example, " 912345678 " becomes "912345678", while "912 345 678" (11 characters) is
        ' dropped. Trim turns Nothing into an empty string, so a null phone is also dropped.
        If Trim(telefone) <> "" Then
            If (IsNumeric(Trim(telefone)) And Len(Trim(telefone)) = 9) Then
                DadosEncarregadoTelefone =
                    <Telefone><%= Trim(telefone) %></Telefone>
            End If
        End If

        ' The email is checked in trimmed form but written as received, including any surrounding
        ' spaces.
        If Trim(email) <> "" Then
            DadosEncarregadoEmail =
                    <Email><%= email %></Email>
        End If

        Dim DadosAlunoContacto As XElement = <Contacto>
                                                     <Morada><%= morada %></Morada>
                                                     <CodigoPostal><%= codigoPostalLocalidade %></CodigoPostal>
                                                     <%= DadosEncarregadoTelefone %>
                                                     <%= DadosEncarregadoEmail %>
                                                 </Contacto>

        Return DadosAlunoContacto

    End Function
    ''' <summary>
    ''' Builds the Contacto section with the postal code split into CP4, CP3 and CPLocal, and adds a
    ''' ConcelhoResidencia code.
    ''' </summary>
    Public Function Contacto_Privado_2021(
                          ByVal morada As String,
                          ByVal codigoPostalLocalidade As String,
                          ByVal telefone As String,
                          ByVal email As String,
                          ByVal concelho As String) As XElement


        '' ----------------------------------------------------
        '' Contato
        '' ----------------------------------------------------

        Dim DadosEncarregadoTelefone As XElement = Nothing
        Dim DadosEncarregadoEmail As XElement = Nothing

        If Trim(telefone) <> "" Then
            If (IsNumeric(Trim(telefone)) And Len(Trim(telefone)) = 9) Then
                DadosEncarregadoTelefone =
                    <Telefone><%= Trim(telefone) %></Telefone>
            End If
        End If

        If Trim(email) <> "" Then
            DadosEncarregadoEmail =
                    <Email><%= email %></Email>
        End If
        ' Defaults used when the postal code is missing or has no part after a hyphen.
        Dim cod_postal As String = "0000"
        Dim local As String = "000"
        Dim codLocal As String = ""
        If codigoPostalLocalidade IsNot Nothing AndAlso Not String.IsNullOrEmpty(codigoPostalLocalidade) Then
            ' Splits on the hyphen. The part before it becomes CP4. The part after it is split on
            ' spaces: its first token becomes CP3 and the rest becomes CPLocal. For example,
            ' "4700-123 Braga" gives "4700", "123" and "Braga". Input "4700" gives "4700", "000"
            ' and "".
            Dim codigoPostalLocal = codigoPostalLocalidade.Split("-"c)
            If codigoPostalLocal.Length > 0 Then
                cod_postal = codigoPostalLocal(0)
                If codigoPostalLocal.Length > 1 Then
                    Dim last As String() = codigoPostalLocal(1).Split(" "c)
                    ' An empty first token, as in "4700-" or "4700- Braga", keeps the "000"
                    ' default for CP3.
                    local = If(String.IsNullOrEmpty(last(0)), "000", last(0))
                    If last.Length > 1 AndAlso Not String.IsNullOrEmpty(last(0)) Then
                        ' Replace removes every occurrence of the CP3 token from the second part,
                        ' not just the leading one, before trimming what is left.
                        codLocal = codigoPostalLocal(1).Replace(last(0), "").Trim()
                    Else
                        ' With no space after the code, the whole trimmed second part is written
                        ' to CPLocal. For "4700-123" that gives "123", the same as CP3.
                        codLocal = codigoPostalLocal(1).Trim()
                    End If

                End If
            End If
        End If
        ' A null or empty municipality becomes "0000". Left cuts longer values to 4 characters in
        ' the literal below.
        If String.IsNullOrEmpty(concelho) Then concelho = "0000"

        ' Left truncates CP4 to 4 characters and CP3 to 3, and returns shorter strings unchanged.
        ' For example, "47001-1234" is written as CP4 "4700" and CP3 "123".
        Dim DadosAlunoContacto As XElement = <Contacto>
                                                     <Morada><%= morada %></Morada>
                                                     <CodigoPostal>
                                                         <CP4><%= Left(Trim(cod_postal), 4) %></CP4>
                                                         <CP3><%= Left(Trim(local), 3) %></CP3>
                                                         <CPLocal><%= codLocal %></CPLocal>
                                                     </CodigoPostal>
                                                     <ConcelhoResidencia><%= Left(concelho, 4) %></ConcelhoResidencia>
                                                     <%= DadosEncarregadoTelefone %>
                                                     <%= DadosEncarregadoEmail %>
                                                 </Contacto>

        Return DadosAlunoContacto

    End Function
    ''' <summary>
    ''' Produces the same Contacto structure as Contacto_Privado_2021, with identical phone, email,
    ''' postal code and municipality handling.
    ''' </summary>
    Public Function Contacto_Privado_2024(
                          ByVal morada As String,
                          ByVal codigoPostalLocalidade As String,
                          ByVal telefone As String,
                          ByVal email As String,
                          ByVal concelho As String) As XElement


        '' ----------------------------------------------------
        '' Contato
        '' ----------------------------------------------------

        Dim DadosEncarregadoTelefone As XElement = Nothing
        Dim DadosEncarregadoEmail As XElement = Nothing

        If Trim(telefone) <> "" Then
            If (IsNumeric(Trim(telefone)) And Len(Trim(telefone)) = 9) Then
                DadosEncarregadoTelefone =
                    <Telefone><%= Trim(telefone) %></Telefone>
            End If
        End If

        If Trim(email) <> "" Then
            DadosEncarregadoEmail =
                    <Email><%= email %></Email>
        End If
        Dim cod_postal As String = "0000"
        Dim local As String = "000"
        Dim codLocal As String = ""
        ' Same split as the 2021 builder: "4700-123 Braga" gives CP4 "4700", CP3 "123" and CPLocal
        ' "Braga".
        If codigoPostalLocalidade IsNot Nothing AndAlso Not String.IsNullOrEmpty(codigoPostalLocalidade) Then
            Dim codigoPostalLocal = codigoPostalLocalidade.Split("-"c)
            If codigoPostalLocal.Length > 0 Then
                cod_postal = codigoPostalLocal(0)
                If codigoPostalLocal.Length > 1 Then
                    Dim last As String() = codigoPostalLocal(1).Split(" "c)
                    local = If(String.IsNullOrEmpty(last(0)), "000", last(0))
                    If last.Length > 1 AndAlso Not String.IsNullOrEmpty(last(0)) Then
                        codLocal = codigoPostalLocal(1).Replace(last(0), "").Trim()
                    Else
                        codLocal = codigoPostalLocal(1).Trim()
                    End If

                End If
            End If
        End If
        ' Defaults an empty municipality to "0000", which is later cut to 4 characters.
        If String.IsNullOrEmpty(concelho) Then concelho = "0000"

        Dim DadosAlunoContacto As XElement = <Contacto>
                                                     <Morada><%= morada %></Morada>
                                                     <CodigoPostal>
                                                         <CP4><%= Left(Trim(cod_postal), 4) %></CP4>
                                                         <CP3><%= Left(Trim(local), 3) %></CP3>
                                                         <CPLocal><%= codLocal %></CPLocal>
                                                     </CodigoPostal>
                                                     <ConcelhoResidencia><%= Left(concelho, 4) %></ConcelhoResidencia>
                                                     <%= DadosEncarregadoTelefone %>
                                                     <%= DadosEncarregadoEmail %>
                                                 </Contacto>

        Return DadosAlunoContacto

    End Function
    ''' <summary>
    ''' Builds the Identificacao section without control digits. All spaces are removed from the
    ''' document number and the result is cut to its first 32 characters by Mid. For example, "12
    ''' 345 678" becomes "12345678".
    ''' </summary>
    Public Function Identificacao_Privado(ByVal nome As String,
                                  ByVal tipoIdentificacao As String,
                                  ByVal numeroIdentificacao As String,
                                  ByVal dataNascimento As Date,
                                  ByVal nacionalidade As String,
                                  ByVal naturalidade As String,
                                  ByVal sexo As String
                                  ) As XElement

        ' A local copy of the number, so the literal below works from this variable.
        Dim numeroIdent As String = numeroIdentificacao

        'XElement Dados Aluno
        Dim DadosAlunoIdentificacao As XElement = <Identificacao>
                                                          <Nome><%= nome %></Nome>
                                                          <DocIdent Tipo=<%= tipoIdentificacao %>><%= Mid(Replace(numeroIdent, " ", ""), 1, 32) %></DocIdent>
                                                          <DataNascimento><%= UtilXml.FormataData(dataNascimento) %></DataNascimento>
                                                          <Nacionalidade><%= nacionalidade %></Nacionalidade>
                                                          <Naturalidade><%= naturalidade %></Naturalidade>
                                                          <Sexo><%= sexo %></Sexo>
                                                      </Identificacao>

        Return DadosAlunoIdentificacao

    End Function

    ''' <summary>
    ''' Like Identificacao_Privado, but adds a DigitosControlo attribute and does not cut the number
    ''' to 32 characters.
    ''' </summary>
    Public Function Identificacao_Privado_2021(ByVal nome As String,
                                  ByVal tipoIdentificacao As String,
                                  ByVal numeroIdentificacao As String,
                                  ByVal dataNascimento As Date,
                                  ByVal nacionalidade As String,
                                  ByVal naturalidade As String,
                                  ByVal sexo As String
                                  ) As XElement
        Dim digitosControlo As String = ""
        Dim numeroIdent As String = numeroIdentificacao
        ' For type "1" the control digit is computed from the number as given, and the number
        ' itself is written unchanged apart from removed spaces.
        If tipoIdentificacao = "1" Then 'bi
            digitosControlo = InfoPessoalDocente.DaDigitoBI(numeroIdentificacao).ToString()
        ElseIf tipoIdentificacao = "5" Then 'cc
            ' For type "5", DaControloCC returns a sequence whose last item replaces the written
            ' number and whose first item becomes DigitosControlo. For any other type,
            ' DigitosControlo is emitted as an empty attribute.
            Dim l = InfoPessoalDocente.DaControloCC(numeroIdentificacao)
            numeroIdent = l.Last()
            digitosControlo = l.First()
        End If
        'XElement Dados Aluno
        Dim DadosAlunoIdentificacao As XElement = <Identificacao>
                                                          <Nome><%= nome %></Nome>
                                                          <DocIdent Tipo=<%= tipoIdentificacao %> DigitosControlo=<%= digitosControlo %>><%= Replace(numeroIdent, " ", "") %></DocIdent>
                                                          <DataNascimento><%= UtilXml.FormataData(dataNascimento) %></DataNascimento>
                                                          <Nacionalidade><%= nacionalidade %></Nacionalidade>
                                                          <Naturalidade><%= naturalidade %></Naturalidade>
                                                          <Sexo><%= sexo %></Sexo>
                                                      </Identificacao>

        Return DadosAlunoIdentificacao

    End Function
    ''' <summary>
    ''' Follows the same type "1" and type "5" control-digit rules as Identificacao_Privado_2021 and
    ''' produces the same element.
    ''' </summary>
    Public Function Identificacao_Privado_2024(ByVal nome As String,
                                  ByVal tipoIdentificacao As String,
                                  ByVal numeroIdentificacao As String,
                                  ByVal dataNascimento As Date,
                                  ByVal nacionalidade As String,
                                  ByVal naturalidade As String,
                                  ByVal sexo As String
                                  ) As XElement
        Dim digitosControlo As String = ""
        Dim numeroIdent As String = numeroIdentificacao
        If tipoIdentificacao = "1" Then 'bi
            digitosControlo = InfoPessoalDocente.DaDigitoBI(numeroIdentificacao).ToString()
        ElseIf tipoIdentificacao = "5" Then 'cc
            ' The first item of the DaControloCC result is used as the control digits and the last
            ' item as the number that is written.
            Dim l = InfoPessoalDocente.DaControloCC(numeroIdentificacao)
            numeroIdent = l.Last()
            digitosControlo = l.First()
        End If
        'XElement Dados Aluno
        Dim DadosAlunoIdentificacao As XElement = <Identificacao>
                                                          <Nome><%= nome %></Nome>
                                                          <DocIdent Tipo=<%= tipoIdentificacao %> DigitosControlo=<%= digitosControlo %>><%= Replace(numeroIdent, " ", "") %></DocIdent>
                                                          <DataNascimento><%= UtilXml.FormataData(dataNascimento) %></DataNascimento>
                                                          <Nacionalidade><%= nacionalidade %></Nacionalidade>
                                                          <Naturalidade><%= naturalidade %></Naturalidade>
                                                          <Sexo><%= sexo %></Sexo>
                                                      </Identificacao>

        Return DadosAlunoIdentificacao

    End Function

    ''' <summary>
    ''' Wraps the father's data in a Pai element with each value inserted as received. A value that
    ''' is Nothing produces an empty child element rather than dropping it.
    ''' </summary>
    Public Function Pai_Privado(ByVal naturalidade As String,
                               ByVal nacionalidade As String,
                               ByVal formacaoAcademica As String,
                               ByVal profissao As String,
                               ByVal situacaoEmprego As String) As XElement

        Dim Pai As XElement = <Pai>
                                      <Naturalidade><%= naturalidade %></Naturalidade>
                                      <Nacionalidade><%= nacionalidade %></Nacionalidade>
                                      <FormacaoAcademica><%= formacaoAcademica %></FormacaoAcademica>
                                      <Profissao><%= profissao %></Profissao>
                                      <SituacaoEmprego><%= situacaoEmprego %></SituacaoEmprego>
                                  </Pai>
        Return Pai

    End Function

#End Region

End Module
