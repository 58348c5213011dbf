' Removes from an already loaded MotivoDisciplinar list, in memory, the records that fail the
' list's Where conditions. Each condition's column is matched to a public property by name.
Option Explicit On

Imports SubSonic
Imports SubSonic.Utilities
Imports System.Reflection


Namespace DAL
	
	#Region "MotivoDisciplinar Collection Class"
	''' <summary>
	''' Strongly-typed collection for the MotivoDisciplinar class.
	''' </summary>
	<Serializable()> _
	Public Class MotivoDisciplinarCollection
		Inherits ActiveList(Of MotivoDisciplinar, MotivoDisciplinarCollection)
		Public Sub New()
		End Sub

         Public Function Filter() As MotivoDisciplinarCollection

            ' Walks backwards so that removing an item does not shift the indices still to be
            ' visited.
            For num As Integer = Me.Count - 1 To 0 Step -1
                Dim item As MotivoDisciplinar = Me(num)
                For Each test As Where In wheres
                    Dim shouldDelete As Boolean = False

                    ' The lookup ignores case, so a column name's casing need not match the
                    ' property name.
                    Dim pi As PropertyInfo = item.GetType().GetProperty(test.ColumnName, BindingFlags.IgnoreCase Or BindingFlags.Public Or BindingFlags.Instance)
                    If pi.CanRead Then
                        Dim val As Object = pi.GetValue(item, Nothing)
                        ' Only Equals conditions are checked; other comparison types never remove
                        ' an item.
                        Select Case test.Comparison
							
								Case Comparison.Equals
									If Not val.Equals(test.ParameterValue) Then
										shouldDelete = True
									End If

						End Select
                    End If
                    If shouldDelete Then
                        Me.Remove(item)
                        ' One failing condition is enough to remove the item, so its remaining
                        ' conditions are skipped.
                        Exit For
                    End If

                Next
            Next

            ' Returns the same instance, now filtered in place.
            Return Me

        End Function


		
	End Class
	#End Region
	
End Namespace
