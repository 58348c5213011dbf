' Read-only lookup, built at construction from one query for the given year, from class, subject,
' option group and module code to PK_DistribuicaoModulo. Nothing is written back, and a new
' instance is needed to see database changes.
Imports System.Collections.Generic
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports SubSonic

Namespace Profissional.Map
Public Class DistribuicaoModulo

    Private Const qOferta As String = "select FK_Turma, FK_Disciplina, FK_GrupoOpcaoDisciplinar, Codigo, PK_DistribuicaoModulo from C_DistribuicaoCurricular join M_OfertaCurricular on PK_DistribuicaoCurricular = FK_DistribuicaoCurricular join C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular join M_DistribuicaoModulo on PK_OfertaCurricular = FK_OfertaCurricular join C_ModuloCurricular on FK_ModuloCurricular = PK_ModuloCurricular join M_Turma on FK_Turma = PK_Turma where AnoLectivo = "

    Private distribuicoes As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Uma correspondencia turma-disciplina serve simultaneamente para uma disciplina de anual e semestral
    ''' </summary>
    Public Sub New(anoLectivo As Integer)
        distribuicoes = New Dictionary(Of String, Integer)
        ' The year is appended as text to the end of the WHERE clause.
        Dim dt As DataTable = Q(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, qOferta & anoLectivo)
        For Each r As DataRow In dt.Rows
            Dim tOut As String = r.Try("Fk_Turma")
            Dim disciplinaOut As String = r.Try("Fk_Disciplina")
            ' A null option group becomes 0, so GetFor callers pass 0 to match subjects that have
            ' no group.
            Dim grupoOut As Integer = r.Try("Fk_GrupoOpcaoDisciplinar", 0)
            Dim modulo As String = r.Try("Codigo")
            Dim key As String
            Dim value As Integer = r.Try("PK_DistribuicaoModulo", 0)

            ' For example, class 12, subject 34, no group and module "M1" give the key
            ' "12,34,0,M1". When rows share a key, the last one read wins.
            key = tOut & "," & disciplinaOut & "," & grupoOut & "," & modulo
            distribuicoes(key) = value
        Next
    End Sub

    ''' <summary>
    ''' The key must be built in the same comma format as the constructor's. Returns 0 when nothing
    ''' matches.
    ''' </summary>
    Public Function GetFor(turmaOut As Integer, disciplinaOut As Integer, grupoOut As Integer, modulo As String) As Integer
        Dim key As String = turmaOut & "," & disciplinaOut & "," & grupoOut & "," & modulo
        If distribuicoes.ContainsKey(key) Then
            Return distribuicoes(key)
        Else
            Return 0
        End If
    End Function

End Class
End Namespace
