Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
    Partial Public Class ExportacoesService

        ''' <summary>
        ''' The id of the MISI staff export report of the year and month (RelatorioExportacaoFicheiros), the
        ''' latest when there are several; 0 when there is none yet, so that the caller's record is a new one.
        ''' </summary>
        Public Function DaIdExportacaoPessoalMISI(ByVal Ano As Integer, ByVal Mes As Integer) As Integer
            Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP,
                                       "SELECT MAX(" & DALVENC.RelatorioExportacaoFicheiro.Columns.Id & ") AS Id FROM " & DALVENC.RelatorioExportacaoFicheiro.Schema.TableName &
                                       " WHERE (" & DALVENC.RelatorioExportacaoFicheiro.Columns.Ano & " = @Ano) AND (" & DALVENC.RelatorioExportacaoFicheiro.Columns.Mes & " = @Mes)",
                                       SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
            If T.Rows.Count = 0 Then Return 0
            Return T.Rows(0).Try("Id", 0)
        End Function

        ''' <summary>The postal codes the staff records use (T_CODIGOS_POSTAIS by the staff's ID_CodPostal).</summary>
        Public Function DaListaCodigosPostaisExportarPessoal() As List(Of DALMISI.T_Codigos_Postai)
            Dim Ids As List(Of Integer) = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                                "SELECT DISTINCT " & DALPESSOAL.Pessoal.Columns.Id_CodPostal & " AS Id FROM " & DALPESSOAL.Tables.Pessoal & " WHERE (" & DALPESSOAL.Pessoal.Columns.Id_CodPostal & " > 0)").
                                          Rows.Cast(Of DataRow).Select(Function(r) r.Try("Id", 0)).ToList()
            If Ids.Count = 0 Then Return New List(Of DALMISI.T_Codigos_Postai)
            Return DALMISI.DB.Select().From(DALMISI.T_Codigos_Postai.Schema).Where(DALMISI.T_Codigos_Postai.Columns.Pk_T_Codigos_Postais).In(Ids).
                ExecuteAsCollection(Of DALMISI.T_Codigos_PostaiCollection)().ToList()
        End Function


    End Class
End Namespace
