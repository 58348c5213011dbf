Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_TipologiaEscolaMISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TipologiaEscolaMISI
		Inherits ActiveRecord(Of TipologiaEscolaMISI)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Prepares an unsaved record. The D_TipologiaEscolaMISI schema is built first, then
		''' SetDefaults fills the columns, and MarkNew marks the record for insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Only the True case applies defaults, through ForceDefaults. False skips InitSetDefaults,
		''' so the record starts with no defaults before MarkNew.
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
		''' Fetches the row whose PK_TipologiaEscolaMISI equals keyID. SetDefaults runs before the
		''' load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Lets a caller load by CodigoMISI or any other column. The name should come from Columns
		''' so its spelling matches the schema.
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
		''' Builds the definition when first needed, so CreateQuery and the column accessors can be
		''' used without constructing a record.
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
			' Guarded so the two-column definition is built and registered only once, however many
			' records are created.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_TipologiaEscolaMISI", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is added first and CodigoMISI second. The typed column properties depend
				' on exactly these positions, 0 and 1.
				Dim colvarPk_TipologiaEscolaMISI As New TableSchema.TableColumn(schema)
				colvarPk_TipologiaEscolaMISI.ColumnName = "PK_TipologiaEscolaMISI"
				colvarPk_TipologiaEscolaMISI.DataType = DbType.Int32
				colvarPk_TipologiaEscolaMISI.MaxLength = 0
				colvarPk_TipologiaEscolaMISI.AutoIncrement = True
				colvarPk_TipologiaEscolaMISI.IsNullable = False
				colvarPk_TipologiaEscolaMISI.IsPrimaryKey = True
				colvarPk_TipologiaEscolaMISI.IsForeignKey = False
				colvarPk_TipologiaEscolaMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipologiaEscolaMISI)

				' CodigoMISI is a nullable Int32. That is why its property below is paired with a
				' CodigoMISIHasValue flag.
				Dim colvarCodigoMISI As New TableSchema.TableColumn(schema)
				colvarCodigoMISI.ColumnName = "CodigoMISI"
				colvarCodigoMISI.DataType = DbType.Int32
				colvarCodigoMISI.MaxLength = 0
				colvarCodigoMISI.AutoIncrement = False
				colvarCodigoMISI.IsNullable = True
				colvarCodigoMISI.IsPrimaryKey = False
				colvarCodigoMISI.IsForeignKey = False
				colvarCodigoMISI.IsReadOnly = False
				schema.Columns.Add(colvarCodigoMISI)

				BaseSchema = schema
				' Registers the schema with the SubSonicProvider under the table name, after
				' BaseSchema has been set for the Schema property.
				DataService.Providers("SubSonicProvider").AddSchema("D_TipologiaEscolaMISI", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is auto-increment, so a newly inserted row receives its value from the database.
		''' </summary>
		<XmlAttribute("Pk_TipologiaEscolaMISI")> _
		Public Property Pk_TipologiaEscolaMISI() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TipologiaEscolaMISI)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipologiaEscolaMISI, value)
			End Set
		End Property

		''' <summary>
		''' A null CodigoMISI reads as 0, so a stored 0 and a missing code look the same through
		''' this getter.
		''' </summary>
		<XmlAttribute("CodigoMISI")> _
		Public Property CodigoMISI() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoMISI)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CodigoMISI, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML because it is computed from CodigoMISI. Assigning False stores null.
		''' Assigning True stores 0 only when the column is null, so an existing code such as 7
		''' stays 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property CodigoMISIHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoMISI) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoMISI)
				If Not value Then
					SetColumnValue(Columns.CodigoMISI, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CodigoMISI, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 is the key and position 1 is CodigoMISI, matching the Add order in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_TipologiaEscolaMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Dim x meets the Visual Basic requirement that a structure has an instance member. The
		''' two strings are the exact database column names the accessors use.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_TipologiaEscolaMISI As String = "PK_TipologiaEscolaMISI"
			Public Shared CodigoMISI As String = "CodigoMISI"
		End Structure
#End Region
	End Class
End Namespace
