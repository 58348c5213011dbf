Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the FaltasFuncionarios table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FaltasFuncionario
		Inherits ActiveRecord(Of FaltasFuncionario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' SetSQLProps must precede SetDefaults and MarkNew so both work against the built
		''' FaltasFuncionarios schema. The new record is then flagged for insertion rather than
		''' update.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, no column defaults are applied at all. With True, defaults come from
		''' ForceDefaults; the parameterless constructor uses SetDefaults instead.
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
		''' Loads the row whose Id equals keyID. The record is not marked new, so it represents an
		''' existing row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Pass a Columns string such as Columns.Id_Falta as columnName so the name matches the one
		''' registered in the schema.
		''' </summary>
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
				' A null BaseSchema triggers the one-time build, so shared members can be used
				' without constructing a record first.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The guard keeps the schema from being rebuilt and re-registered on every constructor
			' call.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("FaltasFuncionarios", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Data_Falta is added first, so it is column 0, Id is column 1 and ID_Falta is
				' column 2. The typed column properties below hard-code those indexes.
				Dim colvarData_Falta As New TableSchema.TableColumn(schema)
				colvarData_Falta.ColumnName = "Data_Falta"
				colvarData_Falta.DataType = DbType.DateTime
				colvarData_Falta.MaxLength = 0
				colvarData_Falta.AutoIncrement = False
				colvarData_Falta.IsNullable = True
				colvarData_Falta.IsPrimaryKey = False
				colvarData_Falta.IsForeignKey = False
				colvarData_Falta.IsReadOnly = False
				schema.Columns.Add(colvarData_Falta)

				' Id is the non-nullable, auto-increment primary key, so its value is generated by
				' the database rather than supplied by callers.
				Dim colvarId As New TableSchema.TableColumn(schema)
				colvarId.ColumnName = "Id"
				colvarId.DataType = DbType.Int32
				colvarId.MaxLength = 0
				colvarId.AutoIncrement = True
				colvarId.IsNullable = False
				colvarId.IsPrimaryKey = True
				colvarId.IsForeignKey = False
				colvarId.IsReadOnly = False
				schema.Columns.Add(colvarId)

				Dim colvarId_Falta As New TableSchema.TableColumn(schema)
				' The schema spells this column ID_Falta while the property is Id_Falta.
				' Columns.Id_Falta holds the schema spelling so column lookups match.
				colvarId_Falta.ColumnName = "ID_Falta"
				colvarId_Falta.DataType = DbType.Int32
				colvarId_Falta.MaxLength = 0
				colvarId_Falta.AutoIncrement = False
				colvarId_Falta.IsNullable = True
				colvarId_Falta.IsPrimaryKey = False
				colvarId_Falta.IsForeignKey = False
				colvarId_Falta.IsReadOnly = False
				schema.Columns.Add(colvarId_Falta)

				' Publishing to BaseSchema satisfies the Schema property's null check, and
				' AddSchema makes the table known to the named provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("FaltasFuncionarios", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Data_Falta")> _
		Public Property Data_Falta() As DateTime
			Get
				' A null date is reported as 1 January 1900 instead of failing. Callers that must
				' distinguish a real date should check Data_FaltaHasValue.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Falta)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data_Falta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Data_FaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Falta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Falta)
				' False nulls the column. True on a null column writes 1 January 1900, after which
				' Data_Falta returns that date and HasValue reads True. An existing date is left
				' untouched.
				If Not value Then
					SetColumnValue(Columns.Data_Falta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data_Falta, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Id")> _
		Public Property Id() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Id)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id, value)
			End Set
		End Property

		<XmlAttribute("Id_Falta")> _
		Public Property Id_Falta() As Integer
			Get
				' Null is reported as 0, so a stored 0 and a missing value look the same here.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Falta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Falta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Id_FaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Falta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Falta)
				' False nulls the column. True writes 0 only when it is currently null, so a
				' stored 12 stays 12.
				If Not value Then
					SetColumnValue(Columns.Id_Falta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Falta, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Data_FaltaColumn() As TableSchema.TableColumn
			Get
				' Index 0 is Data_Falta because it was added first in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property IdColumn() As TableSchema.TableColumn
			Get
				' Index 1 is Id; the primary key is not the first column in this table.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Id_FaltaColumn() As TableSchema.TableColumn
			Get
				' Index 2 is ID_Falta, the last column added.
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' This instance field exists only because a structure needs at least one instance
			''' member. The shared strings must equal the ColumnName values set in GetTableSchema.
			''' </summary>
			Dim x As Integer
			Public Shared Data_Falta As String = "Data_Falta"
			Public Shared Id As String = "Id"
			Public Shared Id_Falta As String = "ID_Falta"
		End Structure
#End Region
	End Class
End Namespace
