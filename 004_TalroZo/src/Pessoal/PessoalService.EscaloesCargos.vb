' Manages an employee's service records: salary steps, duty posts and discounts, along with
' internship deletion and checks that sort a category ID into fixed groups. Read methods run
' SubSonic queries, or a SQL string with one parameter, and copy each DataRow into a DTO, turning
' database nulls into empty strings or fallback values. Write methods load a DAL record by key,
' copy DTO fields onto it and call Save with the user/IP text. Delete methods first read the
' record and write an audit entry through PessoalServiceNew.SaveAlteracaoIdentificacao, then
' delete by key.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports SubSonic
Imports System.Data
Imports MilaLia.Auxilio
Imports MilaLia.Utilizadores
Imports InovarDal.DALPESSOAL
Imports ICSharpCode.SharpZipLib.Zip
Imports MilaLia
Imports Newtonsoft.Json
Imports MilaLia.Reporting
Imports ServiceStack.OrmLite
Imports Telerik.Reporting
Imports TalroZo.DALUtils
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL

Namespace Pessoal
Partial Public Class PessoalService

    ''' <summary>
    ''' Reads the internship and its type before deleting, because the audit text is built from that
    ''' record's type and designation and the record is gone after Delete.
    ''' </summary>
    Public Sub ApagaEstagioPessoal(IDEstagio As Integer, UtilizadorLOG As String)
        If IDEstagio <> 0 Then
            Dim OEstagio As New DALPESSOAL.PessoalEstagio(IDEstagio)
            Dim ofuncs As New PessoalServiceNew

            Dim TipoEstagio As New Me_TipoEstagio(OEstagio.TipoEstagio)
            ' The audit line joins type and designation with " » " and writes "--" as the value
            ' field.
            ofuncs.SaveAlteracaoIdentificacao(OEstagio.Fk_Pessoal, "ESTAGIOS - Apagou", TipoEstagio.Tipo & " » " & OEstagio.Designacao, "--", UtilizadorLOG)
        End If
        DALPESSOAL.PessoalEstagio.Delete(IDEstagio)
    End Sub


    ''' <summary>
    ''' Returns every step row whose Escalao text is "0", ordered by Indice; the zero first argument
    ''' to each DTO marks it as a step definition, not a step assigned to an employee.
    ''' </summary>
    Public Function DaListaEscaloesDocenteNivel2() As List(Of DTOEscaloesPessoal)
        Dim lista As New List(Of DTOEscaloesPessoal)
        Dim Listaescaloes As DataSet = DALPESSOAL.DB.Select(Escalo.Columns.Pk_Escaloes, Escalo.Columns.Escalao, Escalo.Columns.Anos, Escalo.Columns.Indice, Escalo.Columns.Vencimento, Escalo.Columns.PosicaoRemuneratoria) _
                                                             .From(Escalo.Schema) _
                                                             .Where(Escalo.Columns.Escalao).IsEqualTo("0") _
                                                             .OrderAsc(Escalo.Columns.Indice) _
                                                             .ExecuteDataSet

        For Each r As DataRow In Listaescaloes.Tables(0).Rows
            ' Empty strings go where DaListaEscaloesPessoalExistente passes the change and planned
            ' dates.
            lista.Add(New DTOEscaloesPessoal(0, r("PK_Escaloes"), r("Escalao"), r("Anos"), r("Indice"), r("Vencimento"), "", "", r("PosicaoRemuneratoria")))
        Next
        Return lista
    End Function

    ''' <summary>
    ''' Lists a category's steps through the GrupoEscalao join on IDCategoria, leaving out rows with
    ''' Indice 0 and rows flagged Adicional.
    ''' </summary>
    Public Function DaListaEscaloesPessoalNovo(IDCategoria As Integer, Optional incluiEscaloesDocenteNivel2 As Boolean = False) As List(Of DTOEscaloesPessoal)
        Dim lista As New List(Of DTOEscaloesPessoal)
        Dim Listaescaloes As DataSet = DALPESSOAL.DB.Select(Escalo.Columns.Pk_Escaloes, Escalo.Columns.Escalao, Escalo.Columns.Anos, Escalo.Columns.Indice, Escalo.Columns.Vencimento, Escalo.Columns.PosicaoRemuneratoria) _
                                                             .From(Escalo.Schema) _
                                                             .InnerJoin(GrupoEscalao.Pk_GrupoEscalaoColumn, Escalo.IDGrupoEscalaoColumn) _
                                                             .Where(GrupoEscalao.Columns.IDCategoria).IsEqualTo(IDCategoria) _
                                                             .And(Escalo.Columns.Indice).IsNotEqualTo(0) _
                                                             .And(Escalo.Columns.Adicional).IsEqualTo(0) _
                                                             .OrderAsc(Escalo.Columns.Indice) _
                                                             .ExecuteDataSet
        For Each r As DataRow In Listaescaloes.Tables(0).Rows
            lista.Add(New DTOEscaloesPessoal(0, r("PK_Escaloes"), r("Escalao"), r("Anos"), r("Indice"), r("Vencimento"), "", "", r("PosicaoRemuneratoria")))
        Next

        ' The extra steps are appended after the sorted category steps, so with this flag set the
        ' whole list is not ordered by Indice as one sequence.
        If incluiEscaloesDocenteNivel2 Then
            lista.AddRange(DaListaEscaloesDocenteNivel2())
        End If

        Return lista
    End Function

    ''' <summary>
    ''' Same query as DaListaEscaloesPessoalNovo, but rows flagged Adicional are kept and the flag
    ''' is also selected so each DTO can carry it.
    ''' </summary>
    Public Function DaListaEscaloesPessoalNovo_ComAdicionais(IDCategoria As Integer) As List(Of DTOEscaloesPessoal)
        Dim lista As New List(Of DTOEscaloesPessoal)
        Dim Listaescaloes As DataSet = DALPESSOAL.DB.Select(Escalo.Columns.Pk_Escaloes, Escalo.Columns.Escalao, Escalo.Columns.Anos, Escalo.Columns.Indice, Escalo.Columns.Vencimento, Escalo.Columns.PosicaoRemuneratoria, Escalo.Columns.Adicional) _
                                                             .From(Escalo.Schema) _
                                                             .InnerJoin(GrupoEscalao.Pk_GrupoEscalaoColumn, Escalo.IDGrupoEscalaoColumn) _
                                                             .Where(GrupoEscalao.Columns.IDCategoria).IsEqualTo(IDCategoria) _
                                                             .And(Escalo.Columns.Indice).IsNotEqualTo(0) _
                                                             .OrderAsc(Escalo.Columns.Indice) _
                                                             .ExecuteDataSet
        For Each r As DataRow In Listaescaloes.Tables(0).Rows
            Dim strAdicional As String = "0"

            ' The flag becomes "1" or "0" text; a null or unreadable value falls back to False and
            ' gives "0".
            If DataRows.Try(Of Boolean)(r, "Adicional", False) Then strAdicional = "1"

            ' The flag text goes in the eighth argument, the position where
            ' DaListaEscaloesPessoalExistente passes the planned-date text.
            lista.Add(New DTOEscaloesPessoal(0, r("PK_Escaloes"), r("Escalao"), r("Anos"), r("Indice"), r("Vencimento"), "", strAdicional, r("PosicaoRemuneratoria")))
        Next

        Return lista
    End Function

    ''' <summary>
    ''' Returns the steps already assigned to the employee, ordered by Indice; IDCategoria is used
    ''' only when the employee has none.
    ''' </summary>
    Public Function DaListaEscaloesPessoalExistente(IDFuncionario As Integer, IDCategoria As Integer) As List(Of DTOEscaloesPessoal)
        Dim lista As New List(Of DTOEscaloesPessoal)
        Dim Listaescaloes As DataSet = DALPESSOAL.DB.Select(PessoalEscalo.Columns.Pk_PessoalEscaloes, PessoalEscalo.Columns.IDEscalao, Escalo.Columns.Escalao, Escalo.Columns.Anos, Escalo.Columns.Indice, Escalo.Columns.Vencimento, PessoalEscalo.Columns.DataAlteracao, PessoalEscalo.Columns.DataPrevista, Escalo.Columns.PosicaoRemuneratoria) _
                                                             .From(PessoalEscalo.Schema) _
                                                             .InnerJoin(Escalo.Pk_EscaloesColumn, PessoalEscalo.IDEscalaoColumn) _
                                                             .Where(PessoalEscalo.Columns.IDFuncionario).IsEqualTo(IDFuncionario) _
                                                             .OrderAsc(Escalo.Columns.Indice) _
                                                             .ExecuteDataSet
        For Each r As DataRow In Listaescaloes.Tables(0).Rows
            Dim daa As String = ""
            Dim dap As String = ""
            Dim posicaoRemuneratoria As String = ""
            ' Null dates stay empty strings; non-null dates go through Visual Basic's implicit
            ' Date-to-String conversion, so their format follows the current culture and not the
            ' fixed dd/mm/yyyy used for posts and discounts.
            If r("DataAlteracao") IsNot DBNull.Value Then daa = r("DataAlteracao")
            If r("DataPrevista") IsNot DBNull.Value Then dap = r("DataPrevista")
            If r("PosicaoRemuneratoria") IsNot DBNull.Value Then posicaoRemuneratoria = r("PosicaoRemuneratoria")
            lista.Add(New DTOEscaloesPessoal(r("PK_PessoalEscaloes"), r("IDEscalao"), r("Escalao"), r("Anos"), r("Indice"), r("Vencimento"), daa, dap, posicaoRemuneratoria))
        Next

        ' Fallback: an employee with no assigned steps gets the category's step definitions, each
        ' with 0 as its first value and empty dates.
        If Listaescaloes.Tables(0).Rows.Count = 0 Then
            lista = DaListaEscaloesPessoalNovo(IDCategoria)
        End If
        Return lista
    End Function
    ''' <summary>
    ''' Case lists are fixed category IDs; this one shares no value with VerificaDocentedoQZP or
    ''' VerificaDocenteContratado.
    ''' </summary>
    Public Function VerificaDocentedoQuadro(IDCategoria As Integer) As Boolean
        Select Case IDCategoria
            Case 180, 181, 261, 262, 267, 268, 275, 276, 281, 282, 283, 284, 285, 286, 292, 293, 294, 295, 296, _
                 297, 338, 339
                Return True
        End Select
        Return False
    End Function
    Public Function VerificaDocentedoQuadroEQuadroQZP(IDCategoria As Integer) As Boolean
        Select Case IDCategoria
            ' This is the union of the quadro list above and the QZP list below.
            Case 180 To 183, 261 To 264, 267 To 270, 275 To 278, 281 To 286, 292 To 297, 338 To 341
                Return True
        End Select
        Return False
    End Function
    Public Function VerificaDocentedoQZP(IDCategoria As Integer) As Boolean
        Select Case IDCategoria
            Case 182, 183, 263, 264, 269, 270, 277, 278, 340, 341
                Return True
        End Select
        Return False
    End Function
    ''' <summary>
    ''' No ID here appears in the quadro or QZP lists, so a category passes at most one of this
    ''' check and VerificaDocentedoQuadroEQuadroQZP.
    ''' </summary>
    Public Function VerificaDocenteContratado(IDCategoria As Integer) As Boolean
        Select Case IDCategoria
            Case 259, 260, 265, 266, 271, 272, 279, 280, 332, 333, 334, 335, 336, 337, 342, 343, 344
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Lists the employee's posts joined to their post definitions, with the latest DataInicio
    ''' first.
    ''' </summary>
    Public Function DaListaPessoalCargos(IDFuncionario As Integer) As List(Of DTOPessoalCargos)
        Dim lista As New List(Of DTOPessoalCargos)
        Dim ListaPC As DataSet = DALPESSOAL.DB.Select(PessoalCargo.Columns.Pk_PessoalCargo, PessoalCargo.Columns.Fk_Cargo, PessoalCargo.Columns.AnoCivil, PessoalCargo.Columns.AnoLectivo, PessoalCargo.Columns.DataInicio, PessoalCargo.Columns.DataTermo, PessoalCargo.Columns.HorasCargo, PessoalCargo.Columns.ReducaoCL, Me_CargoSituacao_Pd.Columns.CodCargo, Me_CargoSituacao_Pd.Columns.DesignacaoEscola, Me_CargoSituacao_Pd.Columns.ECargo) _
                                                                .From(PessoalCargo.Schema) _
                                                                .InnerJoin(Me_CargoSituacao_Pd.Pk_CargoSituacaoPDColumn, PessoalCargo.Fk_CargoColumn) _
                                                                .Where(PessoalCargo.Columns.Fk_Pessoal).IsEqualTo(IDFuncionario) _
                                                                .OrderDesc(PessoalCargo.Columns.DataInicio) _
                                                                .ExecuteDataSet

        For Each r As DataRow In ListaPC.Tables(0).Rows
            ' A post counts as active when ECargo is null or exactly "N"; for example "S" gives
            ' False.
            Dim ativo As Boolean = True
            Dim dini As String = ""
            Dim dterm As String = ""

            If r("ECargo") IsNot DBNull.Value Then
                ativo = r("ECargo") = "N"
            End If
            If r("DataInicio") IsNot DBNull.Value Then
                ' The null check comes first, so the 1900-01-01 fallback is used only when a
                ' non-null value cannot be read as a date; dates are written as zero-padded
                ' dd/mm/yyyy text.
                dini = Dates.To_ddmmyyyy_ZeroPadded(DataRows.Try(Of Date)(r, "DataInicio", New DateTime(1900, 1, 1)))
            End If
            If r("DataTermo") IsNot DBNull.Value Then
                dterm = Dates.To_ddmmyyyy_ZeroPadded(DataRows.Try(Of Date)(r, "DataTermo", New DateTime(1900, 1, 1)))
            End If

            ' A missing CodCargo becomes "0" and a missing DesignacaoEscola becomes an empty
            ' string; HorasCargo and ReducaoCL are passed as read.
            lista.Add(New DTOPessoalCargos(r("Pk_PessoalCargo"), IDFuncionario, r("FK_Cargo"), ativo, r("AnoCivil"), r("AnoLectivo"), DataRows.Try(Of String)(r, "CodCargo", "0"), DataRows.Try(Of String)(r, "DesignacaoEscola", ""), dini, dterm, r("HorasCargo"), r("ReducaoCL")))
        Next
        Return lista
    End Function
    ''' <summary>
    ''' FKPessoal is used only for the audit entry; the delete uses IDPessoalCargo alone.
    ''' </summary>
    Public Sub ApagaPessoalCargo(IDPessoalCargo As Integer, FKPessoal As Integer, UtilizadorLOG As String)
        'Guardar Auditoria
        If IDPessoalCargo <> 0 Then
            Dim ofuncs As New PessoalServiceNew
            Dim rec As New DALPESSOAL.PessoalCargo(IDPessoalCargo)
            ' The audit entry is written only when the key loads an existing row; the delete below
            ' runs in every case.
            If Not rec.IsNew Then

                Dim Cargo As String = ""
                Dim mecs As New DALPESSOAL.Me_CargoSituacao_Pd(rec.Fk_Cargo)
                ' If the post definition is not found, the audit text shows an empty post name.
                If Not mecs.IsNew Then Cargo = mecs.Cargo_Situacao
                ' The summary is cut to its first 255 characters by Left.
                Dim lg As String = Left("Ano Letivo: " & rec.AnoLectivo & "; Cargo: " & Cargo & "; Horas: " & rec.HorasCargo & "; Redução: " & rec.ReducaoCL & "", 255)
                ofuncs.SaveAlteracaoIdentificacao(FKPessoal, "CARGOS", lg, "Apagou", UtilizadorLOG)
            End If
        End If

        DALPESSOAL.PessoalCargo.Delete(IDPessoalCargo)
    End Sub
    ''' <summary>
    ''' Each DTO is saved as its own record through its PK_PessoalCargo, so rows saved before a
    ''' failing row stay saved.
    ''' </summary>
    Public Sub GravaCargosSituacaoPessoal(Lista As List(Of DTOPessoalCargos), LogUtilizadorIP As String)
        For Each r In Lista
            Dim rec As New DALPESSOAL.PessoalCargo(r.PK_PessoalCargo)
            rec.Fk_Pessoal = r.FK_Pessoal
            rec.Fk_Cargo = r.FK_Cargo
            rec.AnoCivil = r.Ano_Civil
            rec.AnoLectivo = r.Ano_Lectivo
            ' An empty date string clears the column through the HasValue flag; any other text is
            ' parsed by CDate in the current culture and its time part is dropped.
            If r.Data_Inicio = "" Then
                rec.DataInicioHasValue = False
            Else
                rec.DataInicio = CDate(r.Data_Inicio).Date
            End If
            If r.Data_Termo = "" Then
                rec.DataTermoHasValue = False
            Else
                rec.DataTermo = CDate(r.Data_Termo).Date
            End If

            rec.HorasCargo = r.Num_Horas
            rec.ReducaoCL = r.Reducao_CL

            rec.Save(LogUtilizadorIP)
        Next

    End Sub

    ''' <summary>
    ''' Saves one discount line for PKPessoal; for a garnishment (Penhora) type it then saves the
    ''' attached details.
    ''' </summary>
    Public Sub GravaPessoalDescontos(r As DTOPessoalDescontos, PKPessoal As Integer, LogUtilizadorIP As String)
        Dim rec As New DALPESSOAL.PessoalDesconto(r.PK_PessoalDesconto)
        rec.Fk_Pessoal = PKPessoal
        rec.Fk_Desconto = r.FK_Desconto
        rec.NumBeneficiario = r.NumBeneficiario
        rec.Fk_TaxaSS = r.FK_TaxaSS
        rec.ADSEObrigatoria = r.ADSE_Obrigatoria
        rec.ValorPercentagem = r.Valor_Percentagem
        ' Trimming first means a date made only of spaces also clears DataLimite; unlike the post
        ' dates, the parsed value keeps its time part.
        If Trim(r.Data_Limite) = "" Then
            rec.DataLimiteHasValue = False
        Else
            rec.DataLimite = CDate(r.Data_Limite)
        End If
        rec.TipoValorPercent = r.Tipo_ValorPercentagem
        rec.Recebe_MultiMoeda = r._RecebeMultiMoeda
        rec.ValorDesconto_MultiMoeda = r._ValorMultiMoeda
        rec.ObsDesconto = r._ObservacoesDesconto
        rec.Save(LogUtilizadorIP)

        ' The details are saved after the discount so that rec.Pk_PessoalDescontos, read after
        ' Save, links them to this discount row; with no details attached, nothing more is saved.
        If r.Tipo_Desconto = DTOVencimentoDesconto.eTipoDesconto.Penhora Then
            If r._DescontoPenhoraDetalhes IsNot Nothing Then
                Dim penhsrv As New PenhorasService()
                penhsrv.SavePessoalPenhora(PKPessoal, rec.Pk_PessoalDescontos, r._DescontoPenhoraDetalhes, LogUtilizadorIP)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Lists the employee's discounts with their definitions; the SQL is built by SubSonic and then
    ''' extended by hand with WHERE and ORDER BY.
    ''' </summary>
    Public Function DaListaPessoalDescontos(IDFuncionario As Integer, OrdenarPenhoras As Boolean) As List(Of DTOPessoalDescontos)
        Dim lista As New List(Of DTOPessoalDescontos)
        Dim sqlText As String = DB.Select(PessoalDesconto.Columns.Pk_PessoalDescontos,
                                      PessoalDesconto.Columns.Fk_Pessoal,
                                      PessoalDesconto.Columns.Fk_Desconto,
                                      PessoalDesconto.Columns.NumBeneficiario,
                                      PessoalDesconto.Columns.Fk_TaxaSS,
                                      PessoalDesconto.Columns.ADSEObrigatoria,
                                        Desconto.Columns.DescontoX,
                                      Tables.Desconto & "." & Desconto.Columns.Descricao & " AS Descricao",
                                      PessoalDesconto.Columns.ValorPercentagem,
                                      PessoalDesconto.Columns.DataLimite,
                                      Desconto.Columns.TipoDesconto,
                                      PessoalDesconto.Columns.TipoValorPercent,
                                      PessoalDesconto.Columns.ValorDesconto_MultiMoeda,
                                      PessoalDesconto.Columns.Recebe_MultiMoeda,
                                      PessoalDesconto.Columns.ObsDesconto).
                                 From(PessoalDesconto.Schema).
                                 InnerJoin(Desconto.Pk_DescontoColumn, PessoalDesconto.Fk_DescontoColumn).
                                 LeftOuterJoin(TaxasSegurancaSocial.Pk_TaxaSegurancaSocialColumn, PessoalDesconto.Fk_TaxaSSColumn).
                                 LeftOuterJoin(PessoalPenhora.Fk_PessoalDescontoColumn, PessoalDesconto.Pk_PessoalDescontosColumn).
                              BuildSqlStatement()
        ' The employee ID is bound as the @IDFuncionario parameter, not pasted into the text; each
        ' added piece ends with a space so the next clause stays separate.
        sqlText += "WHERE (" & PessoalDesconto.Fk_PessoalColumn.QualifiedName & " = @IDFuncionario) "

        sqlText += "ORDER BY " & Desconto.OrdemColumn.QualifiedName & " "

        ' The left join to PessoalPenhora is what lets penhora start date act as a second sort key
        ' after the discount's Ordem.
        If OrdenarPenhoras Then
            sqlText += " , " & PessoalPenhora.DataInicioPenhoraColumn.QualifiedName & " "
        End If

        Dim Listadt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sqlText, SQL.Parameter(Of Integer)("IDFuncionario", IDFuncionario))
        For Each r As DataRow In Listadt.Rows
            ' Missing values fall back to 0 for numbers and empty strings for text; DataLimite
            ' becomes zero-padded dd/mm/yyyy text or stays empty.
            Dim vp As Double = DataRows.Try(Of Double)(r, "ValorPercentagem", 0)
            Dim dl As String = ""
            If r("DataLimite") IsNot DBNull.Value Then dl = Dates.To_ddmmyyyy_ZeroPadded(DataRows.Try(Of Date)(r, "DataLimite", New DateTime(1900, 1, 1)))
            Dim tvalper = DataRows.Try(Of String)(r, "TipoValorPercent", "")
            Dim obs As String = DataRows.Try(Of String)(r, "ObsDesconto", "")
            Dim pk As Integer = DataRows.Try(Of Integer)(r, "Pk_PessoalDescontos", 0)
            Dim tp As Integer = DataRows.Try(Of Integer)(r, "TipoDesconto", 0)

            Dim PenhoraDadosDetalhe As DTOPessoalPenhora = Nothing
            ' Garnishment details are fetched by the discount key for each penhora-type row, one
            ' extra service call per such row; other types keep Nothing.
            If tp = DTOVencimentoDesconto.eTipoDesconto.Penhora Then
                Dim penhsrv As New PenhorasService()
                PenhoraDadosDetalhe = penhsrv.GetPessoalPenhoras(pk)
            End If

            lista.Add(New DTOPessoalDescontos(pk, r("FK_Pessoal"), r("FK_Desconto"), tp, r("Desconto"), r("Descricao"), r("NumBeneficiario"), r("FK_TaxaSS"), r("ADSEObrigatoria"), vp, dl, tvalper, DataRows.Try(Of Boolean)(r, "Recebe_MultiMoeda", False), DataRows.Try(Of Double)(r, "ValorDesconto_MultiMoeda", 0), obs, PenhoraDadosDetalhe))
        Next
        Return lista
    End Function
    ''' <summary>
    ''' True when the employee has at least one discount whose definition has the given
    ''' TipoDesconto; DISTINCT on the key means only whether rows exist matters, not how many.
    ''' </summary>
    Public Function checkPessoalTemDescontoX(IDFuncionario As Integer, TipoDesconto As Integer) As Boolean
        Dim ds As DataSet = DALPESSOAL.DB.Select("DISTINCT " & PessoalDesconto.Columns.Pk_PessoalDescontos) _
                                           .From(PessoalDesconto.Schema) _
                                           .InnerJoin(Desconto.Pk_DescontoColumn, PessoalDesconto.Fk_DescontoColumn) _
                                           .Where(PessoalDesconto.Columns.Fk_Pessoal).IsEqualTo(IDFuncionario) _
                                           .And(Desconto.Columns.TipoDesconto).IsEqualTo(TipoDesconto) _
                                           .ExecuteDataSet()


        Return ds.Tables(0).Rows.Count > 0
    End Function
End Class
End Namespace
