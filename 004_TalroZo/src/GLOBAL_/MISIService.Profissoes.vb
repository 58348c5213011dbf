Imports System.Data.SqlClient
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_
Partial Public Class MISIService

    ''' <summary>
    ''' The MISI profession (Profissao_MISI) of each profession code of the old WinGA student records: the
    ''' profession whose IDWingaN, or else IDWingaT, is that code (the lowest key when several are); 0 for a
    ''' code it does not know.
    ''' </summary>
    Public Function DaProfissoesDisponiveis(ByVal Codigos As List(Of Integer)) As Dictionary(Of Integer, Integer)
        Dim profissoes As New Dictionary(Of Integer, Integer)
        For Each c In Codigos.Distinct()
            profissoes(c) = 0
        Next
        If profissoes.Count = 0 Then Return profissoes

        Dim parametros As New List(Of SqlParameter)
        Dim nomes As New List(Of String)
        For Each c In profissoes.Keys
            nomes.Add("@Codigo" & nomes.Count)
            parametros.Add(MilaLia.Core.SQL.Parameter(nomes.Last(), c))
        Next
        Dim lista As String = "(" & String.Join(", ", nomes) & ")"

        Dim dt As DataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Misi,
            "SELECT PK_ProfissaoMISI, IDWingaN, IDWingaT FROM Profissao_MISI WHERE IDWingaN IN " & lista & " OR IDWingaT IN " & lista & " ORDER BY PK_ProfissaoMISI",
            parametros.ToArray())
        For Each r As DataRow In dt.Rows
            For Each coluna In {"IDWingaN", "IDWingaT"}
                Dim c As Integer = r.Try(Of Integer)(coluna, 0)
                If profissoes.ContainsKey(c) AndAlso profissoes(c) = 0 Then profissoes(c) = r.Try(Of Integer)("PK_ProfissaoMISI", 0)
            Next
        Next
        Return profissoes
    End Function

    ''' <summary>The MISI profession of one WinGA profession code (see DaProfissoesDisponiveis); 0 for none.</summary>
    Public Function DaPKProfissaoDisponivel(ByVal Codigo As Integer) As Integer
        If Codigo = 0 Then Return 0
        Return DaProfissoesDisponiveis(New List(Of Integer) From {Codigo})(Codigo)
    End Function

End Class
End Namespace
