' Reads and writes alinea records for a school, and their links to candidaturas, through SubSonic
' queries and the generated Alinea and CandidaturasAlinea classes. The list methods run one
' select, walk the first table of the returned DataSet and build one DTO per row, in description
' order. Saves and deletes go straight through the generated classes by primary key.
' VerificaExisteAlineaNaCandidatura reports whether any candidatura still links an alinea, which
' can be checked before ApagaAlinea. DaIDAlineaBolsaMerito finds one fixed, non-deletable alinea
' by its exact description.
Imports System.Collections.Generic
Imports System.Linq
Imports SubSonic
Imports InovarDal.DALSASE

Namespace SASE
Public Class AlineasService


    Public Function DaListaAlineas(ByVal IDEscola As Integer) As List(Of DALDTOsSASE.DTOAlinea)

        Dim L_Alineas As New List(Of DALDTOsSASE.DTOAlinea)
        Dim Dt As DataSet

        ' Only rows with PodeApagar = 1 for the given school are listed, so rows with PodeApagar =
        ' 0, such as the one DaIDAlineaBolsaMerito looks up, never appear here.
        Dt = DB.Select.From(Alinea.Schema).Where(Alinea.Columns.PodeApagar).IsEqualTo(1).And(Alinea.Columns.Fk_Escola).IsEqualTo(IDEscola).OrderAsc(Alinea.Columns.DescricaoAlinea).ExecuteDataSet

        For Each R As DataRow In Dt.Tables(0).Rows

            ' Row values are passed as Object in the DTO's argument order: key, description, then
            ' PodeApagar.
            L_Alineas.Add(New DALDTOsSASE.DTOAlinea(
                          R("PK_Alinea"),
                          R("DescricaoAlinea"),
                          R("PodeApagar")
                          ))

        Next

        Return L_Alineas

    End Function


    Public Function DaListaAlineasCandidatura(ByVal IDCandidatura As Integer) As List(Of DALDTOsSASE.DTOAlineaCandidatura)

        Dim L_Alineas As New List(Of DALDTOsSASE.DTOAlineaCandidatura)
        Dim Dt As DataSet

        ' The inner join drops link rows whose alinea no longer exists, and the description shown
        ' comes from the Alinea table, not the link.
        Dt = DB.Select(CandidaturasAlinea.Columns.Pk_CandidaturaAlinea, CandidaturasAlinea.Columns.Fk_Alinea, Alinea.Columns.DescricaoAlinea).
            From(CandidaturasAlinea.Schema).
            InnerJoin(Alinea.Pk_AlineaColumn, CandidaturasAlinea.Fk_AlineaColumn).Where(CandidaturasAlinea.Columns.Fk_Candidatura).IsEqualTo(IDCandidatura).
            OrderAsc(Alinea.Columns.DescricaoAlinea).ExecuteDataSet

        For Each R As DataRow In Dt.Tables(0).Rows

            L_Alineas.Add(New DALDTOsSASE.DTOAlineaCandidatura(
                          R("Pk_CandidaturaAlinea"),
                          R("Fk_Alinea"),
                          R("DescricaoAlinea")
                          ))

        Next

        Return L_Alineas

    End Function

    Public Sub ApagaAlineaCandidatura(ByVal IDAlineaCandidatura As Integer)

        CandidaturasAlinea.Delete(IDAlineaCandidatura)

    End Sub

    Public Function VerificaExisteAlineaNaCandidatura(ByVal IDAlinea As Integer) As Boolean

        Dim Dt As DataSet

        Dt = DB.Select(CandidaturasAlinea.Columns.Pk_CandidaturaAlinea).
            From(CandidaturasAlinea.Schema).
            Where(CandidaturasAlinea.Columns.Fk_Alinea).IsEqualTo(IDAlinea).ExecuteDataSet

        ' An empty result means no candidatura references the alinea.
        If Dt.Tables(0).Rows.Count = 0 Then
            Return False
        End If

        ' Only the first row is inspected; one non-null key is enough to return True.
        If Dt.Tables(0).Rows(0)(0) Is DBNull.Value Then
            Return False
        End If

        Return True

    End Function


    Public Function GravaAlinea(ByVal IDEscola As Integer,
                                 ByVal IDAlinea As Integer,
                                 ByVal Descricao As String,
                                 ByVal PodeApagar As Boolean,
                                 ByVal LogUtilizadorIP As String) As Integer

        ' The record is loaded by key before its fields are overwritten, so Pk_Alinea read after
        ' Save is the key the record holds once saved.
        Dim DadosAlinea As New Alinea(IDAlinea)

        DadosAlinea.Fk_Escola = IDEscola
        DadosAlinea.DescricaoAlinea = Descricao
        DadosAlinea.PodeApagar = PodeApagar
        DadosAlinea.Save(LogUtilizadorIP)

        Return DadosAlinea.Pk_Alinea

    End Function

    Public Sub ApagaAlinea(ByVal IDAlinea As Integer)

        Alinea.Delete(IDAlinea)

    End Sub

    Public Function DaTextoAlinea(ByVal IDAlinea As Integer) As String


        Dim DadosAlinea As New Alinea(IDAlinea)

        Return DadosAlinea.DescricaoAlinea

    End Function


    Public Function DaIDAlineaBolsaMerito() As Integer

        Dim Dt As DataSet

        ' The match is on the exact description text and PodeApagar = 0, so renaming the row or
        ' making it deletable makes this return 0.
        Dt = DB.Select(Alinea.Columns.Pk_Alinea).
            From(Alinea.Schema).
            Where(Alinea.Columns.DescricaoAlinea).IsEqualTo("Atribuição de Bolsa de Mérito").
            And(Alinea.Columns.PodeApagar).IsEqualTo(0).ExecuteDataSet

        If Dt.Tables(0).Rows.Count = 0 Then
            Return 0
        End If

        ' Both no row and a null key yield 0, so callers cannot tell these two cases apart.
        If Dt.Tables(0).Rows(0)(0) Is DBNull.Value Then
            Return 0
        End If

        ' The Object cell is converted implicitly to Integer on return.
        Return Dt.Tables(0).Rows(0)(0)

    End Function


End Class
End Namespace
