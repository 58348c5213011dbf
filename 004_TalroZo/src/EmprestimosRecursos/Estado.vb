' Defines the three fixed states as shared instances with ids 1 to 3, and converts between an id
' and its instance.
Namespace EmprestimosRecursos
    Public Class Estado
        Public Property Id As Integer
        Public Property Descricao As String

        Public Shared ReadOnly Nao As New Estado(3, "Não")
        Public Shared ReadOnly Sim As New Estado(2, "Sim")
        Public Shared ReadOnly Prescindiu As New Estado(1, "Prescindiu")

        Sub New(id As Integer, descricao As String)
            Me.Id = id
            Me.Descricao = descricao
        End Sub

        ''' <summary>
        ''' Any id other than 1 or 2 yields Nao instead of failing, including 0 and negative ids.
        ''' </summary>
        Public Shared Function FromID(id As Integer) As Estado
            Select Case id
                Case 1 : Return Prescindiu
                Case 2 : Return Sim
                Case Else : Return Nao
            End Select
        End Function

        ''' <summary>
        ''' Builds a new list on each call, in the order Nao, Sim, Prescindiu rather than by id.
        ''' </summary>
        Public Shared Function GetAll() As List(Of Estado)
            Return New List(Of Estado) From {
                Nao, Sim, Prescindiu
            }
        End Function

    End Class
End Namespace
