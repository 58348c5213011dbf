Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the DocumentosSumariosModulo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DocumentosSumariosModulo
		Inherits ActiveRecord(Of DocumentosSumariosModulo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Parameterless constructor for a row that is not yet in the table. The schema is built
		''' first so that SetDefaults has column metadata to work with. The instance is then marked
		''' new, so SubSonic treats a later save as an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, no defaults are applied at all, because this overload
		''' never calls InitSetDefaults. When it is True, ForceDefaults runs instead of SetDefaults.
		''' The record is marked new in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Thin wrapper over the base SetDefaults. The three constructors that call it always run
		''' SetSQLProps beforehand, so the schema already exists when defaults are applied.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row whose primary key, PK_DocumentosSumariosModuloes, equals keyID.
		''' Unlike the parameterless constructor, it does not call MarkNew itself.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column name. Pass one of the Columns strings, for example
		''' Columns.NomeFicheiro, so the name matches a ColumnName registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema getter go through this method. After the first call it
		''' does nothing further, because GetTableSchema checks IsSchemaInitialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access. This lets shared members such as CreateQuery and the
		''' typed column properties work before any instance has been constructed.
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
		''' Builds the column metadata once and publishes it both as BaseSchema and in the
		''' "SubSonicProviderImagens" provider under "DocumentosSumariosModulo". The provider
		''' registration uses the same name as the Table constructor. The order of the Add calls
		''' fixes the indexes used in the Typed Columns region.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("DocumentosSumariosModulo", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity primary key. AutoIncrement True and IsNullable False mean the database
				' produces the value on insert, not the caller.
				Dim colvarPk_DocumentosSumariosModuloes As New TableSchema.TableColumn(schema)
				colvarPk_DocumentosSumariosModuloes.ColumnName = "PK_DocumentosSumariosModuloes"
				colvarPk_DocumentosSumariosModuloes.DataType = DbType.Int32
				colvarPk_DocumentosSumariosModuloes.MaxLength = 0
				colvarPk_DocumentosSumariosModuloes.AutoIncrement = True
				colvarPk_DocumentosSumariosModuloes.IsNullable = False
				colvarPk_DocumentosSumariosModuloes.IsPrimaryKey = True
				colvarPk_DocumentosSumariosModuloes.IsForeignKey = False
				colvarPk_DocumentosSumariosModuloes.IsReadOnly = False
				schema.Columns.Add(colvarPk_DocumentosSumariosModuloes)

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

				' References I_Sumario. The column is nullable, so a document row can exist with
				' no linked sumario.
				Dim colvarFk_Sumario As New TableSchema.TableColumn(schema)
				colvarFk_Sumario.ColumnName = "FK_Sumario"
				colvarFk_Sumario.DataType = DbType.Int32
				colvarFk_Sumario.MaxLength = 0
				colvarFk_Sumario.AutoIncrement = False
				colvarFk_Sumario.IsNullable = True
				colvarFk_Sumario.IsPrimaryKey = False
				colvarFk_Sumario.IsForeignKey = True
				colvarFk_Sumario.IsReadOnly = False
				colvarFk_Sumario.ForeignKeyTableName = "I_Sumario"
				schema.Columns.Add(colvarFk_Sumario)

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

				' Despite the PK_ prefix, this column is neither the primary key nor
				' auto-incremented, and it accepts NULL. The property layer treats it as an
				' ordinary nullable integer with a HasValue companion.
				Dim colvarPk_DocumentoSumarioModulo As New TableSchema.TableColumn(schema)
				colvarPk_DocumentoSumarioModulo.ColumnName = "PK_DocumentoSumarioModulo"
				colvarPk_DocumentoSumarioModulo.DataType = DbType.Int32
				colvarPk_DocumentoSumarioModulo.MaxLength = 0
				colvarPk_DocumentoSumarioModulo.AutoIncrement = False
				colvarPk_DocumentoSumarioModulo.IsNullable = True
				colvarPk_DocumentoSumarioModulo.IsPrimaryKey = False
				colvarPk_DocumentoSumarioModulo.IsForeignKey = False
				colvarPk_DocumentoSumarioModulo.IsReadOnly = False
				schema.Columns.Add(colvarPk_DocumentoSumarioModulo)

				Dim colvarSumarioAulasConjuntas As New TableSchema.TableColumn(schema)
				colvarSumarioAulasConjuntas.ColumnName = "SumarioAulasConjuntas"
				colvarSumarioAulasConjuntas.DataType = DbType.String
				colvarSumarioAulasConjuntas.MaxLength = 0
				colvarSumarioAulasConjuntas.AutoIncrement = False
				colvarSumarioAulasConjuntas.IsNullable = True
				colvarSumarioAulasConjuntas.IsPrimaryKey = False
				colvarSumarioAulasConjuntas.IsForeignKey = False
				colvarSumarioAulasConjuntas.IsReadOnly = False
				schema.Columns.Add(colvarSumarioAulasConjuntas)

				' Assigned only after all seven columns have been added to the collection.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("DocumentosSumariosModulo", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema rather than BaseSchema, so the table definition is built first if no
		''' instance or accessor has built it yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read straight as Integer with no NULL handling, in line with the column being declared
		''' non-nullable.
		''' </summary>
		<XmlAttribute("Pk_DocumentosSumariosModuloes")> _
		Public Property Pk_DocumentosSumariosModuloes() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_DocumentosSumariosModuloes)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DocumentosSumariosModuloes, value)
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
		''' A NULL FK_Sumario reads as 0, so a stored 0 and NULL look the same here. Use
		''' Fk_SumarioHasValue when the difference matters. Setting any integer, including 0, stores
		''' that value, never NULL.
		''' </summary>
		<XmlAttribute("Fk_Sumario")> _
		Public Property Fk_Sumario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Sumario, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML because it is derived from Fk_Sumario. Setting False writes NULL.
		''' Setting True on a NULL column writes 0. Setting True when a value exists leaves it as
		''' is, so 42 stays 42.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario)
				If Not value Then
					SetColumnValue(Columns.Fk_Sumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Sumario, 0)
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
		''' Uses the same NULL-to-0 mapping as Fk_Sumario: a NULL column and a stored 0 both return
		''' 0.
		''' </summary>
		<XmlAttribute("Pk_DocumentoSumarioModulo")> _
		Public Property Pk_DocumentoSumarioModulo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_DocumentoSumarioModulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DocumentoSumarioModulo, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears the column to NULL. Setting True only fills a NULL with 0 and never
		''' overwrites an existing number.
		''' </summary>
		<XmlIgnore()> _
		Public Property Pk_DocumentoSumarioModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_DocumentoSumarioModulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_DocumentoSumarioModulo)
				If Not value Then
					SetColumnValue(Columns.Pk_DocumentoSumarioModulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_DocumentoSumarioModulo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("SumarioAulasConjuntas")> _
		Public Property SumarioAulasConjuntas() As String
			Get
				Return GetColumnValue(Of String)(Columns.SumarioAulasConjuntas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SumarioAulasConjuntas, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor indexes Schema.Columns by position. Index 0 must stay the first Add
		''' in GetTableSchema, and inserting or reordering an Add shifts every later index.
		''' </summary>
		Public Shared ReadOnly Property Pk_DocumentosSumariosModuloesColumn() As TableSchema.TableColumn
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

		Public Shared ReadOnly Property Fk_SumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_DocumentoSumarioModuloColumn() As TableSchema.TableColumn
			Get
				' Index 5 is the sixth Add, PK_DocumentoSumarioModulo, not the primary key column
				' at index 0.
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property SumarioAulasConjuntasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' A VB Structure must declare at least one instance member, and x meets that requirement.
		''' The shared strings are what matter: each must equal a ColumnName in GetTableSchema,
		''' since every property looks its column up by these strings.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_DocumentosSumariosModuloes As String = "PK_DocumentosSumariosModuloes"
			Public Shared Descricao As String = "Descricao"
			Public Shared Documento As String = "Documento"
			Public Shared Fk_Sumario As String = "FK_Sumario"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
			Public Shared Pk_DocumentoSumarioModulo As String = "PK_DocumentoSumarioModulo"
			Public Shared SumarioAulasConjuntas As String = "SumarioAulasConjuntas"
		End Structure
#End Region
	End Class
End Namespace
