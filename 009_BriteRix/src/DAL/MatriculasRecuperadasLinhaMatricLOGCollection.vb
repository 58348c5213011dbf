' Provides a typed SubSonic list of MatriculasRecuperadasLinhaMatricLOG rows that can also prune
' itself in memory against its where constraints. Filter walks the loaded items and removes any
' that fail an equality constraint, then returns the same list so calls can be chained.
Option Strict On
Option Explicit On
Imports SubSonic
Imports SubSonic.Utilities


Namespace DAL
    ''' <summary>
    ''' Collection of MatriculasRecuperadasLinhaMatricLOG
    ''' </summary>
    <Serializable> _
    Public Class MatriculasRecuperadasLinhaMatricLOGCollection
         Inherits ActiveList(Of MatriculasRecuperadasLinhaMatricLOG ,MatriculasRecuperadasLinhaMatricLOGCollection )
        Public Sub New()
        End Sub
     
        public function Filter() As MatriculasRecuperadasLinhaMatricLOGCollection  
            ' Walking from the last index down keeps removals from shifting unvisited items; with
            ' three items, removing index 2 leaves indices 0 and 1 in place.
            For i As Integer = Me.Count - 1 To 0 Step -1  
                Dim item as MatriculasRecuperadasLinhaMatricLOG = Me(i)  
                 
                For Each constraint As where In wheres                        
                    Dim shouldDelete as Boolean = False  
                    ' The constraint's ColumnName must equal a property name of the item, ignoring case.
                    Dim prop as System.Reflection.PropertyInfo  = item.GetType.GetProperty(constraint.ColumnName, System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)                              
                    If prop.CanRead Then  
                        Dim ob as object = prop.GetValue(item,nothing)  
                        Dim c as Comparison = Constraint.Comparison   
                        ' Only Equals is evaluated; any other comparison leaves shouldDelete
                        ' False, so such constraints never remove an item.
                        Select Case c                               
                            Case Comparison.Equals  
                                ' Object.Equals on boxed values also compares their types, so a
                                ' property holding Integer 5 against a constraint value of Long 5
                                ' counts as different and the item is removed.
                                shouldDelete = Not System.Object.Equals(ob, constraint.ParameterValue)                                  
                        End Select  
                        If shouldDelete then  
                            Me.remove(item)  
                            Exit For ' out of constraints so can move to next item   
                        End If  
                    End If                          
                Next  
            Next  
            ' The list is changed in place; the return value is this same instance.
            Return Me  
         End Function  
    End Class
End Namespace
