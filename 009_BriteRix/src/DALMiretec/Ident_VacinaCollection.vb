' Holds a list of Ident_Vacina records and trims it in memory against the collection's wheres
' clauses. Filter walks the items from last to first and finds each clause's column as a public
' property, ignoring case. It removes any item whose value is not equal to the clause value.
Imports System
Imports SubSonic

Namespace DALMiretec
<Serializable()> _
Public Class Ident_VacinaCollection
    Inherits ActiveList(Of Ident_Vacina, Ident_VacinaCollection)

    Public Sub New()
    End Sub

    Public Function Filter() As Ident_VacinaCollection
        Dim i As Integer = Me.Count - 1
        Do While i >= 0
            Dim item As Ident_Vacina = Me(i)

            For Each field As Where In wheres
                Dim isMatch As Boolean = True
                Dim propInfo As System.Reflection.PropertyInfo = item.GetType().GetProperty(field.ColumnName, System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.IgnoreCase)

                If propInfo IsNot Nothing AndAlso propInfo.CanRead Then
                    Dim itemValue As Object = propInfo.GetValue(item, Nothing)
                    ' Clauses other than Equals, and columns without a readable property, never
                    ' remove an item.
                    Select Case field.Comparison
                        Case Comparison.Equals
                            isMatch = Object.Equals(itemValue, field.ParameterValue)
                            Exit Select
                    End Select

                    If Not isMatch Then
                        [Remove](item)
                        ' Stops testing an item once it is removed, so it is never removed twice.
                        Exit For
                    End If
                End If
            Next

            i -= 1
        Loop

        Return Me
    End Function
End Class
End Namespace
