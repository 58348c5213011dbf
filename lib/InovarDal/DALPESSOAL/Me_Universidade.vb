Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_Universidades table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_Universidade
		Inherits ActiveRecord(Of Me_Universidade)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema is built before SetDefaults reads columns, and MarkNew makes the first save
		''' an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False applies no defaults and leaves Codigo and Universidade unset; True runs
		''' ForceDefaults instead of SetDefaults.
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
		''' Loads the existing row whose PK_Universidade equals keyID; no MarkNew, so it stands for
		''' that row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column, for example Columns.Codigo with a code value; take the name from
		''' Columns so it matches the database.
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
		''' Builds the schema on first access, so static members work before any instance is
		''' created.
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
		''' Does its work only while IsSchemaInitialized is false. The key is added last, after
		''' Codigo and Universidade, so it sits at index 2, unlike tables whose key comes first.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ME_Universidades", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarCodigo As New TableSchema.TableColumn(schema)
				colvarCodigo.ColumnName = "Codigo"
				colvarCodigo.DataType = DbType.String
				colvarCodigo.MaxLength = 0
				colvarCodigo.AutoIncrement = False
				colvarCodigo.IsNullable = True
				colvarCodigo.IsPrimaryKey = False
				colvarCodigo.IsForeignKey = False
				colvarCodigo.IsReadOnly = False
				schema.Columns.Add(colvarCodigo)

				Dim colvarUniversidade As New TableSchema.TableColumn(schema)
				colvarUniversidade.ColumnName = "Universidade"
				colvarUniversidade.DataType = DbType.String
				colvarUniversidade.MaxLength = 0
				colvarUniversidade.AutoIncrement = False
				colvarUniversidade.IsNullable = True
				colvarUniversidade.IsPrimaryKey = False
				colvarUniversidade.IsForeignKey = False
				colvarUniversidade.IsReadOnly = False
				schema.Columns.Add(colvarUniversidade)

				Dim colvarPk_Universidade As New TableSchema.TableColumn(schema)
				colvarPk_Universidade.ColumnName = "PK_Universidade"
				colvarPk_Universidade.DataType = DbType.Int32
				colvarPk_Universidade.MaxLength = 0
				' The database fills this on insert, so a new record carries only the Integer
				' default until saved.
				colvarPk_Universidade.AutoIncrement = True
				colvarPk_Universidade.IsNullable = False
				colvarPk_Universidade.IsPrimaryKey = True
				colvarPk_Universidade.IsForeignKey = False
				colvarPk_Universidade.IsReadOnly = False
				schema.Columns.Add(colvarPk_Universidade)

				' Kept on the class and registered with the "SubSonicProviderPessoal" provider
				' under "ME_Universidades", so lookups by that table name find these columns.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ME_Universidades", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new query over this schema on each call.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Codigo")> _
		Public Property Codigo() As String
			Get
				' Codigo is a nullable string, so loaded rows may lack it.
				Return GetColumnValue(Of String)(Columns.Codigo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Codigo, value)
			End Set
		End Property

		<XmlAttribute("Universidade")> _
		Public Property Universidade() As String
			Get
				' Universidade is nullable too and has no length limit in this schema.
				Return GetColumnValue(Of String)(Columns.Universidade)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Universidade, value)
			End Set
		End Property

		<XmlAttribute("Pk_Universidade")> _
		Public Property Pk_Universidade() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Universidade)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Universidade, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property CodigoColumn() As TableSchema.TableColumn
			Get
				' Index 0 is Codigo, the first column added.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property UniversidadeColumn() As TableSchema.TableColumn
			Get
				' Index 1 is Universidade, the second column added.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_UniversidadeColumn() As TableSchema.TableColumn
			Get
				' Index 2 is the key because it is added last; reordering GetTableSchema changes
				' what this returns.
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names; the key is "PK_Universidade" here, unlike the property
		''' Pk_Universidade.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Codigo As String = "Codigo"
			Public Shared Universidade As String = "Universidade"
			Public Shared Pk_Universidade As String = "PK_Universidade"
		End Structure
#End Region
	End Class
End Namespace
