Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_UnidadeFormacaoCurtaDuracao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class UnidadeFormacaoCurtaDuracao
		Inherits ActiveRecord(Of UnidadeFormacaoCurtaDuracao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a record that is not yet in the table. The schema is built first so that
		''' SetDefaults has column metadata to work on. MarkNew then flags the object as new, so
		''' SubSonic's save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. With True it
		''' calls ForceDefaults instead, and with False the columns get no defaults at all before
		''' MarkNew flags the record as new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Called by every constructor except the Boolean one, so defaults are in place before
		''' MarkNew or a load runs.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_UnidadeFormacaoCurtaDuracao matches keyID; that is the only
		''' column the schema flags as primary key. Defaults are set first and then replaced by
		''' whatever the load reads. The record is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. Pass a value from the Columns structure as columnName so
		''' the name matches one registered in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' All four constructors call this before touching column values, so the shared schema
		''' exists before the first record of this type is used.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily when BaseSchema is still Nothing. Shared callers such as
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

		Private Shared Sub GetTableSchema()
			' The guard makes the build run once per type. Later calls reuse BaseSchema and skip
			' the provider registration.
			If Not IsSchemaInitialized Then
				' Binds the table to the SubSonicProviderIdentificacao provider and the dbo
				' schema. The same provider name is used again for AddSchema below, and the two
				' must stay identical.
				Dim schema As New TableSchema.Table("D_UnidadeFormacaoCurtaDuracao", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_UnidadeFormacaoCurtaDuracao As New TableSchema.TableColumn(schema)
				colvarPk_UnidadeFormacaoCurtaDuracao.ColumnName = "PK_UnidadeFormacaoCurtaDuracao"
				colvarPk_UnidadeFormacaoCurtaDuracao.DataType = DbType.Int32
				colvarPk_UnidadeFormacaoCurtaDuracao.MaxLength = 0
				colvarPk_UnidadeFormacaoCurtaDuracao.AutoIncrement = True
				colvarPk_UnidadeFormacaoCurtaDuracao.IsNullable = False
				colvarPk_UnidadeFormacaoCurtaDuracao.IsPrimaryKey = True
				colvarPk_UnidadeFormacaoCurtaDuracao.IsForeignKey = False
				colvarPk_UnidadeFormacaoCurtaDuracao.IsReadOnly = False
				schema.Columns.Add(colvarPk_UnidadeFormacaoCurtaDuracao)

				Dim colvarCodigo As New TableSchema.TableColumn(schema)
				colvarCodigo.ColumnName = "Codigo"
				colvarCodigo.DataType = DbType.String
				colvarCodigo.MaxLength = 0
				colvarCodigo.AutoIncrement = False
				colvarCodigo.IsNullable = True
				colvarCodigo.IsPrimaryKey = False
				colvarCodigo.IsForeignKey = False
				colvarCodigo.IsReadOnly = False
				schema.Columns.Add(colvarCodigo)

				Dim colvarFk_Area_Seriacao As New TableSchema.TableColumn(schema)
				colvarFk_Area_Seriacao.ColumnName = "FK_Area_Seriacao"
				colvarFk_Area_Seriacao.DataType = DbType.Int32
				colvarFk_Area_Seriacao.MaxLength = 0
				colvarFk_Area_Seriacao.AutoIncrement = False
				colvarFk_Area_Seriacao.IsNullable = True
				colvarFk_Area_Seriacao.IsPrimaryKey = False
				' Marked as a foreign key to D_Area_Seriacao in the metadata only; the class
				' exposes the raw integer and no loader for the related row.
				colvarFk_Area_Seriacao.IsForeignKey = True
				colvarFk_Area_Seriacao.IsReadOnly = False
				colvarFk_Area_Seriacao.ForeignKeyTableName = "D_Area_Seriacao"
				schema.Columns.Add(colvarFk_Area_Seriacao)

				Dim colvarHoras As New TableSchema.TableColumn(schema)
				colvarHoras.ColumnName = "Horas"
				colvarHoras.DataType = DbType.Double
				colvarHoras.MaxLength = 0
				colvarHoras.AutoIncrement = False
				colvarHoras.IsNullable = True
				colvarHoras.IsPrimaryKey = False
				colvarHoras.IsForeignKey = False
				colvarHoras.IsReadOnly = False
				schema.Columns.Add(colvarHoras)

				Dim colvarUnidadeFormacaoCurtaDuracaoX As New TableSchema.TableColumn(schema)
				colvarUnidadeFormacaoCurtaDuracaoX.ColumnName = "UnidadeFormacaoCurtaDuracaoX"
				colvarUnidadeFormacaoCurtaDuracaoX.DataType = DbType.String
				colvarUnidadeFormacaoCurtaDuracaoX.MaxLength = 0
				colvarUnidadeFormacaoCurtaDuracaoX.AutoIncrement = False
				colvarUnidadeFormacaoCurtaDuracaoX.IsNullable = True
				colvarUnidadeFormacaoCurtaDuracaoX.IsPrimaryKey = False
				colvarUnidadeFormacaoCurtaDuracaoX.IsForeignKey = False
				colvarUnidadeFormacaoCurtaDuracaoX.IsReadOnly = False
				schema.Columns.Add(colvarUnidadeFormacaoCurtaDuracaoX)

				' BaseSchema is assigned before registration, so the Schema property and the guard
				' already see a finished table. AddSchema then lets the provider resolve
				' D_UnidadeFormacaoCurtaDuracao by name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_UnidadeFormacaoCurtaDuracao", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' Reads Schema rather than BaseSchema, which forces the build if no record has been
			' constructed yet.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_UnidadeFormacaoCurtaDuracao")> _
		Public Property Pk_UnidadeFormacaoCurtaDuracao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_UnidadeFormacaoCurtaDuracao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_UnidadeFormacaoCurtaDuracao, value)
			End Set
		End Property

		<XmlAttribute("Codigo")> _
		Public Property Codigo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Codigo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Codigo, value)
			End Set
		End Property

		<XmlAttribute("Fk_Area_Seriacao")> _
		Public Property Fk_Area_Seriacao() As Integer
			Get
				' A NULL column reads as 0, so 0 cannot tell an absent area from a stored 0;
				' Fk_Area_SeriacaoHasValue can.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Area_Seriacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' This setter always stores an integer. Storing NULL goes through
				' Fk_Area_SeriacaoHasValue = False.
				SetColumnValue(Columns.Fk_Area_Seriacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_Area_SeriacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Area_Seriacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True only fills a NULL with 0 and leaves an
				' existing value alone: NULL then True gives 0, while 7 then True stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Area_Seriacao)
				If Not value Then
					SetColumnValue(Columns.Fk_Area_Seriacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Area_Seriacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Horas")> _
		Public Property Horas() As Double
			Get
				' Hours follow the same NULL-to-zero mapping, reading 0.0 when none are stored;
				' HorasHasValue separates the two cases.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Horas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property HorasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Horas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas)
				If Not value Then
					SetColumnValue(Columns.Horas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas, 0)
				End If
			End Set
		End Property

		<XmlAttribute("UnidadeFormacaoCurtaDuracaoX")> _
		Public Property UnidadeFormacaoCurtaDuracaoX() As String
			Get
				Return GetColumnValue(Of String)(Columns.UnidadeFormacaoCurtaDuracaoX)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.UnidadeFormacaoCurtaDuracaoX, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor indexes Schema.Columns by position, so the numbers follow the order
		''' of the Add calls in GetTableSchema. Inserting or reordering a column there shifts every
		''' index after it.
		''' </summary>
		Public Shared ReadOnly Property Pk_UnidadeFormacaoCurtaDuracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Area_SeriacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property HorasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property UnidadeFormacaoCurtaDuracaoXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires at least one instance member in a structure. This field meets
			''' that rule, while the shared fields below hold the names.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Each string must match a ColumnName in GetTableSchema, because the properties look
			''' columns up by these strings.
			''' </summary>
			Public Shared Pk_UnidadeFormacaoCurtaDuracao As String = "PK_UnidadeFormacaoCurtaDuracao"
			Public Shared Codigo As String = "Codigo"
			Public Shared Fk_Area_Seriacao As String = "FK_Area_Seriacao"
			Public Shared Horas As String = "Horas"
			Public Shared UnidadeFormacaoCurtaDuracaoX As String = "UnidadeFormacaoCurtaDuracaoX"
		End Structure
#End Region
	End Class
End Namespace
