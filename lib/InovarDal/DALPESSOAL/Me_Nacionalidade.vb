Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_Nacionalidades table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_Nacionalidade
		Inherits ActiveRecord(Of Me_Nacionalidade)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds an unsaved record. The schema must exist before SetDefaults reads the columns,
		''' and MarkNew flags the instance so that a later save inserts a row rather than updating
		''' one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, no default step runs, so every column starts unset.
		''' When it is True, ForceDefaults takes the place of the SetDefaults call used by the other
		''' constructors.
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
		''' Loads the row whose PK_Nacionalidade equals keyID. MarkNew is not called here, so the
		''' instance stands for that existing row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row matched on any one column, for example Columns.Sigla with a value. Take
		''' the name from Columns so it matches the database spelling.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the shared schema is built before any column is
		''' read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first read, so shared callers such as CreateQuery and the typed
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
		''' The body runs only while IsSchemaInitialized is false. The order in which columns are
		''' added fixes the indexes that the typed column properties use, so reordering these blocks
		''' changes what those properties return.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ME_Nacionalidades", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Nacionalidade As New TableSchema.TableColumn(schema)
				colvarPk_Nacionalidade.ColumnName = "PK_Nacionalidade"
				colvarPk_Nacionalidade.DataType = DbType.Int32
				colvarPk_Nacionalidade.MaxLength = 0
				' The database fills the key on insert, so a record that has not been saved holds
				' the Integer default here.
				colvarPk_Nacionalidade.AutoIncrement = True
				colvarPk_Nacionalidade.IsNullable = False
				colvarPk_Nacionalidade.IsPrimaryKey = True
				colvarPk_Nacionalidade.IsForeignKey = False
				colvarPk_Nacionalidade.IsReadOnly = False
				schema.Columns.Add(colvarPk_Nacionalidade)

				Dim colvarNacionalidade As New TableSchema.TableColumn(schema)
				colvarNacionalidade.ColumnName = "Nacionalidade"
				colvarNacionalidade.DataType = DbType.Int32
				colvarNacionalidade.MaxLength = 0
				colvarNacionalidade.AutoIncrement = False
				colvarNacionalidade.IsNullable = True
				colvarNacionalidade.IsPrimaryKey = False
				colvarNacionalidade.IsForeignKey = False
				colvarNacionalidade.IsReadOnly = False
				schema.Columns.Add(colvarNacionalidade)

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

				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ME_Nacionalidades", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Nacionalidade")> _
		Public Property Pk_Nacionalidade() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Nacionalidade)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Nacionalidade, value)
			End Set
		End Property

		<XmlAttribute("Nacionalidade")> _
		Public Property Nacionalidade() As Integer
			Get
				' A NULL column comes back as 0, so a stored 0 and a missing value look the same
				' here. NacionalidadeHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Nacionalidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Nacionalidade, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NacionalidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Nacionalidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True keeps an existing value and writes 0
				' only when the column is NULL: a stored 5 stays 5, while NULL becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Nacionalidade)
				If Not value Then
					SetColumnValue(Columns.Nacionalidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nacionalidade, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Sigla")> _
		Public Property Sigla() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sigla)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sigla, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_NacionalidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property NacionalidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property SiglaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The values are database column names. The key is spelled "PK_Nacionalidade" here but
		''' Pk_Nacionalidade as a property, so column-based calls need these strings.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Nacionalidade As String = "PK_Nacionalidade"
			Public Shared Nacionalidade As String = "Nacionalidade"
			Public Shared Sigla As String = "Sigla"
		End Structure
#End Region
	End Class
End Namespace
