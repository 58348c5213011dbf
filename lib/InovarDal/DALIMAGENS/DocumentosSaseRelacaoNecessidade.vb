Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the DocumentosSaseRelacaoNecessidade table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DocumentosSaseRelacaoNecessidade
		Inherits ActiveRecord(Of DocumentosSaseRelacaoNecessidade)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Produces a new record ready for insertion. The schema must exist before SetDefaults and
		''' MarkNew run, because both work on its columns.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, no defaults are set at all. When it is True,
		''' ForceDefaults supplies them. The record is marked new in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' One place for the default step shared by the parameterless, key and column/value
		''' constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_DocumentosSaseRelacaoNecessidade matches keyID. Defaults are
		''' applied before the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. columnName should be taken from Columns, for example
		''' Columns.Fk_RelacaoNecessidade.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called at the start of each constructor, because the accessors and load methods depend
		''' on the shared column metadata.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily triggers the schema build, so CreateQuery and the typed column properties work
		''' without an instance.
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
		''' Builds the column list only while IsSchemaInitialized is false. The table is tied to the
		''' SubSonicProviderImagens provider.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("DocumentosSaseRelacaoNecessidade", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Must remain the first column added, since the typed accessor reads index 0. It
				' is the non-nullable, auto-increment primary key.
				Dim colvarPk_DocumentosSaseRelacaoNecessidade As New TableSchema.TableColumn(schema)
				colvarPk_DocumentosSaseRelacaoNecessidade.ColumnName = "PK_DocumentosSaseRelacaoNecessidade"
				colvarPk_DocumentosSaseRelacaoNecessidade.DataType = DbType.Int32
				colvarPk_DocumentosSaseRelacaoNecessidade.MaxLength = 0
				colvarPk_DocumentosSaseRelacaoNecessidade.AutoIncrement = True
				colvarPk_DocumentosSaseRelacaoNecessidade.IsNullable = False
				colvarPk_DocumentosSaseRelacaoNecessidade.IsPrimaryKey = True
				colvarPk_DocumentosSaseRelacaoNecessidade.IsForeignKey = False
				colvarPk_DocumentosSaseRelacaoNecessidade.IsReadOnly = False
				schema.Columns.Add(colvarPk_DocumentosSaseRelacaoNecessidade)

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				' Nullable binary column for the document bytes.
				Dim colvarDocumento As New TableSchema.TableColumn(schema)
				colvarDocumento.ColumnName = "Documento"
				colvarDocumento.DataType = DbType.Binary
				colvarDocumento.MaxLength = 0
				colvarDocumento.AutoIncrement = False
				colvarDocumento.IsNullable = True
				colvarDocumento.IsPrimaryKey = False
				colvarDocumento.IsForeignKey = False
				colvarDocumento.IsReadOnly = False
				schema.Columns.Add(colvarDocumento)

				' Nullable integer at index 3, flagged as a foreign key. I_RelacaoNecessidade is
				' recorded only as metadata and is not checked here.
				Dim colvarFk_RelacaoNecessidade As New TableSchema.TableColumn(schema)
				colvarFk_RelacaoNecessidade.ColumnName = "FK_RelacaoNecessidade"
				colvarFk_RelacaoNecessidade.DataType = DbType.Int32
				colvarFk_RelacaoNecessidade.MaxLength = 0
				colvarFk_RelacaoNecessidade.AutoIncrement = False
				colvarFk_RelacaoNecessidade.IsNullable = True
				colvarFk_RelacaoNecessidade.IsPrimaryKey = False
				colvarFk_RelacaoNecessidade.IsForeignKey = True
				colvarFk_RelacaoNecessidade.IsReadOnly = False
				colvarFk_RelacaoNecessidade.ForeignKeyTableName = "I_RelacaoNecessidade"
				schema.Columns.Add(colvarFk_RelacaoNecessidade)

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

				' Nullable plain integer at index 5. It is neither the primary key nor an identity
				' column; the key is the column at index 0.
				Dim colvarPk_DocumentoSaseRelacaoNecessidade As New TableSchema.TableColumn(schema)
				colvarPk_DocumentoSaseRelacaoNecessidade.ColumnName = "PK_DocumentoSaseRelacaoNecessidade"
				colvarPk_DocumentoSaseRelacaoNecessidade.DataType = DbType.Int32
				colvarPk_DocumentoSaseRelacaoNecessidade.MaxLength = 0
				colvarPk_DocumentoSaseRelacaoNecessidade.AutoIncrement = False
				colvarPk_DocumentoSaseRelacaoNecessidade.IsNullable = True
				colvarPk_DocumentoSaseRelacaoNecessidade.IsPrimaryKey = False
				colvarPk_DocumentoSaseRelacaoNecessidade.IsForeignKey = False
				colvarPk_DocumentoSaseRelacaoNecessidade.IsReadOnly = False
				schema.Columns.Add(colvarPk_DocumentoSaseRelacaoNecessidade)

				' BaseSchema is shared by every instance, so this one build serves all records of
				' this type.
				BaseSchema = schema
				' Registration by table name lets the provider find this schema when it builds SQL
				' for DocumentosSaseRelacaoNecessidade.
				DataService.Providers("SubSonicProviderImagens").AddSchema("DocumentosSaseRelacaoNecessidade", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema so the metadata is created before the Query needs it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DocumentosSaseRelacaoNecessidade")> _
		Public Property Pk_DocumentosSaseRelacaoNecessidade() As Integer
			Get
				' Read without null handling, because the schema marks the key column
				' non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_DocumentosSaseRelacaoNecessidade)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DocumentosSaseRelacaoNecessidade, value)
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("Documento")> _
		Public Property Documento() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.Documento)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.Documento, value)
			End Set
		End Property

		''' <summary>
		''' NULL is reported as 0, which cannot be distinguished from a real 0. Use
		''' Fk_RelacaoNecessidadeHasValue to check. The setter always stores a non-null value.
		''' </summary>
		<XmlAttribute("Fk_RelacaoNecessidade")> _
		Public Property Fk_RelacaoNecessidade() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelacaoNecessidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_RelacaoNecessidade, value)
			End Set
		End Property

		''' <summary>
		''' The getter tests for NULL. Setting False writes NULL. Setting True writes 0 only when
		''' the column is NULL, so an existing 9 stays 9. XmlIgnore keeps this helper flag out of
		''' XML.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_RelacaoNecessidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelacaoNecessidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelacaoNecessidade)
				If Not value Then
					SetColumnValue(Columns.Fk_RelacaoNecessidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_RelacaoNecessidade, 0)
				End If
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

		''' <summary>
		''' Also maps NULL to 0, because unlike the index-0 key this column allows nulls.
		''' </summary>
		<XmlAttribute("Pk_DocumentoSaseRelacaoNecessidade")> _
		Public Property Pk_DocumentoSaseRelacaoNecessidade() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_DocumentoSaseRelacaoNecessidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DocumentoSaseRelacaoNecessidade, value)
			End Set
		End Property

		''' <summary>
		''' Same three cases as the other flags: False gives NULL, True on NULL gives 0, and True on
		''' an existing value changes nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property Pk_DocumentoSaseRelacaoNecessidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_DocumentoSaseRelacaoNecessidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_DocumentoSaseRelacaoNecessidade)
				If Not value Then
					SetColumnValue(Columns.Pk_DocumentoSaseRelacaoNecessidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_DocumentoSaseRelacaoNecessidade, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property indexes Schema.Columns in the order GetTableSchema adds them.
		''' Adding or moving a column there shifts these positions.
		''' </summary>
		Public Shared ReadOnly Property Pk_DocumentosSaseRelacaoNecessidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DocumentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is FK_RelacaoNecessidade, the fourth column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_RelacaoNecessidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 is the sixth and last column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_DocumentoSaseRelacaoNecessidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Supplies the exact column-name strings used by GetColumnValue and SetColumnValue. Each
		''' must match the ColumnName given in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present only because a Visual Basic Structure must declare at least one instance
			''' member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_DocumentosSaseRelacaoNecessidade As String = "PK_DocumentosSaseRelacaoNecessidade"
			Public Shared Descricao As String = "Descricao"
			Public Shared Documento As String = "Documento"
			Public Shared Fk_RelacaoNecessidade As String = "FK_RelacaoNecessidade"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
			Public Shared Pk_DocumentoSaseRelacaoNecessidade As String = "PK_DocumentoSaseRelacaoNecessidade"
		End Structure
#End Region
	End Class
End Namespace
