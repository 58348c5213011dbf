Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_Cargo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Cargo
		Inherits ActiveRecord(Of Cargo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared S_Cargo schema before applying defaults, since SetDefaults reads the
		''' column definitions. It then marks the instance new, so it is not treated as a row
		''' already loaded.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, no defaults are applied at all. With True, ForceDefaults
		''' runs in place of the SetDefaults call the other constructors make.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Called by the parameterless, key and column-value constructors; only the Boolean
		''' constructor bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches the row whose PK_Cargo equals keyID. Unlike the parameterless constructor, it
		''' does not mark the instance new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fetches by an arbitrary column. Pass a name from the Columns structure: for example,
		''' Columns.CargoX holds "Cargo", not the property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Single entry point to schema construction. After the first build, calling it again does
		''' nothing because of the guard in GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access, so shared members such as CreateQuery and the typed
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
		''' Defines thirteen columns for S_Cargo in a fixed order. That order is the index the Typed
		''' Columns region relies on, so a column inserted in the middle shifts every accessor after
		''' it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_Cargo", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-incremented, non-nullable key, which is why Pk_Cargo reads it as a plain
				' Integer. The FK_Cargo column of S_CargoContaGerencia, defined in
				' CargoContaGerencium, names this table as its foreign key target.
				Dim colvarPk_Cargo As New TableSchema.TableColumn(schema)
				colvarPk_Cargo.ColumnName = "PK_Cargo"
				colvarPk_Cargo.DataType = DbType.Int32
				colvarPk_Cargo.MaxLength = 0
				colvarPk_Cargo.AutoIncrement = True
				colvarPk_Cargo.IsNullable = False
				colvarPk_Cargo.IsPrimaryKey = True
				colvarPk_Cargo.IsForeignKey = False
				colvarPk_Cargo.IsReadOnly = False
				schema.Columns.Add(colvarPk_Cargo)

				' The variable, property and Columns field are named CargoX, but the database
				' column is "Cargo". Any query built by name must use the database name held in
				' Columns.CargoX.
				Dim colvarCargoX As New TableSchema.TableColumn(schema)
				colvarCargoX.ColumnName = "Cargo"
				colvarCargoX.DataType = DbType.String
				colvarCargoX.MaxLength = 0
				colvarCargoX.AutoIncrement = False
				colvarCargoX.IsNullable = True
				colvarCargoX.IsPrimaryKey = False
				colvarCargoX.IsForeignKey = False
				colvarCargoX.IsReadOnly = False
				schema.Columns.Add(colvarCargoX)

				' Every column after the key is a nullable string. For that reason each of their
				' properties is a direct pass-through, with no substitute value and no HasValue
				' companion.
				Dim colvarCP1 As New TableSchema.TableColumn(schema)
				colvarCP1.ColumnName = "CP1"
				colvarCP1.DataType = DbType.String
				colvarCP1.MaxLength = 0
				colvarCP1.AutoIncrement = False
				colvarCP1.IsNullable = True
				colvarCP1.IsPrimaryKey = False
				colvarCP1.IsForeignKey = False
				colvarCP1.IsReadOnly = False
				schema.Columns.Add(colvarCP1)

				' Defined the same way as CP1. Its position, index 3, is what CP2Column returns.
				Dim colvarCP2 As New TableSchema.TableColumn(schema)
				colvarCP2.ColumnName = "CP2"
				colvarCP2.DataType = DbType.String
				colvarCP2.MaxLength = 0
				colvarCP2.AutoIncrement = False
				colvarCP2.IsNullable = True
				colvarCP2.IsPrimaryKey = False
				colvarCP2.IsForeignKey = False
				colvarCP2.IsReadOnly = False
				schema.Columns.Add(colvarCP2)

				' Stored as plain text. Nothing in this class checks its format.
				Dim colvarEmail As New TableSchema.TableColumn(schema)
				colvarEmail.ColumnName = "Email"
				colvarEmail.DataType = DbType.String
				colvarEmail.MaxLength = 0
				colvarEmail.AutoIncrement = False
				colvarEmail.IsNullable = True
				colvarEmail.IsPrimaryKey = False
				colvarEmail.IsForeignKey = False
				colvarEmail.IsReadOnly = False
				schema.Columns.Add(colvarEmail)

				Dim colvarFax As New TableSchema.TableColumn(schema)
				colvarFax.ColumnName = "Fax"
				colvarFax.DataType = DbType.String
				colvarFax.MaxLength = 0
				colvarFax.AutoIncrement = False
				colvarFax.IsNullable = True
				colvarFax.IsPrimaryKey = False
				colvarFax.IsForeignKey = False
				colvarFax.IsReadOnly = False
				schema.Columns.Add(colvarFax)

				Dim colvarLocalidade As New TableSchema.TableColumn(schema)
				colvarLocalidade.ColumnName = "Localidade"
				colvarLocalidade.DataType = DbType.String
				colvarLocalidade.MaxLength = 0
				colvarLocalidade.AutoIncrement = False
				colvarLocalidade.IsNullable = True
				colvarLocalidade.IsPrimaryKey = False
				colvarLocalidade.IsForeignKey = False
				colvarLocalidade.IsReadOnly = False
				schema.Columns.Add(colvarLocalidade)

				Dim colvarMorada As New TableSchema.TableColumn(schema)
				colvarMorada.ColumnName = "Morada"
				colvarMorada.DataType = DbType.String
				colvarMorada.MaxLength = 0
				colvarMorada.AutoIncrement = False
				colvarMorada.IsNullable = True
				colvarMorada.IsPrimaryKey = False
				colvarMorada.IsForeignKey = False
				colvarMorada.IsReadOnly = False
				schema.Columns.Add(colvarMorada)

				Dim colvarNomeResponsavel As New TableSchema.TableColumn(schema)
				colvarNomeResponsavel.ColumnName = "NomeResponsavel"
				colvarNomeResponsavel.DataType = DbType.String
				colvarNomeResponsavel.MaxLength = 0
				colvarNomeResponsavel.AutoIncrement = False
				colvarNomeResponsavel.IsNullable = True
				colvarNomeResponsavel.IsPrimaryKey = False
				colvarNomeResponsavel.IsForeignKey = False
				colvarNomeResponsavel.IsReadOnly = False
				schema.Columns.Add(colvarNomeResponsavel)

				' Held as a string like the rest. No allowed values or length are enforced by this
				' definition.
				Dim colvarSexo As New TableSchema.TableColumn(schema)
				colvarSexo.ColumnName = "Sexo"
				colvarSexo.DataType = DbType.String
				colvarSexo.MaxLength = 0
				colvarSexo.AutoIncrement = False
				colvarSexo.IsNullable = True
				colvarSexo.IsPrimaryKey = False
				colvarSexo.IsForeignKey = False
				colvarSexo.IsReadOnly = False
				schema.Columns.Add(colvarSexo)

				Dim colvarTelefone1 As New TableSchema.TableColumn(schema)
				colvarTelefone1.ColumnName = "Telefone1"
				colvarTelefone1.DataType = DbType.String
				colvarTelefone1.MaxLength = 0
				colvarTelefone1.AutoIncrement = False
				colvarTelefone1.IsNullable = True
				colvarTelefone1.IsPrimaryKey = False
				colvarTelefone1.IsForeignKey = False
				colvarTelefone1.IsReadOnly = False
				schema.Columns.Add(colvarTelefone1)

				Dim colvarTelefone2 As New TableSchema.TableColumn(schema)
				colvarTelefone2.ColumnName = "Telefone2"
				colvarTelefone2.DataType = DbType.String
				colvarTelefone2.MaxLength = 0
				colvarTelefone2.AutoIncrement = False
				colvarTelefone2.IsNullable = True
				colvarTelefone2.IsPrimaryKey = False
				colvarTelefone2.IsForeignKey = False
				colvarTelefone2.IsReadOnly = False
				schema.Columns.Add(colvarTelefone2)

				' Last column added, so it sits at index 12 in the collection.
				Dim colvarTipoCargo As New TableSchema.TableColumn(schema)
				colvarTipoCargo.ColumnName = "TipoCargo"
				colvarTipoCargo.DataType = DbType.String
				colvarTipoCargo.MaxLength = 0
				colvarTipoCargo.AutoIncrement = False
				colvarTipoCargo.IsNullable = True
				colvarTipoCargo.IsPrimaryKey = False
				colvarTipoCargo.IsForeignKey = False
				colvarTipoCargo.IsReadOnly = False
				schema.Columns.Add(colvarTipoCargo)

				' BaseSchema is assigned only after all thirteen columns exist. The same table
				' object is then registered with the SubSonicProviderSase provider under
				' "S_Cargo".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_Cargo", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, so the table definition is built before the query is created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read directly as Integer because the key column is declared not nullable.
		''' </summary>
		<XmlAttribute("Pk_Cargo")> _
		Public Property Pk_Cargo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Cargo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Cargo, value)
			End Set
		End Property

		''' <summary>
		''' The XML attribute is named CargoX, so serialized output uses the property name rather
		''' than the database column name "Cargo".
		''' </summary>
		<XmlAttribute("CargoX")> _
		Public Property CargoX() As String
			Get
				' Columns.CargoX supplies "Cargo", the database name. A null comes back as
				' Nothing.
				Return GetColumnValue(Of String)(Columns.CargoX)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CargoX, value)
			End Set
		End Property

		''' <summary>
		''' Pure pass-through: the value set is the value stored, with no validation or trimming.
		''' </summary>
		<XmlAttribute("CP1")> _
		Public Property CP1() As String
			Get
				Return GetColumnValue(Of String)(Columns.CP1)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CP1, value)
			End Set
		End Property

		<XmlAttribute("CP2")> _
		Public Property CP2() As String
			Get
				Return GetColumnValue(Of String)(Columns.CP2)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CP2, value)
			End Set
		End Property

		''' <summary>
		''' No format check is made; any string, including Nothing, is written as given.
		''' </summary>
		<XmlAttribute("Email")> _
		Public Property Email() As String
			Get
				Return GetColumnValue(Of String)(Columns.Email)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Email, value)
			End Set
		End Property

		<XmlAttribute("Fax")> _
		Public Property Fax() As String
			Get
				Return GetColumnValue(Of String)(Columns.Fax)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Fax, value)
			End Set
		End Property

		<XmlAttribute("Localidade")> _
		Public Property Localidade() As String
			Get
				Return GetColumnValue(Of String)(Columns.Localidade)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Localidade, value)
			End Set
		End Property

		<XmlAttribute("Morada")> _
		Public Property Morada() As String
			Get
				Return GetColumnValue(Of String)(Columns.Morada)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Morada, value)
			End Set
		End Property

		''' <summary>
		''' A null stays Nothing when read, unlike the integer and boolean properties in the other
		''' classes, which substitute a value.
		''' </summary>
		<XmlAttribute("NomeResponsavel")> _
		Public Property NomeResponsavel() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeResponsavel)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeResponsavel, value)
			End Set
		End Property

		''' <summary>
		''' Stored and returned as free text; no restriction on its values is applied here.
		''' </summary>
		<XmlAttribute("Sexo")> _
		Public Property Sexo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sexo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sexo, value)
			End Set
		End Property

		<XmlAttribute("Telefone1")> _
		Public Property Telefone1() As String
			Get
				Return GetColumnValue(Of String)(Columns.Telefone1)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Telefone1, value)
			End Set
		End Property

		<XmlAttribute("Telefone2")> _
		Public Property Telefone2() As String
			Get
				Return GetColumnValue(Of String)(Columns.Telefone2)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Telefone2, value)
			End Set
		End Property

		<XmlAttribute("TipoCargo")> _
		Public Property TipoCargo() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoCargo)
			End Get
			Set(ByVal value As String)
				' The last of the string pass-throughs. Its column name comes from
				' Columns.TipoCargo.
				SetColumnValue(Columns.TipoCargo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the first column added in GetTableSchema. These accessors look columns up by
		''' position, so they return the wrong column if the insertion order changes.
		''' </summary>
		Public Shared ReadOnly Property Pk_CargoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Position 1 holds the column whose database name is "Cargo".
		''' </summary>
		Public Shared ReadOnly Property CargoXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CP1Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CP2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property FaxColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property LocalidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property MoradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 follows the order of the Add calls: key, Cargo, CP1, CP2, Email, Fax,
		''' Localidade, Morada, then NomeResponsavel.
		''' </summary>
		Public Shared ReadOnly Property NomeResponsavelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property SexoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Telefone1Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Telefone2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property TipoCargoColumn() As TableSchema.TableColumn
			Get
				' Index 12 is the thirteenth and last column. A column appended to the schema
				' would sit at index 13.
				Return Schema.Columns(12)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used as keys by every property. Each string must match
		''' the ColumnName given in GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Cargo As String = "PK_Cargo"
			''' <summary>
			''' Apart from the letter case in Pk_Cargo, this is the only field whose name differs
			''' from its column name.
			''' </summary>
			Public Shared CargoX As String = "Cargo"
			Public Shared CP1 As String = "CP1"
			Public Shared CP2 As String = "CP2"
			Public Shared Email As String = "Email"
			Public Shared Fax As String = "Fax"
			Public Shared Localidade As String = "Localidade"
			Public Shared Morada As String = "Morada"
			Public Shared NomeResponsavel As String = "NomeResponsavel"
			Public Shared Sexo As String = "Sexo"
			Public Shared Telefone1 As String = "Telefone1"
			Public Shared Telefone2 As String = "Telefone2"
			Public Shared TipoCargo As String = "TipoCargo"
		End Structure
#End Region
	End Class
End Namespace
