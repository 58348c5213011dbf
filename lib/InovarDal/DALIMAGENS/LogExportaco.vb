Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the LogExportacoes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LogExportaco
		Inherits ActiveRecord(Of LogExportaco)

#Region ".ctors and Default Settings"
		''' <summary>
		''' SetSQLProps runs first so the shared schema is built before defaults are applied.
		''' MarkNew then flags the instance as a new record, which SubSonic's ActiveRecord uses to
		''' choose an insert on save.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this never calls InitSetDefaults. With False no
		''' defaults are applied at all; with True only ForceDefaults runs before the record is
		''' marked new.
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
		''' Loads the row whose PK_LogExportacoes key equals keyID. The schema is built beforehand
		''' so the load has a table definition to work from.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching a single column. Pass a name from the Columns structure, for example
		''' Columns.Tipo, so that it matches the schema exactly.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. It only delegates to GetTableSchema, which builds
		''' the schema a single time per type.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use when BaseSchema is still Nothing. Shared callers such as
		''' CreateQuery and the typed column accessors therefore work before any instance exists.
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
		''' IsSchemaInitialized guards the build. The finished table is cached in BaseSchema and
		''' registered with the SubSonicProviderImagens provider under the same table name. The
		''' order of the Columns.Add calls fixes the indexes 0 to 4 that the typed column accessors
		''' rely on, so reordering or inserting a column here shifts them.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("LogExportacoes", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The only non-nullable column: the auto-incremented Int32 primary key.
				Dim colvarPk_LogExportacoes As New TableSchema.TableColumn(schema)
				colvarPk_LogExportacoes.ColumnName = "PK_LogExportacoes"
				colvarPk_LogExportacoes.DataType = DbType.Int32
				colvarPk_LogExportacoes.MaxLength = 0
				colvarPk_LogExportacoes.AutoIncrement = True
				colvarPk_LogExportacoes.IsNullable = False
				colvarPk_LogExportacoes.IsPrimaryKey = True
				colvarPk_LogExportacoes.IsForeignKey = False
				colvarPk_LogExportacoes.IsReadOnly = False
				schema.Columns.Add(colvarPk_LogExportacoes)

				Dim colvarEnderecoIP As New TableSchema.TableColumn(schema)
				colvarEnderecoIP.ColumnName = "EnderecoIP"
				colvarEnderecoIP.DataType = DbType.String
				colvarEnderecoIP.MaxLength = 0
				colvarEnderecoIP.AutoIncrement = False
				colvarEnderecoIP.IsNullable = True
				colvarEnderecoIP.IsPrimaryKey = False
				colvarEnderecoIP.IsForeignKey = False
				colvarEnderecoIP.IsReadOnly = False
				schema.Columns.Add(colvarEnderecoIP)

				' A Binary column read and written as a whole byte array. Like every column here,
				' it declares MaxLength 0.
				Dim colvarFicheiro As New TableSchema.TableColumn(schema)
				colvarFicheiro.ColumnName = "Ficheiro"
				colvarFicheiro.DataType = DbType.Binary
				colvarFicheiro.MaxLength = 0
				colvarFicheiro.AutoIncrement = False
				colvarFicheiro.IsNullable = True
				colvarFicheiro.IsPrimaryKey = False
				colvarFicheiro.IsForeignKey = False
				colvarFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarFicheiro)

				Dim colvarNomeFicheiro As New TableSchema.TableColumn(schema)
				colvarNomeFicheiro.ColumnName = "NomeFicheiro"
				colvarNomeFicheiro.DataType = DbType.String
				colvarNomeFicheiro.MaxLength = 0
				colvarNomeFicheiro.AutoIncrement = False
				colvarNomeFicheiro.IsNullable = True
				colvarNomeFicheiro.IsPrimaryKey = False
				colvarNomeFicheiro.IsForeignKey = False
				colvarNomeFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarNomeFicheiro)

				Dim colvarTipo As New TableSchema.TableColumn(schema)
				colvarTipo.ColumnName = "Tipo"
				colvarTipo.DataType = DbType.String
				colvarTipo.MaxLength = 0
				colvarTipo.AutoIncrement = False
				colvarTipo.IsNullable = True
				colvarTipo.IsPrimaryKey = False
				colvarTipo.IsForeignKey = False
				colvarTipo.IsReadOnly = False
				schema.Columns.Add(colvarTipo)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("LogExportacoes", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The column name is taken from Columns.Pk_LogExportacoes, which holds the upper-case PK_
		''' form used in the schema rather than the property's spelling.
		''' </summary>
		<XmlAttribute("Pk_LogExportacoes")> _
		Public Property Pk_LogExportacoes() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LogExportacoes)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LogExportacoes, value)
			End Set
		End Property

		<XmlAttribute("EnderecoIP")> _
		Public Property EnderecoIP() As String
			Get
				Return GetColumnValue(Of String)(Columns.EnderecoIP)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EnderecoIP, value)
			End Set
		End Property

		''' <summary>
		''' Unlike nullable value-type columns, this has no HasValue companion, because a Byte() can
		''' itself be Nothing.
		''' </summary>
		<XmlAttribute("Ficheiro")> _
		Public Property Ficheiro() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.Ficheiro)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.Ficheiro, value)
			End Set
		End Property

		<XmlAttribute("NomeFicheiro")> _
		Public Property NomeFicheiro() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeFicheiro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeFicheiro, value)
			End Set
		End Property

		<XmlAttribute("Tipo")> _
		Public Property Tipo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Tipo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Tipo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Looks the column up by position. Indexes 0 to 4 follow the order in which GetTableSchema
		''' added the columns.
		''' </summary>
		Public Shared ReadOnly Property Pk_LogExportacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property EnderecoIPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property FicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property TipoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the exact schema column names that the properties use as keys. Each one must match
		''' a ColumnName set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and the shared
			''' name fields do not count, so this field fills that requirement.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_LogExportacoes As String = "PK_LogExportacoes"
			Public Shared EnderecoIP As String = "EnderecoIP"
			Public Shared Ficheiro As String = "Ficheiro"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
			Public Shared Tipo As String = "Tipo"
		End Structure
#End Region
	End Class
End Namespace
