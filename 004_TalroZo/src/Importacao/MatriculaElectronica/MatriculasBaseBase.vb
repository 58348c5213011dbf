' Holds the state of one enrolment import run and turns it into log entries and HTML report lines.
' Init sets the school year, school, user and an empty enrolment list. The run then fills ldto,
' updatedIdentities and unknownStudents, and the log and report methods read those shared lists.
' The shared helpers clean XML and text values, map document types and consents, and build a WHERE
' clause that finds an existing student by NIF or document number. Dados is a DataTable whose
' columns are defined once in the constructor.
Imports TalroZo.Importacao.MatriculaElectronica.DTO
Imports ServiceStack.Text
Imports ServiceStack
Imports lista = MilaLia.Core.Extensions.Collections.Lists

Namespace Importacao.MatriculaElectronica
    Partial Public Class MatriculasBaseBase
        Friend AnoLetivo As Integer
        Friend PK_AnoLetivo As Integer

        Friend user As String
        Friend IP As String

        Friend EscolaID As Int32
        Friend FkAno As Int32
        ''' <summary>
        ''' Enrolment records of the run. The reports, the logs and the created/updated split all
        ''' read this list, and Init replaces it with an empty one.
        ''' </summary>
        Friend ldto As List(Of DTO.Matricula)
        Friend Cursos As List(Of DTOCurso)

        ''' <summary>
        ''' Aluno_PK_Matricula values whose identity was updated rather than created. The
        ''' created/updated split tests membership here, so it must be assigned before those methods
        ''' run.
        ''' </summary>
        Friend updatedIdentities As List(Of Int32)
        ''' <summary>
        ''' Lines listed under "POR CRIAR" in the import report. The report sorts this list in
        ''' place.
        ''' </summary>
        Friend unknownStudents As List(Of String)
        Friend userId As Int32

        Friend _dados As New DataTable

        Public Property Dados As DataTable
            Get
                Return _dados
            End Get
            Set(value As DataTable)
                _dados = value
            End Set
        End Property
        ''' <summary>
        ''' Builds the fixed column schema of Dados. AcceptChanges leaves the new table with no
        ''' pending changes, so only rows added later show as added. Assigning Dados replaces the
        ''' table, and the new table need not have this schema.
        ''' </summary>
        Sub New()
            _dados.Columns.Add("Processo", GetType(Int32))
            _dados.Columns.Add("Doc", GetType(String))
            _dados.Columns.Add("Nome", GetType(String))
            _dados.Columns.Add("Escola", GetType(String))
            _dados.Columns.Add("CodEscola", GetType(Int32))
            _dados.Columns.Add("Preferencia", GetType(Int32))
            _dados.Columns.Add("AlunoExiste", GetType(Boolean))
            _dados.Columns.Add("ID", GetType(String))
            _dados.Columns.Add("CodCurso", GetType(Int32))
            _dados.Columns.Add("Curso", GetType(String))
            _dados.Columns.Add("Turma", GetType(String))

            _dados.Columns.Add("Matricular", GetType(Boolean))
            _dados.Columns.Add("PK_Matricula", GetType(Int32))
            _dados.Columns.Add("PK_Aluno", GetType(Int32))
            _dados.Columns.Add("WhereBuilded", GetType(String))
            _dados.Columns.Add("PK_Turma", GetType(Int32))
            _dados.Columns.Add("Bloqueado", GetType(Boolean))
            _dados.Columns.Add("MotivoBloqueio", GetType(String))

            _dados.AcceptChanges()
        End Sub
        ''' <summary>
        ''' Must run before the report and log methods. It replaces ldto and Cursos with empty
        ''' lists, which discards the records of any earlier run on the same instance.
        ''' </summary>
        Sub Init(_anoLetivo As Integer, pkAnoLetivo As Integer, _user As String, _ip As String, _escolaID As Int32, _ano As Int32, _userId As Int32)
            AnoLetivo = _anoLetivo
            PK_AnoLetivo = pkAnoLetivo
            fkAno = _ano
            user = _user
            ip = _ip
            userId = _userId
            escolaId = _escolaID
            ldto = New List(Of DTO.Matricula)
            Cursos = New List(Of DTOCurso)

        End Sub

        ''' <summary>
        ''' Keeps the enrolments marked Matricular whose Aluno_PK_Matricula is absent from
        ''' updatedIdentities, and returns those Aluno_PK_Matricula values.
        ''' </summary>
        Function DaIdentidadesCriadas() As List(Of Int32)
            Return (From x In ldto Where Not updatedIdentities.Contains(x.Aluno_PK_Matricula) AndAlso x.Matricular = True Select x.Aluno_PK_Matricula).ToList
        End Function

        ''' <summary>
        ''' Merges the given ids with the Aluno_PK_Aluno of every record whose key is above zero,
        ''' and logs them with the two flags. Duplicates are kept, and a Nothing idsAtualizados
        ''' throws at Any. The user and ip parameters are used in place of the fields of the same
        ''' names.
        ''' </summary>
        Public Sub SetLogImportacaoEscalao(atualizacao As Boolean, escalao As Boolean, idsAtualizados As List(Of Int32), user As String, ip As String)
            Dim alunos = New List(Of Int32)
            If idsAtualizados.Any Then
                alunos.AddRange(idsAtualizados)
            End If

            If ldto IsNot Nothing AndAlso ldto.Any(Function(x) x.Aluno_PK_Aluno > 0) Then
                alunos.AddRange(ldto.FindAll(Function(x) x.Aluno_PK_Aluno > 0).Select(Function(x) x.Aluno_PK_Aluno).ToList())
            End If

            ServiceBase.SetLogImportacaoEscalao(New LogImportacaoComAbonoEscalao With {.Atualizacao = atualizacao, .Alunos = alunos, .Escalao = escalao}, user, ip)

        End Sub
        ''' <summary>
        ''' Update path. It logs the escalão entry with Atualizacao True and the updated ids, then
        ''' writes a fixed description to the general log.
        ''' </summary>
        Sub SaveLogAtualizacao(user As String, ip As String, alteraAbonoeASE As Boolean, idsAlunosAtualizados As List(Of Int32))
            SetLogImportacaoEscalao(True, alteraAbonoeASE, idsAlunosAtualizados, user, ip)
            Dim log As New EnsinoBasico.LogService(user, ip)
            log.SetLog("23D200E5-1128-4287-B735-1E2934BF91A9", "Atualizar dados identificação e EE do ficheiro do Portal das Matriculas", Nothing, "")
        End Sub
        ''' <summary>
        ''' Import path. It logs with Atualizacao False and no extra ids, then writes the
        ''' created/updated split as JSON using the ServiceStack ToJson extension.
        ''' </summary>
        Sub SaveLogImportacao(user As String, ip As String, alteraAbonoeASE As Boolean)
            SetLogImportacaoEscalao(False, alteraAbonoeASE, New List(Of Integer), user, ip)
            Dim log As New EnsinoBasico.LogService(user, ip)
            log.SetLog("9F3A7C2B-4E6D-4F1A-9C8B-2A6E5D7B1C90", GetDadosParaLogImportacao.ToJson, Nothing, "")

        End Sub

        ''' <summary>
        ''' Only records marked Matricular are counted. Each one goes to the updated list if its
        ''' Aluno_PK_Matricula is in updatedIdentities, and to the created list otherwise. Both
        ''' lists store Aluno_PK_Aluno, not the enrolment key.
        ''' </summary>
        Public Function GetDadosParaLogImportacao() As DadosLog
            Dim res As New DadosLog
            res.PksIdentCriados = New List(Of Int32)
            res.PksIdentAtualizados = New List(Of Int32)
            For Each x In ldto.Where(Function(m) m.Matricular)
                If Not updatedIdentities.Contains(x.Aluno_PK_Matricula) Then
                    res.PksIdentCriados.Add(x.Aluno_PK_Aluno)
                Else
                    res.PksIdentAtualizados.Add(x.Aluno_PK_Aluno)
                End If
            Next
            Return res

        End Function

        ''' <summary>
        ''' Builds the import report in four sections: created, updated, "POR CRIAR" and blocked.
        ''' Each count header comes before its detail lines. Groups with a Nothing or empty list add
        ''' nothing. For example, {"A": ["x","y"], "B": Nothing} gives "CRIADO(S): 2" followed by
        ''' the lines for A only.
        ''' </summary>
        Public Function GetDadosParaRelatorioImportacao(dCriados As Dictionary(Of String, List(Of String)), dAtualizados As Dictionary(Of String, List(Of String)), lPorCriar As List(Of String)) As List(Of String)
            Dim uniString = "<b>REGISTO(S) {0}: {1}</b>"
            Dim ls As New List(Of String)
            Dim lDadosDetalhe As New List(Of String), nRegistos As Int32 = 0

            For Each itemCriado In dCriados
                If itemCriado.Value Is Nothing OrElse itemCriado.Value.Count = 0 Then Continue For
                nRegistos += itemCriado.Value.Count
                lDadosDetalhe.AddRange(FormatarDadosDetalheRelatorio(itemCriado))
            Next

            ls.Add(uniString.FormatWith("CRIADO(S)", nRegistos))

            ' For these FkAno values only, each created enrolment is listed by process number and
            ' name, between the created header and the grouped details.
            If lista.IsIn(FkAno, 14, 15, 16, 102, 103) Then
                For Each matr In (ldto.Where(Function(x) Not updatedIdentities.Contains(x.Aluno_PK_Matricula) AndAlso x.Matricular = True))
                    ls.Add("<br>")
                    ls.Add(matr.Aluno_Processo & " - " & matr.Aluno_NomeProprio)
                Next
            End If
            ls.AddRange(lDadosDetalhe)
            '-----------------------------------------------------------------------
            nRegistos = 0
            ' The count and detail list are reset, so the updated section does not carry over the
            ' created totals.
            lDadosDetalhe = New List(Of String)

            For Each itemAtualizado In dAtualizados
                If itemAtualizado.Value Is Nothing OrElse itemAtualizado.Value.Count = 0 Then Continue For
                nRegistos += itemAtualizado.Value.Count
                lDadosDetalhe.AddRange(FormatarDadosDetalheRelatorio(itemAtualizado))
            Next

            ls.Add("<br>")
            ls.Add(uniString.FormatWith("ATUALIZADO(S)", nRegistos))
            ls.AddRange(lDadosDetalhe)
            '-----------------------------------------------------------------------
            ls.Add("<br>")
            ' The count is written before the sort, so sorting changes only the order of the names
            ' below it, each indented by four spaces.
            ls.Add(uniString.FormatWith("POR CRIAR", unknownStudents.Count))
            unknownStudents.Sort()
            ls.AddRange(unknownStudents.Select(Function(x) String.Concat(Enumerable.Repeat("&nbsp;", 4)) & x))

            nRegistos = Nothing
            lDadosDetalhe = Nothing
            ls.AddRange(GetDadosParaRelatorioBloqueados())
            Return ls
        End Function

        ''' <summary>
        ''' Emits a break, the group key indented by 4 non-breaking spaces, then each value indented
        ''' by 10. The key ["x"] pair gives "&lt;br&gt;",
        ''' "&amp;nbsp;&amp;nbsp;&amp;nbsp;&amp;nbsp;key" and ten &amp;nbsp; followed by "x".
        ''' </summary>
        Private Function FormatarDadosDetalheRelatorio(dados As KeyValuePair(Of String, List(Of String))) As List(Of String)
            Dim res As New List(Of String)
            Dim spaces = String.Concat(Enumerable.Repeat("&nbsp;", 10))
            res.Add("<br>")
            res.Add(String.Concat(Enumerable.Repeat("&nbsp;", 4)) & dados.Key)
            For Each item In dados.Value
                res.Add(spaces & item)
            Next
            Return res
        End Function

        ''' <summary>
        ''' Update report with three count-headed sections, then the blocked section. Records that
        ''' were not updated show only the name, because no process number is written for them.
        ''' </summary>
        Public Function GetDadosParaRelatorioAtualizacao(dados As AtualizarDadosResult) As List(Of String)
            Dim ls As New List(Of String)
            Dim spaces = String.Concat(Enumerable.Repeat("&nbsp;", 4))
            ls.Add("<b>ALUNOS ATUALIZADOS: {0}</b>".FormatWith(dados.Identificacao_Filiacao.Count))
            For Each item In dados.Identificacao_Filiacao
                ls.Add(spaces & item.Aluno_Processo & " - " & item.Aluno_NomeProprio)
            Next

            ls.Add("<br>")
            ls.Add("<b>ALUNOS E ENCARREGADOS DE EDUCAÇÃO ATUALIZADOS: {0}</b>".FormatWith(dados.Identificacao_Filiacao_EE.Count))
            For Each item In dados.Identificacao_Filiacao_EE
                ls.Add(spaces & item.Aluno_Processo & " - " & item.Aluno_NomeProprio)
            Next

            ls.Add("<br>")
            ls.Add("<b>REGISTOS NÃO ATUALIZADOS: {0}</b>".FormatWith(dados.NaoAtualizados.Count))
            For Each item In dados.NaoAtualizados
                ls.Add(spaces & item.Aluno_NomeProprio)
            Next

            '---------------------------------------------------------------------------------
            ls.AddRange(GetDadosParaRelatorioBloqueados())

            Return ls
        End Function
        ''' <summary>
        ''' Returns an empty list when ldto is Nothing or nothing is Bloqueado, so callers can
        ''' append the result without checking. Nothing entries are skipped and the rest are ordered
        ''' by name.
        ''' </summary>
        Public Function GetDadosParaRelatorioBloqueados() As List(Of String)
            Dim ls As New List(Of String)
            If ldto Is Nothing Then Return ls

            Dim li = (From x In ldto Where x IsNot Nothing AndAlso x.Bloqueado Order By x.Aluno_NomeProprio).ToList

            If Not li.Any Then Return ls
            Dim spaces2 = String.Concat(Enumerable.Repeat("&nbsp;", 4))
            Dim spaces3 = String.Concat(Enumerable.Repeat("&nbsp;", 10))
            ls.Add("<br>")
            ' The second count is the number of blocked records still marked Matricular. These are
            ' the ones imported by manual selection.
            ls.Add("<b>REGISTO(S) COM VALIDAÇÕES: {0} (importados por seleção manual: {1})</b>".FormatWith(li.Count, li.Where(Function(x) x.Matricular).Count))
            For Each item In li
                ls.Add("<br>")
                ' Uses CabecalhoBloqueio when it is not blank and falls back to the name. Every
                ' reason follows beneath it, marked "»".
                ls.Add(spaces2 & If(String.IsNullOrWhiteSpace(item.CabecalhoBloqueio), item.Aluno_NomeProprio, item.CabecalhoBloqueio) & If(item.Matricular, " [IMPORTADO]", " [NÃO IMPORTADO]"))
                For Each motivo In item.MotivosBloqueio
                    ls.Add(spaces3 & "» " & motivo)
                Next
            Next
            Return ls
        End Function

        ''' <summary>
        ''' The steps are checked in order. A tipoDocStr that converts to 12 returns 55 straight
        ''' away. Otherwise a type detected from the number itself wins. Only an undetected
        ''' ("Outro") number falls back to the hTipoDoc lookup. With DaTipoDoc, a code of 4 gives 9
        ''' and a code of 7 gives Nothing.
        ''' </summary>
        Public Shared Function GetTipoDoc(numDoc As String, tipoDocStr As String, hTipoDoc As Dictionary(Of Int32, Int32)) As Int32?


            If EnsinoBasico.UtilService.CInteger(tipoDocStr) = 12 Then
                Return 55
            End If
            Dim tipoIdent = GLOBAL_.UtilService.VerificaTipoDocumentoPossivel(numDoc)
            If tipoIdent <> TipoIdentificacaoEnum.Outro Then
                Return tipoIdent
            Else
                Dim tipoDocGalmelio As Int32 = EnsinoBasico.UtilService.CInteger(tipoDocStr)
                If hTipoDoc.ContainsKey(tipoDocGalmelio) Then
                    Return hTipoDoc(tipoDocGalmelio)
                Else
                    Return Nothing
                End If
            End If

        End Function


        ''' <summary>
        ''' An EE sex of "f" or "M", in either case, is returned upper-cased. Anything else,
        ''' including blank, is derived from the kinship and the student's sex.
        ''' </summary>
        Shared Function TryGetSexoEE(sexoEE As String, parentesco As Int32, sexoAluno As String) As String
            If Not String.IsNullOrWhiteSpace(sexoEE) AndAlso lista.IsIn(sexoEE.ToUpper, "F", "M") Then
                Return sexoEE.ToUpper
            Else
                Return GLOBAL_.ParentescoEE.Sexo(parentesco, sexoAluno)
            End If
        End Function
        ''' <summary>
        ''' Worked values: 0 gives 8 for a new student and 0 otherwise, 4 gives 4, 10 gives 9, and
        ''' 12 gives 8.
        ''' </summary>
        Shared Function TrataSituacaoEmprego(id As Int32, novoAluno As Boolean) As Int32
            If id = 0 Then
                Return If(novoAluno, 8, 0)
            End If
            Dim situacoes = {1, 2, 3, 4, 5, 6, 7, 8, 9, 10}
            ' Any value outside 1 to 10 becomes 8.
            If Not situacoes.Contains(id) Then Return 8
            Return If(id = 10, 9, id)
        End Function
        ''' <summary>
        ''' Returns an empty string when Morada is missing or blank. Otherwise it appends " N." plus
        ''' NumPorta and a space plus AndarLado when those elements exist. For example, "Rua X",
        ''' "12" and "2E" give "Rua X N.12 2E". Only Morada is trimmed, and CR-LF pairs are then
        ''' removed.
        ''' </summary>
        Shared Function TrataMorada(elmt As Xml.XmlElement) As String
            If elmt("Morada") Is Nothing OrElse String.IsNullOrWhiteSpace(elmt("Morada").InnerText) Then
                Return ""
            End If
            Dim s As String
            s = Trim(elmt("Morada").InnerText)
            If elmt("NumPorta") IsNot Nothing Then
                s &= " N." & elmt("NumPorta").InnerText
            End If
            If elmt("AndarLado") IsNot Nothing Then
                s &= " " & elmt("AndarLado").InnerText
            End If
            If Not String.IsNullOrWhiteSpace(s) Then Return s.Replace(vbCrLf, "")
            Return s
        End Function
        ''' <summary>
        ''' Returns dValue when the element is absent. Calling it with a child lookup that found
        ''' nothing is the expected use.
        ''' </summary>
        Shared Function TryGetInnerText(elmt As Xml.XmlElement, ByVal dValue As String) As String
            Return If(elmt Is Nothing OrElse elmt.InnerText Is Nothing, dValue, elmt.InnerText)
        End Function
        ''' <summary>
        ''' A value with a non-digit becomes "0000". A value with no characters passes ChekENumero
        ''' unchanged.
        ''' </summary>
        Public Shared Function TrataCP4(cp4 As String) As String
            Return If(ChekENumero(cp4), cp4, "0000")
        End Function
        Public Shared Function TrataCP3(cp3 As String) As String
            Return If(ChekENumero(cp3), cp3, "000")
        End Function
        Public Shared Function TrataTexto(texto As String, nrMaxChars As Int32) As String
            ' Text longer than the limit is cut to nrMaxChars characters. For example, a limit
            ' of 5 on "abcdefg" gives "abcde". A null texto throws here.
            Return If(texto.Length <= nrMaxChars, texto, texto.Substring(0, nrMaxChars))
        End Function
        ''' <summary>
        ''' Checks each character against the ten digits, so a sign, a space or a decimal point
        ''' fails. A value with no characters returns True, because the loop never runs.
        ''' </summary>
        Public Shared Function ChekENumero(Valor As String) As Boolean
            Dim Campo() As String = {"1", "2", "3", "4", "5", "6", "7", "8", "9", "0"}
            Dim Valores As List(Of String) = Campo.ToList
            Dim intTamanho As Integer
            Dim Character As String
            Dim i As Integer
            Dim Controlo As Boolean
            Controlo = True
            intTamanho = Len(Valor)
            For i = 1 To intTamanho
                Character = Mid(Valor, i, 1)
                If Not Valores.Contains(Character) Then Return False
            Next
            Return Controlo
        End Function

        ''' <summary>
        ''' Case-insensitive. "Sim", "S", "1" and "TRUE" give True, and any other text, such as "n"
        ''' or "0", gives False.
        ''' </summary>
        Shared Function StringToBool(value As String) As Boolean
            If String.IsNullOrWhiteSpace(value) Then Return False
            Return lista.IsIn(value.ToLower(), "true", "s", "1", "sim")
        End Function


        ''' <summary>
        ''' Maps the consent element names to their consent codes. Both parsers iterate over this
        ''' table, so a consent must be added here to be read.
        ''' </summary>
        Shared ReadOnly ConsentimentosMapping As New Dictionary(Of String, String) From {
            {"ConsentimentoA", "CNS_8"},
            {"ConsentimentoB", "CNS_1"},
            {"ConsentimentoC", "CNS_2"},
            {"ConsentimentoD", "CNS_3"},
            {"ConsentimentoE", "CNS_4"},
            {"ConsentimentoF", "CNS_5"},
            {"ConsentimentoG", "CNS_6"},
            {"ConsentimentoH", "CNS_7"}
        }

        ''' <summary>
        ''' A code is added only when its key is present in valores and its value reads as true.
        ''' Keys outside the mapping are ignored.
        ''' </summary>
        Shared Function ParseConsentimentos(valores As Dictionary(Of String, String)) As List(Of String)
            Dim res As New List(Of String)
            For Each item In ConsentimentosMapping
                Dim valor As String = ""
                If valores.TryGetValue(item.Key, valor) AndAlso StringToBool(valor) Then
                    res.Add(item.Value)
                End If
            Next
            Return res
        End Function
        ''' <summary>
        ''' Returns Nothing when there is no Consentimentos element, and a possibly empty list when
        ''' there is one. A missing child element counts as not given.
        ''' </summary>
        Shared Function ParseConsentimentosFromXml(n As Xml.XmlNode) As List(Of String)
            Dim elmt = n("Consentimentos")
            If elmt Is Nothing Then Return Nothing
            Dim dict As New Dictionary(Of String, String)
            For Each item In ConsentimentosMapping.Keys
                dict(item) = TryGetInnerText(elmt.Item(item), "")
            Next
            Return ParseConsentimentos(dict)
        End Function


        ''' <summary>
        ''' Builds a new lookup on every call, used as hTipoDoc in GetTipoDoc. Several source codes
        ''' share a target, for example 2 and 3 both give 3.
        ''' </summary>
        Shared Function DaTipoDoc() As Dictionary(Of Int32, Int32)
            Return New Dictionary(Of Int32, Int32) From {
                {1, 1},
                {2, 3},
                {3, 3},
                {4, 9},
                {5, 9},
                {6, 2},
                {8, 5},
                {9, 2},
                {10, 4}
            }
        End Function

        ''' <summary>
        ''' Both public getters recompute the same pair, one taking the clause and the other the
        ''' description. A blank input yields empty strings for both.
        ''' </summary>
        Public Shared Function GetSQLPesquisaAlunoDocumentos(nif As String, numDoc As String) As String
            Dim result = PesquisaAlunoDocumentos(nif, numDoc)
            Return result.Item1
        End Function
        Public Shared Function GetDescricaoPesquisaAlunoDocumentos(nif As String, numDoc As String) As String
            Dim result = PesquisaAlunoDocumentos(nif, numDoc)
            Return result.Item2
        End Function
        Private Shared Function PesquisaAlunoDocumentos(nif As String, numDoc As String) As Tuple(Of String, String)
            ' The NIF takes priority unless it is blank, "999999990" or "0". Spaces are removed
            ' and single quotes are doubled before the value is put in the literal.
            If Not String.IsNullOrWhiteSpace(nif) AndAlso nif <> "999999990" AndAlso nif <> "0" Then

                Return Tuple.Create(Of String, String)("WHERE " & GalmelioDal.DALIDENT.IdentAluno.Columns.NFiscal & " = '" & nif.Replace(" ", "").Replace("'", "''") & "'", "pelo NIF: " & nif.Replace(" ", ""))
            ElseIf Not String.IsNullOrWhiteSpace(numDoc) Then
                Dim campoDocIdentidade = GalmelioDal.DALIDENT.IdentAluno.Columns.OutroDocIdent
                Dim tipoDocIdentidade = GLOBAL_.UtilService.VerificaTipoDocumentoPossivel(numDoc)
                Dim numDocFormat = numDoc.Replace(" ", "")
                ' Numbers not detected as CC or BI are compared in full, with spaces removed on
                ' both sides.
                If tipoDocIdentidade <> TipoIdentificacaoEnum.CC AndAlso tipoDocIdentidade <> TipoIdentificacaoEnum.BI Then
                    Return Tuple.Create(Of String, String)("WHERE {0} is not null AND REPLACE({0},' ' ,'') ='{1}' ".FormatWith(campoDocIdentidade, numDocFormat.Replace("'", "''")), "pelo n.º do documento de identificação: " & numDocFormat)
                Else
                    ' CC/BI numbers are cut to eight characters and compared only against rows of
                    ' type 1 or 5. For example, "1234 5678 9" becomes "123456789" and then
                    ' "12345678".
                    If numDocFormat.Length >= 8 Then
                        numDocFormat = numDocFormat.Substring(0, 8)
                    End If
                    Dim condicao = "WHERE {0} is not null AND {1} IN (1,5) AND SUBSTRING(REPLACE({0},' ',''), 0, 9) = '{2}' "
                    Return Tuple.Create(Of String, String)(condicao.FormatWith(campoDocIdentidade, GalmelioDal.DALIDENT.IdentAluno.Columns.Id_TipoDocIdent, numDocFormat.Replace("'", "''")), "pelos 8 primeiros dígitos do BI/Cartão de Cidadão: " & numDocFormat)
                End If
            Else
                Return Tuple.Create(Of String, String)("", "")
            End If
        End Function

        ''' <summary>
        ''' Converts the portal's relationship text to a kinship code via ParentescoEE.DoTexto.
        ''' </summary>
        Public Shared Function GetParentescoPortal(tipoRelacaoEE As String) As Int32
            Return GLOBAL_.ParentescoEE.DoTexto(tipoRelacaoEE)
        End Function
    End Class
End Namespace
