Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALWINGA
	''' <summary>
	''' This is an ActiveRecord class which wraps the Ident_Boletim table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Ident_Boletim
		Inherits ActiveRecord(Of Ident_Boletim)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Registers the shared schema first, then applies defaults and marks the record as not yet
		''' stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False the record gets neither SetDefaults nor ForceDefaults. It
		''' only gets the schema and the new mark.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are set before the load, so the values from the loaded row replace them. The
		''' key is ID_Aluno, the only primary-key column.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema the first time it is read, so the shared column accessors work
				' before any instance exists.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The table is described and registered only while IsSchemaInitialized is false.
			' Otherwise this does nothing.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("Ident_Boletim", TableType.Table, DataService.GetInstance("SubSonicProviderWinGA"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' ID_Aluno is the sole primary key, so each student has at most one row in this
				' table.
				Dim colvarId_Aluno As New TableSchema.TableColumn(schema)
				colvarId_Aluno.ColumnName = "ID_Aluno"
				colvarId_Aluno.DataType = DbType.Int32
				colvarId_Aluno.MaxLength = 0
				colvarId_Aluno.AutoIncrement = False
				colvarId_Aluno.IsNullable = False
				colvarId_Aluno.IsPrimaryKey = True
				colvarId_Aluno.IsForeignKey = False
				colvarId_Aluno.IsReadOnly = False
				schema.Columns.Add(colvarId_Aluno)

				' ID_Vacina is nullable. The Id_Vacina and Id_VacinaHasValue properties below
				' decide how that null is read and written.
				Dim colvarId_Vacina As New TableSchema.TableColumn(schema)
				colvarId_Vacina.ColumnName = "ID_Vacina"
				colvarId_Vacina.DataType = DbType.Int32
				colvarId_Vacina.MaxLength = 0
				colvarId_Vacina.AutoIncrement = False
				colvarId_Vacina.IsNullable = True
				colvarId_Vacina.IsPrimaryKey = False
				colvarId_Vacina.IsForeignKey = False
				colvarId_Vacina.IsReadOnly = False
				schema.Columns.Add(colvarId_Vacina)

				' The schema is kept both as BaseSchema and in the provider's schema list under
				' the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderWinGA").AddSchema("Ident_Boletim", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Id_Aluno")> _
		Public Property Id_Aluno() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Id_Aluno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Aluno, value)
			End Set
		End Property

		<XmlAttribute("Id_Vacina")> _
		Public Property Id_Vacina() As Integer
			Get
				' A null ID_Vacina reads as 0, so this getter cannot tell 0 from null. Use
				' Id_VacinaHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Vacina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Setting always stores a value, so this setter cannot clear the column. Assign
				' False to Id_VacinaHasValue to store null.
				SetColumnValue(Columns.Id_Vacina, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Id_VacinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Vacina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null. True stores 0 only when the column is null, so an existing 7
				' stays 7 while a null becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Vacina)
				If Not value Then
					SetColumnValue(Columns.Id_Vacina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Vacina, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Id_AlunoColumn() As TableSchema.TableColumn
			Get
				' Columns are fetched by position, 0 and 1. This matches the order they are added
				' in GetTableSchema, so reordering there changes what these return.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Id_VacinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' Column names as strings, passed to GetColumnValue and SetColumnValue and usable when
			''' building queries.
			''' </summary>
			Public Shared Id_Aluno As String = "ID_Aluno"
			Public Shared Id_Vacina As String = "ID_Vacina"
		End Structure
#End Region
	End Class
End Namespace
