' Read-only lookup, built from one query for the given year, from class, subject, training
' component type and shift number to PK_OfertaTurno. GetFor returns a list because a zero type or
' zero shift acts as a wildcard and can match several offers.
Imports System.Collections.Generic
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports SubSonic

Namespace Profissional.Map
Public Class OfertaTurno

    Private Const qOferta As String = "select distinct FK_Turma, FK_Disciplina, FK_GrupoOpcaoDisciplinar, Numero, PK_OfertaTurno , FK_ComponenteFormacao from C_DistribuicaoCurricular join M_OfertaCurricular on PK_DistribuicaoCurricular = FK_DistribuicaoCurricular join C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular join M_Turma on FK_Turma = PK_Turma join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular where AnoLectivo = "

    Private ofertas As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Uma correspondencia turma-disciplina serve simultaneamente para uma disciplina duas linhas
    ''' </summary>
    Public Sub New(anoLectivo As Integer)
        ofertas = New Dictionary(Of String, Integer)
        Dim dt As DataTable = Q(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, qOferta & anoLectivo)
        For Each r As DataRow In dt.Rows
            Dim tOut As String = r.Try("Fk_Turma")
            Dim disciplinaOut As String = r.Try("Fk_Disciplina")
            Dim grupoOut As Integer = r.Try("Fk_GrupoOpcaoDisciplinar", 0)
            Dim numero As String = r.Try("Numero")
            Dim key As String
            Dim value As Integer = r.Try("PK_OfertaTurno", 0)
            ' A null component becomes 0.
            Dim tipo As Integer = r.Try("FK_ComponenteFormacao", 0)

            ' For example, class 5, subject 20, type 3 and shift 2 give the key "5,20,3,2".
            key = tOut & "," & disciplinaOut & "," & tipo & "," & numero
            ofertas(key) = value
        Next
    End Sub

    ''' <summary>
    ''' When tipo is 0, the search is delegated to GetForSemTipo. When turno is positive, only the
    ''' exact key is looked up, giving zero or one item. When turno is zero or negative, every shift
    ''' of that type is returned.
    ''' </summary>
    Public Function GetFor(turmaOut As Integer, disciplinaOut As Integer, grupoOut As Integer, turno As Integer, tipo As Integer) As List(Of Integer)
        Dim x As New List(Of Integer)
        If tipo = 0 Then
            Return GetForSemTipo(turmaOut, disciplinaOut, turno)
        ElseIf turno > 0 Then
            Dim key As String = turmaOut & "," & disciplinaOut & "," & tipo & "," & turno
            If ofertas.ContainsKey(key) Then
                x.Add(ofertas(key))
            Else
                Return x
            End If
        Else
            ' The trailing comma keeps type 3 from matching a key of type 30. "5,20,3," does not
            ' prefix "5,20,30,1".
            Dim keyRoot As String = turmaOut & "," & disciplinaOut & "," & tipo & ","
            For Each k In ofertas.Keys
                If k.StartsWith(keyRoot) Then
                    ' Items are added in dictionary enumeration order.
                    x.Add(ofertas(k))
                End If
            Next
        End If
        Return x
    End Function

    ''' <summary>
    ''' Ignores the type. Turno 0 returns every offer for the class and subject. Otherwise it
    ''' returns only the first key ending in ",turno", and enumeration order decides which one when
    ''' several types share that shift.
    ''' </summary>
    Private Function GetForSemTipo(turmaOut As Integer, disciplinaOut As Integer, turno As Integer) As List(Of Integer)
        Dim ret As New List(Of Integer)
        Dim keyRoot As String = turmaOut & "," & disciplinaOut & ","
        If turno = 0 Then
            For Each k In ofertas.Keys
                If k.StartsWith(keyRoot) Then
                    ret.Add(ofertas(k))
                End If
            Next
        Else
            For Each k In ofertas.Keys
                ' ",2" matches "5,20,3,2" but not "5,20,3,12", because the comma is part of the
                ' suffix.
                If k.StartsWith(keyRoot) AndAlso k.EndsWith("," & turno) Then
                    ret.Add(ofertas(k))
                    Return ret
                End If
            Next
        End If
        Return ret
    End Function

End Class
End Namespace
