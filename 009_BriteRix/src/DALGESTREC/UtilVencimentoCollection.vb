' Holds a typed list of UtilVencimento items through SubSonic's ActiveList and adds an in-memory
' Filter. Filter drops the items whose properties do not equal the criteria stored in the list's
' wheres. It reads property values by reflection and shrinks this same list rather than building a
' new one.
Imports System
Imports System.Data
Imports SubSonic
Imports SubSonic.Utilities
Imports System.Collections.Generic



Namespace DALGESTREC
    ''' <summary>
    '''Strongly-typed collection for the UtilVencimento class.
    ''' </summary>
    <Serializable()> _
    Public Class UtilVencimentoCollection
        Inherits ActiveList(Of UtilVencimento, UtilVencimentoCollection)
        Public Sub New()
        MyBase.New
        End Sub
        ''' <summary>
        '''Filters an existing collection based on the set criteria. This is an in-memory filter
        ''' </summary>
        ''' <returns>UtilVencimentoCollection</returns>
        Public Function Filter() As UtilVencimentoCollection
            ' Walks backwards so a removal cannot shift indexes still to be visited; with Count 3
            ' it checks indexes 2, 1, 0.
            For i As Integer = Me.Count - 1 To 0 Step -1
                Dim item As UtilVencimento = Me(i)
                For Each where As Where In Me.wheres
                    Dim remove As Boolean = False
                    ' ColumnName is matched to a public property name ignoring case.
                    Dim pi As System.Reflection.PropertyInfo = item.GetType().GetProperty(where.ColumnName, System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.IgnoreCase)
                    If pi IsNot Nothing AndAlso pi.CanRead Then
                        Dim value As Object = pi.GetValue(item, Nothing)
                        ' Only Comparison.Equals is acted on. Any other comparison, or a column
                        ' with no readable matching property, leaves the item in place.
                        Select Case where.Comparison
                            Case SubSonic.Comparison.Equals
                            If Not Object.Equals(value, where.ParameterValue) Then
                                remove = True
                                
                            End If
                        End Select
                    End If
                    If remove Then
                        Me.Remove(item)
                        ' One failed criterion is enough, so the remaining wheres are skipped once
                        ' the item has been removed.
                        Exit For
                    End If
                Next
            Next
        ' Returns the same instance, now reduced, so calls can be chained.
        Return Me
        End Function
        
    End Class

End Namespace
