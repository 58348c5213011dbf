' Filters an already loaded VersaoWeb list in memory against the collection's where conditions. It
' removes each item whose property fails an equality condition and returns the same list.
Imports SubSonic

Namespace DAL
''' <summary>
''' Strongly-typed collection for the VersaoWeb class.
''' </summary>
<Serializable()> _
Public Class VersaoWebCollection
    Inherits ActiveList(Of VersaoWeb, VersaoWebCollection)
    Public Sub New()
    End Sub

    Public Function Filter() As VersaoWebCollection

        ' Walking backward means removing an item never shifts the indexes still to be visited.
        For i As Integer = Me.Count - 1 To 0 Step -1
            Dim item As VersaoWeb = Me(i)
            For Each col As SubSonic.Where In wheres
                Dim remove As Boolean = False
                ' Each condition is matched against a property whose name equals the condition's
                ' column name, ignoring case.
                Dim pi As Reflection.PropertyInfo = item.GetType().GetProperty(col.ColumnName, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
                If pi IsNot Nothing AndAlso pi.CanRead Then
                    Dim value As Object = pi.GetValue(item, Nothing)
                    Select Case col.Comparison
                        Case SubSonic.Comparison.Equals
                            ' Only Equals conditions remove items. Object.Equals also compares
                            ' types, so a boxed Integer 5 against a Long 5 counts as different and
                            ' the item is removed.
                            If Not Object.Equals(value, col.ParameterValue) Then
                                remove = True
                            End If
                    End Select
                End If
                If remove Then
                    Me.Remove(item)
                    ' Once an item is removed, its remaining conditions are skipped.
                    Exit For
                End If
            Next
        Next
        Return Me
    End Function

End Class
End Namespace
