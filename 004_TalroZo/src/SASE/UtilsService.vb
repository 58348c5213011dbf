' Lookup and configuration helpers for SASE. They list requisitioners and payment methods through
' SubSonic queries, and delegate supplier lists to GLOBAL_.FornecedoresService. The SIGE3 web
' service URL is read from and written to the first row of the EnsinoBasico configuration table,
' and each change is logged through LogsService. A school NIF is allowed to create a new year
' unless it appears in an exclusion list.
Imports System.Web.UI.WebControls
Imports InovarDal.DALSASE
Imports TalroZo.DALDTOsSASE
Imports SubSonic
Imports TalroZo.DALDTOs
Imports EnsinoBasicoDAL = InovarDal.DALENSINOBASICO

Namespace SASE
    Public Class UtilsService


        ''' <summary>
        ''' SoAtivos keeps only rows with Activo different from 0; both branches order by name. Only
        ''' CodigoInterno is read with a default. The other columns are read directly from the row.
        ''' </summary>
        Public Function GetListaRequisitantes(IDEscola As Integer, SoAtivos As Boolean) As List(Of DTORequisitante)
            Dim ListaR As New List(Of DTORequisitante)
            Dim dsR = New DataSet
            If (SoAtivos = True) Then
                dsR = DB.Select().From(Requisitante.Schema).Where(Requisitante.Columns.Fk_Escola).IsEqualTo(IDEscola).And(Requisitante.Columns.Activo).IsNotEqualTo(0).OrderAsc(Requisitante.Columns.Nome).ExecuteDataSet
            Else
                dsR = DB.Select().From(Requisitante.Schema).Where(Requisitante.Columns.Fk_Escola).IsEqualTo(IDEscola).OrderAsc(Requisitante.Columns.Nome).ExecuteDataSet
            End If
            For Each rowR As DataRow In dsR.Tables(0).Rows
                ListaR.Add(New DTORequisitante(rowR("PK_Requisitante"), rowR("FK_Utilizador"), rowR("TipoRequisitante"), rowR("NomeRequisitante"), rowR("Activo"), rowR.Try(Requisitante.Columns.CodigoInterno, "")))
            Next
            Return ListaR
        End Function

        Public Function GetListaFormaPagamento() As List(Of DTOFormaPagamento)
            Dim ListaFP As New List(Of DTOFormaPagamento)
            ' Results are ordered by Sigla and returned in that order.
            Dim dsFP = DB.Select().From(FormaPagamento.Schema).OrderAsc(FormaPagamento.Columns.Sigla).ExecuteDataSet
            For Each rowFP As DataRow In dsFP.Tables(0).Rows
                ListaFP.Add(New DTOFormaPagamento(rowFP("PK_FormaPagamento"), rowFP("Tipo"), rowFP("Sigla"), rowFP("Descricao")))
            Next
            Return ListaFP
        End Function

        Public Function GetListaDeFornecedores(IDEscola As Integer) As List(Of DTOFornecedor)
            Dim servFornecedores As New GLOBAL_.FornecedoresService
            Return servFornecedores.GetListaFornecedores(IDEscola)
        End Function

        Public Function GetListaDeFornecedoresPorSector(IDEscola As Integer, lidsSectores As List(Of Integer)) As Dictionary(Of Integer, String)
            Dim servFornecedores As New GLOBAL_.FornecedoresService
            Return servFornecedores.GetListaFornecedoresPorSector(IDEscola, , lidsSectores)
        End Function

        ''' <summary>
        ''' Filters suppliers by type. If a supplier key repeats, the indexer assignment keeps the
        ''' last name instead of throwing.
        ''' </summary>
        Public Function GetDicIDFornecedorNome(IDEscola As Integer, TipoFornecedor As String) As Dictionary(Of Integer, String)
            Dim servFornecedores As New GLOBAL_.FornecedoresService
            Dim retDic As New Dictionary(Of Integer, String)

            For Each forn As DTOFornecedor In servFornecedores.GetListaFornecedores(IDEscola, , TipoFornecedor)
                retDic.Item(forn.PK_Fornecedor) = forn.Nome_Fornecedor
            Next

            Return retDic

        End Function


        ''' <summary>
        ''' The second Obsolete argument is True, so any call to this method is a compile error
        ''' rather than a warning.
        ''' </summary>
        <Obsolete("Usar a função GLOBAL_.UtilService.GetDicionarioMeses", True)>
        Public Function GetDicNumeroMesNomeMes() As Dictionary(Of Integer, String)
            Return GLOBAL_.UtilService.GetDicionarioMeses()
        End Function


        ''' <summary>
        ''' Only the first configuration row is read. No rows, or any exception, gives an empty
        ''' string.
        ''' </summary>
        Public Shared Function GetUrlSige3() As String
            Try
                Dim ds = EnsinoBasicoDAL.DB.Select(EnsinoBasicoDAL.Configuracao.Columns.Sige3WebServiceURL).From(EnsinoBasicoDAL.Configuracao.Schema).ExecuteDataSet()
                If (ds.Tables(0).Rows.Count <> 0) Then
                    Dim utilserv As New GLOBAL_.UtilService
                    Return utilserv.TryGetValue(ds.Tables(0).Rows(0)(0), "")
                Else
                    Return ""
                End If
            Catch ex As Exception
                Return ""
            End Try
        End Function
        ''' <summary>
        ''' Saves only when the new URL differs from the stored one, compared case-insensitively.
        ''' The audit user is "SASE-" plus the user, cut to 50 characters. The old and new values
        ''' are logged.
        ''' </summary>
        Public Sub SaveUrlSige3(Url As String, UtilizadorLOG As String)
            Dim servlog As New LogsService
            Try

                Dim ds = EnsinoBasicoDAL.DB.Select(EnsinoBasicoDAL.Configuracao.Columns.Pk_Configuracao,
                                   EnsinoBasicoDAL.Configuracao.Columns.Sige3WebServiceURL).From(EnsinoBasicoDAL.Configuracao.Schema).ExecuteDataSet()
                If (ds.Tables(0).Rows.Count <> 0) Then
                    Dim utilserv As New GLOBAL_.UtilService
                    Dim idconf As Integer = ds.Tables(0).Rows(0).Try("Pk_Configuracao", 0)
                    Dim urlanterior As String = ds.Tables(0).Rows(0).Try("Sige3WebServiceURL", "")

                    If (urlanterior.ToUpper <> Url.ToUpper) Then
                        Dim confObj As New EnsinoBasicoDAL.Configuracao(idconf)
                        ' IsNew here means no record was loaded for that key, so nothing is
                        ' written.
                        If confObj.IsNew Then Exit Sub ' não devia acontecer
                        confObj.Sige3WebServiceURL = Url
                        confObj.Save(Left("SASE-" & UtilizadorLOG, 50))

                        servlog.SaveLog("ALTEROU WEBSERVICE SIGE3", idconf, urlanterior, Url, Date.Now.Year, "", UtilizadorLOG)
                    End If
                End If
            Catch ex As Exception
                ' Errors are logged with the full exception text and not rethrown, so callers get
                ' no failure signal.
                servlog.SaveLog("ERRO GRAVAR WEBSERVICE SIGE3", 0, "", ex.ToString, Date.Now.Year, "", UtilizadorLOG)
            End Try
        End Sub


        Public Shared Function GetListaNifsSemPermissaoCriarNovoAno() As List(Of String)
            Dim lst As New List(Of String)
            'Lista de nifs de escolas

            Return lst
        End Function

        Public Shared Function NifTemPermissaoCriarNovoAno(NifEscola As String) As Boolean
            Dim lst As List(Of String) = GetListaNifsSemPermissaoCriarNovoAno()
            ' Permission means the NIF is absent from the list. The match is exact and
            ' case-sensitive, so an empty list allows every NIF.
            Return Not lst.Contains(NifEscola)
        End Function

    End Class


End Namespace
