Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_Armazem table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Armazem
		Inherits ActiveRecord(Of Armazem)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The shared schema is built first so that setting defaults and
		''' reading columns can find the column definitions. Defaults are then applied, and MarkNew
		''' flags the record as new so that a later save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. With
		''' useDatabaseDefaults False the columns get no defaults at all; with True, ForceDefaults
		''' supplies them instead.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the constructors a single place to apply column defaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key and never calls MarkNew, so the record's state
		''' comes from the load. For example, New Armazem(7) reads the row whose PK_Armazem is 7.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. columnName should be one of the database names held in
		''' Columns, such as "NomeArmazem", because those are the names registered in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Only delegates to GetTableSchema, which does nothing once the schema is initialized, so
		''' every constructor can call it without rebuilding the definitions.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access. This lets shared members such as CreateQuery and the
		''' typed column accessors work before any instance has been constructed.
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
		''' Defines the S_Armazem columns once per type, guarded by IsSchemaInitialized. The order
		''' of the Add calls fixes each column's index. The typed column accessors below read
		''' Schema.Columns(0) through Schema.Columns(10) by position, so inserting or reordering a
		''' column here shifts what they return.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name given here must match the one used to register the schema at
				' the end of this method.
				Dim schema As New TableSchema.Table("S_Armazem", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' An auto-increment, non-nullable primary key: the database supplies its value on
				' insert, so new records leave it unset.
				Dim colvarPk_Armazem As New TableSchema.TableColumn(schema)
				colvarPk_Armazem.ColumnName = "PK_Armazem"
				colvarPk_Armazem.DataType = DbType.Int32
				colvarPk_Armazem.MaxLength = 0
				colvarPk_Armazem.AutoIncrement = True
				colvarPk_Armazem.IsNullable = False
				colvarPk_Armazem.IsPrimaryKey = True
				colvarPk_Armazem.IsForeignKey = False
				colvarPk_Armazem.IsReadOnly = False
				schema.Columns.Add(colvarPk_Armazem)

				' Every column after the key is nullable. That is why each value-type property
				' below is paired with a HasValue property.
				Dim colvarArmazemAtivo As New TableSchema.TableColumn(schema)
				colvarArmazemAtivo.ColumnName = "ArmazemAtivo"
				colvarArmazemAtivo.DataType = DbType.Boolean
				colvarArmazemAtivo.MaxLength = 0
				colvarArmazemAtivo.AutoIncrement = False
				colvarArmazemAtivo.IsNullable = True
				colvarArmazemAtivo.IsPrimaryKey = False
				colvarArmazemAtivo.IsForeignKey = False
				colvarArmazemAtivo.IsReadOnly = False
				schema.Columns.Add(colvarArmazemAtivo)

				Dim colvarCodigoEscolaMISI As New TableSchema.TableColumn(schema)
				colvarCodigoEscolaMISI.ColumnName = "CodigoEscolaMISI"
				colvarCodigoEscolaMISI.DataType = DbType.String
				colvarCodigoEscolaMISI.MaxLength = 0
				colvarCodigoEscolaMISI.AutoIncrement = False
				colvarCodigoEscolaMISI.IsNullable = True
				colvarCodigoEscolaMISI.IsPrimaryKey = False
				colvarCodigoEscolaMISI.IsForeignKey = False
				colvarCodigoEscolaMISI.IsReadOnly = False
				schema.Columns.Add(colvarCodigoEscolaMISI)

				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				' This is the first of three foreign-key columns; ForeignKeyTableName records the
				' table each one references.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "S_Escola"
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarFk_EscolaAgrupamento As New TableSchema.TableColumn(schema)
				colvarFk_EscolaAgrupamento.ColumnName = "FK_EscolaAgrupamento"
				colvarFk_EscolaAgrupamento.DataType = DbType.Int32
				colvarFk_EscolaAgrupamento.MaxLength = 0
				colvarFk_EscolaAgrupamento.AutoIncrement = False
				colvarFk_EscolaAgrupamento.IsNullable = True
				colvarFk_EscolaAgrupamento.IsPrimaryKey = False
				colvarFk_EscolaAgrupamento.IsForeignKey = True
				colvarFk_EscolaAgrupamento.IsReadOnly = False
				colvarFk_EscolaAgrupamento.ForeignKeyTableName = "S_EscolaAgrupamento"
				schema.Columns.Add(colvarFk_EscolaAgrupamento)

				Dim colvarFk_Setor As New TableSchema.TableColumn(schema)
				colvarFk_Setor.ColumnName = "FK_Setor"
				colvarFk_Setor.DataType = DbType.Int32
				colvarFk_Setor.MaxLength = 0
				colvarFk_Setor.AutoIncrement = False
				colvarFk_Setor.IsNullable = True
				colvarFk_Setor.IsPrimaryKey = False
				colvarFk_Setor.IsForeignKey = True
				colvarFk_Setor.IsReadOnly = False
				colvarFk_Setor.ForeignKeyTableName = "S_Setor"
				schema.Columns.Add(colvarFk_Setor)

				Dim colvarIDArmazemProgramaExterno As New TableSchema.TableColumn(schema)
				colvarIDArmazemProgramaExterno.ColumnName = "IDArmazemProgramaExterno"
				colvarIDArmazemProgramaExterno.DataType = DbType.Int32
				colvarIDArmazemProgramaExterno.MaxLength = 0
				colvarIDArmazemProgramaExterno.AutoIncrement = False
				colvarIDArmazemProgramaExterno.IsNullable = True
				colvarIDArmazemProgramaExterno.IsPrimaryKey = False
				colvarIDArmazemProgramaExterno.IsForeignKey = False
				colvarIDArmazemProgramaExterno.IsReadOnly = False
				schema.Columns.Add(colvarIDArmazemProgramaExterno)

				Dim colvarNomeArmazem As New TableSchema.TableColumn(schema)
				colvarNomeArmazem.ColumnName = "NomeArmazem"
				colvarNomeArmazem.DataType = DbType.String
				colvarNomeArmazem.MaxLength = 0
				colvarNomeArmazem.AutoIncrement = False
				colvarNomeArmazem.IsNullable = True
				colvarNomeArmazem.IsPrimaryKey = False
				colvarNomeArmazem.IsForeignKey = False
				colvarNomeArmazem.IsReadOnly = False
				schema.Columns.Add(colvarNomeArmazem)

				Dim colvarNumeroOrdem As New TableSchema.TableColumn(schema)
				colvarNumeroOrdem.ColumnName = "NumeroOrdem"
				colvarNumeroOrdem.DataType = DbType.Int32
				colvarNumeroOrdem.MaxLength = 0
				colvarNumeroOrdem.AutoIncrement = False
				colvarNumeroOrdem.IsNullable = True
				colvarNumeroOrdem.IsPrimaryKey = False
				colvarNumeroOrdem.IsForeignKey = False
				colvarNumeroOrdem.IsReadOnly = False
				schema.Columns.Add(colvarNumeroOrdem)

				Dim colvarPodeApagar As New TableSchema.TableColumn(schema)
				colvarPodeApagar.ColumnName = "PodeApagar"
				colvarPodeApagar.DataType = DbType.Boolean
				colvarPodeApagar.MaxLength = 0
				colvarPodeApagar.AutoIncrement = False
				colvarPodeApagar.IsNullable = True
				colvarPodeApagar.IsPrimaryKey = False
				colvarPodeApagar.IsForeignKey = False
				colvarPodeApagar.IsReadOnly = False
				schema.Columns.Add(colvarPodeApagar)

				' Later reads of Schema return the table stored in BaseSchema. AddSchema also
				' registers the table with the named provider under S_Armazem.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_Armazem", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through the Schema property so the table definition is built, if needed, before the
		''' query is created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The primary key is read as a plain Integer with no null handling, matching its
		''' non-nullable column.
		''' </summary>
		<XmlAttribute("Pk_Armazem")> _
		Public Property Pk_Armazem() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Armazem)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Armazem, value)
			End Set
		End Property

		''' <summary>
		''' A NULL in ArmazemAtivo reads as False, the same as a stored False; ArmazemAtivoHasValue
		''' tells the two apart.
		''' </summary>
		<XmlAttribute("ArmazemAtivo")> _
		Public Property ArmazemAtivo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ArmazemAtivo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ArmazemAtivo, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so only the value attribute is serialized, and a NULL is written as
		''' False. Setting this to False stores NULL. Setting it to True writes False only when the
		''' column is currently null, leaving any existing value untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property ArmazemAtivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ArmazemAtivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ArmazemAtivo)
				If Not value Then
					SetColumnValue(Columns.ArmazemAtivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ArmazemAtivo, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns have no HasValue companion and no placeholder: the getter returns the
		''' stored value as it comes from GetColumnValue.
		''' </summary>
		<XmlAttribute("CodigoEscolaMISI")> _
		Public Property CodigoEscolaMISI() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoEscolaMISI)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoEscolaMISI, value)
			End Set
		End Property

		''' <summary>
		''' A NULL CreatedOn reads as the fixed sentinel DateTime built in this getter, not a real
		''' timestamp. Check CreatedOnHasValue before trusting the result.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores the same sentinel the getter returns. The date read
		''' afterwards is therefore unchanged, but HasValue now reports True.
		''' </summary>
		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL reads as 0. For example, a row with FK_Escola NULL gives Fk_Escola = 0 and
		''' Fk_EscolaHasValue = False. After assigning Fk_Escola = 0, the two give 0 and True.
		''' </summary>
		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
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
		''' All HasValue setters follow the same rule: False clears the column to NULL, and True
		''' writes 0 only when it is null. With FK_Escola holding 12, setting True keeps 12; with
		''' NULL it becomes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same NULL-to-0 reading as Fk_Escola, for the FK_EscolaAgrupamento foreign key.
		''' </summary>
		<XmlAttribute("Fk_EscolaAgrupamento")> _
		Public Property Fk_EscolaAgrupamento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaAgrupamento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EscolaAgrupamento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscolaAgrupamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaAgrupamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaAgrupamento)
				If Not value Then
					SetColumnValue(Columns.Fk_EscolaAgrupamento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EscolaAgrupamento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Also maps NULL to 0, so a stored key of 0 can only be told apart from NULL through
		''' Fk_SetorHasValue.
		''' </summary>
		<XmlAttribute("Fk_Setor")> _
		Public Property Fk_Setor() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Setor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Setor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_SetorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Setor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Setor)
				If Not value Then
					SetColumnValue(Columns.Fk_Setor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Setor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The schema does not mark this column as a foreign key, but it follows the same NULL-to-0
		''' reading.
		''' </summary>
		<XmlAttribute("IDArmazemProgramaExterno")> _
		Public Property IDArmazemProgramaExterno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDArmazemProgramaExterno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDArmazemProgramaExterno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDArmazemProgramaExternoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDArmazemProgramaExterno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDArmazemProgramaExterno)
				If Not value Then
					SetColumnValue(Columns.IDArmazemProgramaExterno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDArmazemProgramaExterno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Like CodigoEscolaMISI, this passes the stored string straight through.
		''' </summary>
		<XmlAttribute("NomeArmazem")> _
		Public Property NomeArmazem() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeArmazem)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeArmazem, value)
			End Set
		End Property

		''' <summary>
		''' A NULL NumeroOrdem reads as 0, so any ordering built on this property puts unset rows
		''' alongside rows that store 0.
		''' </summary>
		<XmlAttribute("NumeroOrdem")> _
		Public Property NumeroOrdem() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroOrdem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroOrdem, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroOrdemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroOrdem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroOrdem)
				If Not value Then
					SetColumnValue(Columns.NumeroOrdem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroOrdem, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL PodeApagar reads as False, so code testing this property treats an unset flag the
		''' same as an explicit False.
		''' </summary>
		<XmlAttribute("PodeApagar")> _
		Public Property PodeApagar() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeApagar)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PodeApagar, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PodeApagarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeApagar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeApagar)
				If Not value Then
					SetColumnValue(Columns.PodeApagar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PodeApagar, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first Add in GetTableSchema. Each accessor in this region depends on
		''' that insertion order.
		''' </summary>
		Public Shared ReadOnly Property Pk_ArmazemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ArmazemAtivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoEscolaMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaAgrupamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SetorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property IDArmazemProgramaExternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property NomeArmazemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroOrdemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property PodeApagarColumn() As TableSchema.TableColumn
			Get
				' Index 10 is the last column added in GetTableSchema, PodeApagar.
				Return Schema.Columns(10)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that the properties above pass to GetColumnValue and
		''' SetColumnValue. Each value must equal a ColumnName in GetTableSchema exactly; for
		''' example, property Pk_Armazem uses "PK_Armazem".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member. This
			''' field meets that rule and holds no data.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Armazem As String = "PK_Armazem"
			Public Shared ArmazemAtivo As String = "ArmazemAtivo"
			Public Shared CodigoEscolaMISI As String = "CodigoEscolaMISI"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_EscolaAgrupamento As String = "FK_EscolaAgrupamento"
			Public Shared Fk_Setor As String = "FK_Setor"
			Public Shared IDArmazemProgramaExterno As String = "IDArmazemProgramaExterno"
			Public Shared NomeArmazem As String = "NomeArmazem"
			Public Shared NumeroOrdem As String = "NumeroOrdem"
			Public Shared PodeApagar As String = "PodeApagar"
		End Structure
#End Region
	End Class
End Namespace
