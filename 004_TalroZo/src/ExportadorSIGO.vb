' Builds the student identification sheet for the SIGO import, either as one Excel file or as a
' zip of several. GetAnos offers year ids to choose from: real school years for the regular
' subsystem, and the pseudo-ids 1000, 1001 and 1002 for the Profissional, Recorrente and EFA
' subsystems. ExportToDatatable passes the chosen ids to GetQueries, which joins one SQL query per
' active subsystem with UNION. Each result row is then mapped, through lookup tables built once
' per export, into the fixed SIGO column layout from GetFinalDatatable. ExportToFiles and
' ExportToExcel turn that table into workbook bytes.
Imports ManageExcel, PrettyXLSX = ManageExcel.PretyXLS2007
Imports InovarDal
Imports InovarDal.DALCAD
Imports InovarDal.DALENT
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports MilaLia.Core
Imports MilaLia.Core.Auth
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Web
Imports BriteRix
Imports InovarRecorrenteDAL.DAL
Imports TalroZo.DALDTOs
Imports RecorrenteService
Imports System.Globalization

Public Class ExportadorSIGO

    ' Constantes:
    Private Const NACIO_OUTRA As String = "XX"
    ''' <summary>
    ''' Written into the "Tipo Linha" column of every row and passed to AddShet as well.
    ''' </summary>
    Private Const TIPO_LINHA As String = "CFORM"
    ''' <summary>
    ''' These pseudo year ids share the idsAnos list with real year ids from GetAnosRegular. They
    ''' are also used as the Ordem value in their subsystem queries, so those rows sort after
    ''' regular rows ordered by fk_ano.
    ''' </summary>
    Private Const ID_ANO_PROFISSIONAL As Integer = 1000
    Private Const ID_ANO_RECORRENTE As Integer = 1001
    Private Const ID_ANO_EFA As Integer = 1002

    ''' <summary>
    ''' Largest row count that ExportToFiles places in a single workbook before it switches to a
    ''' zip.
    ''' </summary>
    Private Const LIMITE_LINHAS As Integer = 799

    ''' <summary>
    ''' Appends years in a fixed order (Regular, Profissional, Recorrente, EFA), and only for
    ''' subsystems that are active. Each tuple holds an id and a label, and the id is what idsAnos
    ''' in the export methods expects. EFA is queried without the school year.
    ''' </summary>
    Public Shared Function GetAnos(ByVal anoLetivo As Integer, FKEscola As Integer) As List(Of Tuple(Of Integer, String))
        Dim m_Anos As New List(Of Tuple(Of Integer, String))

        If SubSistema.TemRegular() Then
            Dim anosRegulares As List(Of Tuple(Of Integer, String)) = GetAnosRegular(anoLetivo, FKEscola)
            If anosRegulares.Count > 0 Then m_Anos.AddRange(anosRegulares)
        End If

        If SubSistema.TemProfissional() Then
            Dim anosProfissional As List(Of Tuple(Of Integer, String)) = GetAnosProfissional(anoLetivo, FKEscola)
            If anosProfissional.Count > 0 Then m_Anos.AddRange(anosProfissional)
        End If

        If SubSistema.TemRecorrente() Then
            Dim anosReccorrente As List(Of Tuple(Of Integer, String)) = GetAnosRecorrente(anoLetivo, FKEscola)
            If anosReccorrente.Count > 0 Then m_Anos.AddRange(anosReccorrente)
        End If

        If SubSistema.TemEfa() Then
            Dim anosEFA As List(Of Tuple(Of Integer, String)) = GetAnosEfa(FKEscola)
            If anosEFA.Count > 0 Then m_Anos.AddRange(anosEFA)
        End If

        Return m_Anos
    End Function
    ''' <summary>
    ''' Returns a file name and its bytes. With 799 rows or fewer this is a single sigo_{ano}.xlsx.
    ''' With more rows, each chunk becomes sigo_{ano}_1.xlsx, sigo_{ano}_2.xlsx and so on, and these
    ''' are zipped into sigo_{ano}.zip.
    ''' </summary>
    Public Shared Function ExportToFiles(ByVal anoLetivo As Integer, apenasSemNumSigo As Boolean, ByVal idsAnos As List(Of Integer), FKEscola As Integer) As Tuple(Of String, Byte())
        Dim dt As DataTable = ExportToDatatable(anoLetivo, apenasSemNumSigo, idsAnos, FKEscola)
        Dim fileName As String = $"sigo_{anoLetivo}"

        If dt.Rows.Count <= LIMITE_LINHAS Then
            Return Tuple.Create($"{fileName}.xlsx", GenerateExcel(dt))
        Else
            Dim i As Integer = 1
            Dim excels As New Dictionary(Of String, Byte())
            For Each chunk In dt.Chunkify(LIMITE_LINHAS)
                Dim currentFileName As String = $"{fileName}_{i}.xlsx"
                excels.Add(currentFileName, GenerateExcel(chunk))
                i += 1
            Next
            Dim zipFile As Byte() = Zip.CompressBytes(excels)
            Return Tuple.Create($"{fileName}.zip", zipFile)
        End If
    End Function
    ''' <summary>
    ''' Shared by both branches of ExportToFiles, so every file gets the same sheet settings. The
    ''' Using block disposes the workbook after its bytes are read.
    ''' </summary>
    Private Shared Function GenerateExcel(ByVal dt As DataTable) As Byte()
        Using xlsx As New PrettyXLSX
            xlsx.AddShet(dt, 31S, 9S, TIPO_LINHA)
            Return xlsx.AsByteArray()
        End Using
    End Function
    ''' <summary>
    ''' Always produces one workbook, whatever the row count. It does not split by LIMITE_LINHAS the
    ''' way ExportToFiles does.
    ''' </summary>
    Public Shared Function ExportToExcel(anoLetivo As Integer, apenasSemNumSigo As Boolean, idsAnos As List(Of Integer), FKEscola As Integer) As Byte()
        Dim dt As DataTable = ExportToDatatable(anoLetivo, apenasSemNumSigo, idsAnos, FKEscola)
        Using xlsx As New PrettyXLSX
            xlsx.AddShet(dt, 31S, 9S, TIPO_LINHA)
            Return xlsx.AsByteArray()
        End Using
    End Function
    ''' <summary>
    ''' When there are no students, or no subsystem query was built, this returns the empty table
    ''' that still has every column. The lookup dictionaries are built once before the loop.
    ''' Freguesia and postal code lookups are fetched only for the distinct ids present in the
    ''' result, so one lookup serves every row.
    ''' </summary>
    Public Shared Function ExportToDatatable(anoLetivo As Integer, apenasSemNumSigo As Boolean, idsAnos As List(Of Integer), FKEscola As Integer) As DataTable
        Dim dtFinal As DataTable = GetFinalDatatable()
        Dim dt As DataTable = GetAlunos(anoLetivo, apenasSemNumSigo, idsAnos, FKEscola)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return dtFinal

        Dim hashTipoDocumento As Dictionary(Of Integer, String) = GetTipoDocumentoSIGO()
        Dim hashHabilitacoes As Dictionary(Of Integer, String) = GetHabilitacoesSIGO()
        Dim nacionalidadesSIGO As HashSet(Of String) = GetNacionalidadesSIGO()
        Dim hashNacionalidades As Dictionary(Of Integer, Nacionalidade) = GLOBAL_.UtilService.Get_Nacionalidades()
        Dim hashFreguesias As Dictionary(Of Integer, String) = EnsinoBasico.UtilService.HashCodigosFrequesia(dt.Distinct("ID_Naturalidade"))
        Dim hashCP As Dictionary(Of Integer, T_Codigos_Postai) = EnsinoBasico.UtilService.HashCodigoPostal(dt.Distinct("ID_Codigo_Postal"))
        For Each dr As DataRow In dt.Rows
            ' newRow:
            Dim newRow As DataRow = dtFinal.NewRow
            ' Doc Identificação
            Dim idTipoDocIdent As Integer = EnsinoBasico.UtilService.CInteger(dr.Try("ID_TipoDocIdent", 0), 0)
            ' Only splits the number when the type id is 5. Any other type keeps OutroDocIdent
            ' whole and gets an empty check digit.
            Dim docIdentTuple As Tuple(Of String, String) = GetDocIdentAndDigitsCC(idTipoDocIdent, dr.Try("OutroDocIdent"))
            Dim docIdent As String = docIdentTuple.Item1
            Dim docIdentCheckDigit As String = docIdentTuple.Item2
            ' Pais
            Dim idPaisNaturalidade As Integer = dr.Try("ID_NaturalidadePais", 0)
            ' Nationality and country of birth both go through the same mapping. A country outside
            ' the SIGO list becomes "XX", and its name goes into the matching "Outro" column.
            Dim NacionalidadeTuple As Tuple(Of String, String) = GetNacioEOutro(dr.Try("ID_Nacionalidade", 0), hashNacionalidades, nacionalidadesSIGO)
            Dim NaturalidadeTuple As Tuple(Of String, String) = GetNacioEOutro(idPaisNaturalidade, hashNacionalidades, nacionalidadesSIGO)
            Dim NaturalidadeDistrito As String = ""
            Dim NaturalidadeConcelho As String = ""
            ' Distrito and concelho stay empty for any other country id. They also stay empty when
            ' the freguesia code is missing or is 4 characters or shorter.
            If idPaisNaturalidade = 620 Then ' Portugal
                ' buscar naturalidade Distrito e Concelho se for de Portugal
                Dim codigoFreguesia As String = hashFreguesias.Try(dr.Try("ID_Naturalidade", 0), "")
                ' The first two characters give the district and the next two the county. For
                ' example, a code "110604" yields "11" and "06".
                If Not String.IsNullOrWhiteSpace(codigoFreguesia) AndAlso codigoFreguesia.Length > 4 Then
                    NaturalidadeDistrito = codigoFreguesia.Substring(0, 2).PadLeft(2, "0"c)
                    NaturalidadeConcelho = codigoFreguesia.Substring(2, 2).PadLeft(2, "0"c)
                End If
            End If
            ' obter codigo postal
            Dim codigoPostal As T_Codigos_Postai = hashCP.Try(dr.Try("ID_Codigo_Postal", 0), New T_Codigos_Postai With {.CP3 = 0, .Codigo = 0})
            ' preencher newrow:
            newRow.Item("Tipo Linha") = TIPO_LINHA
            newRow.Item("Nome") = dr.Try("Nome")
            ' Dates pass through FormatDate, so a missing date becomes an empty string rather than
            ' a minimum date.
            newRow.Item("Data Nascimento") = FormatDate(dr.Try(Of Date)("Nascimento", Date.MinValue))
            newRow.Item("Sexo") = dr.Try("Sexo")
            ' Type ids that are not in GetTipoDocumentoSIGO, such as 6, produce an empty code.
            newRow.Item("Tipo Doc Identificação") = hashTipoDocumento.Try(idTipoDocIdent, "")
            newRow.Item("Sub Tipo Doc Identificação") = ""
            newRow.Item("Número Doc Identificacão") = docIdent
            newRow.Item("check Digit Cartão Cidadão") = docIdentCheckDigit
            newRow.Item("Data Validade Doc Identificação") = FormatDate(dr.Try(Of Date)("ValidadeDocIdent", Date.MinValue))
            newRow.Item("Doc Identificação Emitido Por") = ""
            newRow.Item("Doc Data Emissão") = ""
            newRow.Item("BI Militar Vitalício") = ""
            newRow.Item("Nif") = dr.Try("NFiscal")
            newRow.Item("Niss") = dr.Try("SubsidioNumero")
            newRow.Item("Código País Nacionalidade") = NacionalidadeTuple.Item1
            newRow.Item("Outro País Nacionalidade") = NacionalidadeTuple.Item2
            newRow.Item("Código País Origem") = NaturalidadeTuple.Item1
            newRow.Item("Código Distrito Naturalidade") = NaturalidadeDistrito
            newRow.Item("Código Concelho Naturalidade") = NaturalidadeConcelho
            newRow.Item("Outro País Origem") = NaturalidadeTuple.Item2
            newRow.Item("Outra Naturalidade") = ""
            newRow.Item("Telefone") = dr.Try(Of String)("Telefone1", "")
            newRow.Item("Telefone 2") = dr.Try(Of String)("Telemovel", "")
            newRow.Item("email") = dr.Try(Of String)("Email", "")
            newRow.Item("Número SIGO Encarregado Educação") = ""
            ' FK_FormacaoProfissional is read from the optional guardian join, and the query maps
            ' a missing guardian to 0. Both 0 and ids absent from GetHabilitacoesSIGO end up as
            ' "".
            newRow.Item("Habilitações Literárias EE") = hashHabilitacoes.Try(dr.Try("FK_FormacaoProfissional", 0), "")
            newRow.Item("Morada-Endereço") = dr.Try(Of String)("Residencia", "")
            newRow.Item("Morada-Cp4") = codigoPostal.Codigo
            ' An empty CP3 becomes "000", and a short one is zero-padded on the left. For example,
            ' "5" becomes "005".
            newRow.Item("Morada-Cp3") = If(String.IsNullOrWhiteSpace(codigoPostal.CP3), "000", codigoPostal.CP3.PadLeft(3, "0"c))
            newRow.Item("Morada-Localidade") = codigoPostal.Localidade
            ' adicionar linha
            dtFinal.Rows.Add(newRow)
        Next

        ' Rows keep the order of the query, which is "Order by Ordem".
        Return dtFinal
    End Function
    ''' <summary>
    ''' Returns the document number and the check digits. For a type 5 id with at least 12
    ''' characters, the last 4 characters are split off. For example, "123456789ZX0" gives
    ''' "12345678" and "9ZX0". Shorter or empty values, and other types, come back unchanged with ""
    ''' as the check digits.
    ''' </summary>
    Private Shared Function GetDocIdentAndDigitsCC(ByVal idTipoDocIdent As Integer, ByVal docIdent As String) As Tuple(Of String, String)
        Dim cCDigits As String = ""
        Dim docIdentNumber As String = docIdent
        If Not String.IsNullOrEmpty(docIdent) AndAlso idTipoDocIdent = 5 AndAlso docIdent.Length >= 12 Then
            docIdentNumber = docIdent.Substring(0, docIdent.Length - 4)
            cCDigits = docIdent.Substring(docIdent.Length - 4, 4)
        End If
        Return Tuple.Create(docIdentNumber, cCDigits)
    End Function
    ''' <summary>
    ''' Returns the code and the other-country name. An unknown id falls back to an empty
    ''' Nacionalidade. Trim turns its Nothing Sigla into "", which is not in the list, so the result
    ''' is "XX" with that entry's name. For example, "FR" gives ("FR", ""), while "RS" and "ME" are
    ''' first turned into "CS" and then found in the list.
    ''' </summary>
    Private Shared Function GetNacioEOutro(ByVal idNacio As Integer, ByVal paises As Dictionary(Of Integer, Nacionalidade), ByVal paisesSIGO As HashSet(Of String)) As Tuple(Of String, String)
        Dim pais As Nacionalidade = paises.Try(idNacio, New Nacionalidade())
        Dim siglaPais As String = Trim(pais.Sigla)
        If siglaPais.IsIn("RS", "ME") Then siglaPais = "CS" ' Sérvia Montenegro
        Dim sigla As String = siglaPais
        Dim outro As String = ""
        If Not paisesSIGO.Contains(siglaPais) Then
            sigla = NACIO_OUTRA
            outro = pais.Nacionalidade
        End If
        Return Tuple.Create(sigla, outro)
    End Function
    ''' <summary>
    ''' Returns "" for Date.MinValue and for any year up to 1900. Other dates are formatted with the
    ''' invariant culture, so the separator is always "/". For example, 5 March 2008 gives
    ''' "2008/03/05".
    ''' </summary>
    Private Shared Function FormatDate(ByVal data As Date) As String
        If data <> Date.MinValue AndAlso data.Year > 1900 Then
            Return data.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture)
        Else
            Return String.Empty
        End If
    End Function
    ''' <summary>
    ''' ExportToDatatable fills the cells by name, but the column order here is the order of the
    ''' exported sheet. For example, Cp4 and Cp3 come before Endereço even though they are filled
    ''' after it. Column names must match exactly between the two methods.
    ''' </summary>
    Private Shared Function GetFinalDatatable() As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("Tipo Linha")
        dt.Columns.Add("Nome")
        ' Dates are stored as the strings from FormatDate, not as Date values.
        dt.Columns.Add("Data Nascimento", GetType(String))
        dt.Columns.Add("Sexo")
        dt.Columns.Add("Tipo Doc Identificação")
        dt.Columns.Add("Sub Tipo Doc Identificação")
        dt.Columns.Add("Número Doc Identificacão")
        dt.Columns.Add("check Digit Cartão Cidadão")
        dt.Columns.Add("Data Validade Doc Identificação", GetType(String))
        dt.Columns.Add("Doc Identificação Emitido Por")
        dt.Columns.Add("Doc Data Emissão")
        dt.Columns.Add("BI Militar Vitalício")
        dt.Columns.Add("Nif")
        dt.Columns.Add("Niss")
        dt.Columns.Add("Código País Nacionalidade")
        dt.Columns.Add("Outro País Nacionalidade")
        dt.Columns.Add("Código País Origem")
        dt.Columns.Add("Código Distrito Naturalidade")
        dt.Columns.Add("Código Concelho Naturalidade")
        dt.Columns.Add("Outro País Origem")
        dt.Columns.Add("Outra Naturalidade")
        dt.Columns.Add("Telefone")
        dt.Columns.Add("Telefone 2")
        dt.Columns.Add("email")
        dt.Columns.Add("Número SIGO Encarregado Educação")
        dt.Columns.Add("Habilitações Literárias EE")
        dt.Columns.Add("Morada-Cp4")
        dt.Columns.Add("Morada-Cp3")
        dt.Columns.Add("Morada-Endereço")
        dt.Columns.Add("Morada-Localidade")
        Return dt
    End Function
    ''' <summary>
    ''' Maps ids of the guardian's education level to SIGO labels. Ids 0, 6, 12 and 13 map to "" on
    ''' purpose. Ids with no entry, such as 4 or 11, also give "" through the Try default in
    ''' ExportToDatatable.
    ''' </summary>
    Private Shared Function GetHabilitacoesSIGO() As Dictionary(Of Integer, String)
        Dim hash As New Dictionary(Of Integer, String)
        hash(0) = ""
        hash(1) = "Ensino Básico"
        hash(2) = "Ensino Básico"
        hash(3) = "Ensino Básico"
        hash(5) = "Ensino Secundário"
        hash(6) = ""
        hash(7) = "Bacharelato"
        hash(8) = "Licenciatura"
        hash(9) = "Mestrado"
        hash(10) = "Doutoramento"
        hash(12) = ""
        hash(13) = ""
        Return hash
    End Function
    ''' <summary>
    ''' Maps document type ids to SIGO document codes. Type 5 is the type whose number is split into
    ''' check digits by GetDocIdentAndDigitsCC.
    ''' </summary>
    Private Shared Function GetTipoDocumentoSIGO() As Dictionary(Of Integer, String)
        Dim hash As New Dictionary(Of Integer, String)
        hash(1) = "C"
        hash(2) = "C"
        hash(3) = "P"
        hash(4) = "A"
        hash(5) = "C"
        hash(9) = "C"
        hash(0) = "C"

        Return hash
    End Function
    ''' <summary>
    ''' Includes NACIO_OUTRA, so a code that has already become "XX" still counts as valid. Also
    ''' includes "CS", the code that GetNacioEOutro uses for "RS" and "ME".
    ''' </summary>
    Private Shared Function GetNacionalidadesSIGO() As HashSet(Of String)
        'http://sigo.min-edu.pt/sigoapoio/documentos/tabelas/tabela_paises.htm
        Dim listaPaises As String() = {"PT", "AD", "AF", "AL", "AM", "AO", "AR", "AT", "AU", "AZ", "BA", "BD", "BE", "BF", "BG", "BJ", "BO", "BR", "BY", "CA", "CF", "CG", "CH", "CI", "CL", "CM", "CN", "CO", "CR", "CS", "CU", "CV", "CY", "CZ", "DE", "DK", "DO", "DZ", "EC", "EE", "EG", "ES", "ET", "FI", "FR", "GA", "GB", "GE", "GH", "GM", "GN", "GQ", "GR", "GT", "GW", "HN", "HR", "HU", "ID", "IE", "IL", "IN", "IQ", "IR", "IS", "IT", "JM", "JO", "JP", "KE", "KH", "KP", "KR", "LA", "LB", "LK", "LR", "LS", "LT", "LU", "LV", "LY", "MA", "MD", "ML", "MN", "MO", "MR", "MT", "MW", "MX", "MY", "MZ", "NG", "NI", "NL", "NO", "NP", "NZ", "PA", "PE", "PH", "PK", "PL", "PY", "RO", "RU", "RW", "SA", "SD", "SE", "SI", "SK", "SL", "SN", "SO", "ST", "SV", "SY", "SZ", "TG", "TH", "TL", "TN", "TR", "TW", "TZ", "UA", "US", "UY", "VE", "VN", NACIO_OUTRA, "ZA", "ZM", "ZW"}
        Return New HashSet(Of String)(listaPaises)
    End Function
    ''' <summary>
    ''' Returns Nothing, not an empty table, when no query applies. ExportToDatatable checks for
    ''' both cases.
    ''' </summary>
    Private Shared Function GetAlunos(ByVal anoletivo As Integer, apenasSemNumSigo As Boolean, ByVal idsAnos As List(Of Integer), ByVal FKEscola As Integer) As DataTable
        Dim q As String = GetQueries(anoletivo, apenasSemNumSigo, idsAnos, FKEscola)
        If String.IsNullOrWhiteSpace(q) Then Return Nothing
        Return SQL.Q(bd:=BdItem.Galmelio, sql:=q)
    End Function
    ''' <summary>
    ''' Each branch needs its subsystem to be active and its id to be in idsAnos. The regular query
    ''' receives only the positive ids. All subqueries must return the same columns in the same
    ''' order, because they are combined with UNION, and the trailing "Order by Ordem" sorts the
    ''' combined result.
    ''' </summary>
    Private Shared Function GetQueries(ByVal anoletivo As Integer, apenasSemNumSigo As Boolean, ByVal idsAnos As List(Of Integer), ByVal FKEscola As Integer) As String
        Dim queries As New List(Of String)
        ' Regular
        If SubSistema.TemRegular AndAlso idsAnos.Any(Function(x) x > 0) Then queries.Add(GetQueryAlunosRegular(anoletivo, apenasSemNumSigo, idsAnos.FindAll(Function(x) x > 0), FKEscola))
        ' Profissional
        If SubSistema.TemProfissional AndAlso idsAnos.Any(Function(x) x = ID_ANO_PROFISSIONAL) Then queries.Add(GetQueryAlunosProfissionalRecorrente(bd:=BdItem.Profissional, anoletivo, apenasSemNumSigo, True, FKEscola))
        ' Recorrente
        If SubSistema.TemRecorrente AndAlso idsAnos.Any(Function(x) x = ID_ANO_RECORRENTE) Then queries.Add(GetQueryAlunosProfissionalRecorrente(bd:=BdItem.Recorrente, anoletivo, apenasSemNumSigo, False, FKEscola))
        ' EFA
        If SubSistema.TemEfa AndAlso idsAnos.Any(Function(x) x = ID_ANO_EFA) Then queries.Add(GetQueryAlunosEFA(anoletivo, apenasSemNumSigo, FKEscola))

        If queries.Any Then
            Return String.Join(" UNION ", queries) & " Order by Ordem"
        Else
            Return String.Empty
        End If
    End Function
    Private Shared Function GetQueryAlunosRegular(ByVal anoletivo As Integer, apenasSemNumSigo As Boolean, ByVal idsAnos As List(Of Integer), ByVal FKEscola As Integer) As String
        ' Placeholder {0} is the Alunos database name and {1} is the school year. Ordem is the
        ' real year id, so regular rows sort before the pseudo-year rows.
        Dim str As String = "select distinct i.NOME,i.NASCIMENTO, i.SEXO, i.ID_TipoDocIdent, i.OutroDocIdent, i.SubsidioNumero, i.ValidadeDocIdent,i.NFiscal, i.ID_Nacionalidade, i.ID_NaturalidadePais, i.ID_Naturalidade," &
            "i.TELEFONE1, i.Telemovel, i.EMAIL, i.RESIDENCIA, i.ID_Codigo_Postal, isnull(ee.FK_FormacaoProfissional,0) FK_FormacaoProfissional, t.fk_ano as Ordem " &
            "from dbo.I_IdentAluno i join {0}.dbo.M_Matricula m on PK_IdentAluno= FK_Aluno join {0}.dbo.m_turma t on pk_turma = FK_Turma left join dbo.D_EncarregadoEducacao ee on FK_EncarregadoEducacao = PK_EncarregadoEducacao Where AnoLectivo = {1} "
        ' Keeps only students with no SIGO number, whether it is null or empty.
        If apenasSemNumSigo Then str += "and (NumSigo is null or numsigo = '') "
        ' Restricts the query to the selected years. The year list and FKEscola are concatenated
        ' into the SQL text.
        If idsAnos IsNot Nothing AndAlso idsAnos.Any Then str &= $"and t.FK_Ano IN ({String.Join(",", idsAnos)}) "
        If FKEscola <> 0 Then str &= "and (t.FK_Escola = " & FKEscola & ") "
        Return String.Format(str, SQL.GetBdName(BdItem.Alunos), anoletivo)
    End Function
    'share da MSQ77-1-Enviar-ficheiro-SIGO-Profissional
    Private Shared Function GetQueryAlunosProfissionalRecorrente(ByVal bd As BdItem, ByVal anoletivo As Integer, apenasSemNumSigo As Boolean, ByVal isProfissional As Boolean, ByVal FKEscola As Integer) As String
        ' Placeholder {0} is the database of the given subsystem, {1} is the school year and {2}
        ' is the pseudo year id used as Ordem. Unlike the regular query, the guardian here comes
        ' from the subsystem database.
        Dim str As String = "select distinct i.NOME,i.NASCIMENTO, i.SEXO, i.ID_TipoDocIdent, i.OutroDocIdent, i.SubsidioNumero, i.ValidadeDocIdent,i.NFiscal, i.ID_Nacionalidade, i.ID_NaturalidadePais, i.ID_Naturalidade," &
            "i.TELEFONE1, i.Telemovel, i.EMAIL, i.RESIDENCIA, i.ID_Codigo_Postal, isnull(ee.FK_FormacaoProfissional,0) FK_FormacaoProfissional, {2} as Ordem " &
            "from dbo.I_IdentAluno i join {0}.dbo.M_Matricula m on PK_IdentAluno = FK_Aluno join {0}.dbo.M_LinhaMatricula on FK_Matricula = PK_Matricula join {0}.dbo.M_OfertaTurno on PK_OfertaTurno = FK_OfertaTurno join {0}.dbo.M_OfertaCurricular on PK_OfertaCurricular = FK_OfertaCurricular join {0}.dbo.M_Turma T on PK_Turma = FK_Turma " &
            "left join {0}.dbo.D_EncarregadoEducacao ee on m.EncarregadoEducacao = PK_EncarregadoEducacao Where AnoLectivo = {1} "
        If apenasSemNumSigo Then str += "and (NumSigo is null or numsigo = '') "
        ' Only the Profissional query filters by school, using T.FK_EscolaAgrupamento. Recorrente
        ' ignores FKEscola.
        If Not (FKEscola = 0) Then
            If isProfissional Then
                str &= "and (T.FK_EscolaAgrupamento = " & FKEscola & ") "
            Else
                ' Nao há relação de escola== Recorrente, deixar todos os alunos
            End If
        End If
        Return String.Format(str, SQL.GetBdName(bd), anoletivo, If(isProfissional, ID_ANO_PROFISSIONAL, ID_ANO_RECORRENTE))
    End Function
    Private Shared Function GetQueryAlunosEFA(ByVal anoletivo As Integer, apenasSemNumSigo As Boolean, ByVal FKEscola As Integer) As String
        ' EFA has no school year column, so {1} and {2} bound the enrolment date instead. {3} is
        ' the EFA pseudo id, used as Ordem.
        Dim str As String = "select distinct i.NOME,i.NASCIMENTO, i.SEXO, i.ID_TipoDocIdent, i.OutroDocIdent, i.SubsidioNumero, i.ValidadeDocIdent,i.NFiscal, i.ID_Nacionalidade, i.ID_NaturalidadePais, i.ID_Naturalidade," &
            "i.TELEFONE1, i.Telemovel, i.EMAIL, i.RESIDENCIA, i.ID_Codigo_Postal, isnull(ee.FK_FormacaoProfissional,0) FK_FormacaoProfissional,{3} as Ordem " &
            "from dbo.I_IdentAluno i join {0}.dbo.EFA_Matricula m on PK_IdentAluno= IdAluno join {0}.dbo.EFA_turma t on m.IdTurma = t.Id " &
            "left join dbo.D_EncarregadoEducacao ee on IdEncarregadoEduc = PK_EncarregadoEducacao Where m.Data Between '{1}' AND '{2}' "
        If apenasSemNumSigo Then str += "and (NumSigo is null or numsigo = '') "
        If FKEscola <> 0 Then str &= "and (t.IdEscola = " & FKEscola & ") "

        ' The window runs from 1 September of anoletivo to 31 July of the next year. For example,
        ' 2023 covers 2023-09-01 to 2024-07-31.
        Dim dataStart As Date = New Date(anoletivo, 9, 1)
        Dim dataEnd As Date = New Date(anoletivo + 1, 7, 31)

        Return String.Format(str, SQL.GetBdName(BdItem.ProfCursos), dataStart.ToSqlDate, dataEnd.ToSqlDate, ID_ANO_EFA)
    End Function

    Private Shared Function GetAnosRegular(ByVal anoletivo As Integer, FKEscola As Integer) As List(Of Tuple(Of Integer, String))
        ' The school year is passed as a SQL parameter. Only the database name is formatted into
        ' the query text.
        Dim queryRegular As String = "select distinct t.fk_ano IdAno, a.NomeAbreviadoParaTurma Nome, t.FK_Escola from {0}.dbo.m_turma t  join {0}.dbo.M_Matricula m on t.PK_Turma = m.FK_Turma  join D_NomeAnoEscolar a on a.PK_NomeAnoEscolar = t.fk_ano Where AnoLectivo = @anoletivo "
        Dim dt As DataTable = SQL.Q(BdItem.Galmelio, String.Format(queryRegular, SQL.GetBdName(BdItem.Alunos)), SQL.Parameter("anoletivo", anoletivo))
        Dim anos As New List(Of Tuple(Of Integer, String))
        For Each dr As DataRow In dt.Rows
            Dim idAno As Integer = dr.Try("IdAno", 0)
            ' Rows with no year id are skipped, and so are rows from other schools when FKEscola
            ' is not 0.
            If idAno = 0 Then Continue For
            If FKEscola <> 0 AndAlso dr.Try("FK_Escola", 0) <> FKEscola Then Continue For
            ' The query is distinct per school, so the same year can come back several times. Only
            ' its first name is kept.
            If anos.Any(Function(x) x.Item1 = idAno) Then Continue For
            anos.Add(Tuple.Create(Of Integer, String)(idAno, dr.Try("Nome")))
        Next
        Return anos
    End Function
    ''' <summary>
    ''' Returns at most one entry, the Profissional pseudo year, as soon as a turma row matches the
    ''' school. When FKEscola is 0, any turma row matches. No turmas in that year gives an empty
    ''' list.
    ''' </summary>
    Private Shared Function GetAnosProfissional(ByVal anoletivo As Integer, FKEscola As Integer) As List(Of Tuple(Of Integer, String))
        Dim queryProfissional As String = "select distinct t.fk_ano IdAno, t.FK_EscolaAgrupamento from dbo.m_turma t Where AnoLectivo = @anoletivo "
        Dim dt As DataTable = SQL.Q(BdItem.Profissional, queryProfissional, SQL.Parameter("anoletivo", anoletivo))
        Dim anos As New List(Of Tuple(Of Integer, String))
        For Each dr As DataRow In dt.Rows
            If FKEscola <> 0 AndAlso dr.Try("FK_EscolaAgrupamento", 0) <> FKEscola Then Continue For
            ' Temos Profissional nesta escola, adicionar ano:
            anos.Add(Tuple.Create(Of Integer, String)(ID_ANO_PROFISSIONAL, "Profissional"))
            Exit For
        Next
        Return anos
    End Function
    ''' <summary>
    ''' Runs no query. With FKEscola set to 0 the Recorrente entry is always returned. Otherwise it
    ''' is returned only when that school's CodigoEscola equals the one on the Recorrente Escola
    ''' with id 1.
    ''' </summary>
    Private Shared Function GetAnosRecorrente(ByVal anoletivo As Integer, FKEscola As Integer) As List(Of Tuple(Of Integer, String))
        Dim anos As New List(Of Tuple(Of Integer, String))

        If Not (FKEscola = 0) Then
            Dim escolaRecorrente = New InovarRecorrenteDAL.DAL.Escola(1)
            Dim escola As EscolasAgrupamento = New EscolasAgrupamento(FKEscola)
            If escola.CodigoEscola = escolaRecorrente.CodigoEscola Then
                anos.Add(Tuple.Create(Of Integer, String)(ID_ANO_RECORRENTE, "Recorrente"))
            End If
        Else
            anos.Add(Tuple.Create(Of Integer, String)(ID_ANO_RECORRENTE, "Recorrente"))
        End If

        Return anos
    End Function
    ''' <summary>
    ''' Looks at the schools of all EFA turmas, with no filter by year. It adds the single EFA
    ''' pseudo year once a school matches, or as soon as any row exists when FKEscola is 0.
    ''' </summary>
    Private Shared Function GetAnosEfa(FKEscola As Integer) As List(Of Tuple(Of Integer, String))
        Dim queryEfa As String = "select distinct t.IdEscola from dbo.efa_turma t "
        Dim dt As DataTable = SQL.Q(BdItem.ProfCursos, queryEfa)
        Dim anos As New List(Of Tuple(Of Integer, String))
        For Each dr As DataRow In dt.Rows
            If FKEscola <> 0 AndAlso dr.Try("IdEscola", 0) <> FKEscola Then Continue For
            ' Temos EFA nesta escola, adicionar ano:
            anos.Add(Tuple.Create(Of Integer, String)(ID_ANO_EFA, "EFA"))
            Exit For
        Next
        Return anos
    End Function

End Class
