' Filters this Empresa list in place against its Wheres conditions, reading each item's property
' named by a condition's column through case-insensitive reflection and removing items that fail
' an equality test.
Imports SubSonic

Namespace DAL
<Serializable()> _
Public Class EmpresaCollection
    Inherits ActiveList(Of Empresa, EmpresaCollection)
    Public Function Filter() As EmpresaCollection
        ' Walking backward keeps removals from shifting the indexes of items not yet checked.
        For i As Integer = Me.Count - 1 To 0 Step -1
            Dim item As Empresa = Me(i)
            For Each [where] As Where In Wheres
                Dim remove As Boolean = False
                Dim test = item.GetType().GetProperty([where].ColumnName, System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)
                If test.CanRead Then
                    Dim val = test.GetValue(item, Nothing)
                    Select Case [where].Comparison
                        Case Comparison.Equals
                            If (Not Object.Equals(val, [where].ParameterValue)) Then
                                remove = True
                            End If
                        ' Other comparison kinds never remove an item.
                        Case Else

                    End Select
                End If
                If remove Then
                    Me.Remove(item)
                    ' Stops checking conditions once the item is gone.
                    Exit For
                End If
            Next
        Next
        ' Returns this same, now shortened, list.
        Return Me
    End Function
End Class
End Namespace
