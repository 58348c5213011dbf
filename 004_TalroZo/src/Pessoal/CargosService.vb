' Lists, checks, saves and soft-deletes rows of the Me_CargoSituacao_Pd table, turning them into
' DTOCargosDocente objects. Both listing methods drop any row whose CodCargo appears in the list
' ExportacoesService returns for the given year. Deleting only stamps DeletedON and DeletedBY,
' which is why the active-only listing and the designation check look at whether DeletedON is
' null. Saving rewrites the code, ECargo and situation text only for new or manually registered
' rows, while the designation and manual flag are written every time.
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports InovarDal

Namespace Pessoal
Public Class CargosService

    ''' <summary>
    ''' With SoAtivos True soft-deleted rows are skipped; with False they are returned with the
    ''' deleted flag set. Rows come ordered by DesignacaoEscola.
    ''' </summary>
    Public Function GetListaCargosSituacaoDocente(AnoLetivo As Integer, ByVal SoAtivos As Boolean) As List(Of DTOCargosDocente)
        Dim exportacoes As New ExportacoesService
        Dim lista As New List(Of DTOCargosDocente)
        Dim listaCargosNaoExportar As List(Of String) = exportacoes.GetListaCargosNaoExportar(AnoLetivo)
        Dim dr As DataSet = DALPESSOAL.DB.Select().From(DALPESSOAL.Me_CargoSituacao_Pd.Schema).OrderAsc(DALPESSOAL.Me_CargoSituacao_Pd.Columns.DesignacaoEscola).ExecuteDataSet
        For Each row As DataRow In dr.Tables(0).Rows
            ' A missing CodCargo reads as "" and is compared as text against the excluded codes.
            If listaCargosNaoExportar.Contains(row.Try(Of String)("CodCargo", "")) Then Continue For
            Dim isSoftDeleted As Boolean = False
            If Not row("DeletedON") Is DBNull.Value Then
                isSoftDeleted = True
            End If
            If SoAtivos AndAlso isSoftDeleted Then Continue For
            lista.Add(New DTOCargosDocente(row.Try(Of Integer)("PK_CargoSituacaoPD", 0), row.Try(Of String)("CodCargo", "0"), row.Try(Of String)("Cargo_Situacao", ""), row.Try(Of String)("DesignacaoEscola", ""), row.Try(Of Boolean)("RegistoManual", False), isSoftDeleted))
        Next
        Return lista
    End Function
    ''' <summary>
    ''' Only rows with RegistoManual equal to 0 are read, soft-deleted ones included, and every
    ''' entry is built with the deleted flag False.
    ''' </summary>
    Public Function GetListaCargosSituacaoDocenteParaEquivalencia(AnoLetivo As Integer) As List(Of DTOCargosDocente)
        Dim exportacoes As New ExportacoesService
        Dim lista As New List(Of DTOCargosDocente)
        Dim listaCargosNaoExportar As List(Of String) = exportacoes.GetListaCargosNaoExportar(AnoLetivo)
        Dim dr As DataSet = DALPESSOAL.DB.Select().From(DALPESSOAL.Me_CargoSituacao_Pd.Schema).
                Where(DALPESSOAL.Me_CargoSituacao_Pd.Columns.RegistoManual).IsEqualTo(0).
                OrderAsc(DALPESSOAL.Me_CargoSituacao_Pd.Columns.DesignacaoEscola).ExecuteDataSet
        For Each row As DataRow In dr.Tables(0).Rows
            If listaCargosNaoExportar.Contains(row.Try(Of String)("CodCargo", "")) Then Continue For
            Dim codCargo As String = row.Try("CodCargo", "0")
            ' Keeps the first row per CodCargo in DesignacaoEscola order, so two rows with code
            ' "12" give one entry; the linear search makes this grow with the square of the row
            ' count.
            If lista.Exists(Function(x) x.CodCargo = codCargo) Then Continue For
            lista.Add(New DTOCargosDocente(row.Try(Of Integer)("PK_CargoSituacaoPD", 0), codCargo, row.Try(Of String)("Cargo_Situacao", ""), row.Try(Of String)("DesignacaoEscola", ""), row.Try(Of Boolean)("RegistoManual", False), False))
        Next
        Return lista
    End Function
    ''' <summary>
    ''' True when another non-deleted row, with a key different from FKCargo, already uses the same
    ''' designation; passing 0 for an unsaved record compares against all non-deleted rows.
    ''' </summary>
    Public Function CheckJaExisteCargo(FKCargo As Integer, DescricaoEscola As String) As Boolean
        Dim dr As DataSet = DALPESSOAL.DB.Select(DALPESSOAL.Me_CargoSituacao_Pd.Pk_CargoSituacaoPDColumn.QualifiedName).
        From(DALPESSOAL.Me_CargoSituacao_Pd.Schema).
        Where(DALPESSOAL.Me_CargoSituacao_Pd.Columns.DeletedON).IsNull.
        And(DALPESSOAL.Me_CargoSituacao_Pd.Columns.DesignacaoEscola).IsEqualTo(DescricaoEscola).
        And(DALPESSOAL.Me_CargoSituacao_Pd.Columns.Pk_CargoSituacaoPD).IsNotEqualTo(FKCargo).ExecuteDataSet
        Return dr.Tables(0).Rows.Count > 0
    End Function
    Public Function CheckJaExisteCargoAssociado(FKCargo As Integer) As List(Of String)
        Dim lista As New List(Of String)
        ' Builds "NumProc » Nome" strings for each person not marked deleted who is linked through
        ' PessoalCargo to the given row; an empty list means nobody is linked.
        Dim dr As DataSet = DALPESSOAL.DB.Select("DISTINCT " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName, DALPESSOAL.Pessoal.NomeColumn.QualifiedName).
        From(DALPESSOAL.Me_CargoSituacao_Pd.Schema).
        InnerJoin(DALPESSOAL.PessoalCargo.Fk_CargoColumn, DALPESSOAL.Me_CargoSituacao_Pd.Pk_CargoSituacaoPDColumn).
        InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.PessoalCargo.Fk_PessoalColumn).
        Where(DALPESSOAL.Me_CargoSituacao_Pd.Columns.Pk_CargoSituacaoPD).IsEqualTo(FKCargo).
        And(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0).ExecuteDataSet
        For Each row As DataRow In dr.Tables(0).Rows
            lista.Add(row.Try("NumProc", "0") & " » " & row.Try("Nome", ""))
        Next
        Return lista
    End Function
    Public Sub SaveCargoSituacaoDocente(DTOCargo As DTOCargosDocente, UtilizadorLOG As String)
        ' Loads by primary key; a key with no row gives an object with IsNew set, which Save then
        ' inserts.
        Dim dbcargo As New DALPESSOAL.Me_CargoSituacao_Pd(DTOCargo.PKCargoSitucaoPD)
        If dbcargo.IsNew OrElse dbcargo.RegistoManual Then
            ' CInt throws if CodCargo is not numeric text.
            dbcargo.CodCargo = CInt(DTOCargo.CodCargo)
            dbcargo.ECargo = GetECargo(CInt(DTOCargo.CodCargo))
            dbcargo.Cargo_Situacao = DTOCargo.CargoSituacao
        End If
        dbcargo.DesignacaoEscola = DTOCargo._DescricaoEscola
        dbcargo.RegistoManual = DTOCargo._RegistoManual
        dbcargo.Save(UtilizadorLOG)
    End Sub
    Public Sub DeleteCargoSituacaoDocente(FKCargo As Integer, UtilizadorLOG As String)
        ' A key of 0 means no record was chosen, so nothing is done.
        If FKCargo = 0 Then Exit Sub
        Dim dbcargo As New DALPESSOAL.Me_CargoSituacao_Pd(FKCargo)
        If dbcargo.IsNew Then Exit Sub
        ' Rows whose RegistoManual is set and False are left untouched; a null flag lets the
        ' deletion go ahead.
        If dbcargo.RegistoManualHasValue AndAlso Not dbcargo.RegistoManual Then Exit Sub
        dbcargo.DeletedON = Date.Now
        dbcargo.DeletedBY = UtilizadorLOG
        dbcargo.Save(UtilizadorLOG)
    End Sub
    Private Function GetECargo(codCargo As Integer) As String
        ' Reads a row with this CodCargo to reuse its ECargo; when none exists the default "N" is
        ' returned.
        Dim novo As New DALPESSOAL.Me_CargoSituacao_Pd(DALPESSOAL.Me_CargoSituacao_Pd.Columns.CodCargo, codCargo)
        If novo.IsNew Then Return "N"
        Return novo.ECargo
    End Function
End Class
End Namespace
