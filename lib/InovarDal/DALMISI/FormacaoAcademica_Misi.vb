Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the FormacaoAcademica_MISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FormacaoAcademica_Misi
		Inherits ActiveRecord(Of FormacaoAcademica_Misi)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds an empty record meant for insertion. The schema is ensured first because
		''' SetDefaults and MarkNew work against its column list. Class defaults are then applied,
		''' and the record is flagged as new so that a later Save inserts a row instead of updating
		''' one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is True, ForceDefaults fills the columns from their database
		''' defaults. When it is False, no defaults are applied at all, because this overload never
		''' calls InitSetDefaults.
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
		''' Defaults are applied first, and then LoadByKey fills the record from the row whose
		''' primary key, PK_FormacaoAcademicaMISI, matches keyID. Unlike the parameterless
		''' constructor, this one does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads through any single column. Pass one of the Columns strings as columnName, for
		''' example Columns.CodFormacao with a code value.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before it touches any column value. It delegates to
		''' GetTableSchema, which builds the schema only once for this type.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access, so Shared helpers such as CreateQuery and the typed
		''' column properties work before any instance exists.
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
		''' Builds the table description once, behind IsSchemaInitialized, for the
		''' SubSonicProviderMISI provider, which must be the same name used in AddSchema below. The
		''' order in which columns are added sets the indexes 0 to 3 read by the typed column
		''' properties, so reordering these blocks changes what those properties return.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("FormacaoAcademica_MISI", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The only primary key, non-null and auto-increment. This is the column that
				' LoadByKey and the keyID constructor match against.
				Dim colvarPk_FormacaoAcademicaMISI As New TableSchema.TableColumn(schema)
				colvarPk_FormacaoAcademicaMISI.ColumnName = "PK_FormacaoAcademicaMISI"
				colvarPk_FormacaoAcademicaMISI.DataType = DbType.Int32
				colvarPk_FormacaoAcademicaMISI.MaxLength = 0
				colvarPk_FormacaoAcademicaMISI.AutoIncrement = True
				colvarPk_FormacaoAcademicaMISI.IsNullable = False
				colvarPk_FormacaoAcademicaMISI.IsPrimaryKey = True
				colvarPk_FormacaoAcademicaMISI.IsForeignKey = False
				colvarPk_FormacaoAcademicaMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_FormacaoAcademicaMISI)

				Dim colvarCodFormacao As New TableSchema.TableColumn(schema)
				colvarCodFormacao.ColumnName = "CodFormacao"
				colvarCodFormacao.DataType = DbType.String
				colvarCodFormacao.MaxLength = 0
				colvarCodFormacao.AutoIncrement = False
				colvarCodFormacao.IsNullable = True
				colvarCodFormacao.IsPrimaryKey = False
				colvarCodFormacao.IsForeignKey = False
				colvarCodFormacao.IsReadOnly = False
				schema.Columns.Add(colvarCodFormacao)

				Dim colvarFormacaoAcademica As New TableSchema.TableColumn(schema)
				colvarFormacaoAcademica.ColumnName = "FormacaoAcademica"
				colvarFormacaoAcademica.DataType = DbType.String
				colvarFormacaoAcademica.MaxLength = 0
				colvarFormacaoAcademica.AutoIncrement = False
				colvarFormacaoAcademica.IsNullable = True
				colvarFormacaoAcademica.IsPrimaryKey = False
				colvarFormacaoAcademica.IsForeignKey = False
				colvarFormacaoAcademica.IsReadOnly = False
				schema.Columns.Add(colvarFormacaoAcademica)

				' Although it is named like a key, this second Int32 column is nullable, not a
				' primary key and not auto-increment. That is why its property pairs with a
				' HasValue flag.
				Dim colvarPk_FormacaoAcademica_Misi As New TableSchema.TableColumn(schema)
				colvarPk_FormacaoAcademica_Misi.ColumnName = "PK_FormacaoAcademica_Misi"
				colvarPk_FormacaoAcademica_Misi.DataType = DbType.Int32
				colvarPk_FormacaoAcademica_Misi.MaxLength = 0
				colvarPk_FormacaoAcademica_Misi.AutoIncrement = False
				colvarPk_FormacaoAcademica_Misi.IsNullable = True
				colvarPk_FormacaoAcademica_Misi.IsPrimaryKey = False
				colvarPk_FormacaoAcademica_Misi.IsForeignKey = False
				colvarPk_FormacaoAcademica_Misi.IsReadOnly = False
				schema.Columns.Add(colvarPk_FormacaoAcademica_Misi)

				' BaseSchema is assigned here, so later reads of Schema skip the rebuild.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("FormacaoAcademica_MISI", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new Query bound to this table, so conditions added to one query
		''' never leak into another.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer because the schema declares this column non-null.
		''' </summary>
		<XmlAttribute("Pk_FormacaoAcademicaMISI")> _
		Public Property Pk_FormacaoAcademicaMISI() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FormacaoAcademicaMISI)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FormacaoAcademicaMISI, value)
			End Set
		End Property

		<XmlAttribute("CodFormacao")> _
		Public Property CodFormacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodFormacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodFormacao, value)
			End Set
		End Property

		<XmlAttribute("FormacaoAcademica")> _
		Public Property FormacaoAcademica() As String
			Get
				Return GetColumnValue(Of String)(Columns.FormacaoAcademica)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FormacaoAcademica, value)
			End Set
		End Property

		''' <summary>
		''' A database NULL reads as 0, so a stored 0 and a missing value look the same here. Use
		''' Pk_FormacaoAcademica_MisiHasValue to tell the two apart.
		''' </summary>
		<XmlAttribute("Pk_FormacaoAcademica_Misi")> _
		Public Property Pk_FormacaoAcademica_Misi() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_FormacaoAcademica_Misi)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FormacaoAcademica_Misi, value)
			End Set
		End Property

		''' <summary>
		''' Setting False stores NULL. Setting True stores 0 only when the column is currently NULL,
		''' so NULL becomes 0 but an existing 7 stays 7. The property is kept out of XML output.
		''' </summary>
		<XmlIgnore()> _
		Public Property Pk_FormacaoAcademica_MisiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_FormacaoAcademica_Misi) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_FormacaoAcademica_Misi)
				If Not value Then
					SetColumnValue(Columns.Pk_FormacaoAcademica_Misi, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_FormacaoAcademica_Misi, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Uses the column's position, so it depends on PK_FormacaoAcademicaMISI being the first
		''' column added in GetTableSchema, and likewise for indexes 1 to 3 below.
		''' </summary>
		Public Shared ReadOnly Property Pk_FormacaoAcademicaMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodFormacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property FormacaoAcademicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_FormacaoAcademica_MisiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name constants used by every property getter and setter. Each string must equal
		''' the ColumnName given in GetTableSchema, or the value lookup fails.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure must declare at least one instance member, and this field provides
			''' it. The useful content is the Shared strings.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_FormacaoAcademicaMISI As String = "PK_FormacaoAcademicaMISI"
			Public Shared CodFormacao As String = "CodFormacao"
			Public Shared FormacaoAcademica As String = "FormacaoAcademica"
			Public Shared Pk_FormacaoAcademica_Misi As String = "PK_FormacaoAcademica_Misi"
		End Structure
#End Region
	End Class
End Namespace
