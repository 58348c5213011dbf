Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the Descontos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Desconto
		Inherits ActiveRecord(Of Desconto)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a new unsaved row. The schema is ensured first so SetDefaults and MarkNew have
		''' table metadata to work with. The record is then flagged new so a later save inserts
		''' rather than updates.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. With True,
		''' ForceDefaults is applied; with False, no defaults are applied at all. Either way the
		''' record ends marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Private wrapper that every default-applying constructor goes through, so all of them use
		''' the same SetDefaults call.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key, Id here. MarkNew is not called, so the
		''' record's state is left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. columnName should be one of the names in the Columns
		''' structure, for example Columns.TipoDesconto.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first in every constructor and lazily from Schema, so the table definition is in
		''' place before any column access.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand when BaseSchema is still Nothing. This lets shared callers
		''' such as CreateQuery and the typed column accessors work before any instance has been
		''' constructed.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' The table definition is built and registered only while IsSchemaInitialized reports
		''' false. The provider name passed to GetInstance and the one used for Providers at the end
		''' must stay identical.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("Descontos", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Id is the auto-increment, non-nullable primary key. It is added first, which is
				' why IdColumn reads index 0.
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

				' TipoDesconto is declared nullable, which is why its property maps a null to 0
				' and has a companion HasValue flag.
				Dim colvarTipoDesconto As New TableSchema.TableColumn(schema)
				colvarTipoDesconto.ColumnName = "TipoDesconto"
				colvarTipoDesconto.DataType = DbType.Int32
				colvarTipoDesconto.MaxLength = 0
				colvarTipoDesconto.AutoIncrement = False
				colvarTipoDesconto.IsNullable = True
				colvarTipoDesconto.IsPrimaryKey = False
				colvarTipoDesconto.IsForeignKey = False
				colvarTipoDesconto.IsReadOnly = False
				schema.Columns.Add(colvarTipoDesconto)

				' BaseSchema is assigned before provider registration, so Schema returns this
				' table from then on.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("Descontos", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a Query bound to this table, going through Schema so the definition is built if
		''' missing.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Id")> _
		Public Property Id() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Id)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id, value)
			End Set
		End Property

		<XmlAttribute("TipoDesconto")> _
		Public Property TipoDesconto() As Integer
			Get
				' A database null comes back as 0, so this getter cannot tell null from a stored
				' 0. Read TipoDescontoHasValue for that.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoDesconto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TipoDesconto, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of serialized output. It only reports or changes whether
		''' TipoDesconto is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoDescontoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TipoDesconto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes Nothing. Setting True stores 0 only when the column is
				' currently null, so an existing value such as 7 stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoDesconto)
				If Not value Then
					SetColumnValue(Columns.TipoDesconto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoDesconto, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first Add in GetTableSchema, the Id column.
		''' </summary>
		Public Shared ReadOnly Property IdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 matches the second Add in GetTableSchema; reordering those Add calls would make
		''' this return Id instead.
		''' </summary>
		Public Shared ReadOnly Property TipoDescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The instance field x exists because a Visual Basic structure must declare at least one
		''' instance member. Only the shared name strings are used, and each must equal the
		''' ColumnName set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Id As String = "Id"
			Public Shared TipoDesconto As String = "TipoDesconto"
		End Structure
#End Region
	End Class
End Namespace
