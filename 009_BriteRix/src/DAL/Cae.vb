Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_CAE table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Cae
		Inherits ActiveRecord(Of Cae)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved D_CAE record after building the schema and applying defaults;
		''' MarkNew makes the first Save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is skipped here, and database defaults are applied only when
		''' useDatabaseDefaults is True.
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
		''' Loads by PK_CAE. The result is an existing record, so Save issues an update.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column; for example, New(Columns.Fk_Dre, 2) loads a CAE row whose FK_DRE is
		''' 2.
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
		''' <summary>
		''' Triggers the schema build if nothing has built it yet, so CreateQuery and the column
		''' accessors can be used statically.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The table has only two columns: the auto-increment key and a nullable link to D_DRE.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_CAE", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_CAE As New TableSchema.TableColumn(schema)
				colvarPk_CAE.ColumnName = "PK_CAE"
				colvarPk_CAE.DataType = DbType.Int32
				colvarPk_CAE.MaxLength = 0
				colvarPk_CAE.AutoIncrement = True
				colvarPk_CAE.IsNullable = False
				colvarPk_CAE.IsPrimaryKey = True
				colvarPk_CAE.IsForeignKey = False
				colvarPk_CAE.IsReadOnly = False
				schema.Columns.Add(colvarPk_CAE)

				' Foreign key to D_DRE. It is nullable, so a CAE row may exist without a DRE.
				Dim colvarFk_Dre As New TableSchema.TableColumn(schema)
				colvarFk_Dre.ColumnName = "FK_DRE"
				colvarFk_Dre.DataType = DbType.Int32
				colvarFk_Dre.MaxLength = 0
				colvarFk_Dre.AutoIncrement = False
				colvarFk_Dre.IsNullable = True
				colvarFk_Dre.IsPrimaryKey = False
				colvarFk_Dre.IsForeignKey = True
				colvarFk_Dre.IsReadOnly = False
				colvarFk_Dre.ForeignKeyTableName = "D_DRE"
				schema.Columns.Add(colvarFk_Dre)

				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_CAE", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over D_CAE built on the schema above.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_CAE")> _
		Public Property Pk_CAE() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_CAE)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CAE, value)
			End Set
		End Property

		<XmlAttribute("Fk_Dre")> _
		Public Property Fk_Dre() As Integer
			Get
				' Returns 0 for NULL; use Fk_DreHasValue to distinguish an absent link from a
				' stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dre)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Dre, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DreHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dre) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the link to NULL. Setting True fills 0 only into a NULL and
				' does not overwrite an existing key such as 5.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dre)
				If Not value Then
					SetColumnValue(Columns.Fk_Dre, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Dre, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes 0 and 1 follow the Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_CAEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DreColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Columns.Fk_Dre holds "FK_DRE", the database spelling that GetColumnValue and
		''' SetColumnValue expect.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_CAE As String = "PK_CAE"
			Public Shared Fk_Dre As String = "FK_DRE"
		End Structure
#End Region
	End Class
End Namespace
