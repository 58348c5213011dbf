' Creates SubSonic active records for the Pessoal table. Every constructor first fetches the table
' schema, then either applies defaults and marks the record new, or applies defaults and loads a
' row by key or by a column value. The Schema property fetches the schema only while BaseSchema is
' Nothing.
Imports System.Data.SqlClient

Imports MilaLia.Core.Ext
Imports MilaLia.Core.Extras.GalmelioDefaults
Imports MilaLia.Core

Namespace DALGESTREC

	''' <summary>
	''' Active record class for the Pessoal table.
	''' </summary>
	<Serializable()> _
	Partial Public Class Pessoal 
		Inherits SubSonic.ActiveRecord(Of Pessoal)
		#Region ".ctors and Default Settings"
		
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub
		
		''' <summary>
		''' When useDatabaseDefaults is False, neither SetDefaults nor ForceDefaults runs.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults
				ForceDefaults()
			End If
			MarkNew()
		End Sub
        
        Private Sub InitSetDefaults()
            SetDefaults()
        End Sub
        
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			' Defaults are applied before this load runs.
			LoadByKey(keyID)
		End Sub
		
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName,columnValue)
		End Sub
		
		''' <summary>
		''' Every constructor calls this before setting defaults or loading a row.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
		
					
		#End Region
		
		
		#Region "Schema Accessor"

		Public Shared ReadOnly Property Schema() As SubSonic.TableSchema.Table
			Get
				' Fetches the schema only on first access, while BaseSchema is still Nothing.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property
		
		
	#End Region
End Class
End Namespace
