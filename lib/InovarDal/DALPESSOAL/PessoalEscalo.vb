Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the PessoalEscaloes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PessoalEscalo
		Inherits ActiveRecord(Of PessoalEscalo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record to insert. The schema is built first so that SetDefaults and
		''' later column reads can resolve column names. MarkNew then flags the instance as new, so
		''' a later save inserts a row rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. When
		''' useDatabaseDefaults is False no default step runs at all; when True, the base class
		''' ForceDefaults runs instead. Either way the record ends marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the constructors that want defaults one shared step, always run after SetSQLProps
		''' has prepared the schema.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key value. MarkNew is not called here, so the record's
		''' state is whatever LoadByKey leaves.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one named column. Passing a name from the Columns structure, for
		''' example Columns.IDFuncionario, keeps the text identical to the schema column name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. It is shared, so it prepares the table schema for
		''' the class as a whole rather than per instance.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor. Shared callers such as CreateQuery and the typed column properties get a
		''' built schema even if no instance has been constructed yet.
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
		''' Builds the column metadata once, guarded by IsSchemaInitialized. Columns are added in a
		''' fixed order: IDFuncionario, IDEscalao, DataAlteracao, PK_PessoalEscaloes, DataPrevista.
		''' The typed column properties read them by position 0 to 4, so reordering or inserting an
		''' Add here changes what those properties return.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("PessoalEscaloes", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarIDFuncionario As New TableSchema.TableColumn(schema)
				colvarIDFuncionario.ColumnName = "IDFuncionario"
				colvarIDFuncionario.DataType = DbType.Int32
				colvarIDFuncionario.MaxLength = 0
				colvarIDFuncionario.AutoIncrement = False
				colvarIDFuncionario.IsNullable = True
				colvarIDFuncionario.IsPrimaryKey = False
				colvarIDFuncionario.IsForeignKey = False
				colvarIDFuncionario.IsReadOnly = False
				schema.Columns.Add(colvarIDFuncionario)

				Dim colvarIDEscalao As New TableSchema.TableColumn(schema)
				colvarIDEscalao.ColumnName = "IDEscalao"
				colvarIDEscalao.DataType = DbType.Int32
				colvarIDEscalao.MaxLength = 0
				colvarIDEscalao.AutoIncrement = False
				colvarIDEscalao.IsNullable = True
				colvarIDEscalao.IsPrimaryKey = False
				colvarIDEscalao.IsForeignKey = False
				colvarIDEscalao.IsReadOnly = False
				schema.Columns.Add(colvarIDEscalao)

				Dim colvarDataAlteracao As New TableSchema.TableColumn(schema)
				colvarDataAlteracao.ColumnName = "DataAlteracao"
				colvarDataAlteracao.DataType = DbType.DateTime
				colvarDataAlteracao.MaxLength = 0
				colvarDataAlteracao.AutoIncrement = False
				colvarDataAlteracao.IsNullable = True
				colvarDataAlteracao.IsPrimaryKey = False
				colvarDataAlteracao.IsForeignKey = False
				colvarDataAlteracao.IsReadOnly = False
				schema.Columns.Add(colvarDataAlteracao)

				' The only non-nullable column: an auto-increment primary key, so its value comes
				' from the database on insert.
				Dim colvarPk_PessoalEscaloes As New TableSchema.TableColumn(schema)
				colvarPk_PessoalEscaloes.ColumnName = "PK_PessoalEscaloes"
				colvarPk_PessoalEscaloes.DataType = DbType.Int32
				colvarPk_PessoalEscaloes.MaxLength = 0
				colvarPk_PessoalEscaloes.AutoIncrement = True
				colvarPk_PessoalEscaloes.IsNullable = False
				colvarPk_PessoalEscaloes.IsPrimaryKey = True
				colvarPk_PessoalEscaloes.IsForeignKey = False
				colvarPk_PessoalEscaloes.IsReadOnly = False
				schema.Columns.Add(colvarPk_PessoalEscaloes)

				Dim colvarDataPrevista As New TableSchema.TableColumn(schema)
				colvarDataPrevista.ColumnName = "DataPrevista"
				colvarDataPrevista.DataType = DbType.DateTime
				colvarDataPrevista.MaxLength = 0
				colvarDataPrevista.AutoIncrement = False
				colvarDataPrevista.IsNullable = True
				colvarDataPrevista.IsPrimaryKey = False
				colvarDataPrevista.IsForeignKey = False
				colvarDataPrevista.IsReadOnly = False
				schema.Columns.Add(colvarDataPrevista)

				' Publishes the schema to the base class and registers it, under the table name,
				' with the same named provider that was used to create it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("PessoalEscaloes", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over this table. It goes through Schema so the metadata exists before
		''' the query uses it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A null in the database reads back as 0, so 0 alone cannot tell a stored zero from a
		''' missing value; IDFuncionarioHasValue makes that distinction.
		''' </summary>
		<XmlAttribute("IDFuncionario")> _
		Public Property IDFuncionario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDFuncionario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDFuncionario, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML. Setting False stores Nothing, which is a null column. Setting True on a
		''' null column stores 0. Setting True when a value already exists leaves it unchanged.
		''' Example: a null column set to True then reads as 0 through IDFuncionario, with HasValue
		''' True.
		''' </summary>
		<XmlIgnore()> _
		Public Property IDFuncionarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDFuncionario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDFuncionario)
				If Not value Then
					SetColumnValue(Columns.IDFuncionario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDFuncionario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 reading as IDFuncionario; IDEscalaoHasValue is the way to detect a null.
		''' </summary>
		<XmlAttribute("IDEscalao")> _
		Public Property IDEscalao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDEscalao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDEscalaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalao)
				If Not value Then
					SetColumnValue(Columns.IDEscalao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDEscalao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null date reads back as 1 January 1900 rather than failing. Code comparing against
		''' that date sees a null and a real 1900-01-01 value alike.
		''' </summary>
		<XmlAttribute("DataAlteracao")> _
		Public Property DataAlteracao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAlteracao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataAlteracao, value)
			End Set
		End Property

		''' <summary>
		''' False stores null. True on a null column stores 1 January 1900, the same value the
		''' getter reports for null, so only this flag shows the difference.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataAlteracaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAlteracao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAlteracao)
				If Not value Then
					SetColumnValue(Columns.DataAlteracao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataAlteracao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer with no null fallback, matching the non-nullable key column. The
		''' XML attribute name differs in case from the database column name, PK_PessoalEscaloes.
		''' </summary>
		<XmlAttribute("Pk_PessoalEscaloes")> _
		Public Property Pk_PessoalEscaloes() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PessoalEscaloes)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PessoalEscaloes, value)
			End Set
		End Property

		''' <summary>
		''' Same 1 January 1900 fallback for null as DataAlteracao; DataPrevistaHasValue tells the
		''' two cases apart.
		''' </summary>
		<XmlAttribute("DataPrevista")> _
		Public Property DataPrevista() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPrevista)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataPrevista, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataPrevistaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPrevista) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPrevista)
				If Not value Then
					SetColumnValue(Columns.DataPrevista, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataPrevista, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position-based: index 0 is correct only while IDFuncionario is the first column added in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property IDFuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property IDEscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataAlteracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is the primary key because it is the fourth column added, after the three data
		''' columns.
		''' </summary>
		Public Shared ReadOnly Property Pk_PessoalEscaloesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataPrevistaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings for GetColumnValue, SetColumnValue and LoadByParam. Each must match
		''' the ColumnName set in GetTableSchema exactly; for example, the member Pk_PessoalEscaloes
		''' holds "PK_PessoalEscaloes".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared IDFuncionario As String = "IDFuncionario"
			Public Shared IDEscalao As String = "IDEscalao"
			Public Shared DataAlteracao As String = "DataAlteracao"
			Public Shared Pk_PessoalEscaloes As String = "PK_PessoalEscaloes"
			Public Shared DataPrevista As String = "DataPrevista"
		End Structure
#End Region
	End Class
End Namespace
