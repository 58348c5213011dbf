Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the FicheiroADSEValores table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FicheiroADSEValore
		Inherits ActiveRecord(Of FicheiroADSEValore)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds or reuses the schema, then applies SetDefaults, then calls MarkNew. This is the
		''' same order as the other records in this namespace.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely, and ForceDefaults runs only for True. MarkNew runs in both
		''' cases.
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
		''' Loads by primary key, which for this table is PK_FicheiroADSEValore. No MarkNew call
		''' follows.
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

		''' <summary>
		''' Forwards to GetTableSchema, which builds the schema only while IsSchemaInitialized is
		''' False.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use if BaseSchema is Nothing, so CreateQuery and the typed
		''' column accessors work without an instance.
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
		''' Builds the schema for the table "FicheiroADSEValores" once, guarded by
		''' IsSchemaInitialized. Columns are added as Nif, then FK_FicheiroADSE, then the key. The
		''' primary key therefore sits at index 2, not at 0 as in the other two records, and the
		''' typed column accessors depend on this order.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("FicheiroADSEValores", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarNif As New TableSchema.TableColumn(schema)
				colvarNif.ColumnName = "Nif"
				colvarNif.DataType = DbType.String
				colvarNif.MaxLength = 0
				colvarNif.AutoIncrement = False
				colvarNif.IsNullable = True
				colvarNif.IsPrimaryKey = False
				colvarNif.IsForeignKey = False
				colvarNif.IsReadOnly = False
				schema.Columns.Add(colvarNif)

				Dim colvarFk_FicheiroADSE As New TableSchema.TableColumn(schema)
				colvarFk_FicheiroADSE.ColumnName = "FK_FicheiroADSE"
				colvarFk_FicheiroADSE.DataType = DbType.Int32
				colvarFk_FicheiroADSE.MaxLength = 0
				colvarFk_FicheiroADSE.AutoIncrement = False
				colvarFk_FicheiroADSE.IsNullable = True
				colvarFk_FicheiroADSE.IsPrimaryKey = False
				colvarFk_FicheiroADSE.IsForeignKey = False
				colvarFk_FicheiroADSE.IsReadOnly = False
				schema.Columns.Add(colvarFk_FicheiroADSE)

				' The key is the only non-nullable column and is marked auto-increment, even
				' though it is added last.
				Dim colvarPk_FicheiroADSEValore As New TableSchema.TableColumn(schema)
				colvarPk_FicheiroADSEValore.ColumnName = "PK_FicheiroADSEValore"
				colvarPk_FicheiroADSEValore.DataType = DbType.Int32
				colvarPk_FicheiroADSEValore.MaxLength = 0
				colvarPk_FicheiroADSEValore.AutoIncrement = True
				colvarPk_FicheiroADSEValore.IsNullable = False
				colvarPk_FicheiroADSEValore.IsPrimaryKey = True
				colvarPk_FicheiroADSEValore.IsForeignKey = False
				colvarPk_FicheiroADSEValore.IsReadOnly = False
				schema.Columns.Add(colvarPk_FicheiroADSEValore)

				BaseSchema = schema
				' The schema is registered under the table name "FicheiroADSEValores", which
				' differs from the class name FicheiroADSEValore.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("FicheiroADSEValores", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Nif")> _
		Public Property Nif() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nif)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nif, value)
			End Set
		End Property

		''' <summary>
		''' A null FK_FicheiroADSE reads as 0; Fk_FicheiroADSEHasValue tells a null apart from a
		''' stored 0.
		''' </summary>
		<XmlAttribute("Fk_FicheiroADSE")> _
		Public Property Fk_FicheiroADSE() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroADSE)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FicheiroADSE, value)
			End Set
		End Property

		''' <summary>
		''' False writes null, and True writes 0 only when the column is null, so an existing value
		''' such as 42 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FicheiroADSEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroADSE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroADSE)
				If Not value Then
					SetColumnValue(Columns.Fk_FicheiroADSE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FicheiroADSE, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_FicheiroADSEValore")> _
		Public Property Pk_FicheiroADSEValore() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FicheiroADSEValore)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FicheiroADSEValore, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property NifColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FicheiroADSEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_FicheiroADSEValoreColumn() As TableSchema.TableColumn
			Get
				' Index 2 is the key column because it is the last one added in GetTableSchema.
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The values must equal the ColumnName strings in GetTableSchema, including the "FK_" and
		''' "PK_" capitals that differ from the property names.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Nif As String = "Nif"
			Public Shared Fk_FicheiroADSE As String = "FK_FicheiroADSE"
			Public Shared Pk_FicheiroADSEValore As String = "PK_FicheiroADSEValore"
		End Structure
#End Region
	End Class
End Namespace
