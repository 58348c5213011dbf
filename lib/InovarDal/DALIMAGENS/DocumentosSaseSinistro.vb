Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the DocumentosSaseSinistro table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DocumentosSaseSinistro
		Inherits ActiveRecord(Of DocumentosSaseSinistro)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built first so the inherited calls that follow
		''' have the table's column list to work from. Defaults are applied next, and MarkNew flags
		''' the row as new so that a later save inserts rather than updates.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With True, ForceDefaults runs instead of SetDefaults. With False, neither runs, so the
		''' record is marked new with no defaults applied at all.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps the inherited SetDefaults so the parameterless and loading constructors apply
		''' defaults in the same way.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by the value of PK_DocumentosSaseSinistro, the only column marked
		''' IsPrimaryKey. Defaults are applied before LoadByKey runs.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column rather than the key. columnName should be one of the names
		''' in the Columns structure, for example Columns.Fk_Sinistro together with a claim id.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema getter route through here. The IsSchemaInitialized
		''' guard inside GetTableSchema makes repeat calls do nothing once the table has been built.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access when no instance has been constructed yet. This lets
		''' CreateQuery and the typed column accessors work from shared code alone.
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
		''' Builds the column metadata only while IsSchemaInitialized is false. Columns are added in
		''' a fixed order, and the typed column accessors below read them by position 0 to 5.
		''' Inserting or reordering an Add would silently point those accessors at the wrong column.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("DocumentosSaseSinistro", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity key: auto-incremented and not nullable, so its value comes from the
				' database on insert.
				Dim colvarPk_DocumentosSaseSinistro As New TableSchema.TableColumn(schema)
				colvarPk_DocumentosSaseSinistro.ColumnName = "PK_DocumentosSaseSinistro"
				colvarPk_DocumentosSaseSinistro.DataType = DbType.Int32
				colvarPk_DocumentosSaseSinistro.MaxLength = 0
				colvarPk_DocumentosSaseSinistro.AutoIncrement = True
				colvarPk_DocumentosSaseSinistro.IsNullable = False
				colvarPk_DocumentosSaseSinistro.IsPrimaryKey = True
				colvarPk_DocumentosSaseSinistro.IsForeignKey = False
				colvarPk_DocumentosSaseSinistro.IsReadOnly = False
				schema.Columns.Add(colvarPk_DocumentosSaseSinistro)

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

				' Nullable link to I_Sinistro. The property wrapper turns a null here into 0, so
				' Fk_SinistroHasValue is the only way to tell an unlinked row from one holding 0.
				Dim colvarFk_Sinistro As New TableSchema.TableColumn(schema)
				colvarFk_Sinistro.ColumnName = "FK_Sinistro"
				colvarFk_Sinistro.DataType = DbType.Int32
				colvarFk_Sinistro.MaxLength = 0
				colvarFk_Sinistro.AutoIncrement = False
				colvarFk_Sinistro.IsNullable = True
				colvarFk_Sinistro.IsPrimaryKey = False
				colvarFk_Sinistro.IsForeignKey = True
				colvarFk_Sinistro.IsReadOnly = False
				colvarFk_Sinistro.ForeignKeyTableName = "I_Sinistro"
				schema.Columns.Add(colvarFk_Sinistro)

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

				' A separate integer column, distinct from PK_DocumentosSaseSinistro despite the
				' similar name. It is nullable and not marked as key or auto-increment, so any
				' value it holds must be set by the caller.
				Dim colvarPk_DocumentoSaseSinistro As New TableSchema.TableColumn(schema)
				colvarPk_DocumentoSaseSinistro.ColumnName = "PK_DocumentoSaseSinistro"
				colvarPk_DocumentoSaseSinistro.DataType = DbType.Int32
				colvarPk_DocumentoSaseSinistro.MaxLength = 0
				colvarPk_DocumentoSaseSinistro.AutoIncrement = False
				colvarPk_DocumentoSaseSinistro.IsNullable = True
				colvarPk_DocumentoSaseSinistro.IsPrimaryKey = False
				colvarPk_DocumentoSaseSinistro.IsForeignKey = False
				colvarPk_DocumentoSaseSinistro.IsReadOnly = False
				schema.Columns.Add(colvarPk_DocumentoSaseSinistro)

				' Assigning BaseSchema makes later Schema reads return this table directly.
				' Registration stores it with the SubSonicProviderImagens provider under the table
				' name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("DocumentosSaseSinistro", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query on each call. Reading Schema here guarantees the metadata exists
		''' even if no record has been constructed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute name keeps the Pk_ casing, while the database column is
		''' PK_DocumentosSaseSinistro; the Columns structure maps one to the other.
		''' </summary>
		<XmlAttribute("Pk_DocumentosSaseSinistro")> _
		Public Property Pk_DocumentosSaseSinistro() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_DocumentosSaseSinistro)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DocumentosSaseSinistro, value)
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

		''' <summary>
		''' The whole binary document is held in memory. As an XmlAttribute, it is written as base64
		''' text when serialized.
		''' </summary>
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
		''' Reads the column as a nullable integer and returns 0 for null. After a read, a missing
		''' link and a stored 0 look identical. The setter always stores a non-null value.
		''' </summary>
		<XmlAttribute("Fk_Sinistro")> _
		Public Property Fk_Sinistro() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sinistro)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Sinistro, value)
			End Set
		End Property

		''' <summary>
		''' The getter reports whether the column is non-null. Setting False clears the column to
		''' null. Setting True only replaces a null with 0 and keeps any existing value, so a stored
		''' 42 stays 42. XmlIgnore keeps this flag out of serialized output.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SinistroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sinistro) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sinistro)
				If Not value Then
					SetColumnValue(Columns.Fk_Sinistro, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Sinistro, 0)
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
		''' Same null-to-0 mapping as Fk_Sinistro, for PK_DocumentoSaseSinistro.
		''' </summary>
		<XmlAttribute("Pk_DocumentoSaseSinistro")> _
		Public Property Pk_DocumentoSaseSinistro() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_DocumentoSaseSinistro)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DocumentoSaseSinistro, value)
			End Set
		End Property

		''' <summary>
		''' Same rules as Fk_SinistroHasValue: False writes null, and True fills only a null with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Pk_DocumentoSaseSinistroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_DocumentoSaseSinistro) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_DocumentoSaseSinistro)
				If Not value Then
					SetColumnValue(Columns.Pk_DocumentoSaseSinistro, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_DocumentoSaseSinistro, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 matches the first Add in GetTableSchema. These accessors stay correct only
		''' while that order is kept.
		''' </summary>
		Public Shared ReadOnly Property Pk_DocumentosSaseSinistroColumn() As TableSchema.TableColumn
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

		Public Shared ReadOnly Property Fk_SinistroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_DocumentoSaseSinistroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column names used by every property accessor. Each string must equal a
		''' ColumnName set in GetTableSchema, because values are looked up by this name. The fields
		''' are Shared but not ReadOnly, so assigning one would redirect every accessor that uses
		''' it.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure must declare at least one instance member. This field fills that role
			''' and is not read anywhere in the class.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_DocumentosSaseSinistro As String = "PK_DocumentosSaseSinistro"
			Public Shared Descricao As String = "Descricao"
			Public Shared Documento As String = "Documento"
			Public Shared Fk_Sinistro As String = "FK_Sinistro"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
			Public Shared Pk_DocumentoSaseSinistro As String = "PK_DocumentoSaseSinistro"
		End Structure
#End Region
	End Class
End Namespace
