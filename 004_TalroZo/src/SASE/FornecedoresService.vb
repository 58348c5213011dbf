' Finds, builds and creates supplier (Fornecedor) records, many of them tied to students
' (IdentAluno), using SubSonic queries against the identification, SASE and postal-code databases
' plus a few hand-built SQL strings. A student's supplier is found by NIF or by name, and when
' none exists one is created through GLOBAL_.FornecedoresService.SaveFornecedor.
' GetAlunosParaAssociarFornecedor proposes unregistered students from candidaturas and sinistros,
' and AssociaAlunosComoFornecedor saves that proposal list and links each saved supplier to a base
' product. Other methods read supplier details into DTOFornecedor, test product-sector links,
' check expiry dates and push a student's NIF change to the suppliers linked to that student.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports InovarDal
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports InovarDal.DALSASE
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports Rows = MilaLia.Core.Extensions.Data.DataRows
Imports SubSonic
Imports TalroZo.DALDTOs
Imports SubSonic.Sugar

Namespace SASE
''' <summary>
''' Has no fields, so instances share no state and every method sets up its own queries and helper
''' services.
''' </summary>
Public Class FornecedoresService

    ''' <summary>
    ''' Loads the supplier through the active-record constructor by primary key and returns its
    ''' Email property as stored.
    ''' </summary>
    Public Function GetEmailFornecedor(ByVal PK As Integer) As String
        Dim myfornecedor As New Fornecedor(PK)

        Return myfornecedor.Email
    End Function

    ''' <summary>
    ''' ExecuteScalar reads the first column of the first matching row, so if several suppliers
    ''' share a NIF the one returned depends on row order; callers read 0 as no match.
    ''' </summary>
    Private Function GetIDFornecedorByNIF(ByVal nif As String) As Integer

        Return DALIDENT.DB.Select(Fornecedor.Columns.Pk_Fornecedor).From(Fornecedor.Schema).Where(Fornecedor.Columns.Nif).IsEqualTo(nif).ExecuteScalar(Of Integer)
    End Function

    ''' <summary>
    ''' Exact name match with the same first-row behaviour as the NIF lookup; used only when the
    ''' student has no NIF.
    ''' </summary>
    Private Function GetIDFornecedorNameByName(ByVal name As String) As Integer

        Return DALIDENT.DB.Select(Fornecedor.Columns.Pk_Fornecedor).From(Fornecedor.Schema).Where(Fornecedor.Columns.Nome).IsEqualTo(name).ExecuteScalar(Of Integer)
    End Function

    ''' <summary>
    ''' A nonzero student NFiscal selects the NIF lookup, otherwise the student's name is matched.
    ''' If neither finds a supplier, an active type "A" supplier is built from the student's data
    ''' and saved, and the new PK is returned.
    ''' </summary>
    Public Function GetIDFornecedorAluno(ByVal idAluno As Integer, ByVal IdEscola As Integer, ByVal UTilizadorLOG As String, usaContabilidade As Boolean) As Integer
        Dim myaluno As New IdentAluno(idAluno)
        ' The postal code is fetched up front but is only used when a new supplier has to be
        ' created.
        Dim codigo As CodigoPostal = GetCodigoPostalAluno(myaluno.Id_Codigo_Postal)
        Dim resultfornecedor As Integer
        If myaluno.NFiscal <> 0 Then
            resultfornecedor = GetIDFornecedorByNIF(myaluno.NFiscal)
        Else
            resultfornecedor = GetIDFornecedorNameByName(myaluno.Nome)
        End If

        If resultfornecedor = 0 Then
            Dim rs As New TalroZo.GLOBAL_.FornecedoresService()
            ' In the constructor order used by GetDadosFornecedor, the eighth and ninth slots get
            ' the Codigo and CP3 columns as they do there, and the Localidade slot gets both
            ' joined as "Codigo - CP3". Pk_IdentAluno fills the Fk_Aluno slot, which lets
            ' UpdateNIFFornecedorAluno find this supplier later.
            Dim dtofornec As New DALDTOs.DTOFornecedor(0, "A", True, myaluno.Nome, myaluno.NFiscal, myaluno.Residencia, myaluno.Id_Codigo_Postal, codigo.CP4, codigo.CP3, codigo.CP4 + " - " + codigo.CP3, myaluno.Nib, myaluno.Telemovel, myaluno.TELEFONE1, myaluno.Fax, myaluno.Email, "", "", "", "", "", "", myaluno.Pk_IdentAluno, "")
            Return rs.SaveFornecedor(dtofornec, IdEscola, UTilizadorLOG, usaContabilidade).PK_Fornecedor
        End If
        Return resultfornecedor
    End Function

    ''' <summary>
    ''' Holder for the two postal-code parts; CP4 is filled from the Codigo column, not from a
    ''' column named CP4.
    ''' </summary>
    Private Class CodigoPostal
        Public Property CP3 As String
        Public Property CP4 As String
        Public Sub New(ByVal valorCP3 As String, ByVal valorCP4 As String)
            Me.CP3 = valorCP3
            Me.CP4 = valorCP4
        End Sub
    End Class

    ''' <summary>
    ''' With a matching row, each part falls back to "0" when its column can't be read. With no row
    ''' both parts are "", so GetIDFornecedorAluno then stores " - " as the joined text.
    ''' </summary>
    Private Function GetCodigoPostalAluno(ByVal idcodigopostal As Integer) As CodigoPostal
        Dim ds As DataTable = DALMISI.DB.Select(T_Codigos_Postai.Columns.Codigo, T_Codigos_Postai.Columns.CP3, T_Codigos_Postai.Columns.Id).
            From(T_Codigos_Postai.Schema).
            Where(T_Codigos_Postai.Columns.Id).IsEqualTo(idcodigopostal).
            ExecuteDataSet().Tables(0)



        UnNullify(ds)

        Dim cp As CodigoPostal

        If ds.Rows.Count > 0 Then

            cp = New CodigoPostal(Rows.Try(ds.Rows(0), T_Codigos_Postai.Columns.CP3, "0"), Rows.Try(ds.Rows(0), T_Codigos_Postai.Columns.Codigo, "0"))
        Else

            cp = New CodigoPostal("", "")

        End If
        Return cp
    End Function


    ''' <summary>
    ''' A nonzero IDFornecedor takes precedence, and only when it is 0 is the NIF used. The loop
    ''' rebuilds the DTO for every row, so when several suppliers share a NIF the last one in Nome
    ''' order is returned. With no rows, a blank active DTO with PK 0 is returned.
    ''' </summary>
    Public Function GetDadosFornecedor(IDFornecedor As Integer, NIF As Integer) As DTOFornecedor

        Dim ds As New Data.DataSet
        Dim myfornecedorDTO As DTOFornecedor = Nothing
        If IDFornecedor <> 0 Then
            ds = DALIDENT.DB.Select().
                From(Fornecedor.Schema).
                Where(Fornecedor.Columns.Pk_Fornecedor).
                IsEqualTo(IDFornecedor).
                OrderAsc(Fornecedor.Columns.Nome).ExecuteDataSet()
        Else
            ds = DALIDENT.DB.Select().
                From(Fornecedor.Schema).
                Where(Fornecedor.Columns.Nif).
                IsEqualTo(NIF).
                OrderAsc(Fornecedor.Columns.Nome).ExecuteDataSet()
        End If

        For Each dr As DataRow In ds.Tables(0).Rows
            Dim CP3 As String = ""
            Dim CP4 As String = ""
            Dim Localidade As String = ""
            Dim FKAluno As Integer = 0
            Dim ValSS As String = Rows.Try(Of String)(dr, Fornecedor.Columns.ValidadeSS, "")
            Dim ValFinancas As String = Rows.Try(Of String)(dr, Fornecedor.Columns.ValidadeFinancas, "")

            ' Each row loads its postal code separately. When the foreign key finds no record
            ' (IsNew), CP3, CP4 and Localidade stay empty.
            Dim fkcp As Integer = Rows.Try(dr, Fornecedor.Columns.Fk_CodigoPostal, 0)
            Dim mycp As New T_Codigos_Postai(fkcp)
            If Not mycp.IsNew Then
                CP3 = mycp.Codigo
                CP4 = mycp.CP3
                Localidade = mycp.Localidade
            End If

            Dim CodForn As String = Rows.Try(Of String)(dr, Fornecedor.Columns.CodigoFornecedor, "")

            ' The argument order here defines the DTO slots that the other constructor calls in
            ' this class fill positionally.
            myfornecedorDTO = (New DTOFornecedor(
                Rows.Try(dr, Fornecedor.Columns.Pk_Fornecedor, 0),
                Rows.Try(Of String)(dr, Fornecedor.Columns.TipoFornecedor, ""),
                Rows.Try(Of Boolean)(dr, Fornecedor.Columns.Activo, False),
                Rows.Try(Of String)(dr, Fornecedor.Columns.Nome, ""),
                Rows.Try(Of String)(dr, Fornecedor.Columns.Nif, ""),
                Rows.Try(Of String)(dr, Fornecedor.Columns.Morada, ""),
                Rows.Try(dr, Fornecedor.Columns.Fk_CodigoPostal, 0),
                CP3,
                CP4,
                Localidade,
                Rows.Try(Of String)(dr, Fornecedor.Columns.Nib, ""),
                Rows.Try(Of String)(dr, Fornecedor.Columns.Telemovel, ""),
                Rows.Try(Of String)(dr, Fornecedor.Columns.Telefone, ""),
                Rows.Try(Of String)(dr, Fornecedor.Columns.Fax, ""),
                Rows.Try(Of String)(dr, Fornecedor.Columns.Email, ""),
                ValSS,
                ValFinancas,
                Rows.Try(Of String)(dr, Fornecedor.Columns.Observacoes, ""),
                Rows.Try(Of String)(dr, Fornecedor.Columns.Niss, ""),
                Rows.Try(Of String)(dr, Fornecedor.Columns.Iban, ""),
                Rows.Try(Of String)(dr, Fornecedor.Columns.Swift_Bic, ""),
                Rows.Try(dr, Fornecedor.Columns.Fk_Aluno, 0),
                CodForn
                ))
        Next

        If myfornecedorDTO Is Nothing Then
            myfornecedorDTO = New DTOFornecedor(0, "", True, "", "", "", 0, "", "", "", "", "", "", "", "", "", "", "", "", "", "", 0, "")
        End If
        Return myfornecedorDTO
    End Function

    ''' <summary>
    ''' Returns a map from supplier PK to a two-item list holding the NIF at index 0 and the name at
    ''' index 1. The PK list is concatenated into the IN clause by UtilService.BuildIN, and
    ''' Dictionary.Add throws if a PK comes back twice.
    ''' </summary>
    Public Function GetDadosIdentificacaoFornecedor_NIF_Nome(ByVal LPKFornecedores As List(Of Integer)) As Dictionary(Of Integer, List(Of String))

        Dim dic As New Dictionary(Of Integer, List(Of String))()

        Dim sSQL As String = "SELECT " & Fornecedor.Pk_FornecedorColumn.QualifiedName & ", " & Fornecedor.NifColumn.QualifiedName & ", " & Fornecedor.NomeColumn.QualifiedName & " "


        sSQL &= "FROM " & DALIDENT.Tables.Fornecedor & " "
        sSQL &= "WHERE (" & Fornecedor.Pk_FornecedorColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(LPKFornecedores, "") & ")"

        Dim dt As Data.DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, sSQL, SQL.EmptyParam)

        For Each dr As DataRow In dt.Rows

            ' A fresh list is made for each row so that entries don't share one list instance.
            Dim dados As List(Of String) = {"", ""}.ToList()
            Dim PK As Integer = Rows.Try(dr, "Pk_Fornecedor", 0)
            dados(0) = Rows.Try(dr, "Nif", "")
            dados(1) = Rows.Try(dr, "Nome", "")
            dic.Add(PK, dados)
        Next

        Return dic

    End Function

    ''' <summary>
    ''' Sector 23 is the sector passed when AssociaAlunosComoFornecedor creates the "Seguro Escolar"
    ''' base product. True when any product configuration in that sector is linked to the supplier.
    ''' </summary>
    Public Function CheckFornecedorTemProdutoSeguro(idfornecedor As Integer) As Boolean
        Dim ds As Data.DataTable = DALSASE.DB.Select(ProdutoFornecedor.Columns.Fk_Fornecedor). _
                                    From(ProdutoFornecedor.Schema).
                                    InnerJoin(ProdutoConfiguracao.Pk_ProdutoConfiguracaoColumn, ProdutoFornecedor.Fk_ProdutoConfiguracaoColumn).
                                    Where(ProdutoConfiguracao.Columns.Fk_Sector).IsEqualTo(23).
                                    And(ProdutoFornecedor.Columns.Fk_Fornecedor).IsEqualTo(idfornecedor).
                                    ExecuteDataSet.Tables(0)
        Return ds.Rows.Count > 0
    End Function

    ''' <summary>
    ''' Same test as CheckFornecedorTemProdutoSeguro, but it selects TOP 1 of the link PK, so at
    ''' most one row is transferred.
    ''' </summary>
    Public Function CheckFornecedorTemProdutoSeguroNovo(idforn As Integer) As Boolean
        Dim ds As Data.DataTable = DALSASE.DB.Select("TOP 1 " & ProdutoFornecedor.Columns.Pk_ProdutoFornecedor). _
                                    From(ProdutoFornecedor.Schema).
                                    InnerJoin(ProdutoConfiguracao.Pk_ProdutoConfiguracaoColumn, ProdutoFornecedor.Fk_ProdutoConfiguracaoColumn).
                                    Where(ProdutoFornecedor.Columns.Fk_Fornecedor).IsEqualTo(idforn).
                                    And(ProdutoConfiguracao.Columns.Fk_Sector).IsEqualTo(23).
                                    ExecuteDataSet.Tables(0)
        Return ds.Rows.Count > 0
    End Function

    ''' <summary>
    ''' Sector 1 is the sector passed when the "Auxílios Económicos" base product is created; this
    ''' is otherwise the same test as the sector-23 check.
    ''' </summary>
    Public Function CheckFornecedorTemProdutoAuxiliosEconomicos(idfornecedor As Integer) As Boolean
        Dim ds As Data.DataTable = DALSASE.DB.Select(ProdutoFornecedor.Columns.Fk_Fornecedor).
                                    From(ProdutoFornecedor.Schema).
                                    InnerJoin(ProdutoConfiguracao.Pk_ProdutoConfiguracaoColumn, ProdutoFornecedor.Fk_ProdutoConfiguracaoColumn).
                                    Where(ProdutoConfiguracao.Columns.Fk_Sector).IsEqualTo(1).
                                    And(ProdutoFornecedor.Columns.Fk_Fornecedor).IsEqualTo(idfornecedor).
                                    ExecuteDataSet.Tables(0)
        Return ds.Rows.Count > 0
    End Function

    ''' <summary>
    ''' Works in two passes over one school and school year, first over Candidatura rows and then
    ''' over Sinistro rows for students not yet proposed. A student is skipped when missing from
    ''' IdentAluno, when a supplier with the same name exists, or when a supplier has the same NIF
    ''' (ignoring "" and "0"). DTO slots are reused for display: NumeroProcesso, school-year name,
    ''' class, escalão and SubsidioNumero take the CP3, CP4, Localidade, Observacoes and Niss
    ''' positions.
    ''' </summary>
    Public Function GetAlunosParaAssociarFornecedor(IDEscola As Integer, AnoLetivo As Integer) As List(Of DTOFornecedor)

        Dim LFornecedores As New List(Of DTOFornecedor)

        Dim util As New GLOBAL_.UtilService()
        Dim LPKAlunos As New List(Of Integer)
        ' School-year names are loaded once and cached in dictAnosEscolares as they are looked up,
        ' so each year is searched in the list at most once.
        Dim LNomesAnoEscolares As List(Of NomeAnoEscolar) = New NomeAnoEscolarCollection().Load().GetList()
        Dim dictAnosEscolares As New Dictionary(Of Integer, String)
        '1. DADOS IDENTIFICAÇÃO DOS FORNECEDORES
        Dim DSForn As DataSet = DALIDENT.DB.Select.From(Fornecedor.Schema).OrderAsc(Fornecedor.Columns.Nome).ExecuteDataSet()

        '2. LISTA DOS ALUNOS DO SEGURO ESCOLAR
        Dim ds As DataSet = DALSASE.DB.Select().From(Candidatura.Schema).
                        Where(Candidatura.Columns.Fk_Escola).IsEqualTo(IDEscola).
                        And(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLetivo).
                        ExecuteDataSet()


        ' Distinct student keys allow a single IN query for all students, and DAlunos gives lookup
        ' by PK afterwards.
        Dim LFKAlunos As List(Of Integer) = ds.Tables(0).Distinct(Of Integer)("Fk_Aluno")

        Dim clAlunos As IdentAlunoCollection = DALIDENT.DB.Select.From(IdentAluno.Schema).
            Where(IdentAluno.Columns.Pk_IdentAluno).In(LFKAlunos).
            ExecuteAsCollection(Of IdentAlunoCollection)

        Dim DAlunos As Dictionary(Of Integer, IdentAluno) = clAlunos.ToDictionary(Of IdentAluno)("Pk_IdentAluno")


        Dim esc As EscaloCollection = New EscaloCollection().Load
        Dim dicesc As Dictionary(Of Integer, Escalo) = esc.ToDictionary(Of Escalo)("Pk_Escalao")

        For Each drseg As DataRow In ds.Tables(0).Rows

            With New With {.IDAluno = 0}

                Dim IDAluno As Integer = Rows.Try(drseg, "FK_Aluno", 0)
                '1.
                'SE NÃO EXISTIR PASSAR À FRENTE
                If Not DAlunos.ContainsKey(IDAluno) Then
                    Continue For
                End If

                Dim aluno As IdentAluno = DAlunos(IDAluno)

                Dim NIF As String = ""
                Dim NOme As String = aluno.Nome
                Dim Ano As Integer = 0
                Dim NomeAno As String = ""
                Dim Turma As String = ""

                Ano = util.TryGetValue(Of Integer)(drseg.Item("FK_Ano"), 0)
                Turma = util.TryGetValue(Of String)(drseg.Item("NomeTurma"), "")
                If aluno.NFiscalHasValue Then NIF = aluno.NFiscal
                ' Apostrophes are removed so the filter expression still parses, which means a
                ' name containing one is compared without it.
                Dim query As String = "Nome = '" & Replace(NOme, "'", "") & "'"
                Dim drs() As DataRow = DSForn.Tables(0).Select(query)

                If drs.Count <> 0 Then Continue For


                Dim queryNIF As String = "NIF = '" & NIF & "'"
                Dim drsNIF() As DataRow = DSForn.Tables(0).Select(queryNIF)

                ' A NIF of "" or "0" never blocks a student. For example, NIF "0" with an existing
                ' supplier whose NIF is "0" is still proposed, provided the name didn't match.
                If NIF <> "" And NIF <> "0" And drsNIF.Count <> 0 Then Continue For

                If dictAnosEscolares.ContainsKey(Ano) Then
                    NomeAno = dictAnosEscolares(Ano)
                Else
                    Dim ane As NomeAnoEscolar = LNomesAnoEscolares.Find(Function(V) V.Pk_NomeAnoEscolar = Ano)
                    If ane IsNot Nothing Then
                        dictAnosEscolares.Add(Ano, ane.NomeAbreviadoParaTurma)
                        NomeAno = ane.NomeAbreviadoParaTurma
                    End If
                End If

                ' Stays "<S/D>" unless FK_Escalao maps to a loaded, non-new Escalo.
                Dim escaloa As String = "<S/D>"
                If dicesc.ContainsKey(CInt(drseg.Item("FK_Escalao"))) Then
                    Dim esca As Escalo = dicesc(CInt(drseg.Item("FK_Escalao")))
                    If Not esca.IsNew Then escaloa = esca.Abreviatura
                End If

                ' Recording the student here lets the second pass exclude them both in SQL and in
                ' the loop.
                LPKAlunos.Add(IDAluno)
                LFornecedores.Add(New DTOFornecedor(0, "A", True, NOme, NIF, aluno.Residencia, aluno.Id_Codigo_Postal, aluno.NumeroProcesso, NomeAno, Turma, aluno.Nib, aluno.Telemovel, aluno.TELEFONE1, aluno.Fax, aluno.Email, "", "", escaloa, aluno.SubsidioNumero, aluno.Iban, aluno.Swift_Bic, IDAluno, ""))
            End With

        Next


        '3. LISTA DE CLASSES
        If LPKAlunos.Count = 0 Then LPKAlunos.Add(0)

        ' LPKAlunos always has at least one entry here, because 0 is added when it is empty before
        ' it feeds the NOT IN list.
        Dim sSQL As String = "SELECT distinct " & Sinistro.Fk_AlunoColumn.QualifiedName & ", " & Sinistro.AnoColumn.QualifiedName & "," & Sinistro.TurmaColumn.QualifiedName & " "

        sSQL &= "FROM " & DALSASE.Tables.Sinistro & " "
        sSQL &= "WHERE (" & Sinistro.Fk_EscolaColumn.QualifiedName & " = @IDEscola)"
        sSQL &= " AND (" & Sinistro.Fk_AlunoColumn.QualifiedName & " NOT IN " & GLOBAL_.UtilService.BuildIN(LPKAlunos, "") & ") "
        sSQL &= "AND (" & Sinistro.AnoLectivoColumn.QualifiedName & " = @AnoLetivo) "

        ' School and year go in as parameters, while the excluded student keys are concatenated
        ' into the text.
        Dim dt As Data.DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sinistros, sSQL, SQL.Parameter(Of Integer)("IDEscola", IDEscola), SQL.Parameter(Of Integer)("AnoLetivo", AnoLetivo))

        LFKAlunos = dt.Distinct(Of Integer)("Fk_Aluno")

        clAlunos = DALIDENT.DB.Select.From(IdentAluno.Schema).
                          Where(IdentAluno.Columns.Pk_IdentAluno).In(LFKAlunos).
                          ExecuteAsCollection(Of IdentAlunoCollection)

        DAlunos = clAlunos.ToDictionary(Of IdentAluno)("Pk_IdentAluno")

        For Each drsin As DataRow In dt.Rows

            Dim IDAluno As Integer = Rows.Try(drsin, "FK_Aluno", 0)

            If Not DAlunos.ContainsKey(IDAluno) Then
                Continue For
            End If

            ' DISTINCT covers student, year and class together, so a student can appear on several
            ' rows; only the first row is used.
            If LPKAlunos.Contains(IDAluno) Then Continue For
            LPKAlunos.Add(IDAluno)

            Dim aluno As IdentAluno = DAlunos(IDAluno)

            Dim NIF As String = ""
            Dim NOme As String = aluno.Nome
            Dim Ano As String = Rows.Try(drsin, "Ano", "")
            Dim Turma As String = Rows.Try(drsin, "Turma", "")

            If aluno.NFiscalHasValue Then NIF = aluno.NFiscal
            Dim query As String = "Nome = '" & Replace(NOme, "'", "") & "'"
            Dim drs() As DataRow = DSForn.Tables(0).Select(query)

            If drs.Count <> 0 Then Continue For

            Dim queryNIF As String = "NIF = '" & NIF & "'"
            Dim drsNIF() As DataRow = DSForn.Tables(0).Select(queryNIF)

            If NIF <> "" And NIF <> "0" And drsNIF.Count <> 0 Then Continue For

            ' "(SE)" in the Observacoes slot marks the entry for AssociaAlunosComoFornecedor,
            ' which links it to the "Seguro Escolar" base product.
            Dim escalao As String = "(SE)"


            ' Here Ano and Turma come from the Sinistro row as text, not through the school-year
            ' lookup used in the first pass.
            LFornecedores.Add(New DTOFornecedor(0, "A", True, NOme, NIF, aluno.Residencia, aluno.Id_Codigo_Postal, aluno.NumeroProcesso, Ano, Turma, aluno.Nib, aluno.Telemovel, aluno.TELEFONE1, aluno.Fax, aluno.Email, "", "", escalao, aluno.SubsidioNumero, aluno.Iban, aluno.Swift_Bic, IDAluno, ""))
        Next

        Return LFornecedores
    End Function

    ''' <summary>
    ''' Both base products are looked up by name and created when missing (sector 1 or 23) before
    ''' the loop, so their PKs are known for every link. Each DTO is then saved as a supplier and
    ''' linked to one of them according to the "(SE)" marker.
    ''' </summary>
    Public Sub AssociaAlunosComoFornecedor(ByVal LDTO As List(Of DTOFornecedor), ByVal IDEscola As Integer, ByVal UtilizadorLOG As String, usaContabilidade As Boolean)

        Dim rs As New TalroZo.GLOBAL_.FornecedoresService()
        Dim rsProd As New ProdutoService()
        Dim idbase As Integer = rsProd.GetPKProduto_ProdutoBase("Auxílios Económicos")
        If idbase = 0 Then idbase = rsProd.CriaProduto_ProdutoBase(Nothing, IDEscola, 1, "Auxílios Económicos", True, UtilizadorLOG)
        Dim idbaseSE As Integer = rsProd.GetPKProduto_ProdutoBase("Seguro Escolar")
        If idbaseSE = 0 Then idbaseSE = rsProd.CriaProduto_ProdutoBase(Nothing, IDEscola, 23, "Seguro Escolar", True, UtilizadorLOG)

        For Each dto In LDTO
            If dto.Observacoes_Fornecedor = "(SE)" Then
                ' Observacoes is cleared before saving in both branches, so neither the marker nor
                ' the escalão text shown in the proposal list is stored on the supplier.
                dto.Observacoes_Fornecedor = ""
                Dim dtofornecedor As DTOFornecedor = rs.SaveFornecedor(dto, IDEscola, UtilizadorLOG, usaContabilidade)
                rsProd.CriaProdutoFornecedor_ProdutoBase(idbaseSE, New DALDTOsSASE.DTOProdutoFornecedor(0, dtofornecedor.PK_Fornecedor, dtofornecedor.Nome_Fornecedor, True), UtilizadorLOG)
            Else
                dto.Observacoes_Fornecedor = ""
                Dim dtofornecedor As DTOFornecedor = rs.SaveFornecedor(dto, IDEscola, UtilizadorLOG, usaContabilidade)
                rsProd.CriaProdutoFornecedor_ProdutoBase(idbase, New DALDTOsSASE.DTOProdutoFornecedor(0, dtofornecedor.PK_Fornecedor, dtofornecedor.Nome_Fornecedor, True), UtilizadorLOG)
            End If

        Next
    End Sub

    ''' <summary>
    ''' WHERE is appended to the SELECT text that SubSonic built. An empty list adds no IN filter,
    ''' so every type "A" supplier PK is returned.
    ''' </summary>
    Public Function DaListaFornecedoresAlunos(lidforn As List(Of Integer)) As List(Of Integer)
        Dim sSQL As String = DALIDENT.DB.Select(Fornecedor.Columns.Pk_Fornecedor).From(Fornecedor.Schema).BuildSqlStatement
        sSQL &= "Where " & Fornecedor.Columns.TipoFornecedor & " = 'A' "
        If lidforn.Count > 0 Then sSQL &= "And " & Fornecedor.Columns.Pk_Fornecedor & " IN " & GLOBAL_.UtilService.BuildIN(lidforn, "")
        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, sSQL, SQL.EmptyParam)
        Return dt.Distinct("Pk_Fornecedor").ToList
    End Function

    ''' <summary>
    ''' Returns "" for PK 0 or an unknown supplier. A date is skipped when it reads as the
    ''' 1900-01-01 fallback. Worked case with today the 10th, so DataSem is the 17th: a date of the
    ''' 9th gives "expirada", the 12th gives the warning, and the 10th or from the 17th on gives
    ''' nothing.
    ''' </summary>
    Public Function VerificaDatasSSeFinanças(idfornecedor As Integer, dataactual As Date) As String
        Dim msg As String = ""
        Dim DataSem As Date = dataactual.AddDays(7)

        If idfornecedor = 0 Then Return msg

        Dim dt As Data.DataTable = DALIDENT.DB.Select(Fornecedor.Columns.ValidadeSS, Fornecedor.Columns.ValidadeFinancas). _
                                   From(Fornecedor.Schema).
                                   Where(Fornecedor.Columns.Pk_Fornecedor).IsEqualTo(idfornecedor).
                                   ExecuteDataSet.Tables(0)


        If dt.Rows.Count = 0 Then Return msg

        Dim datass As Date = Rows.Try(Of Date)(dt.Rows(0), "ValidadeSS", New Date(1900, 1, 1))
        Dim datafin As Date = Rows.Try(Of Date)(dt.Rows(0), "ValidadeFinancas", New Date(1900, 1, 1))

        Dim util As New GLOBAL_.UtilService()

        If datass <> New Date(1900, 1, 1) Then
            Select Case True
                Case Date.Compare(datass, dataactual) < 0
                    msg = "Validade da Segurança Social expirada"
                Case Date.Compare(datass, dataactual) > 0 AndAlso Date.Compare(datass, DataSem) < 0
                    msg = "Validade da Segurança Social irá expirar durante esta semana seguinte"
            End Select
            ' The line break is added only after an SS message, so the two messages are separated
            ' and a lone finance message has no leading break.
            If msg <> "" Then msg &= vbCrLf
        End If
        If datafin <> New Date(1900, 1, 1) Then
            Select Case True
                Case Date.Compare(datafin, dataactual) < 0
                    msg &= "Validade das Finanças expirada"
                Case Date.Compare(datafin, dataactual) > 0 AndAlso Date.Compare(datafin, DataSem) < 0
                    msg &= "Validade das Finanças irá expirar durante esta semana seguinte"
            End Select

        End If
        Return msg
    End Function

    ''' <summary>
    ''' Finds or creates one type "M" supplier per school, identified by the CreatedBy value "C. F.
    ''' M.". SaveFornecedor receives that same value as the user, so the next call should find the
    ''' record instead of creating another.
    ''' </summary>
    Public Function GetFKFornecedorProdutosManuaisASE(IDEscola As Integer, usaContabilidade As Boolean) As Integer
        Dim ds As DataSet = DALIDENT.DB.Select(Fornecedor.Columns.Pk_Fornecedor).From(Fornecedor.Schema).
                            Where(Fornecedor.Columns.Fk_Escola).IsEqualTo(IDEscola).
                            And(Fornecedor.Columns.TipoFornecedor).IsEqualTo("M").
                            And(Fornecedor.Columns.CreatedBy).IsEqualTo("C. F. M.").
                            ExecuteDataSet()
        If ds.Tables(0).Rows.Count <> 0 Then
            If Not ds.Tables(0).Rows(0).Item(0) Is DBNull.Value Then
                Return CInt(ds.Tables(0).Rows(0).Item(0))
            End If
        End If

        Dim rs As New TalroZo.GLOBAL_.FornecedoresService()
        Dim dtofn As New DTOFornecedor(0, "M", False, "Fornecedor Produtos Manuais", "999999999", "", 0, "", "", "", "", "", "", "", "", "", "", "", "", "", "", 0, "")
        Return rs.SaveFornecedor(dtofn, IDEscola, "C. F. M.", usaContabilidade).PK_Fornecedor
    End Function

    ''' <summary>
    ''' Every supplier linked to the student through Fk_Aluno gets the new NIF, each with a log
    ''' entry holding the old and new value written before its save. After that the student record
    ''' itself is logged and updated.
    ''' </summary>
    Public Sub UpdateNIFFornecedorAluno(ByVal FKAluno As Integer, ByVal NIF As Integer, ByVal UtilizadorLOG As String, ByVal IDUtilizador As Integer, ByVal IP As String)


        ' A zero student key means there is nothing to update, so the method returns before any
        ' query runs.
        If FKAluno = 0 Then Exit Sub
        Dim rs As New LogsService
        Dim dtf As DataSet = DALIDENT.DB.Select(Fornecedor.Columns.Pk_Fornecedor). _
                            From(Fornecedor.Schema). _
                            Where(Fornecedor.Columns.Fk_Aluno).IsEqualTo(FKAluno). _
                            ExecuteDataSet

        For Each dr As DataRow In dtf.Tables(0).Rows

            Dim fkForn As Integer = Rows.Try(dr, "Pk_Fornecedor", 0)
            If fkForn = 0 Then Continue For

            Dim forn As New Fornecedor(fkForn)

            Dim NIFAntigo As String = ""
            ' Nif is compared to DBNull so a null stored value is logged as "" instead of being
            ' converted.
            If Not forn.Nif Is DBNull.Value Then
                NIFAntigo = forn.Nif
            End If

            rs.SaveLog("ALTEROU NIF PELO SEGURO ESCOLAR", fkForn, NIFAntigo, NIF, Now.Year, "", UtilizadorLOG)

            forn.Nif = NIF
            forn.Save(UtilizadorLOG)

        Next

        ' The student is loaded twice so that myaluno keeps the values before the change while
        ' attributos carries the new NFiscal. LogIdentificacao.Log gets both before the save.
        Dim myaluno As New IdentAluno(FKAluno)
        Dim attributos As New IdentAluno(FKAluno)
        attributos.NFiscal = NIF
        LogIdentificacao.Log(myaluno, attributos, Nothing, Nothing, Nothing, Nothing, IDUtilizador, IP)
        attributos.Save(UtilizadorLOG)
    End Sub


End Class
End Namespace
