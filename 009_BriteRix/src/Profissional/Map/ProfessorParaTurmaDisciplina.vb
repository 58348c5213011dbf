' Read-only lookup, built from one query for the given year, from class, subject, option group and
' shift number to the teacher assigned through an active shift link.
Imports System.Collections.Generic
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports SubSonic

Namespace Profissional.Map
Public Class ProfessorParaTurmaDisciplina

    Private Const qProfs As String = "select distinct FK_Professor, PK_Turma, FK_Disciplina, FK_GrupoOpcaoDisciplinar, Numero from M_ProfessorTurno join M_OfertaTurno on FK_OfertaTurno = PK_OfertaTurno join M_OfertaCurricular on FK_OfertaCurricular = PK_OfertaCurricular join m_turma on FK_Turma = PK_Turma join C_DistribuicaoCurricular on FK_DistribuicaoCurricular = PK_DistribuicaoCurricular join C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular where Activo > 0 and AnoLectivo = "

    Private profs As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Uma correspondencia turma-disciplina serve simultaneamente para uma disciplina de anual e semestral
    ''' </summary>
    Public Sub New(anoLectivo As Integer)
        profs = New Dictionary(Of String, Integer)
        Dim dt As DataTable = Q(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, qProfs & anoLectivo)
        For Each r As DataRow In dt.Rows
            Dim tnOut As String = r.Try("Pk_Turma")
            Dim disciplinaOut As String = r.Try("Fk_Disciplina")
            Dim grupoOut As Integer = r.Try("FK_GrupoOpcaoDisciplinar", 0)
            ' A null shift number becomes 1, in line with GetFor, which treats shift 0 as 1.
            Dim tempo As Integer = r.Try("Numero", 1)
            Dim key As String
            Dim value As Integer = r.Try("FK_Professor", 0)

            key = tnOut & "," & disciplinaOut & "," & grupoOut & "," & tempo
            ' When several teachers share a class, subject, group and shift, the last row read
            ' wins.
            profs(key) = value
        Next
    End Sub

    Public Function GetFor(turmaOut As Integer, disciplinaOut As Integer, grupoOut As Integer, turno As Integer) As Integer
        ' For example, (7, 12, 0, 0) looks up "7,12,0,1".
        If turno = 0 Then turno = 1
        Dim key As String = turmaOut & "," & disciplinaOut & "," & grupoOut & "," & turno
        ' Nothing converts to 0 for Integer, so 0 means no teacher was found.
        If Not profs.ContainsKey(key) Then Return Nothing
        Return profs(key)
    End Function

End Class
End Namespace
