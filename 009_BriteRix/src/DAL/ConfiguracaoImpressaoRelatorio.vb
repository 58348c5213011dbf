Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_ConfiguracaoImpressaoRelatorio table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ConfiguracaoImpressaoRelatorio
		Inherits ActiveRecord(Of ConfiguracaoImpressaoRelatorio)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Order matters here. SetSQLProps ensures the shared schema exists, SetDefaults fills
		''' column defaults, and MarkNew flags the record for insertion.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is never called in this constructor. ForceDefaults replaces it only when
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
		''' Loads an existing row by primary key. InitSetDefaults runs first, so any column the load
		''' does not overwrite keeps its default.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the matching row by the given column, for example New(Columns.Fk_Escola, 3).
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
		''' Returns the shared table description, building it on demand when BaseSchema is still
		''' Nothing.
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
		''' Declares five columns in order: key, FK_Escola, MostrarRelatorio, NomeBarraImpressao,
		''' NomeRelatorio. Indexes 0 to 4 in the typed column properties follow this order.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_ConfiguracaoImpressaoRelatorio", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ConfiguracaoImpressaoRelatorio As New TableSchema.TableColumn(schema)
				colvarPk_ConfiguracaoImpressaoRelatorio.ColumnName = "PK_ConfiguracaoImpressaoRelatorio"
				colvarPk_ConfiguracaoImpressaoRelatorio.DataType = DbType.Int32
				colvarPk_ConfiguracaoImpressaoRelatorio.MaxLength = 0
				colvarPk_ConfiguracaoImpressaoRelatorio.AutoIncrement = True
				colvarPk_ConfiguracaoImpressaoRelatorio.IsNullable = False
				colvarPk_ConfiguracaoImpressaoRelatorio.IsPrimaryKey = True
				colvarPk_ConfiguracaoImpressaoRelatorio.IsForeignKey = False
				colvarPk_ConfiguracaoImpressaoRelatorio.IsReadOnly = False
				schema.Columns.Add(colvarPk_ConfiguracaoImpressaoRelatorio)

				' Marked as a foreign key to D_Escola and nullable. The Fk_Escola property below
				' therefore needs a placeholder for null.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "D_Escola"
				schema.Columns.Add(colvarFk_Escola)

				' A nullable Boolean, so the column can hold True, False or null. Only
				' MostrarRelatorioHasValue separates null from False.
				Dim colvarMostrarRelatorio As New TableSchema.TableColumn(schema)
				colvarMostrarRelatorio.ColumnName = "MostrarRelatorio"
				colvarMostrarRelatorio.DataType = DbType.Boolean
				colvarMostrarRelatorio.MaxLength = 0
				colvarMostrarRelatorio.AutoIncrement = False
				colvarMostrarRelatorio.IsNullable = True
				colvarMostrarRelatorio.IsPrimaryKey = False
				colvarMostrarRelatorio.IsForeignKey = False
				colvarMostrarRelatorio.IsReadOnly = False
				schema.Columns.Add(colvarMostrarRelatorio)

				' Both text columns below declare MaxLength 255 in the schema.
				Dim colvarNomeBarraImpressao As New TableSchema.TableColumn(schema)
				colvarNomeBarraImpressao.ColumnName = "NomeBarraImpressao"
				colvarNomeBarraImpressao.DataType = DbType.String
				colvarNomeBarraImpressao.MaxLength = 255
				colvarNomeBarraImpressao.AutoIncrement = False
				colvarNomeBarraImpressao.IsNullable = True
				colvarNomeBarraImpressao.IsPrimaryKey = False
				colvarNomeBarraImpressao.IsForeignKey = False
				colvarNomeBarraImpressao.IsReadOnly = False
				schema.Columns.Add(colvarNomeBarraImpressao)

				Dim colvarNomeRelatorio As New TableSchema.TableColumn(schema)
				colvarNomeRelatorio.ColumnName = "NomeRelatorio"
				colvarNomeRelatorio.DataType = DbType.String
				colvarNomeRelatorio.MaxLength = 255
				colvarNomeRelatorio.AutoIncrement = False
				colvarNomeRelatorio.IsNullable = True
				colvarNomeRelatorio.IsPrimaryKey = False
				colvarNomeRelatorio.IsForeignKey = False
				colvarNomeRelatorio.IsReadOnly = False
				schema.Columns.Add(colvarNomeRelatorio)

				' Stores the built schema in the shared BaseSchema and registers it with the
				' "SubSonicProvider" provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_ConfiguracaoImpressaoRelatorio", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to this table's schema; using Schema here guarantees that schema
		''' has been built.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ConfiguracaoImpressaoRelatorio")> _
		Public Property Pk_ConfiguracaoImpressaoRelatorio() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ConfiguracaoImpressaoRelatorio)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ConfiguracaoImpressaoRelatorio, value)
			End Set
		End Property

		''' <summary>
		''' Collapses a database null to 0. For example, a row with FK_Escola null reads as 0, just
		''' like a row that stores 0; Fk_EscolaHasValue tells them apart. XML serialization also
		''' writes 0 for null.
		''' </summary>
		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' The value is read as Nullable(Of Integer) because a plain Integer read could not
				' represent the null the schema allows.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML; it exists to read or clear the null state that the Fk_Escola getter
		''' hides.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read first so that setting True can leave an existing key
				' untouched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				' False always writes a database null. For example, after Fk_Escola = 5, setting
				' this to False clears it, and Fk_Escola then reads 0.
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					' True only fills a null with 0 and never overwrites a stored key. A column
					' holding 7 stays 7.
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns False for a null column, so null and an explicit False look the same through
		''' this property.
		''' </summary>
		<XmlAttribute("MostrarRelatorio")> _
		Public Property MostrarRelatorio() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MostrarRelatorio)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MostrarRelatorio, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML serialization. Use it to test for null or to clear the column back to
		''' null.
		''' </summary>
		<XmlIgnore()> _
		Public Property MostrarRelatorioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MostrarRelatorio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MostrarRelatorio)
				' Setting False writes Nothing, making the column null again. It does not store
				' the Boolean False.
				If Not value Then
					SetColumnValue(Columns.MostrarRelatorio, Nothing)
				ElseIf columnValue Is Nothing Then
					' Null becomes an explicit False; a column already True or False is left as it
					' is.
					SetColumnValue(Columns.MostrarRelatorio, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String values pass straight through, with no placeholder for null.
		''' </summary>
		<XmlAttribute("NomeBarraImpressao")> _
		Public Property NomeBarraImpressao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeBarraImpressao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeBarraImpressao, value)
			End Set
		End Property

		<XmlAttribute("NomeRelatorio")> _
		Public Property NomeRelatorio() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeRelatorio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeRelatorio, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is valid because the key is the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ConfiguracaoImpressaoRelatorioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 corresponds to MostrarRelatorio, the third Add call.
		''' </summary>
		Public Shared ReadOnly Property MostrarRelatorioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NomeBarraImpressaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NomeRelatorioColumn() As TableSchema.TableColumn
			Get
				' Index 4 is the last of the five columns, NomeRelatorio. Adding a column before
				' it in GetTableSchema would change this index.
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names used by all the accessors. Note "FK_Escola" and "PK_…" in upper case,
		''' unlike the property names; the strings must match the schema ColumnName values exactly.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' The unused instance field that VB requires for any Structure to compile.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ConfiguracaoImpressaoRelatorio As String = "PK_ConfiguracaoImpressaoRelatorio"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared MostrarRelatorio As String = "MostrarRelatorio"
			Public Shared NomeBarraImpressao As String = "NomeBarraImpressao"
			Public Shared NomeRelatorio As String = "NomeRelatorio"
		End Structure
#End Region
	End Class
End Namespace
