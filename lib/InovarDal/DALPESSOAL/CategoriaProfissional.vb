Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the CategoriaProfissional table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CategoriaProfissional
		Inherits ActiveRecord(Of CategoriaProfissional)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved category: the schema is built, then defaults are set, then the row is
		''' marked new so that Save inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False leaves all five columns without defaults. True takes them from ForceDefaults.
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
		''' Fetches the category whose PK_CategoriaProfissional equals keyID, leaving it as an
		''' existing row for Save to update.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Looks up a category by any single column named in Columns, for example Columns.Sigla
		''' with a short code.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared and protected, so the constructors and the Schema property build the table
		''' description through this one path.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Lazy build: reading Schema, CreateQuery or any typed column first makes the
				' schema exist.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Building once per type avoids adding the same columns twice and registering the
			' table twice with the provider.
			If Not IsSchemaInitialized Then
				' The table lives on the "SubSonicProviderPessoal" provider, in schema dbo.
				Dim schema As New TableSchema.Table("CategoriaProfissional", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_CategoriaProfissional As New TableSchema.TableColumn(schema)
				colvarPk_CategoriaProfissional.ColumnName = "PK_CategoriaProfissional"
				colvarPk_CategoriaProfissional.DataType = DbType.Int32
				colvarPk_CategoriaProfissional.MaxLength = 0
				' The database generates the key on insert. Of the five columns it is the only one
				' that may not be NULL.
				colvarPk_CategoriaProfissional.AutoIncrement = True
				colvarPk_CategoriaProfissional.IsNullable = False
				colvarPk_CategoriaProfissional.IsPrimaryKey = True
				colvarPk_CategoriaProfissional.IsForeignKey = False
				colvarPk_CategoriaProfissional.IsReadOnly = False
				schema.Columns.Add(colvarPk_CategoriaProfissional)

				Dim colvarCategoria As New TableSchema.TableColumn(schema)
				colvarCategoria.ColumnName = "Categoria"
				colvarCategoria.DataType = DbType.String
				colvarCategoria.MaxLength = 0
				colvarCategoria.AutoIncrement = False
				' Categoria allows NULL, so a row may exist without a category name.
				colvarCategoria.IsNullable = True
				colvarCategoria.IsPrimaryKey = False
				colvarCategoria.IsForeignKey = False
				colvarCategoria.IsReadOnly = False
				schema.Columns.Add(colvarCategoria)

				Dim colvarCodME As New TableSchema.TableColumn(schema)
				colvarCodME.ColumnName = "CodME"
				colvarCodME.DataType = DbType.String
				colvarCodME.MaxLength = 0
				colvarCodME.AutoIncrement = False
				colvarCodME.IsNullable = True
				colvarCodME.IsPrimaryKey = False
				colvarCodME.IsForeignKey = False
				colvarCodME.IsReadOnly = False
				schema.Columns.Add(colvarCodME)

				' Docente is declared as a string column, not as a boolean, so the Docente
				' property holds text rather than True or False.
				Dim colvarDocente As New TableSchema.TableColumn(schema)
				colvarDocente.ColumnName = "Docente"
				colvarDocente.DataType = DbType.String
				colvarDocente.MaxLength = 0
				colvarDocente.AutoIncrement = False
				colvarDocente.IsNullable = True
				colvarDocente.IsPrimaryKey = False
				colvarDocente.IsForeignKey = False
				colvarDocente.IsReadOnly = False
				schema.Columns.Add(colvarDocente)

				Dim colvarSigla As New TableSchema.TableColumn(schema)
				colvarSigla.ColumnName = "Sigla"
				colvarSigla.DataType = DbType.String
				colvarSigla.MaxLength = 0
				colvarSigla.AutoIncrement = False
				colvarSigla.IsNullable = True
				colvarSigla.IsPrimaryKey = False
				colvarSigla.IsForeignKey = False
				colvarSigla.IsReadOnly = False
				schema.Columns.Add(colvarSigla)

				' Assigning BaseSchema here is what later Schema reads depend on.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("CategoriaProfissional", schema)
			End If
		End Sub

		''' <summary>
		''' The query starts from Schema, so calling it first builds the schema if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_CategoriaProfissional")> _
		Public Property Pk_CategoriaProfissional() As Integer
			Get
				' Reads the key by its database column name, "PK_CategoriaProfissional".
				Return GetColumnValue(Of Integer)(Columns.Pk_CategoriaProfissional)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CategoriaProfissional, value)
			End Set
		End Property

		<XmlAttribute("Categoria")> _
		Public Property Categoria() As String
			Get
				Return GetColumnValue(Of String)(Columns.Categoria)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Categoria, value)
			End Set
		End Property

		<XmlAttribute("CodME")> _
		Public Property CodME() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodME)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodME, value)
			End Set
		End Property

		<XmlAttribute("Docente")> _
		Public Property Docente() As String
			Get
				' Returns the raw text of the Docente column. Because that column allows NULL,
				' callers should not rely on it having a value.
				Return GetColumnValue(Of String)(Columns.Docente)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Docente, value)
			End Set
		End Property

		<XmlAttribute("Sigla")> _
		Public Property Sigla() As String
			Get
				' Sigla is another nullable text column that is read without conversion.
				Return GetColumnValue(Of String)(Columns.Sigla)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sigla, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Column positions follow the order in GetTableSchema: key 0, Categoria 1, CodME 2,
		''' Docente 3, Sigla 4.
		''' </summary>
		Public Shared ReadOnly Property Pk_CategoriaProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CategoriaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' CodME is at position 2 because it was the third column added. Moving its add call would
		''' change this index.
		''' </summary>
		Public Shared ReadOnly Property CodMEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DocenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Sigla is the last column added, so it sits at position 4. A new column added after it
		''' would take position 5 and leave the existing indexes unchanged.
		''' </summary>
		Public Shared ReadOnly Property SiglaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' The instance field x satisfies the Visual Basic rule for structures, and the shared
			''' strings are the exact database column names.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_CategoriaProfissional As String = "PK_CategoriaProfissional"
			Public Shared Categoria As String = "Categoria"
			Public Shared CodME As String = "CodME"
			Public Shared Docente As String = "Docente"
			Public Shared Sigla As String = "Sigla"
		End Structure
#End Region
	End Class
End Namespace
