Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_TipoEmentaTipoPrato table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TipoEmentaTipoPrato
		Inherits ActiveRecord(Of TipoEmentaTipoPrato)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved link record. The schema is built before SetDefaults, and MarkNew
		''' makes a later save insert a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True applies the database defaults; False applies none, because InitSetDefaults is not
		''' called on this path. The record is marked new either way.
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
		''' Ensures the schema and defaults, then loads the row with key keyID. The loaded values
		''' overwrite the defaults.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a chosen column and value, for example Columns.Fk_TipoPrato and a key from
		''' S_TipoPrato.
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
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Builds the schema once per type. It holds a key and two nullable foreign keys, whose
			' order of addition fixes the indexes 0, 1 and 2 used by the typed column accessors.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_TipoEmentaTipoPrato", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_TipoEmentaTipoPrato As New TableSchema.TableColumn(schema)
				colvarPk_TipoEmentaTipoPrato.ColumnName = "PK_TipoEmentaTipoPrato"
				colvarPk_TipoEmentaTipoPrato.DataType = DbType.Int32
				colvarPk_TipoEmentaTipoPrato.MaxLength = 0
				colvarPk_TipoEmentaTipoPrato.AutoIncrement = True
				colvarPk_TipoEmentaTipoPrato.IsNullable = False
				colvarPk_TipoEmentaTipoPrato.IsPrimaryKey = True
				colvarPk_TipoEmentaTipoPrato.IsForeignKey = False
				colvarPk_TipoEmentaTipoPrato.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipoEmentaTipoPrato)

				Dim colvarFk_TipoEmenta As New TableSchema.TableColumn(schema)
				colvarFk_TipoEmenta.ColumnName = "FK_TipoEmenta"
				colvarFk_TipoEmenta.DataType = DbType.Int32
				colvarFk_TipoEmenta.MaxLength = 0
				colvarFk_TipoEmenta.AutoIncrement = False
				colvarFk_TipoEmenta.IsNullable = True
				colvarFk_TipoEmenta.IsPrimaryKey = False
				colvarFk_TipoEmenta.IsForeignKey = True
				colvarFk_TipoEmenta.IsReadOnly = False
				' Records S_TipoEmenta as the referenced table. Because the column is nullable, a
				' row may exist with no FK_TipoEmenta value.
				colvarFk_TipoEmenta.ForeignKeyTableName = "S_TipoEmenta"
				schema.Columns.Add(colvarFk_TipoEmenta)

				Dim colvarFk_TipoPrato As New TableSchema.TableColumn(schema)
				colvarFk_TipoPrato.ColumnName = "FK_TipoPrato"
				colvarFk_TipoPrato.DataType = DbType.Int32
				colvarFk_TipoPrato.MaxLength = 0
				colvarFk_TipoPrato.AutoIncrement = False
				colvarFk_TipoPrato.IsNullable = True
				colvarFk_TipoPrato.IsPrimaryKey = False
				colvarFk_TipoPrato.IsForeignKey = True
				colvarFk_TipoPrato.IsReadOnly = False
				' S_TipoPrato is the referenced table. This column is also nullable, independently
				' of FK_TipoEmenta.
				colvarFk_TipoPrato.ForeignKeyTableName = "S_TipoPrato"
				schema.Columns.Add(colvarFk_TipoPrato)

				' Caches the schema and registers it with the SubSonicProviderSase provider under
				' S_TipoEmentaTipoPrato.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_TipoEmentaTipoPrato", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_TipoEmentaTipoPrato")> _
		Public Property Pk_TipoEmentaTipoPrato() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TipoEmentaTipoPrato)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipoEmentaTipoPrato, value)
			End Set
		End Property

		<XmlAttribute("Fk_TipoEmenta")> _
		Public Property Fk_TipoEmenta() As Integer
			Get
				' A null column reads as 0, so this property alone cannot tell a null from a
				' stored 0. Check Fk_TipoEmentaHasValue to make that distinction.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoEmenta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Assigning this property always stores a number and never clears the column. To
				' store null, set Fk_TipoEmentaHasValue to False.
				SetColumnValue(Columns.Fk_TipoEmenta, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore leaves this flag out of XML, so only Fk_TipoEmenta is written, and a null key
		''' is serialized as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TipoEmentaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoEmenta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to null. Setting True stores 0 only when the
				' column is null and keeps any existing value. For example, null becomes 0, while
				' 7 stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoEmenta)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoEmenta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoEmenta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoPrato")> _
		Public Property Fk_TipoPrato() As Integer
			Get
				' Same rule as Fk_TipoEmenta: null is returned as 0, and Fk_TipoPratoHasValue
				' separates the two cases.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoPrato)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoPrato, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoPratoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoPrato) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' A column holding 3 keeps 3 when the flag is set True. A null column becomes 0.
				' Setting False always stores null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoPrato)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoPrato, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoPrato, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positions 0, 1 and 2 match the key, FK_TipoEmenta and FK_TipoPrato in the order they are
		''' added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_TipoEmentaTipoPratoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoEmentaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoPratoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Gives the stored column names, which use upper-case PK_ and FK_ prefixes unlike the
		''' property names. The Integer instance field satisfies the VB requirement that a Structure
		''' have at least one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_TipoEmentaTipoPrato As String = "PK_TipoEmentaTipoPrato"
			Public Shared Fk_TipoEmenta As String = "FK_TipoEmenta"
			Public Shared Fk_TipoPrato As String = "FK_TipoPrato"
		End Structure
#End Region
	End Class
End Namespace
