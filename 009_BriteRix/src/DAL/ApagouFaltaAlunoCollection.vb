' A typed SubSonic list of ApagouFaltaAluno records. Its Filter removes, in memory, each loaded
' item whose matching property fails an Equals Where condition.
Imports System
Imports BriteRix.DAL
Imports SubSonic
Imports SubSonic.Utilities

Namespace DAL
''' <summary>
''' Strongly-typed collection for the ApagouFaltaAluno class.
''' </summary>
<Serializable()> _
Public Class ApagouFaltaAlunoCollection
    Inherits ActiveList(Of ApagouFaltaAluno, ApagouFaltaAlunoCollection)
    
    Public Function Filter() As ApagouFaltaAlunoCollection
        ' Runs backward so that removals do not shift items not yet visited. Comparison kinds
        ' other than Equals never remove an item.
        for i as Integer = Me.Count - 1 to 0 step -1
            Dim item as ApagouFaltaAluno = Me(i)
            For each w as Where in wheres
                Dim bRemove As Boolean = false
                Dim pi As System.Reflection.PropertyInfo  = item.GetType().GetProperty(w.ColumnName, System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)
                if (pi.CanRead) Then 
                    Dim val As Object = pi.GetValue(item, Nothing)
                    Select Case w.Comparison
	                    Case Comparison.Equals
		                    If Not val.Equals(w.ParameterValue) Then
                                bRemove = true
    	                    End If
                    End Select
                End If
                If bRemove Then
                    Me.Remove(item)
                    Exit For
                End If
            Next
        Next
        Return Me
    End Function
    
End Class

End Namespace
