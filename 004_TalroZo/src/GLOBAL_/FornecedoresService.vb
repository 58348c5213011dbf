' Manages supplier records for a school: saving them, deleting them with an archive copy, loading
' them as DTOFornecedor lists or id-to-name dictionaries, checking for duplicate names and tax
' numbers, merging suppliers, and copying data across from student records. Reads use SubSonic
' queries or hand-built SQL against the DALIDENT store. Postal-code details are fetched in one
' batch from DALMISI, and product and charge links are read from DALSASE. Writes go through
' SaveFornecedor, which assigns a new supplier code from GetUltimoCodigoFornecedor when the DTO
' carries none, and through DeleteFornecedor, which archives a snapshot before removing the row.
' When accounting is in use, supplier codes and student-linked suppliers are also kept in step
' with the accounting database.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports SubSonic
Imports System.Collections.Generic
Imports System.Linq

Imports InovarDal
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs
Imports System.Runtime.CompilerServices
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace GLOBAL_
''' <summary>
''' Holds no fields: every method creates its own DAL objects and UtilService helpers, so one
''' instance can serve any number of calls.
''' </summary>
Public Class FornecedoresService

    ''' <summary>
    ''' Copies the editable DTO fields onto the DAL record loaded by DTO.PK_Fornecedor and saves it
    ''' under UtilizadorLOG. After the save, the key is written back into the DTO, which is returned
    ''' so the caller sees the final PK and supplier code. IDEscola always replaces whatever school
    ''' the record had.
    ''' </summary>
    Public Function SaveFornecedor(ByVal DTO As DTOFornecedor, ByVal IDEscola As Integer, ByVal UtilizadorLOG As String, ByVal usaContabilidade As Boolean) As DTOFornecedor
        Dim mForn As New DALIDENT.Fornecedor(DTO.PK_Fornecedor)
        mForn.Fk_Escola = IDEscola
        mForn.Activo = DTO.Fornecedor_Activo
        mForn.TipoFornecedor = DTO.Tipo_Fornecedor
        mForn.Nome = DTO.Nome_Fornecedor
        mForn.Nif = DTO.NIF_Fornecedor
        mForn.Morada = DTO.Morada_Fornecedor
        mForn.Fk_CodigoPostal = DTO.FK_CodigoPostal
        mForn.Nib = DTO.NIB_Fornecedor
        mForn.Telefone = DTO.Numero_Telefone
        mForn.Telemovel = DTO.Numero_Telemovel
        mForn.Fax = DTO.Numero_Fax
        mForn.Email = DTO.Email_Fornecedor
        mForn.Iban = DTO.IBAN
        mForn.Swift_Bic = DTO.SWIFT_BIC
        mForn.Fk_Aluno = DTO.FkAluno
        ' A blank date clears the nullable column by setting its HasValue flag to False. Otherwise
        ' the text is parsed with UtilService.CDateMinha, so the text must be in a form that
        ' helper accepts.
        If DTO.Validade_SS = "" Then
            mForn.ValidadeSSHasValue = False
        Else
            mForn.ValidadeSS = UtilService.CDateMinha(DTO.Validade_SS)
        End If
        If DTO.Validade_Financas = "" Then
            mForn.ValidadeFinancasHasValue = False
        Else
            mForn.ValidadeFinancas = UtilService.CDateMinha(DTO.Validade_Financas)
        End If
        mForn.Observacoes = DTO.Observacoes_Fornecedor
        mForn.Niss = DTO.NISS_Fornecedor

        ' Only a Nothing code triggers numbering; any other value, including an empty string, is
        ' stored as given. The list loaders in this class fill CodigoFornecedor with a fallback of
        ' "" rather than Nothing, so re-saving a loaded DTO keeps its stored code.
        ' ImportaFichaFornecedor passes Nothing to get a fresh code.
        If DTO.CodigoFornecedor IsNot Nothing Then
            mForn.CodigoFornecedor = DTO.CodigoFornecedor
        Else
            If DTO.PK_Fornecedor <> 0 AndAlso Not String.IsNullOrEmpty(DTO.CodigoFornecedor) AndAlso DTO.CodigoFornecedor <> "0" Then
                'Não é preciso fazer nada, já que o codigo vem preenchido
            Else
                ' The new code is one above the highest numeric code known. For example, if the
                ' ident table's highest is 41 and the accounting side reports 57, the supplier
                ' gets 58. The DTO is updated as well, so the caller sees the assigned code.
                DTO.CodigoFornecedor = (GetUltimoCodigoFornecedor(usaContabilidade) + 1)
                mForn.CodigoFornecedor = DTO.CodigoFornecedor
            End If
        End If

        ' Save writes the row and stamps it with UtilizadorLOG; only after this does mForn carry
        ' its database key.
        mForn.Save(UtilizadorLOG)

        DTO.PK_Fornecedor = mForn.Pk_Fornecedor
        Return DTO
    End Function
    ''' <summary>
    ''' A supplier may be deleted only while nothing references it. Loading a ProdutoFornecedor or
    ''' an Encargo by its Fk_Fornecedor column leaves IsNew True when no such row exists, so any
    ''' product link or charge returns False. Only these two tables are checked.
    ''' </summary>
    Public Function CheckPodeApagarFornecedor(IDFornecedor As Integer) As Boolean
        Dim mPF As New DALSASE.ProdutoFornecedor(DALSASE.ProdutoFornecedor.Columns.Fk_Fornecedor, IDFornecedor)

        If Not mPF.IsNew Then
            Return False
        End If

        Dim mEnc As New DALSASE.Encargo(DALSASE.Encargo.Columns.Fk_Fornecedor, IDFornecedor)
        If Not mEnc.IsNew Then
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Archives a snapshot of the supplier into FornecedorApagado, then deletes the live row. The
    ''' archive is saved first, so if that save throws, the supplier is still in place.
    ''' </summary>
    Public Sub DeleteFornecedor(ByVal IDFornecedor As Integer, ByVal Utilizador As String, ByVal EnderecoIP As String)
        Dim mForn As New DALIDENT.Fornecedor(IDFornecedor)

        'Insert na tabela de Fornecedores apagados
        Dim mFornApagado As New DALIDENT.FornecedorApagado(0)
        mFornApagado.Fk_Fornecedor = mForn.Pk_Fornecedor
        mFornApagado.Fk_Escola = mForn.Fk_Escola
        mFornApagado.Activo = mForn.Activo
        mFornApagado.TipoFornecedor = mForn.TipoFornecedor
        mFornApagado.Nome = mForn.Nome
        mFornApagado.Nif = mForn.Nif
        mFornApagado.Morada = mForn.Morada
        mFornApagado.Fk_CodigoPostal = mForn.Fk_CodigoPostal
        mFornApagado.Nib = mForn.Nib
        mFornApagado.Telefone = mForn.Telefone
        mFornApagado.Telemovel = mForn.Telemovel
        mFornApagado.Fax = mForn.Fax
        mFornApagado.Email = mForn.Email
        ' Nullable dates are copied through their HasValue flags, so a missing date stays missing
        ' in the archive row.
        If Not mForn.ValidadeSSHasValue Then
            mFornApagado.ValidadeSSHasValue = False
        Else
            mFornApagado.ValidadeSS = mForn.ValidadeSS
        End If
        If Not mForn.ValidadeFinancasHasValue Then
            mFornApagado.ValidadeFinancasHasValue = False
        Else
            mFornApagado.ValidadeFinancas = mForn.ValidadeFinancas
        End If
        mFornApagado.Observacoes = mForn.Observacoes
        mFornApagado.Save(Mid(EnderecoIP + " » " + Utilizador, 1, 50))

        ' This method does not look for referencing products or charges; CheckPodeApagarFornecedor
        ' is the separate check for that.
        DALIDENT.Fornecedor.Delete(IDFornecedor)
    End Sub

    ''' <summary>
    ''' Wraps GetListaFornecedores with no type filter and keys the result by PK_Fornecedor.
    ''' Assigning through the indexer means a repeated key keeps the last DTO instead of throwing.
    ''' </summary>
    Public Function GetDicionarioFornecedores(ByVal IDEscola As Integer, ByVal SoActivos As Boolean) As Dictionary(Of Integer, DTOFornecedor)
        Dim dicForn As New Dictionary(Of Integer, DTOFornecedor)

        For Each dtoForn As DTOFornecedor In GetListaFornecedores(IDEscola, SoActivos, "")
            dicForn(dtoForn.PK_Fornecedor) = dtoForn
        Next

        Return dicForn
    End Function

    ''' <summary>
    ''' Loads the school's suppliers ordered by name, optionally only those whose Activo is
    ''' non-zero, and maps each row to a DTOFornecedor. The TipoFornecedor filter is applied in
    ''' memory after the query, and an empty string means no type filter.
    ''' </summary>
    Public Function GetListaFornecedores(ByVal IDEscola As Integer, Optional ByVal SoActivos As Boolean = True, Optional ByVal TipoFornecedor As String = "") As List(Of DTOFornecedor)
        Dim LFornecedores As New List(Of DTOFornecedor)
        Dim myDs As New DataSet
        Dim myUtilLib As New UtilService

        If SoActivos Then
            myDs = DALIDENT.DB.Select().From(DALIDENT.Fornecedor.Schema).Where(DALIDENT.Fornecedor.Columns.Fk_Escola).IsEqualTo(IDEscola).And(DALIDENT.Fornecedor.Columns.Activo).IsNotEqualTo(0).OrderAsc(DALIDENT.Fornecedor.Columns.Nome).ExecuteDataSet()

        Else
            myDs = DALIDENT.DB.Select().From(DALIDENT.Fornecedor.Schema).Where(DALIDENT.Fornecedor.Columns.Fk_Escola).IsEqualTo(IDEscola).OrderAsc(DALIDENT.Fornecedor.Columns.Nome).ExecuteDataSet()
        End If

        Dim LFKCodPostal As List(Of Integer)
        ' Postal-code details live in another store. The distinct postal keys of all rows are
        ' gathered and fetched in one IN query instead of one lookup per supplier, and the
        ' dictionary by Id then serves every row.
        LFKCodPostal = myDs.Tables(0).Distinct(Of Integer)(DALIDENT.Fornecedor.Columns.Fk_CodigoPostal)

        Dim colCP As DALMISI.T_Codigos_PostaiCollection
        colCP = DALMISI.DB.Select().From(DALMISI.T_Codigos_Postai.Schema).Where(DALMISI.T_Codigos_Postai.Columns.Id).In(LFKCodPostal).ExecuteAsCollection(Of DALMISI.T_Codigos_PostaiCollection)()

        Dim dicCodPost As Dictionary(Of Integer, DALMISI.T_Codigos_Postai)
        dicCodPost = colCP.ToDictionary("Id")

        For Each fornDR As DataRow In myDs.Tables(0).Rows
            ' Rows whose type differs from the requested one are skipped. A null type reads as ""
            ' and so never matches a non-empty filter.
            If TipoFornecedor <> "" Then
                Dim TipoForn As String = myUtilLib.TryGetValue(Of String)(fornDR(DALIDENT.Fornecedor.Columns.TipoFornecedor), "")
                If TipoForn <> TipoFornecedor Then
                    Continue For
                End If
            End If
            Dim CP4 As String = ""
            Dim CP3 As String = ""
            Dim LocCP3 As String = ""
            Dim ValidadeSS As String = ""
            Dim ValidadeFinancas As String = ""


            ' A supplier whose postal key has no match in the lookup, such as a key of -1 stored
            ' by ImportaFichaFornecedor, keeps empty CP4, CP3 and locality text.
            If dicCodPost.ContainsKey(fornDR(DALIDENT.Fornecedor.Columns.Fk_CodigoPostal)) Then
                CP4 = dicCodPost(fornDR(DALIDENT.Fornecedor.Columns.Fk_CodigoPostal)).Codigo
                CP3 = dicCodPost(fornDR(DALIDENT.Fornecedor.Columns.Fk_CodigoPostal)).CP3
                LocCP3 = dicCodPost(fornDR(DALIDENT.Fornecedor.Columns.Fk_CodigoPostal)).Localidade
            End If

            ' A null date becomes ""; otherwise the stored date is converted implicitly to text,
            ' which is what the DTO carries.
            If Not fornDR(DALIDENT.Fornecedor.Columns.ValidadeSS) Is DBNull.Value Then
                ValidadeSS = fornDR(DALIDENT.Fornecedor.Columns.ValidadeSS)
            End If

            If Not fornDR(DALIDENT.Fornecedor.Columns.ValidadeFinancas) Is DBNull.Value Then
                ValidadeFinancas = fornDR(DALIDENT.Fornecedor.Columns.ValidadeFinancas)
            End If
            ' A missing or null code falls back to "", which lets SaveFornecedor keep the code on
            ' a later save.
            Dim mCodigo As String = DataRows.Try(fornDR, DALIDENT.Fornecedor.Columns.CodigoFornecedor, "")

            ' Argument order must match the DTOFornecedor constructor: Telemovel comes before
            ' Telefone, and Activo is passed as True when the column cannot be read.
            LFornecedores.Add(New DTOFornecedor(fornDR(DALIDENT.Fornecedor.Columns.Pk_Fornecedor),
                                                myUtilLib.TryGetValue(Of String)(fornDR(DALIDENT.Fornecedor.Columns.TipoFornecedor), ""),
                                                    myUtilLib.TryGetValue(Of Boolean)(fornDR(DALIDENT.Fornecedor.Columns.Activo), True),
                                                    myUtilLib.TryGetValue(Of String)(fornDR(DALIDENT.Fornecedor.Columns.Nome), ""),
                                                 myUtilLib.TryGetValue(Of String)(fornDR(DALIDENT.Fornecedor.Columns.Nif), ""),
                                                 myUtilLib.TryGetValue(Of String)(fornDR(DALIDENT.Fornecedor.Columns.Morada), ""),
                                                    myUtilLib.TryGetValue(Of Integer)(fornDR(DALIDENT.Fornecedor.Columns.Fk_CodigoPostal), 0),
                                                    CP4, CP3, LocCP3,
                                                    myUtilLib.TryGetValue(Of String)(fornDR(DALIDENT.Fornecedor.Columns.Nib), ""),
                                                    myUtilLib.TryGetValue(Of String)(fornDR(DALIDENT.Fornecedor.Columns.Telemovel), ""),
                                                    myUtilLib.TryGetValue(Of String)(fornDR(DALIDENT.Fornecedor.Columns.Telefone), ""),
                                                    myUtilLib.TryGetValue(Of String)(fornDR(DALIDENT.Fornecedor.Columns.Fax), ""),
                                                    myUtilLib.TryGetValue(Of String)(fornDR(DALIDENT.Fornecedor.Columns.Email), ""),
                                                    ValidadeSS, ValidadeFinancas,
                                                    myUtilLib.TryGetValue(Of String)(fornDR(DALIDENT.Fornecedor.Columns.Observacoes), ""), DataRows.Try(Of String)(fornDR, DALIDENT.Fornecedor.Columns.Niss, ""), DataRows.Try(Of String)(fornDR, DALIDENT.Fornecedor.Columns.Iban, ""), DataRows.Try(Of String)(fornDR, DALIDENT.Fornecedor.Columns.Swift_Bic, ""), DataRows.Try(fornDR, DALIDENT.Fornecedor.Columns.Fk_Aluno, 0), mCodigo))
        Next

        Return LFornecedores
    End Function

    ''' <summary>
    ''' Same mapping as GetListaFornecedores, but the type filter is part of the SQL and is always
    ''' applied. Passing "" returns only suppliers whose stored type equals the empty string, not
    ''' all suppliers.
    ''' </summary>
    Public Function GetFornecedores(ByVal IDEscola As Integer, ByVal SoActivos As Boolean, ByVal TipoFornecedor As String) As List(Of DTOFornecedor)
        Dim LFornecedores As New List(Of DTOFornecedor)
        Dim myDs As New DataSet
        Dim myUtilLib As New UtilService

        If SoActivos Then
            myDs = DALIDENT.DB.Select().From(DALIDENT.Fornecedor.Schema).Where(DALIDENT.Fornecedor.Columns.Fk_Escola).IsEqualTo(IDEscola).And(DALIDENT.Fornecedor.Columns.Activo).IsNotEqualTo(0).And(DALIDENT.Fornecedor.Columns.TipoFornecedor).IsEqualTo(TipoFornecedor).OrderAsc(DALIDENT.Fornecedor.Columns.Nome).ExecuteDataSet()

        Else
            myDs = DALIDENT.DB.Select().From(DALIDENT.Fornecedor.Schema).Where(DALIDENT.Fornecedor.Columns.Fk_Escola).IsEqualTo(IDEscola).And(DALIDENT.Fornecedor.Columns.TipoFornecedor).IsEqualTo(TipoFornecedor).OrderAsc(DALIDENT.Fornecedor.Columns.Nome).ExecuteDataSet()
        End If

        Dim LFKCodPostal As List(Of Integer)
        LFKCodPostal = myDs.Tables(0).Distinct(Of Integer)("Fk_CodigoPostal")

        Dim colCP As DALMISI.T_Codigos_PostaiCollection
        colCP = DALMISI.DB.Select().From(DALMISI.T_Codigos_Postai.Schema).Where(DALMISI.T_Codigos_Postai.Columns.Id).In(LFKCodPostal).ExecuteAsCollection(Of DALMISI.T_Codigos_PostaiCollection)()

        Dim dicCodPost As Dictionary(Of Integer, DALMISI.T_Codigos_Postai)
        dicCodPost = colCP.ToDictionary("Id")

        For Each fornDR As DataRow In myDs.Tables(0).Rows
            Dim CP4 As String = ""
            Dim CP3 As String = ""
            Dim LocCP3 As String = ""
            Dim ValidadeSS As String = ""
            Dim ValidadeFinancas As String = ""


            ' The literal column names differ in case from the schema constants, for example
            ' FK_CodigoPostal against Fk_CodigoPostal. This works because DataRow name lookup
            ' ignores case.
            If dicCodPost.ContainsKey(fornDR("FK_CodigoPostal")) Then
                CP4 = dicCodPost(fornDR("FK_CodigoPostal")).Codigo
                CP3 = dicCodPost(fornDR("FK_CodigoPostal")).CP3
                LocCP3 = dicCodPost(fornDR("FK_CodigoPostal")).Localidade
            End If

            If Not fornDR("ValidadeSS") Is DBNull.Value Then
                ValidadeSS = fornDR("ValidadeSS")
            End If

            If Not fornDR("ValidadeFinancas") Is DBNull.Value Then
                ValidadeFinancas = fornDR("ValidadeFinancas")
            End If
            Dim mCodigo As String = DataRows.Try(fornDR, DALIDENT.Fornecedor.Columns.CodigoFornecedor, "")


            LFornecedores.Add(New DTOFornecedor(fornDR("PK_Fornecedor"),
                                                 myUtilLib.TryGetValue(Of String)(fornDR("TipoFornecedor"), ""),
                                                    myUtilLib.TryGetValue(Of Boolean)(fornDR("Activo"), True),
                                                    myUtilLib.TryGetValue(Of String)(fornDR("Nome"), ""),
                                                 myUtilLib.TryGetValue(Of String)(fornDR("NIF"), ""),
                                                 myUtilLib.TryGetValue(Of String)(fornDR("Morada"), ""),
                                                    myUtilLib.TryGetValue(Of Integer)(fornDR("FK_CodigoPostal"), 0),
                                                    CP4, CP3, LocCP3,
                                                    myUtilLib.TryGetValue(Of String)(fornDR("NIB"), ""),
                                                    myUtilLib.TryGetValue(Of String)(fornDR("Telemovel"), ""),
                                                    myUtilLib.TryGetValue(Of String)(fornDR("Telefone"), ""),
                                                    myUtilLib.TryGetValue(Of String)(fornDR("Fax"), ""),
                                                    myUtilLib.TryGetValue(Of String)(fornDR("Email"), ""),
                                                    ValidadeSS, ValidadeFinancas,
                                                myUtilLib.TryGetValue(Of String)(fornDR("Observacoes"), ""), DataRows.Try(Of String)(fornDR, "Niss", ""), DataRows.Try(Of String)(fornDR, DALIDENT.Fornecedor.Columns.Iban, ""), DataRows.Try(Of String)(fornDR, DALIDENT.Fornecedor.Columns.Swift_Bic, ""), DataRows.Try(fornDR, DALIDENT.Fornecedor.Columns.Fk_Aluno, 0), mCodigo))

        Next

        Return LFornecedores
    End Function

    ''' <summary>
    ''' Loads one supplier by primary key into a list so it can share the mapping used by the other
    ''' loaders. An unknown key gives an empty list.
    ''' </summary>
    Public Function GetFornecedores(FKFornecedor As Int32) As List(Of DTOFornecedor)
        Dim LFornecedores As New List(Of DTOFornecedor)
        Dim myDs As New DataSet
        Dim myUtilLib As New UtilService

        myDs = DALIDENT.DB.Select().From(DALIDENT.Fornecedor.Schema).Where(DALIDENT.Fornecedor.Columns.Pk_Fornecedor).IsEqualTo(FKFornecedor).ExecuteDataSet()

        Dim LFKCodPostal As List(Of Integer)
        LFKCodPostal = myDs.Tables(0).Distinct(Of Integer)("Fk_CodigoPostal")

        Dim colCP As DALMISI.T_Codigos_PostaiCollection
        colCP = DALMISI.DB.Select().From(DALMISI.T_Codigos_Postai.Schema).Where(DALMISI.T_Codigos_Postai.Columns.Id).In(LFKCodPostal).ExecuteAsCollection(Of DALMISI.T_Codigos_PostaiCollection)()

        Dim dicCodPost As Dictionary(Of Integer, DALMISI.T_Codigos_Postai)
        dicCodPost = colCP.ToDictionary("Id")

        For Each fornDR As DataRow In myDs.Tables(0).Rows
            Dim CP4 As String = ""
            Dim CP3 As String = ""
            Dim LocCP3 As String = ""
            Dim ValidadeSS As String = ""
            Dim ValidadeFinancas As String = ""


            If dicCodPost.ContainsKey(fornDR("FK_CodigoPostal")) Then
                CP4 = dicCodPost(fornDR("FK_CodigoPostal")).Codigo
                CP3 = dicCodPost(fornDR("FK_CodigoPostal")).CP3
                LocCP3 = dicCodPost(fornDR("FK_CodigoPostal")).Localidade
            End If

            If Not fornDR("ValidadeSS") Is DBNull.Value Then
                ValidadeSS = fornDR("ValidadeSS")
            End If

            If Not fornDR("ValidadeFinancas") Is DBNull.Value Then
                ValidadeFinancas = fornDR("ValidadeFinancas")
            End If
            Dim mCodigo As String = DataRows.Try(fornDR, DALIDENT.Fornecedor.Columns.CodigoFornecedor, "")


            LFornecedores.Add(New DTOFornecedor(fornDR("PK_Fornecedor"),
                                                 myUtilLib.TryGetValue(Of String)(fornDR("TipoFornecedor"), ""),
                                                    myUtilLib.TryGetValue(Of Boolean)(fornDR("Activo"), True),
                                                    myUtilLib.TryGetValue(Of String)(fornDR("Nome"), ""),
                                                 myUtilLib.TryGetValue(Of String)(fornDR("NIF"), ""),
                                                 myUtilLib.TryGetValue(Of String)(fornDR("Morada"), ""),
                                                    myUtilLib.TryGetValue(Of Integer)(fornDR("FK_CodigoPostal"), 0),
                                                    CP4, CP3, LocCP3,
                                                    myUtilLib.TryGetValue(Of String)(fornDR("NIB"), ""),
                                                    myUtilLib.TryGetValue(Of String)(fornDR("Telemovel"), ""),
                                                    myUtilLib.TryGetValue(Of String)(fornDR("Telefone"), ""),
                                                    myUtilLib.TryGetValue(Of String)(fornDR("Fax"), ""),
                                                    myUtilLib.TryGetValue(Of String)(fornDR("Email"), ""),
                                                    ValidadeSS, ValidadeFinancas,
                                                myUtilLib.TryGetValue(Of String)(fornDR("Observacoes"), ""), DataRows.Try(Of String)(fornDR, "Niss", ""), DataRows.Try(Of String)(fornDR, DALIDENT.Fornecedor.Columns.Iban, ""), DataRows.Try(Of String)(fornDR, DALIDENT.Fornecedor.Columns.Swift_Bic, ""), DataRows.Try(fornDR, DALIDENT.Fornecedor.Columns.Fk_Aluno, 0), mCodigo))

        Next

        Return LFornecedores
    End Function

    ''' <summary>
    ''' Returns PK → name for the school's suppliers that supply at least one product configured in
    ''' any of the given sectors, in name order. It can optionally return only active suppliers.
    ''' </summary>
    Public Function GetListaFornecedoresPorSector( _
        ByVal IDEscola As Integer, _
        Optional ByVal SoActivos As Boolean = True, _
        Optional ByVal lidsSectores As List(Of Integer) = Nothing _
    ) As Dictionary(Of Integer, String)
        Dim Dict As Dictionary(Of Integer, String)
        Dim myUtilLib As New UtilService

        Dim lids As List(Of Integer) = _
            DALSASE.DB.Select(DALSASE.ProdutoFornecedor.Columns.Fk_Fornecedor) _
                .From(DALSASE.ProdutoFornecedor.Schema) _
                .InnerJoin(DALSASE.ProdutoConfiguracao.Pk_ProdutoConfiguracaoColumn, DALSASE.ProdutoFornecedor.Fk_ProdutoConfiguracaoColumn) _
                .Where(DALSASE.ProdutoConfiguracao.Columns.Fk_Sector).In(lidsSectores) _
                .ExecuteDataSet().Tables(0).Distinct(Of Integer)(DALSASE.ProdutoFornecedor.Columns.Fk_Fornecedor)
        ' An empty id list is given the single id -1, so the IN clause always has a member. With
        ' no sector match, the final query then selects only a supplier whose key is -1.
        If lids.Count = 0 Then lids.Add(-1)

        ' BuildSqlStatement gives the SELECT ... FROM text for the supplier table, and the filters
        ' are appended by hand. The school id goes in as the @IDEscola parameter, while the
        ' supplier ids are written into the text by BuildIN. Each appended piece ends in a space
        ' so the fragments do not run together.
        Dim Comando As String = DALIDENT.DB.Select.From(DALIDENT.Fornecedor.Schema).BuildSqlStatement

        Comando += "WHERE (" + DALIDENT.Fornecedor.Columns.Fk_Escola + " = @IDEscola) "

        If SoActivos Then
            Comando += "AND (" + DALIDENT.Fornecedor.Columns.Activo + " <> 0) "
        End If

        Comando += "AND ( " + DALIDENT.Fornecedor.Columns.Pk_Fornecedor + " In " + UtilService.BuildIN(lids, "") + ") "

        Comando += "Order BY " + DALIDENT.Fornecedor.Columns.Nome + " "

        Dim mDTFornecedores As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Ident, Comando, SQL.Parameter(Of Integer)("IDEscola", IDEscola))

        Dict = mDTFornecedores.ToDictionary(Of Integer, String)(DALIDENT.Fornecedor.Columns.Pk_Fornecedor, DALIDENT.Fornecedor.Columns.Nome)

        Return Dict
    End Function

    ''' <summary>
    ''' Works like GetListaFornecedoresPorSector, but a product configuration counts only when its
    ''' Activo is set. ISNULL(...,0)&lt;&gt;0 treats a null flag as inactive. The first query runs
    ''' on the Sase connection and the second on Ident, with both the sector ids and the supplier
    ''' ids written into the SQL by BuildIN.
    ''' </summary>
    Public Function GetListaFornecedoresPorSectorSoProdutosAtivos( _
        ByVal IDEscola As Integer, _
        ByVal SoActivos As Boolean, _
        ByVal lidsSectores As List(Of Integer) _
    ) As Dictionary(Of Integer, String)
        Dim Dict As Dictionary(Of Integer, String)
        Dim myUtilLib As New UtilService

        Dim Comando As String = DALSASE.DB.Select(DALSASE.ProdutoFornecedor.Columns.Fk_Fornecedor) _
                                    .From(DALSASE.ProdutoFornecedor.Schema) _
                                    .InnerJoin(DALSASE.ProdutoConfiguracao.Pk_ProdutoConfiguracaoColumn, DALSASE.ProdutoFornecedor.Fk_ProdutoConfiguracaoColumn).BuildSqlStatement
        Comando += "WHERE ISNULL(" + DALSASE.ProdutoConfiguracao.ActivoColumn.QualifiedName + ",0)<>0 AND " + DALSASE.ProdutoConfiguracao.Columns.Fk_Sector + " IN " + UtilService.BuildIN(lidsSectores, "")

        Dim mDT As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Sase, Comando, SQL.EmptyParam)

        ' Link rows can repeat a supplier across several products, so the ids are de-duplicated
        ' before building the IN list. For example, rows 3, 3, 7 give 3, 7.
        Dim lids As List(Of Integer) = mDT.ColumnAsList(Of Integer)(DALSASE.ProdutoFornecedor.Columns.Fk_Fornecedor).Distinct.ToList
        If lids.Count = 0 Then lids.Add(-1)

        Dim Comando3 As String = DALIDENT.DB.Select.From(DALIDENT.Fornecedor.Schema).BuildSqlStatement

        Comando3 += "WHERE (" + DALIDENT.Fornecedor.Columns.Fk_Escola + " = @IDEscola) "

        If SoActivos Then
            Comando3 += "AND (" + DALIDENT.Fornecedor.Columns.Activo + " <> 0) "
        End If

        Comando3 += "AND ( " + DALIDENT.Fornecedor.Columns.Pk_Fornecedor + " In " + UtilService.BuildIN(lids, "") + ") "

        Comando3 += "Order BY " + DALIDENT.Fornecedor.Columns.Nome + " "

        Dim mDTFornecedores As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Ident, Comando3, SQL.Parameter(Of Integer)("IDEscola", IDEscola))

        Dict = mDTFornecedores.ToDictionary(Of Integer, String)(DALIDENT.Fornecedor.Columns.Pk_Fornecedor, DALIDENT.Fornecedor.Columns.Nome)

        Return Dict
    End Function

    ''' <summary>
    ''' A lighter loader with no postal-code lookup and no validity dates, so CP4, CP3, locality and
    ''' both dates are passed as "". An empty Tipo adds no type filter.
    ''' </summary>
    Public Function GetListaNomesFornecedores(ByVal IDEscola As Integer, ByVal Tipo As String) As List(Of DTOFornecedor)
        Dim LFornecedores As New List(Of DTOFornecedor)
        Dim myUtilLib As New UtilService

        ' The SqlQuery is built in steps; And and OrderAsc are called for their effect on mSQ, and
        ' nothing runs until ExecuteDataSet.
        Dim mSQ As SqlQuery = DALIDENT.DB.Select().From(DALIDENT.Fornecedor.Schema).Where(DALIDENT.Fornecedor.Columns.Fk_Escola).IsEqualTo(IDEscola)
        If Tipo <> "" Then
            mSQ.And(DALIDENT.Fornecedor.Columns.TipoFornecedor).IsEqualTo(Tipo)
        End If
        mSQ.OrderAsc(DALIDENT.Fornecedor.Columns.Nome)
        Dim myDs As DataSet = mSQ.ExecuteDataSet()

        For Each fornDR As DataRow In myDs.Tables(0).Rows
            Dim mCodigo As String = DataRows.Try(fornDR, DALIDENT.Fornecedor.Columns.CodigoFornecedor, "")

            LFornecedores.Add(New DTOFornecedor(fornDR("PK_Fornecedor"), myUtilLib.TryGetValue(Of String)(fornDR("TipoFornecedor"), ""),
                                                        DataRows.Try(Of Boolean)(fornDR, "Activo", True), myUtilLib.TryGetValue(Of String)(fornDR("Nome"), ""),
                                                        myUtilLib.TryGetValue(Of String)(fornDR("NIF"), ""), myUtilLib.TryGetValue(Of String)(fornDR("Morada"), ""),
                                                        myUtilLib.TryGetValue(Of Integer)(fornDR("FK_CodigoPostal"), 0), "", "", "",
                                                        myUtilLib.TryGetValue(Of String)(fornDR("NIB"), ""), myUtilLib.TryGetValue(Of String)(fornDR("Telemovel"), ""),
                                                        myUtilLib.TryGetValue(Of String)(fornDR("Telefone"), ""),
                                                        myUtilLib.TryGetValue(Of String)(fornDR("Fax"), ""), myUtilLib.TryGetValue(Of String)(fornDR("Email"), ""),
                                                        "", "", myUtilLib.TryGetValue(Of String)(fornDR("Observacoes"), ""), DataRows.Try(Of String)(fornDR, "Niss", ""),
                                                        DataRows.Try(Of String)(fornDR, DALIDENT.Fornecedor.Columns.Iban, ""), DataRows.Try(Of String)(fornDR, DALIDENT.Fornecedor.Columns.Swift_Bic, ""),
                                                        DataRows.Try(fornDR, DALIDENT.Fornecedor.Columns.Fk_Aluno, 0), mCodigo))
        Next

        Return LFornecedores
    End Function

    ''' <summary>
    ''' True when another supplier of the same school already has exactly this name. The supplier's
    ''' own id is excluded, so re-saving it unchanged does not count as a clash.
    ''' </summary>
    Public Function CheckNomeFornecedorJaExiste(ByVal IDFornecedor As Integer, ByVal Nome As String, ByVal IDEscola As Integer) As Boolean
        Dim myDs As DataSet

        myDs = DALIDENT.DB.Select(DALIDENT.Fornecedor.Columns.Pk_Fornecedor).From(DALIDENT.Fornecedor.Schema).Where(DALIDENT.Fornecedor.Columns.Fk_Escola).IsEqualTo(IDEscola).And(DALIDENT.Fornecedor.Columns.Pk_Fornecedor).IsNotEqualTo(IDFornecedor).And(DALIDENT.Fornecedor.Columns.Nome).IsEqualTo(Nome).ExecuteDataSet()

        If myDs.Tables(0).Rows.Count <> 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns the distinct names of other suppliers in the school that share this NIF; an empty
    ''' list means no clash. Names are de-duplicated with List.Contains as the rows are read.
    ''' </summary>
    Public Function CheckNIFFornecedorJaExiste(ByVal IDFornecedor As Integer, ByVal NIF As String, ByVal IDEscola As Integer) As List(Of String)
        Dim NomesFornecedores As New List(Of String)
        Dim myDs As DataSet

        myDs = DALIDENT.DB.Select(DALIDENT.Fornecedor.Columns.Nome).From(DALIDENT.Fornecedor.Schema).Where(DALIDENT.Fornecedor.Columns.Fk_Escola).IsEqualTo(IDEscola).And(DALIDENT.Fornecedor.Columns.Pk_Fornecedor).IsNotEqualTo(IDFornecedor).And(DALIDENT.Fornecedor.Columns.Nif).IsEqualTo(NIF).ExecuteDataSet()

        For Each rowForn As DataRow In myDs.Tables(0).Rows
            If Not NomesFornecedores.Contains(rowForn("Nome")) Then
                NomesFornecedores.Add(rowForn("Nome"))
            End If

        Next

        Return NomesFornecedores
    End Function

    ''' <summary>
    ''' Scoped to student-linked suppliers: NOT IN (0, IDAluno) drops suppliers with no student (0)
    ''' and the one tied to this student. That leaves only suppliers tied to other students. Under
    ''' SQL NOT IN rules, rows whose Fk_Aluno is NULL are also left out.
    ''' </summary>
    Public Function CheckNIFFornecedorAlunoJaExiste(ByVal IDAluno As Integer, ByVal NIF As String, ByVal IDEscola As Integer) As List(Of String)
        Dim NomesFornecedores As New List(Of String)
        Dim myDs As DataSet

        myDs = DALIDENT.DB.Select(DALIDENT.Fornecedor.Columns.Nome).From(DALIDENT.Fornecedor.Schema).Where(DALIDENT.Fornecedor.Columns.Fk_Escola).IsEqualTo(IDEscola).And(DALIDENT.Fornecedor.Columns.Fk_Aluno).NotIn((New Integer() {0, IDAluno}).ToList).And(DALIDENT.Fornecedor.Columns.Nif).IsEqualTo(NIF).ExecuteDataSet()

        For Each rowForn As DataRow In myDs.Tables(0).Rows
            If Not NomesFornecedores.Contains(rowForn("Nome")) Then
                NomesFornecedores.Add(rowForn("Nome"))
            End If

        Next

        Return NomesFornecedores
    End Function

    ''' <summary>
    ''' Returns the key of the supplier in the school that matches both NIF and name, taking the
    ''' value ExecuteScalar reads from the first row.
    ''' </summary>
    Public Function GetFornecedorPorNomeNIF(ByVal Nome As String, ByVal NIF As String, ByVal IDEscola As Integer) As Integer
        Return DALIDENT.DB.Select(DALIDENT.Fornecedor.Columns.Pk_Fornecedor).From(DALIDENT.Fornecedor.Schema).Where(DALIDENT.Fornecedor.Columns.Fk_Escola).IsEqualTo(IDEscola).And(DALIDENT.Fornecedor.Columns.Nif).IsEqualTo(NIF).And(DALIDENT.Fornecedor.Columns.Nome).IsEqualTo(Nome).ExecuteScalar(Of Integer)
    End Function

    ''' <summary>
    ''' Merges each supplier in LFJuntar into IDFornecedorFinal. Product outputs, product links and
    ''' charges are repointed to the final supplier, then the old supplier is archived and deleted
    ''' through DeleteFornecedor and the merge is logged. The final supplier is skipped if it
    ''' appears in the list, and each UPDATE runs as its own command.
    ''' </summary>
    Public Sub JuntarFornecedores_Auxilio(ByVal LFJuntar As List(Of DTOFornecedor), ByVal IDFornecedorFinal As Integer, ByVal Utilizador As String, ByVal UsaContabilidade As Boolean)
        Dim mAuxLib As New SASE.AuxiliosGalmelioService
        Dim strConn As String = ""
        If UsaContabilidade Then
            ' The accounting connection string is read only when accounting is in use, and it is
            ' only used inside the matching UsaContabilidade block below.
            strConn = SubSonic.DataService.GetInstance("SubSonicProviderContabilidade").DefaultConnectionString
        End If
        For Each DTOF As DTOFornecedor In LFJuntar
            If DTOF.PK_Fornecedor = IDFornecedorFinal Then
                Continue For
            End If

            Dim mSQL As String = ""
            ' The target id is concatenated into the text as an integer, while the old id goes
            ' through the @idFornecedor parameter.
            mSQL = "UPDATE " + DALSASE.Tables.ProdutoSaida + " SET " + DALSASE.ProdutoSaida.Columns.Fk_Fornecedor + " = " & IDFornecedorFinal & " WHERE (" + DALSASE.ProdutoSaida.Columns.Fk_Fornecedor + " = @idFornecedor)"
            SQL.X(ConnString.SubsonicProviderHelpers.Sase, mSQL, SQL.Parameter(Of Integer)("idFornecedor", DTOF.PK_Fornecedor))

            mSQL = "UPDATE " + DALSASE.Tables.ProdutoFornecedor + " SET " + DALSASE.ProdutoFornecedor.Columns.Fk_Fornecedor + " = " & IDFornecedorFinal & " WHERE (" + DALSASE.ProdutoFornecedor.Columns.Fk_Fornecedor + " = @idFornecedor)"
            SQL.X(ConnString.SubsonicProviderHelpers.Sase, mSQL, SQL.Parameter(Of Integer)("idFornecedor", DTOF.PK_Fornecedor))

            ' This block must run before the Encargo update below. It selects the charges still
            ' pointing at the old supplier, and once those are repointed the select would find
            ' none.
            If UsaContabilidade Then
                Dim mSQL2 As String = "SELECT " + DALSASE.Encargo.Pk_EncargoColumn.QualifiedName + " "
                mSQL2 += "FROM " + DALSASE.Tables.Encargo + " "
                mSQL2 += "WHERE (" + DALSASE.Encargo.Fk_FornecedorColumn.QualifiedName + " = @idFornecedor) "

                Dim mDT As DataTable = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Sase, mSQL2, SQL.Parameter(Of Integer)("idFornecedor", DTOF.PK_Fornecedor))
                Dim mEnc As List(Of Int32) = mDT.Distinct("Pk_Encargo").ToList

                If mEnc.Count > 0 Then
                    ' Accounting rows are matched and rewritten with negated supplier ids, limited
                    ' to charges whose FK_EncargoSASE is one of the selected charge keys. For
                    ' example, merging 15 into 8 turns FK_Fornecedor -15 into -8 for those
                    ' charges.
                    Dim mSQ As String = "UPDATE M_Encargo SET FK_Fornecedor = " & (-1 * IDFornecedorFinal) & " WHERE (FK_EncargoSASE IN " + UtilService.BuildIN(mEnc, "") + ") AND (FK_Fornecedor = @idFornecedor)"

                    MilaLia.Core.SQL.X(strConn, mSQ, SQL.Parameter(Of Integer)("idFornecedor", -1 * DTOF.PK_Fornecedor))
                End If

            End If
            mSQL = "UPDATE " + DALSASE.Tables.Encargo + " SET " + DALSASE.Encargo.Columns.Fk_Fornecedor + " = " & IDFornecedorFinal & " WHERE (" + DALSASE.Encargo.Columns.Fk_Fornecedor + " = @idFornecedor)"

            SQL.X(ConnString.SubsonicProviderHelpers.Sase, mSQL, SQL.Parameter(Of Integer)("idFornecedor", DTOF.PK_Fornecedor))

            ' Passing "Auxilio Juntar Fornecedores" as the IP argument makes the archive row's
            ' audit stamp read that text, then " » " and the user name, within 50 characters.
            DeleteFornecedor(DTOF.PK_Fornecedor, Utilizador, "Auxilio Juntar Fornecedores")
            ' The log records the old and new keys as, for example, "PKAntigo:15; PKNovo:8",
            ' together with the current year.
            mAuxLib.SaveLog("AUXILIO ASSOCIAR FORNECEDORES NUM SÓ", DTOF.PK_Fornecedor, "", _
                                               "PKAntigo:" & DTOF.PK_Fornecedor & "; PKNovo:" & IDFornecedorFinal, Date.Now.Year, "", Utilizador)
        Next


    End Sub

    ''' <summary>
    ''' Returns id → name for the given supplier ids. The ids are de-duplicated before the IN query,
    ''' and ids that match no supplier are simply absent from the result.
    ''' </summary>
    Public Function DaDicIdNomeFornecedor(ByVal lidsforn As List(Of Integer)) As Dictionary(Of Integer, String)
        Return DALIDENT.DB.Select( _
            "DISTINCT " + DALIDENT.Fornecedor.Columns.Pk_Fornecedor, DALIDENT.Fornecedor.Columns.Nome _
        ).From(DALIDENT.Fornecedor.Schema) _
        .Where(DALIDENT.Fornecedor.Columns.Pk_Fornecedor).In(lidsforn.Distinct.ToList) _
        .ExecuteDataSet.Tables(0).ToDictionary(Of Integer, String)(DALIDENT.Fornecedor.Columns.Pk_Fornecedor, DALIDENT.Fornecedor.Columns.Nome)
    End Function

    ''' <summary>
    ''' Changes only the e-mail of an existing supplier; when the key loads no row, nothing is
    ''' saved. Save is called without a user name here.
    ''' </summary>
    Public Sub UpdateEmailFornecedor(ByVal PKFornecedor As Integer, ByVal Email As String)

        Dim mForn As New DALIDENT.Fornecedor(PKFornecedor)

        If Not mForn.IsNew Then
            mForn.Email = Email
            mForn.Save()
        End If
    End Sub

    ''' <summary>
    ''' Refreshes active type "A" suppliers from the student whose NFiscal equals the supplier's
    ''' NIF. It copies address, bank and contact details and saves through SaveFornecedor, which
    ''' keeps each supplier's loaded code.
    ''' </summary>
    Public Sub UpdateDadosAlunosFornecedores(ByVal IDEscola As Integer, ByVal UtilizadorLOG As String, ByVal usaContabilidade As Boolean)
        Dim LFornecedores As List(Of DTOFornecedor) = GetFornecedores(IDEscola, True, "A")

        ' IsNumeric drops NIFs that are not numbers, and "0" and blank NIFs are also skipped
        ' before any student lookup.
        For Each Forn As DTOFornecedor In LFornecedores.Where(Function(x) IsNumeric(x.NIF_Fornecedor))
            If Forn.NIF_Fornecedor = "0" OrElse Trim(Forn.NIF_Fornecedor) = "" Then
                Continue For
            End If

            ' The student is loaded by NFiscal; IsNew means none was found, and the supplier is
            ' left unchanged.
            Dim aluno As New DALIDENT.IdentAluno(DALIDENT.IdentAluno.Columns.NFiscal, Forn.NIF_Fornecedor)
            If aluno.IsNew Then
                Continue For
            End If

            Forn.Morada_Fornecedor = aluno.Residencia
            Forn.NIB_Fornecedor = aluno.Nib
            Forn.IBAN = aluno.Iban
            Forn.SWIFT_BIC = aluno.Swift_Bic
            Forn.Numero_Telefone = aluno.TELEFONE1
            Forn.Numero_Telemovel = aluno.Telemovel
            Forn.Email_Fornecedor = aluno.Email
            SaveFornecedor(Forn, IDEscola, UtilizadorLOG, usaContabilidade)
        Next

    End Sub

    ''' <summary>
    ''' Returns the key of the first supplier in the school with this NIF, or 0 when there is none.
    ''' Callers in this class treat 0 as not found.
    ''' </summary>
    Public Function GetPKFornecedor(IDEscola As Integer, NIF As String) As Integer
        Dim myDs As DataSet
        myDs = DALIDENT.DB.Select(DALIDENT.Fornecedor.Columns.Pk_Fornecedor).From(DALIDENT.Fornecedor.Schema) _
                        .Where(DALIDENT.Fornecedor.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                        .And(DALIDENT.Fornecedor.Columns.Nif).IsEqualTo(NIF).ExecuteDataSet

        If myDs.Tables(0).Rows.Count <> 0 Then
            Return DataRows.Try(myDs.Tables(0).Rows(0), "Pk_Fornecedor", 0)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Creates a supplier from imported fields only when no supplier with that NIF exists in school
    ''' 1; an existing supplier is left untouched. Returns 1 when a supplier was created and 0
    ''' otherwise, including for a blank NIF.
    ''' </summary>
    Public Function ImportaFichaFornecedor( _
        NomeFornecedor As String, _
        NIFFornecedor As String, _
        Morada As String, _
        CP4 As String, _
        CP3 As String, _
        CPLocalidade As String, _
        Telefone As String, _
        Telemovel As String, _
        Fax As String, _
        Email As String, _
        ValidadeSS As String, _
        ValidadeFinancas As String, _
        NISS As String, _
        IBAN As String, _
        BICSwift As String, _
        Observacoes As String, _
        UtilizadorLOG As String, _
        usaContabilidade As Boolean _
    ) As Integer
        If Trim(NIFFornecedor) = "" Then
            Return 0
        End If

        Dim numAlterados As Integer = 0
        ' Both the duplicate lookup and the later save use school id 1, not a parameter.
        Dim pkfornecedor As Integer = GetPKFornecedor(1, NIFFornecedor)
        If pkfornecedor = 0 Then
            ' CP4 and CP3 pass through UtilXml.ColocaZerosAEsquerda with lengths 4 and 3 before
            ' ValidaCodigoPostal. The first match is used, and -1 is stored when the list is
            ' empty.
            Dim lcps As List(Of String) = (New UtilService).ValidaCodigoPostal(UtilXml.ColocaZerosAEsquerda(CP4, 4), UtilXml.ColocaZerosAEsquerda(CP3, 3), CPLocalidade)
            Dim pkcp As Integer = -1
            If lcps.Count > 0 Then
                pkcp = lcps(0)
            End If
            ' The new supplier has type "F", is active and has no student link (0). Its code is
            ' Nothing, so SaveFornecedor assigns the next supplier code. The postal text fields
            ' and NIB are empty, and the constructor order puts Telemovel before Telefone.
            Dim dto As New DTOFornecedor(0, "F", True, NomeFornecedor, NIFFornecedor, Morada, pkcp, "", "", "", "", Telemovel, Telefone, _
                Fax, Email, ValidadeSS, ValidadeFinancas, Observacoes, NISS, IBAN, BICSwift, 0, Nothing)
            SaveFornecedor(dto, 1, UtilizadorLOG, usaContabilidade)
            numAlterados = 1
        End If

        Return numAlterados
    End Function

    ''' <summary>
    ''' Copies a student's name, tax number, address, bank and contact data onto that student's
    ''' supplier record and returns the supplier key. It returns 0 when the student has no usable
    ''' NIF or no supplier can be found.
    ''' </summary>
    Public Function AtualizaDadosFornecedorAluno(alunoIdent As DALIDENT.IdentAluno, usaContabilidade As Boolean, utilizadorLOG As String) As Integer
        Dim nif As String = alunoIdent.NFiscal
        If nif = "0" OrElse Trim(nif) = "" Then
            Return 0
        End If

        ' Lookup order: first the supplier linked through Fk_Aluno, then, failing that, a supplier
        ' in the student's school with the same NIF.
        Dim fornAluno As New DALIDENT.Fornecedor(DALIDENT.Fornecedor.Columns.Fk_Aluno, alunoIdent.Pk_IdentAluno)
        If fornAluno.IsNew Then
            Dim pkfornecedor As Integer = GetPKFornecedor(alunoIdent.Fk_Escola, nif)
            If pkfornecedor = 0 Then
                Return 0
            End If
            fornAluno = New DALIDENT.Fornecedor(pkfornecedor)
        End If
        ' This second guard covers a key from GetPKFornecedor that does not load an existing row.
        If fornAluno.IsNew Then
            Return 0
        End If

        fornAluno.Morada = alunoIdent.Residencia
        fornAluno.Nib = alunoIdent.Nib
        fornAluno.Iban = alunoIdent.Iban
        fornAluno.Swift_Bic = alunoIdent.Swift_Bic
        fornAluno.Telefone = alunoIdent.Telefone1
        fornAluno.Telemovel = alunoIdent.Telemovel
        fornAluno.Email = alunoIdent.Email

        fornAluno.Nif = alunoIdent.NFiscal
        fornAluno.Nome = alunoIdent.Nome
        fornAluno.Save(utilizadorLOG)

        ' The accounting copy is updated only after the local save, using the key of the saved
        ' supplier.
        If usaContabilidade Then
            AtualizaFornecedorAlunoNaContabilidade(alunoIdent, fornAluno.Pk_Fornecedor, utilizadorLOG)
        End If

        Return fornAluno.Pk_Fornecedor
    End Function

    ''' <summary>
    ''' Mirrors the same student fields onto the accounting supplier whose Fk_FornecedorSASE equals
    ''' pkFornecedor. If there is none, nothing is created.
    ''' </summary>
    Private Sub AtualizaFornecedorAlunoNaContabilidade(alunoIdent As DALIDENT.IdentAluno, pkFornecedor As Integer, utilizadorLOG As String)

        Dim fornAluno As New ContabilidadeDAL.DALContab.F_Fornecedor(ContabilidadeDAL.DALContab.F_Fornecedor.Columns.Fk_FornecedorSASE, pkFornecedor)
        If Not fornAluno.IsNew Then
            fornAluno.Morada = alunoIdent.Residencia
            fornAluno.NIB = alunoIdent.Nib
            fornAluno.IBAN = alunoIdent.Iban
            fornAluno.BICSWIFT = alunoIdent.Swift_Bic
            fornAluno.Telefone = alunoIdent.Telefone1
            fornAluno.Telemovel = alunoIdent.Telemovel
            fornAluno.Email = alunoIdent.Email

            fornAluno.NIF = alunoIdent.NFiscal
            fornAluno.Nome = alunoIdent.Nome
            fornAluno.Save(utilizadorLOG)

        End If
    End Sub

    ''' <summary>
    ''' Overload that passes False for accounting, so it only updates the local supplier.
    ''' </summary>
    Public Function AtualizaDadosFornecedorAluno(alunoIdent As DALIDENT.IdentAluno, utilizadorLOG As String) As Integer
        Return AtualizaDadosFornecedorAluno(alunoIdent, False, utilizadorLOG)
    End Function

    ''' <summary>
    ''' Returns the highest supplier code in use, never below 0. The list starts with 0, adds the
    ''' accounting side's last code (raised to 0 if negative) when accounting is used, then adds the
    ''' highest numeric code in the ident table. Example: accounting -1 and ident 12 give max(0, 0,
    ''' 12) = 12, so SaveFornecedor assigns 13.
    ''' </summary>
    Public Function GetUltimoCodigoFornecedor(usaContabilidade As Boolean) As Integer
        Dim lista As List(Of Integer) = (New Integer() {0}).ToList
        If usaContabilidade Then
            Dim mGerFornContab As New ContabilidadeDAL.DAL.FornecedorService
            Dim mUltimoCodigo As Integer = mGerFornContab.GetUltimoCodigoFornecedor

            If mUltimoCodigo < 0 Then mUltimoCodigo = 0

            lista.Add(mUltimoCodigo)
        End If

        ' Only codes that ISNUMERIC accepts are cast to INT and compared, so text codes are
        ' ignored. With no such codes, MAX yields NULL, and DataRows.Try is given 0 as its
        ' fallback.
        Dim q As String = "SELECT MAX(CAST(" + DALIDENT.Fornecedor.Columns.CodigoFornecedor + " AS INT)) AS Ultimo FROM " + DALIDENT.Tables.Fornecedor + " WHERE (ISNUMERIC(" + DALIDENT.Fornecedor.Columns.CodigoFornecedor + ") <> 0)"
        Dim mDTQ As DataTable = SQL.Q(BdItem.Ident, q, SQL.EmptyParam)
        ' An aggregate query without GROUP BY returns one row, so this branch only guards an empty
        ' result. It returns the larger of 0 and the accounting code.
        If mDTQ.Rows.Count = 0 Then
            Return lista.Max
        Else
            Dim mUltimoCodigoIdent As Integer = DataRows.Try(Of Integer)(mDTQ.Rows(0), "Ultimo", 0)
            If mUltimoCodigoIdent < 0 Then
                mUltimoCodigoIdent = 0
            End If
            lista.Add(mUltimoCodigoIdent)
            Return lista.Max
        End If
    End Function
End Class
End Namespace
