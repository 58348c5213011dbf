' Holds one page of portal results: paging counters plus three lists, one per entry kind. Entradas
' exposes a single list through IEntradaMatricula. Join appends another page's lists onto this
' one, so several pages can be gathered into one instance.
Namespace API.PortalMatriculas.Models
Public Class Processes

    Public Property DataExtracao As String

    Public Property TotalRecords As Integer

    Public Property PageSize As Integer

    Public Property TotalPages As Integer

    Public Property CurrPage As Integer

    Public Property Matriculas As List(Of Matricula)

    Public Property Transferencias As List(Of Transferencia)

    Public Property MatriculasEAE As List(Of MatriculasEAE)

    ''' <summary>
    ''' Only the first non-empty list is returned, in the order Matriculas, Transferencias,
    ''' MatriculasEAE. For example, with 0 enrolments, 2 transfers and 3 EAE entries, it yields just
    ''' the 2 transfers. When all three lists are empty or Nothing, it returns an empty sequence
    ''' rather than Nothing.
    ''' </summary>
    Public ReadOnly Property Entradas As IEnumerable(Of IEntradaMatricula)
        Get
            If (Not Me.Matriculas Is Nothing AndAlso Me.Matriculas.Any()) Then
                Return Me.Matriculas.Cast(Of IEntradaMatricula)()
            ElseIf (Not Me.Transferencias Is Nothing AndAlso Me.Transferencias.Any()) Then
                Return Me.Transferencias.Cast(Of IEntradaMatricula)()
            ElseIf (Not Me.MatriculasEAE Is Nothing AndAlso Me.MatriculasEAE.Any()) Then
                Return Me.MatriculasEAE.Cast(Of IEntradaMatricula)()
            Else
                Return Enumerable.Empty(Of IEntradaMatricula)()
            End If
        End Get
    End Property

    ''' <summary>
    ''' A Nothing argument leaves this instance unchanged. Otherwise all three lists are created if
    ''' missing, so none is Nothing afterwards. Then each non-null list of the argument is appended.
    ''' The entries are added by reference, so both pages share the same objects.
    ''' </summary>
    Public Sub Join(ByVal s As Processes)

        If (s Is Nothing) Then
            Return
        End If

        If (Me.Matriculas Is Nothing) Then
            Me.Matriculas = New List(Of Matricula)()
        End If

        If (Me.Transferencias Is Nothing) Then
            Me.Transferencias = New List(Of Transferencia)()
        End If

        If (Me.MatriculasEAE Is Nothing) Then
            Me.MatriculasEAE = New List(Of MatriculasEAE)()
        End If

        If (Not s.Matriculas Is Nothing) Then
            Me.Matriculas.AddRange(s.Matriculas)
        End If

        If (Not s.Transferencias Is Nothing) Then
            Me.Transferencias.AddRange(s.Transferencias)
        End If

        If (Not s.MatriculasEAE Is Nothing) Then
            Me.MatriculasEAE.AddRange(s.MatriculasEAE)
        End If

    End Sub

End Class
End Namespace
