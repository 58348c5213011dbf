' Holds A_MapaApuramentoMISI records loaded through SubSonic and can trim them in memory against
' the collection's Equals conditions.
Option Explicit On
Imports SubSonic
Imports SubSonic.Schema
Imports SubSonic.DataService
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' A class which represents the A_MapaApuramentoMISI table in the ObjectsDB Database.
	''' </summary>
	<Serializable()> _
	Public Class MapaApuramentoMISICollection
		Inherits ActiveList(Of MapaApuramentoMISI, MapaApuramentoMISICollection)
		''' <summary>
		''' Works backwards through the items and removes each one whose property, found by
		''' case-insensitive name, differs from any Equals condition. Other comparison kinds keep
		''' the item. The method changes this collection and returns it.
		''' </summary>
		Public Function Filter() As MapaApuramentoMISICollection
			For i As Integer = Me.Count - 1 To 0 Step -1
				Dim item As MapaApuramentoMISI = Me(i)
				For Each where As [Where] In wheres
					Dim compare As Boolean = False
					Dim myPi As System.Reflection.PropertyInfo = item.GetType().GetProperty(where.ColumnName, System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)
					If myPi.CanRead Then
						Dim val As Object = myPi.GetValue(item, Nothing)
						Select Case where.Comparison
                            Case Comparison.Equals
                                If Not Object.Equals(val, where.ParameterValue) Then
                                    compare = True
                                End If
                        End Select
                    End If
					If compare Then
						Me.Remove(item)
						Exit For
					End If
				Next
			Next
			Return Me
		End Function
	End Class

End Namespace
