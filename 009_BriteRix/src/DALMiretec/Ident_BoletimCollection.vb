' Holds a list of Ident_Boletim records and trims it in memory against the Where clauses it
' already carries in wheres. Filter reads each clause's column as a public property by reflection,
' ignoring case. It removes any item whose value is not equal to the clause value, then returns
' this same collection.
#Region "USINGS"
Imports System
Imports System.Data
Imports SubSonic
Imports SubSonic.Utilities

#End Region

Namespace DALMiretec
<Serializable()> _
Public Class Ident_BoletimCollection
    Inherits ActiveList(Of Ident_Boletim, Ident_BoletimCollection)

    Public Sub New()
    End Sub

    Public Function Filter() As Ident_BoletimCollection
        ' Walking from the last index down lets Remove run without shifting items still to be
        ' visited.
        Dim i As Integer = Me.Count - 1
        Do While i >= 0
            Dim item As Ident_Boletim = Me(i)

            For Each field As Where In wheres
                Dim isMatch As Boolean = True
                Dim propInfo As System.Reflection.PropertyInfo = item.GetType().GetProperty(field.ColumnName, System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.IgnoreCase)

                If propInfo IsNot Nothing AndAlso propInfo.CanRead Then
                    Dim itemValue As Object = propInfo.GetValue(item, Nothing)
                    ' Only Equals is tested; any other comparison, or a column with no readable
                    ' property, leaves isMatch True and keeps the item.
                    Select Case field.Comparison
                        Case Comparison.Equals
                            isMatch = Object.Equals(itemValue, field.ParameterValue)
                            Exit Select
                    End Select

                    If Not isMatch Then
                        [Remove](item)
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
