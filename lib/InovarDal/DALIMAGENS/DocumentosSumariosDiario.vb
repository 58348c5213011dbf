Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the DocumentosSumariosDiario table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DocumentosSumariosDiario
		Inherits ActiveRecord(Of DocumentosSumariosDiario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Constructs a new, unsaved record: schema first, then defaults, then MarkNew so a save
		''' performs an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, no defaults of either kind are applied. When True,
		''' ForceDefaults replaces the usual SetDefaults call.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the parameterless and loading constructors so all three apply SetDefaults the
		''' same way.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads by the auto-incremented PK_DocumentoSumarioDiario. Defaults are applied before the
		''' load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row where columnName equals columnValue. Use a Columns name such as
		''' Columns.Fk_SumarioDiario.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Entry point for building the schema. Safe to call repeatedly because GetTableSchema
		''' returns early once initialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' If BaseSchema has not been set, it is built here on demand. Static members such as
		''' CreateQuery rely on this.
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
		''' Adds six columns in order, and the typed accessors read them back by index 0 to 5, so
		''' the order must not change. The table is registered with the SubSonicProviderImagens
		''' provider. Later calls are skipped once IsSchemaInitialized is true.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("DocumentosSumariosDiario", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_DocumentoSumarioDiario As New TableSchema.TableColumn(schema)
				colvarPk_DocumentoSumarioDiario.ColumnName = "PK_DocumentoSumarioDiario"
				colvarPk_DocumentoSumarioDiario.DataType = DbType.Int32
				colvarPk_DocumentoSumarioDiario.MaxLength = 0
				colvarPk_DocumentoSumarioDiario.AutoIncrement = True
				colvarPk_DocumentoSumarioDiario.IsNullable = False
				colvarPk_DocumentoSumarioDiario.IsPrimaryKey = True
				colvarPk_DocumentoSumarioDiario.IsForeignKey = False
				colvarPk_DocumentoSumarioDiario.IsReadOnly = False
				schema.Columns.Add(colvarPk_DocumentoSumarioDiario)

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

				' Nullable link to I_SumarioDiario. The Fk_SumarioDiario property turns null into
				' 0.
				Dim colvarFk_SumarioDiario As New TableSchema.TableColumn(schema)
				colvarFk_SumarioDiario.ColumnName = "FK_SumarioDiario"
				colvarFk_SumarioDiario.DataType = DbType.Int32
				colvarFk_SumarioDiario.MaxLength = 0
				colvarFk_SumarioDiario.AutoIncrement = False
				colvarFk_SumarioDiario.IsNullable = True
				colvarFk_SumarioDiario.IsPrimaryKey = False
				colvarFk_SumarioDiario.IsForeignKey = True
				colvarFk_SumarioDiario.IsReadOnly = False
				colvarFk_SumarioDiario.ForeignKeyTableName = "I_SumarioDiario"
				schema.Columns.Add(colvarFk_SumarioDiario)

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

				' After BaseSchema is set, the Schema getter no longer triggers a rebuild. The
				' provider receives the same table object.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("DocumentosSumariosDiario", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a new Query on the table each time. Schema ensures the metadata exists first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DocumentoSumarioDiario")> _
		Public Property Pk_DocumentoSumarioDiario() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_DocumentoSumarioDiario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DocumentoSumarioDiario, value)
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
		''' Null reads as 0, so pair reads with Fk_SumarioDiarioHasValue when 0 could be a real
		''' value. Setting any Integer stores it as non-null.
		''' </summary>
		<XmlAttribute("Fk_SumarioDiario")> _
		Public Property Fk_SumarioDiario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SumarioDiario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_SumarioDiario, value)
			End Set
		End Property

		''' <summary>
		''' False stores null. True stores 0 only if the column was null, leaving an existing id
		''' untouched. XmlIgnore keeps this derived flag out of serialized output.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SumarioDiarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SumarioDiario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SumarioDiario)
				If Not value Then
					SetColumnValue(Columns.Fk_SumarioDiario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_SumarioDiario, 0)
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
		''' Index 0 is tied to the first Add in GetTableSchema. The accessors below depend on the
		''' same order.
		''' </summary>
		Public Shared ReadOnly Property Pk_DocumentoSumarioDiarioColumn() As TableSchema.TableColumn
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

		Public Shared ReadOnly Property Fk_SumarioDiarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property SumarioAulasConjuntasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Names each database column for the property accessors. These strings must match the
		''' ColumnName values in GetTableSchema exactly.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present because a VB Structure needs an instance member. It carries no data the
			''' class uses.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_DocumentoSumarioDiario As String = "PK_DocumentoSumarioDiario"
			Public Shared Descricao As String = "Descricao"
			Public Shared Documento As String = "Documento"
			Public Shared Fk_SumarioDiario As String = "FK_SumarioDiario"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
			Public Shared SumarioAulasConjuntas As String = "SumarioAulasConjuntas"
		End Structure
#End Region
	End Class
End Namespace
