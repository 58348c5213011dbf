Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_AtualizacaoDadosDetelhes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class D_AtualizacaoDadosDetelhe
		Inherits ActiveRecord(Of D_AtualizacaoDadosDetelhe)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. SetSQLProps runs first so the table schema exists before
		''' SetDefaults works on the record's columns. MarkNew runs last and flags the record as
		''' new, so a later save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Another constructor for a new record. It never calls InitSetDefaults. With
		''' useDatabaseDefaults False no default-setting step runs at all; with True, ForceDefaults
		''' supplies the defaults instead.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wrapper through which the constructors that take no flag apply the record defaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary-key value, which for this table is
		''' PK_RegistoDaTabela. Defaults are set before the load, and the loaded columns replace
		''' them.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose named column equals columnValue. columnName should be one of the
		''' strings in the Columns structure, because those are the names the schema was built with.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. It only delegates to GetTableSchema, whose guard
		''' turns later calls into a single check.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor that builds the schema when BaseSchema is still Nothing. The typed column
		''' properties and CreateQuery go through it, so they work without constructing a record
		''' first.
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
		''' Builds the column list once per type. On later calls the IsSchemaInitialized guard skips
		''' the whole body, and the schema already stored in BaseSchema is reused.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named SubSonicProviderPessoal. The AddSchema
				' call at the end uses the same provider name, and the two names must stay in
				' step.
				Dim schema As New TableSchema.Table("D_AtualizacaoDadosDetelhes", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Add calls fixes each column's position. The typed column
				' properties further down read Schema.Columns by index, so FK_AtualizacaoDados is
				' index 0, and inserting or moving a column here shifts every later index.
				Dim colvarFk_AtualizacaoDados As New TableSchema.TableColumn(schema)
				colvarFk_AtualizacaoDados.ColumnName = "FK_AtualizacaoDados"
				colvarFk_AtualizacaoDados.DataType = DbType.Int32
				colvarFk_AtualizacaoDados.MaxLength = 0
				colvarFk_AtualizacaoDados.AutoIncrement = False
				' The column is nullable in the schema. That is why its property pairs a getter
				' that turns NULL into 0 with a separate HasValue flag.
				colvarFk_AtualizacaoDados.IsNullable = True
				colvarFk_AtualizacaoDados.IsPrimaryKey = False
				colvarFk_AtualizacaoDados.IsForeignKey = False
				colvarFk_AtualizacaoDados.IsReadOnly = False
				schema.Columns.Add(colvarFk_AtualizacaoDados)

				Dim colvarValorAtualizado As New TableSchema.TableColumn(schema)
				colvarValorAtualizado.ColumnName = "ValorAtualizado"
				colvarValorAtualizado.DataType = DbType.Boolean
				colvarValorAtualizado.MaxLength = 0
				colvarValorAtualizado.AutoIncrement = False
				colvarValorAtualizado.IsNullable = True
				colvarValorAtualizado.IsPrimaryKey = False
				colvarValorAtualizado.IsForeignKey = False
				colvarValorAtualizado.IsReadOnly = False
				schema.Columns.Add(colvarValorAtualizado)

				Dim colvarDescricaoCampo As New TableSchema.TableColumn(schema)
				colvarDescricaoCampo.ColumnName = "DescricaoCampo"
				colvarDescricaoCampo.DataType = DbType.String
				colvarDescricaoCampo.MaxLength = 0
				colvarDescricaoCampo.AutoIncrement = False
				colvarDescricaoCampo.IsNullable = True
				colvarDescricaoCampo.IsPrimaryKey = False
				colvarDescricaoCampo.IsForeignKey = False
				colvarDescricaoCampo.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoCampo)

				Dim colvarTabelaBD As New TableSchema.TableColumn(schema)
				colvarTabelaBD.ColumnName = "TabelaBD"
				colvarTabelaBD.DataType = DbType.String
				colvarTabelaBD.MaxLength = 0
				colvarTabelaBD.AutoIncrement = False
				colvarTabelaBD.IsNullable = True
				colvarTabelaBD.IsPrimaryKey = False
				colvarTabelaBD.IsForeignKey = False
				colvarTabelaBD.IsReadOnly = False
				schema.Columns.Add(colvarTabelaBD)

				Dim colvarCampoBD As New TableSchema.TableColumn(schema)
				colvarCampoBD.ColumnName = "CampoBD"
				colvarCampoBD.DataType = DbType.String
				colvarCampoBD.MaxLength = 0
				colvarCampoBD.AutoIncrement = False
				colvarCampoBD.IsNullable = True
				colvarCampoBD.IsPrimaryKey = False
				colvarCampoBD.IsForeignKey = False
				colvarCampoBD.IsReadOnly = False
				schema.Columns.Add(colvarCampoBD)

				Dim colvarTipoCampoBD As New TableSchema.TableColumn(schema)
				colvarTipoCampoBD.ColumnName = "TipoCampoBD"
				colvarTipoCampoBD.DataType = DbType.Int32
				colvarTipoCampoBD.MaxLength = 0
				colvarTipoCampoBD.AutoIncrement = False
				colvarTipoCampoBD.IsNullable = True
				colvarTipoCampoBD.IsPrimaryKey = False
				colvarTipoCampoBD.IsForeignKey = False
				colvarTipoCampoBD.IsReadOnly = False
				schema.Columns.Add(colvarTipoCampoBD)

				' The primary key is the seventh column added, so its index is 6, not 0. It is
				' auto-incremented and not nullable, so its property reads a plain Integer and has
				' no HasValue companion.
				Dim colvarPk_RegistoDaTabela As New TableSchema.TableColumn(schema)
				colvarPk_RegistoDaTabela.ColumnName = "PK_RegistoDaTabela"
				colvarPk_RegistoDaTabela.DataType = DbType.Int32
				colvarPk_RegistoDaTabela.MaxLength = 0
				colvarPk_RegistoDaTabela.AutoIncrement = True
				colvarPk_RegistoDaTabela.IsNullable = False
				colvarPk_RegistoDaTabela.IsPrimaryKey = True
				colvarPk_RegistoDaTabela.IsForeignKey = False
				colvarPk_RegistoDaTabela.IsReadOnly = False
				schema.Columns.Add(colvarPk_RegistoDaTabela)

				Dim colvarValorInicialTexto As New TableSchema.TableColumn(schema)
				colvarValorInicialTexto.ColumnName = "ValorInicialTexto"
				colvarValorInicialTexto.DataType = DbType.String
				colvarValorInicialTexto.MaxLength = 0
				colvarValorInicialTexto.AutoIncrement = False
				colvarValorInicialTexto.IsNullable = True
				colvarValorInicialTexto.IsPrimaryKey = False
				colvarValorInicialTexto.IsForeignKey = False
				colvarValorInicialTexto.IsReadOnly = False
				schema.Columns.Add(colvarValorInicialTexto)

				Dim colvarValorInicialBit As New TableSchema.TableColumn(schema)
				colvarValorInicialBit.ColumnName = "ValorInicialBit"
				colvarValorInicialBit.DataType = DbType.Boolean
				colvarValorInicialBit.MaxLength = 0
				colvarValorInicialBit.AutoIncrement = False
				colvarValorInicialBit.IsNullable = True
				colvarValorInicialBit.IsPrimaryKey = False
				colvarValorInicialBit.IsForeignKey = False
				colvarValorInicialBit.IsReadOnly = False
				schema.Columns.Add(colvarValorInicialBit)

				Dim colvarValorInicialINT As New TableSchema.TableColumn(schema)
				colvarValorInicialINT.ColumnName = "ValorInicialINT"
				colvarValorInicialINT.DataType = DbType.Int32
				colvarValorInicialINT.MaxLength = 0
				colvarValorInicialINT.AutoIncrement = False
				colvarValorInicialINT.IsNullable = True
				colvarValorInicialINT.IsPrimaryKey = False
				colvarValorInicialINT.IsForeignKey = False
				colvarValorInicialINT.IsReadOnly = False
				schema.Columns.Add(colvarValorInicialINT)

				Dim colvarValorInicialFloat As New TableSchema.TableColumn(schema)
				colvarValorInicialFloat.ColumnName = "ValorInicialFloat"
				colvarValorInicialFloat.DataType = DbType.Double
				colvarValorInicialFloat.MaxLength = 0
				colvarValorInicialFloat.AutoIncrement = False
				colvarValorInicialFloat.IsNullable = True
				colvarValorInicialFloat.IsPrimaryKey = False
				colvarValorInicialFloat.IsForeignKey = False
				colvarValorInicialFloat.IsReadOnly = False
				schema.Columns.Add(colvarValorInicialFloat)

				' Both date columns are nullable DateTime; their getters substitute 1 January 1900
				' for NULL.
				Dim colvarValorInicialDate As New TableSchema.TableColumn(schema)
				colvarValorInicialDate.ColumnName = "ValorInicialDate"
				colvarValorInicialDate.DataType = DbType.DateTime
				colvarValorInicialDate.MaxLength = 0
				colvarValorInicialDate.AutoIncrement = False
				colvarValorInicialDate.IsNullable = True
				colvarValorInicialDate.IsPrimaryKey = False
				colvarValorInicialDate.IsForeignKey = False
				colvarValorInicialDate.IsReadOnly = False
				schema.Columns.Add(colvarValorInicialDate)

				Dim colvarValorTexto As New TableSchema.TableColumn(schema)
				colvarValorTexto.ColumnName = "ValorTexto"
				colvarValorTexto.DataType = DbType.String
				colvarValorTexto.MaxLength = 0
				colvarValorTexto.AutoIncrement = False
				colvarValorTexto.IsNullable = True
				colvarValorTexto.IsPrimaryKey = False
				colvarValorTexto.IsForeignKey = False
				colvarValorTexto.IsReadOnly = False
				schema.Columns.Add(colvarValorTexto)

				Dim colvarValorBit As New TableSchema.TableColumn(schema)
				colvarValorBit.ColumnName = "ValorBit"
				colvarValorBit.DataType = DbType.Boolean
				colvarValorBit.MaxLength = 0
				colvarValorBit.AutoIncrement = False
				colvarValorBit.IsNullable = True
				colvarValorBit.IsPrimaryKey = False
				colvarValorBit.IsForeignKey = False
				colvarValorBit.IsReadOnly = False
				schema.Columns.Add(colvarValorBit)

				Dim colvarValorINT As New TableSchema.TableColumn(schema)
				colvarValorINT.ColumnName = "ValorINT"
				colvarValorINT.DataType = DbType.Int32
				colvarValorINT.MaxLength = 0
				colvarValorINT.AutoIncrement = False
				colvarValorINT.IsNullable = True
				colvarValorINT.IsPrimaryKey = False
				colvarValorINT.IsForeignKey = False
				colvarValorINT.IsReadOnly = False
				schema.Columns.Add(colvarValorINT)

				Dim colvarValorFloat As New TableSchema.TableColumn(schema)
				colvarValorFloat.ColumnName = "ValorFloat"
				colvarValorFloat.DataType = DbType.Double
				colvarValorFloat.MaxLength = 0
				colvarValorFloat.AutoIncrement = False
				colvarValorFloat.IsNullable = True
				colvarValorFloat.IsPrimaryKey = False
				colvarValorFloat.IsForeignKey = False
				colvarValorFloat.IsReadOnly = False
				schema.Columns.Add(colvarValorFloat)

				Dim colvarValorDate As New TableSchema.TableColumn(schema)
				colvarValorDate.ColumnName = "ValorDate"
				colvarValorDate.DataType = DbType.DateTime
				colvarValorDate.MaxLength = 0
				colvarValorDate.AutoIncrement = False
				colvarValorDate.IsNullable = True
				colvarValorDate.IsPrimaryKey = False
				colvarValorDate.IsForeignKey = False
				colvarValorDate.IsReadOnly = False
				schema.Columns.Add(colvarValorDate)

				' BaseSchema is assigned only after all seventeen columns (indices 0 to 16) have
				' been added. Schema tests BaseSchema for Nothing to decide whether to build the
				' list.
				BaseSchema = schema
				' Registers the finished schema with the provider under the table-name string
				' D_AtualizacaoDadosDetelhes. Because it sits inside the guard, this happens once
				' per type.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("D_AtualizacaoDadosDetelhes", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table. Because it goes through Schema, the column list is
		''' built on demand if no record has been constructed yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The getter turns a NULL column into 0, so a NULL and a stored 0 read the same; use
		''' Fk_AtualizacaoDadosHasValue to tell them apart. The setter always stores a real value,
		''' so it cannot put NULL back.
		''' </summary>
		<XmlAttribute("Fk_AtualizacaoDados")> _
		Public Property Fk_AtualizacaoDados() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AtualizacaoDados)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AtualizacaoDados, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML serialization. Reading it reports whether the column is non-NULL.
		''' Writing False stores NULL. Writing True stores 0 only when the column is NULL and leaves
		''' an existing value alone, so a stored 42 stays 42.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AtualizacaoDadosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AtualizacaoDados) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AtualizacaoDados)
				If Not value Then
					SetColumnValue(Columns.Fk_AtualizacaoDados, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AtualizacaoDados, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL reads as False, the same as a stored False. ValorAtualizadoHasValue is the only
		''' way to distinguish the two.
		''' </summary>
		<XmlAttribute("ValorAtualizado")> _
		Public Property ValorAtualizado() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ValorAtualizado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ValorAtualizado, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores False. Afterwards ValorAtualizado still reads
		''' False, but this flag now reads True. Setting False clears the column back to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorAtualizadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ValorAtualizado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ValorAtualizado)
				If Not value Then
					SetColumnValue(Columns.ValorAtualizado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorAtualizado, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns pass through unchanged. Unlike the numeric and Boolean properties, no
		''' NULL substitution is done here, and there is no HasValue companion.
		''' </summary>
		<XmlAttribute("DescricaoCampo")> _
		Public Property DescricaoCampo() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoCampo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoCampo, value)
			End Set
		End Property

		''' <summary>
		''' Plain string pass-through, like DescricaoCampo.
		''' </summary>
		<XmlAttribute("TabelaBD")> _
		Public Property TabelaBD() As String
			Get
				Return GetColumnValue(Of String)(Columns.TabelaBD)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TabelaBD, value)
			End Set
		End Property

		''' <summary>
		''' Plain string pass-through, like the other text columns.
		''' </summary>
		<XmlAttribute("CampoBD")> _
		Public Property CampoBD() As String
			Get
				Return GetColumnValue(Of String)(Columns.CampoBD)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CampoBD, value)
			End Set
		End Property

		''' <summary>
		''' A NULL reads as 0. TipoCampoBDHasValue distinguishes a NULL from a stored 0.
		''' </summary>
		<XmlAttribute("TipoCampoBD")> _
		Public Property TipoCampoBD() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoCampoBD)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TipoCampoBD, value)
			End Set
		End Property

		''' <summary>
		''' Same rule as the other HasValue flags: False clears the column to NULL, and True fills
		''' in 0 only when the column is empty.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoCampoBDHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TipoCampoBD) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoCampoBD)
				If Not value Then
					SetColumnValue(Columns.TipoCampoBD, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoCampoBD, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer, without the Nullable check the other Integer properties use,
		''' because the schema marks this column non-nullable. It is the key that LoadByKey matches.
		''' </summary>
		<XmlAttribute("Pk_RegistoDaTabela")> _
		Public Property Pk_RegistoDaTabela() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_RegistoDaTabela)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RegistoDaTabela, value)
			End Set
		End Property

		''' <summary>
		''' The ValorInicial columns are five typed slots (text, bit, integer, float, date). The
		''' five Valor columns further down mirror them with the same types and the same NULL
		''' handling. This text slot passes through unchanged.
		''' </summary>
		<XmlAttribute("ValorInicialTexto")> _
		Public Property ValorInicialTexto() As String
			Get
				Return GetColumnValue(Of String)(Columns.ValorInicialTexto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ValorInicialTexto, value)
			End Set
		End Property

		''' <summary>
		''' A NULL reads as False. Check ValorInicialBitHasValue before treating False as stored.
		''' </summary>
		<XmlAttribute("ValorInicialBit")> _
		Public Property ValorInicialBit() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ValorInicialBit)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ValorInicialBit, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL column stores False. True on a column that already holds True keeps True.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorInicialBitHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ValorInicialBit) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ValorInicialBit)
				If Not value Then
					SetColumnValue(Columns.ValorInicialBit, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorInicialBit, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL reads as 0. ValorInicialINTHasValue separates a stored 0 from an empty column.
		''' </summary>
		<XmlAttribute("ValorInicialINT")> _
		Public Property ValorInicialINT() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ValorInicialINT)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ValorInicialINT, value)
			End Set
		End Property

		''' <summary>
		''' False stores NULL. True stores 0 only if the column was NULL, so a stored 7 survives
		''' setting True.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorInicialINTHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ValorInicialINT) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ValorInicialINT)
				If Not value Then
					SetColumnValue(Columns.ValorInicialINT, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorInicialINT, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL reads as 0, returned as the Double 0.0.
		''' </summary>
		<XmlAttribute("ValorInicialFloat")> _
		Public Property ValorInicialFloat() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorInicialFloat)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorInicialFloat, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL column stores 0. After that, ValorInicialFloat reads 0.0 and this flag
		''' reads True.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorInicialFloatHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorInicialFloat) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorInicialFloat)
				If Not value Then
					SetColumnValue(Columns.ValorInicialFloat, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorInicialFloat, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL date reads as 1 January 1900, not DateTime.MinValue. That same date stored
		''' explicitly cannot be told apart from NULL without ValorInicialDateHasValue.
		''' </summary>
		<XmlAttribute("ValorInicialDate")> _
		Public Property ValorInicialDate() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ValorInicialDate)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ValorInicialDate, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores 1 January 1900, the same value the getter already
		''' returned for NULL. ValorInicialDate reads the same before and after; only this flag
		''' changes from False to True.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorInicialDateHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ValorInicialDate) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ValorInicialDate)
				If Not value Then
					SetColumnValue(Columns.ValorInicialDate, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorInicialDate, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Text counterpart of ValorInicialTexto, passed through without substitution.
		''' </summary>
		<XmlAttribute("ValorTexto")> _
		Public Property ValorTexto() As String
			Get
				Return GetColumnValue(Of String)(Columns.ValorTexto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ValorTexto, value)
			End Set
		End Property

		''' <summary>
		''' A NULL reads as False, as for ValorInicialBit.
		''' </summary>
		<XmlAttribute("ValorBit")> _
		Public Property ValorBit() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ValorBit)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ValorBit, value)
			End Set
		End Property

		''' <summary>
		''' True fills in False only when the column is NULL; False clears it.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorBitHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ValorBit) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ValorBit)
				If Not value Then
					SetColumnValue(Columns.ValorBit, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorBit, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL reads as 0; pair it with ValorINTHasValue when 0 is a meaningful stored value.
		''' </summary>
		<XmlAttribute("ValorINT")> _
		Public Property ValorINT() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ValorINT)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ValorINT, value)
			End Set
		End Property

		''' <summary>
		''' False stores NULL; True stores 0 only over a NULL and never overwrites an existing
		''' number.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorINTHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ValorINT) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ValorINT)
				If Not value Then
					SetColumnValue(Columns.ValorINT, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorINT, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL reads as 0.0, the same as a stored zero.
		''' </summary>
		<XmlAttribute("ValorFloat")> _
		Public Property ValorFloat() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorFloat)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorFloat, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL column stores 0; any existing Double is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorFloatHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorFloat) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorFloat)
				If Not value Then
					SetColumnValue(Columns.ValorFloat, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorFloat, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL reads as 1 January 1900, the same substitute the setter of ValorDateHasValue
		''' writes.
		''' </summary>
		<XmlAttribute("ValorDate")> _
		Public Property ValorDate() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ValorDate)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ValorDate, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on an empty column stores 1 January 1900; setting False stores NULL
		''' whatever the date was.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorDateHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ValorDate) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ValorDate)
				If Not value Then
					SetColumnValue(Columns.ValorDate, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDate, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first Add call in GetTableSchema. Every accessor in this region
		''' depends on that order. Reading one goes through Schema, which builds the schema if
		''' needed.
		''' </summary>
		Public Shared ReadOnly Property Fk_AtualizacaoDadosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ValorAtualizadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoCampoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property TabelaBDColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property CampoBDColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property TipoCampoBDColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 is the primary key, because it was the seventh column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_RegistoDaTabelaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' From index 7 on, the ValorInicial columns are at 7 to 11 and the Valor columns at 12 to
		''' 16, in the same type order.
		''' </summary>
		Public Shared ReadOnly Property ValorInicialTextoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property ValorInicialBitColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property ValorInicialINTColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property ValorInicialFloatColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property ValorInicialDateColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property ValorTextoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property ValorBitColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property ValorINTColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property ValorFloatColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property ValorDateColumn() As TableSchema.TableColumn
			Get
				' Index 16 is the last of the seventeen columns. A column appended in
				' GetTableSchema would take index 17.
				Return Schema.Columns(16)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings passed to GetColumnValue, SetColumnValue and LoadByParam. Each value
		''' matches a ColumnName set in GetTableSchema. The strings keep the schema's
		''' capitalisation, FK_ and PK_, while the field names use Fk_ and Pk_.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to declare at least one instance member, and every
			''' other member here is Shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These fields are Shared and not ReadOnly. Assigning one changes the name that every
			''' property of the class uses for that column.
			''' </summary>
			Public Shared Fk_AtualizacaoDados As String = "FK_AtualizacaoDados"
			Public Shared ValorAtualizado As String = "ValorAtualizado"
			Public Shared DescricaoCampo As String = "DescricaoCampo"
			Public Shared TabelaBD As String = "TabelaBD"
			Public Shared CampoBD As String = "CampoBD"
			Public Shared TipoCampoBD As String = "TipoCampoBD"
			Public Shared Pk_RegistoDaTabela As String = "PK_RegistoDaTabela"
			Public Shared ValorInicialTexto As String = "ValorInicialTexto"
			Public Shared ValorInicialBit As String = "ValorInicialBit"
			Public Shared ValorInicialINT As String = "ValorInicialINT"
			Public Shared ValorInicialFloat As String = "ValorInicialFloat"
			Public Shared ValorInicialDate As String = "ValorInicialDate"
			Public Shared ValorTexto As String = "ValorTexto"
			Public Shared ValorBit As String = "ValorBit"
			Public Shared ValorINT As String = "ValorINT"
			Public Shared ValorFloat As String = "ValorFloat"
			Public Shared ValorDate As String = "ValorDate"
		End Structure
#End Region
	End Class
End Namespace
