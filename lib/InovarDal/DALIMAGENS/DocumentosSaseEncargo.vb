Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the DocumentosSaseEncargo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DocumentosSaseEncargo
		Inherits ActiveRecord(Of DocumentosSaseEncargo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' New, unsaved record: the schema is set up, defaults are applied, and MarkNew makes a
		''' later save insert the record.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False skips defaults entirely, while True applies ForceDefaults. The record is marked
		''' new in both cases.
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
		''' Loads by primary key value after defaults are set.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be a Columns entry, such as Columns.Fk_Encargo.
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
		''' Builds the schema lazily on first shared access.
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
		''' This table has only two columns: the identity key and one nullable link. The build runs
		''' only while IsSchemaInitialized is false.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("DocumentosSaseEncargo", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_DocumentosSaseEncargo As New TableSchema.TableColumn(schema)
				colvarPk_DocumentosSaseEncargo.ColumnName = "PK_DocumentosSaseEncargo"
				colvarPk_DocumentosSaseEncargo.DataType = DbType.Int32
				colvarPk_DocumentosSaseEncargo.MaxLength = 0
				colvarPk_DocumentosSaseEncargo.AutoIncrement = True
				colvarPk_DocumentosSaseEncargo.IsNullable = False
				colvarPk_DocumentosSaseEncargo.IsPrimaryKey = True
				colvarPk_DocumentosSaseEncargo.IsForeignKey = False
				colvarPk_DocumentosSaseEncargo.IsReadOnly = False
				schema.Columns.Add(colvarPk_DocumentosSaseEncargo)

				' Index 1 in the typed column lookups. It is a nullable integer marked as a
				' foreign key to I_Encargo, recorded as metadata only.
				Dim colvarFk_Encargo As New TableSchema.TableColumn(schema)
				colvarFk_Encargo.ColumnName = "FK_Encargo"
				colvarFk_Encargo.DataType = DbType.Int32
				colvarFk_Encargo.MaxLength = 0
				colvarFk_Encargo.AutoIncrement = False
				colvarFk_Encargo.IsNullable = True
				colvarFk_Encargo.IsPrimaryKey = False
				colvarFk_Encargo.IsForeignKey = True
				colvarFk_Encargo.IsReadOnly = False
				colvarFk_Encargo.ForeignKeyTableName = "I_Encargo"
				schema.Columns.Add(colvarFk_Encargo)

				' The shared BaseSchema is stored first, then the schema is registered by table
				' name with the SubSonicProviderImagens provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("DocumentosSaseEncargo", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DocumentosSaseEncargo")> _
		Public Property Pk_DocumentosSaseEncargo() As Integer
			Get
				' Returned as a plain Integer, because the key column is non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_DocumentosSaseEncargo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DocumentosSaseEncargo, value)
			End Set
		End Property

		''' <summary>
		''' A NULL column reads as 0, so use Fk_EncargoHasValue to tell whether a link is actually
		''' set.
		''' </summary>
		<XmlAttribute("Fk_Encargo")> _
		Public Property Fk_Encargo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Encargo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Encargo, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL. True writes 0 only when the column is NULL, otherwise it leaves the
		''' current value, so 7 stays 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EncargoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Encargo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Encargo)
				If Not value Then
					SetColumnValue(Columns.Fk_Encargo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Encargo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 matches the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_DocumentosSaseEncargoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EncargoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The column names here must equal the ColumnName values in GetTableSchema, since the
		''' properties look values up by these strings.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Satisfies the Visual Basic rule that a Structure declares at least one instance
			''' member; it is never used for data.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_DocumentosSaseEncargo As String = "PK_DocumentosSaseEncargo"
			Public Shared Fk_Encargo As String = "FK_Encargo"
		End Structure
#End Region
	End Class
End Namespace
