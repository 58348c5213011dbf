Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace GLOBAL_
''' <summary>The lists the staff screens and exports choose from: the teaching zones (QZP) and the schools of provision.</summary>
Public Class ComboBoxService

    ''' <summary>
    ''' The teaching zones before 2024 (ME_QZP, the table the staff listings join on CodQZP): each with
    ''' its code, number and name, and its 2014 code (the code itself where the table keeps none);
    ''' with SoComCodigo2014, only those that have a 2014 code.
    ''' </summary>
    Public Function DaListaQZP(ByVal SoComCodigo2014 As Boolean) As List(Of DTOQZP)
        Dim L As List(Of DTOQZP) = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, "SELECT * FROM ME_QZP", SQL.EmptyParam).Rows.Cast(Of DataRow).Select(
            Function(r) New DTOQZP With {._IDQZP = r.Try("PK_QZP", 0), ._CodigoQZP = Trim(r.Try("CodQZP", "")), .CodQZP = Trim(r.Try("CodQZP", "")),
                                         ._CodigoQZP2014 = Trim(r.Try("CodQZP2014", r.Try("CodQZP", ""))), ._NumeroQZP = Trim(r.Try("NumeroQZP", "")), .QZP = r.Try("QZP", "")}).ToList()
        Return If(SoComCodigo2014, L.Where(Function(q) q._CodigoQZP2014 <> "").ToList(), L)
    End Function

    ''' <summary>The teaching zones from 2024 (ME_QZP2024): key, code, number and name (the code and number read as the ME_QZP columns, the name from QZPNovo).</summary>
    Public Function DaListaQZP_2024() As List(Of DTOQZP)
        Return SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, "SELECT * FROM " & DALPESSOAL.Tables.Me_QZP2024, SQL.EmptyParam).Rows.Cast(Of DataRow).Select(
            Function(r) New DTOQZP With {._IDQZP = r.Try(DALPESSOAL.Me_QZP2024.Columns.Pk_QZP2024, 0), .CodQZP = Trim(r.Try("CodQZP", "")), ._CodigoQZP = Trim(r.Try("CodQZP", "")),
                                         ._CodigoQZP2014 = "", ._NumeroQZP = Trim(r.Try("NumeroQZP", "")), .QZP = r.Try(DALPESSOAL.Me_QZP2024.Columns.QZPNovo, "")}).ToList()
    End Function

    ''' <summary>
    ''' The schools a person of the county can be provided in: the MISI schools of the school groups of
    ''' that county (ME_Concelhos' code against Agrupamentos_MISI.Concelho), open ones, by name.
    ''' </summary>
    Public Function DaListaEscolasProvimento(ByVal IDConcelho As Integer) As List(Of DTOEscolas)
        Dim CodConcelho As String = Trim(If(New DALPESSOAL.Me_Concelho(IDConcelho).CodConc, ""))
        If CodConcelho = "" Then Return New List(Of DTOEscolas)
        Dim E As String = DALMISI.Tables.Escolas_Misi, A As String = DALMISI.Tables.Agrupamentos_Misi
        Dim S As String = "SELECT " & E & "." & DALMISI.Escolas_Misi.Columns.Pk_EscolaMISI & " AS PK, " & E & "." & DALMISI.Escolas_Misi.Columns.Cod_Escola & " AS COD, " &
                          E & "." & DALMISI.Escolas_Misi.Columns.Agrup_Id & " AS AG, " & E & "." & DALMISI.Escolas_Misi.Columns.Nome & " AS NOME, " & E & "." & DALMISI.Escolas_Misi.Columns.Sede & " AS SEDE, " &
                          E & "." & DALMISI.Escolas_Misi.Columns.Freguesia & " AS FREG FROM " & E & " INNER JOIN " & A & " ON " & E & "." & DALMISI.Escolas_Misi.Columns.Agrup_Id & " = " & A & "." &
                          DALMISI.Agrupamentos_Misi.Columns.Pk_AgrupamentoMISI & " WHERE (" & A & "." & DALMISI.Agrupamentos_Misi.Columns.Concelho & " = @Conc) AND (ISNULL(" & E & "." &
                          DALMISI.Escolas_Misi.Columns.Encerrado & ", 0) = 0) ORDER BY " & E & "." & DALMISI.Escolas_Misi.Columns.Nome
        Return SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Misi, S, SQL.Parameter("Conc", CodConcelho)).Rows.Cast(Of DataRow).Select(
            Function(r) New DTOEscolas(r.Try("PK", 0), r.Try("COD", 0).ToString(), r.Try("AG", 0), r.Try("NOME", ""), r.Try("SEDE", ""), r.Try("FREG", ""), r.Try("AG", 0))).ToList()
    End Function

End Class
End Namespace
