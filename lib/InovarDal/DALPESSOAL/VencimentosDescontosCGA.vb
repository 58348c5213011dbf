Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosDescontosCGA table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosDescontosCGA
		Inherits ActiveRecord(Of VencimentosDescontosCGA)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record for the table. The shared schema is created first, so the
		''' defaulting and new-record steps that follow run against a populated column list rather
		''' than an empty one.
		''' </summary>
		Public Sub New()
			' Stays first in every constructor here, because the column names used later for
			' defaults, loads or property access must already be known to the shared schema.
			SetSQLProps()
			' Applies the base class SetDefaults through the private wrapper. The boolean
			' constructor is the only one that bypasses this step.
			InitSetDefaults()
			' Flags the instance as a new row that is not yet in the table. Neither loading
			' constructor makes this call.
			MarkNew()
		End Sub

		''' <summary>
		''' Alternative to the default constructor. True asks the base for database defaults through
		''' ForceDefaults. False applies no defaults at all, because this path never calls
		''' InitSetDefaults. In both cases the record ends up flagged as new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				' Runs only when the caller passed True.
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Private wrapper that gives the three defaulting constructors one shared call to
		''' SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads a stored row by its key, PK_VencimentoDescontoCGA, which is the single column
		''' marked IsPrimaryKey. Defaults are applied before the load, so any column the load fills
		''' replaces its default. No MarkNew call follows.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column instead of the key. Pass a name from the Columns structure, such as
		''' Columns.CodigoRegisto, so the string carries the table's exact spelling. Property names
		''' differ from it in places, for example Fk_Vencimento against FK_Vencimento.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared hook reached from every constructor and from Schema. It only forwards to
		''' GetTableSchema, where the one-time build happens.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Exposes the shared table definition and builds it on first access. This is what lets
		''' CreateQuery and the typed column properties be used from shared code before any instance
		''' exists.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' BaseSchema stays Nothing until GetTableSchema assigns it, so only the first
				' access reaches the build.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Builds the column metadata once and skips everything when the base reports the schema
		''' already initialized. The order of the Add calls matters: the typed column properties
		''' fetch Schema.Columns by position, so FK_Vencimento is index 0 and TotalPrestacoes is
		''' index 16. Inserting a column in the middle shifts every later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Binds the definition to the provider named SubSonicProviderPessoal. The
				' registration at the end uses the same name, and the two must agree.
				Dim schema As New TableSchema.Table("VencimentosDescontosCGA", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				' Statements for this table are qualified with the dbo schema name.
				schema.SchemaName = "dbo"

				' Index 0. Every column except the key is declared nullable, which is why the
				' typed properties read Nullable values and substitute placeholders when the value
				' is missing.
				Dim colvarFk_Vencimento As New TableSchema.TableColumn(schema)
				colvarFk_Vencimento.ColumnName = "FK_Vencimento"
				colvarFk_Vencimento.DataType = DbType.Int32
				colvarFk_Vencimento.MaxLength = 0
				colvarFk_Vencimento.AutoIncrement = False
				colvarFk_Vencimento.IsNullable = True
				colvarFk_Vencimento.IsPrimaryKey = False
				colvarFk_Vencimento.IsForeignKey = False
				colvarFk_Vencimento.IsReadOnly = False
				schema.Columns.Add(colvarFk_Vencimento)

				' Index 1 and the only DateTime column. Its property replaces null with a fixed
				' placeholder date.
				Dim colvarDataEfeito As New TableSchema.TableColumn(schema)
				colvarDataEfeito.ColumnName = "DataEfeito"
				colvarDataEfeito.DataType = DbType.DateTime
				colvarDataEfeito.MaxLength = 0
				colvarDataEfeito.AutoIncrement = False
				colvarDataEfeito.IsNullable = True
				colvarDataEfeito.IsPrimaryKey = False
				colvarDataEfeito.IsForeignKey = False
				colvarDataEfeito.IsReadOnly = False
				schema.Columns.Add(colvarDataEfeito)

				Dim colvarFk_CodigoSituacaoCGA As New TableSchema.TableColumn(schema)
				colvarFk_CodigoSituacaoCGA.ColumnName = "FK_CodigoSituacaoCGA"
				colvarFk_CodigoSituacaoCGA.DataType = DbType.Int32
				colvarFk_CodigoSituacaoCGA.MaxLength = 0
				colvarFk_CodigoSituacaoCGA.AutoIncrement = False
				colvarFk_CodigoSituacaoCGA.IsNullable = True
				colvarFk_CodigoSituacaoCGA.IsPrimaryKey = False
				colvarFk_CodigoSituacaoCGA.IsForeignKey = False
				colvarFk_CodigoSituacaoCGA.IsReadOnly = False
				schema.Columns.Add(colvarFk_CodigoSituacaoCGA)

				Dim colvarCodigoMovimento As New TableSchema.TableColumn(schema)
				colvarCodigoMovimento.ColumnName = "CodigoMovimento"
				colvarCodigoMovimento.DataType = DbType.String
				' MaxLength is 0 for every column in this definition, the six string columns
				' included, so no length limit is recorded here.
				colvarCodigoMovimento.MaxLength = 0
				colvarCodigoMovimento.AutoIncrement = False
				colvarCodigoMovimento.IsNullable = True
				colvarCodigoMovimento.IsPrimaryKey = False
				colvarCodigoMovimento.IsForeignKey = False
				colvarCodigoMovimento.IsReadOnly = False
				schema.Columns.Add(colvarCodigoMovimento)

				Dim colvarRemuneracao As New TableSchema.TableColumn(schema)
				colvarRemuneracao.ColumnName = "Remuneracao"
				colvarRemuneracao.DataType = DbType.Double
				colvarRemuneracao.MaxLength = 0
				colvarRemuneracao.AutoIncrement = False
				colvarRemuneracao.IsNullable = True
				colvarRemuneracao.IsPrimaryKey = False
				colvarRemuneracao.IsForeignKey = False
				colvarRemuneracao.IsReadOnly = False
				schema.Columns.Add(colvarRemuneracao)

				Dim colvarEntidadePatronal As New TableSchema.TableColumn(schema)
				colvarEntidadePatronal.ColumnName = "EntidadePatronal"
				colvarEntidadePatronal.DataType = DbType.Double
				colvarEntidadePatronal.MaxLength = 0
				colvarEntidadePatronal.AutoIncrement = False
				colvarEntidadePatronal.IsNullable = True
				colvarEntidadePatronal.IsPrimaryKey = False
				colvarEntidadePatronal.IsForeignKey = False
				colvarEntidadePatronal.IsReadOnly = False
				schema.Columns.Add(colvarEntidadePatronal)

				Dim colvarDesconto As New TableSchema.TableColumn(schema)
				colvarDesconto.ColumnName = "Desconto"
				colvarDesconto.DataType = DbType.Double
				colvarDesconto.MaxLength = 0
				colvarDesconto.AutoIncrement = False
				colvarDesconto.IsNullable = True
				colvarDesconto.IsPrimaryKey = False
				colvarDesconto.IsForeignKey = False
				colvarDesconto.IsReadOnly = False
				schema.Columns.Add(colvarDesconto)

				' NumeroDias is declared Double, so fractional values such as 1.5 are kept rather
				' than truncated.
				Dim colvarNumeroDias As New TableSchema.TableColumn(schema)
				colvarNumeroDias.ColumnName = "NumeroDias"
				colvarNumeroDias.DataType = DbType.Double
				colvarNumeroDias.MaxLength = 0
				colvarNumeroDias.AutoIncrement = False
				colvarNumeroDias.IsNullable = True
				colvarNumeroDias.IsPrimaryKey = False
				colvarNumeroDias.IsForeignKey = False
				colvarNumeroDias.IsReadOnly = False
				schema.Columns.Add(colvarNumeroDias)

				Dim colvarCodigoRegisto As New TableSchema.TableColumn(schema)
				colvarCodigoRegisto.ColumnName = "CodigoRegisto"
				colvarCodigoRegisto.DataType = DbType.String
				colvarCodigoRegisto.MaxLength = 0
				colvarCodigoRegisto.AutoIncrement = False
				colvarCodigoRegisto.IsNullable = True
				colvarCodigoRegisto.IsPrimaryKey = False
				colvarCodigoRegisto.IsForeignKey = False
				colvarCodigoRegisto.IsReadOnly = False
				schema.Columns.Add(colvarCodigoRegisto)

				' Index 9, the key. It is auto-incremented and non-nullable, so the database
				' supplies its value on insert. It sits in the middle of the list, not at the end,
				' and the typed accessors depend on that position.
				Dim colvarPk_VencimentoDescontoCGA As New TableSchema.TableColumn(schema)
				colvarPk_VencimentoDescontoCGA.ColumnName = "PK_VencimentoDescontoCGA"
				colvarPk_VencimentoDescontoCGA.DataType = DbType.Int32
				colvarPk_VencimentoDescontoCGA.MaxLength = 0
				colvarPk_VencimentoDescontoCGA.AutoIncrement = True
				colvarPk_VencimentoDescontoCGA.IsNullable = False
				colvarPk_VencimentoDescontoCGA.IsPrimaryKey = True
				colvarPk_VencimentoDescontoCGA.IsForeignKey = False
				colvarPk_VencimentoDescontoCGA.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentoDescontoCGA)

				Dim colvarCategoriaProfissional As New TableSchema.TableColumn(schema)
				colvarCategoriaProfissional.ColumnName = "CategoriaProfissional"
				colvarCategoriaProfissional.DataType = DbType.String
				colvarCategoriaProfissional.MaxLength = 0
				colvarCategoriaProfissional.AutoIncrement = False
				colvarCategoriaProfissional.IsNullable = True
				colvarCategoriaProfissional.IsPrimaryKey = False
				colvarCategoriaProfissional.IsForeignKey = False
				colvarCategoriaProfissional.IsReadOnly = False
				schema.Columns.Add(colvarCategoriaProfissional)

				Dim colvarHorarioCompleto As New TableSchema.TableColumn(schema)
				colvarHorarioCompleto.ColumnName = "HorarioCompleto"
				colvarHorarioCompleto.DataType = DbType.String
				colvarHorarioCompleto.MaxLength = 0
				colvarHorarioCompleto.AutoIncrement = False
				colvarHorarioCompleto.IsNullable = True
				colvarHorarioCompleto.IsPrimaryKey = False
				colvarHorarioCompleto.IsForeignKey = False
				colvarHorarioCompleto.IsReadOnly = False
				schema.Columns.Add(colvarHorarioCompleto)

				Dim colvarHorarioParcial As New TableSchema.TableColumn(schema)
				colvarHorarioParcial.ColumnName = "HorarioParcial"
				colvarHorarioParcial.DataType = DbType.String
				colvarHorarioParcial.MaxLength = 0
				colvarHorarioParcial.AutoIncrement = False
				colvarHorarioParcial.IsNullable = True
				colvarHorarioParcial.IsPrimaryKey = False
				colvarHorarioParcial.IsForeignKey = False
				colvarHorarioParcial.IsReadOnly = False
				schema.Columns.Add(colvarHorarioParcial)

				Dim colvarNivelVencimento As New TableSchema.TableColumn(schema)
				colvarNivelVencimento.ColumnName = "NivelVencimento"
				colvarNivelVencimento.DataType = DbType.String
				colvarNivelVencimento.MaxLength = 0
				colvarNivelVencimento.AutoIncrement = False
				colvarNivelVencimento.IsNullable = True
				colvarNivelVencimento.IsPrimaryKey = False
				colvarNivelVencimento.IsForeignKey = False
				colvarNivelVencimento.IsReadOnly = False
				schema.Columns.Add(colvarNivelVencimento)

				' Index 14 and the only Boolean column. Its property reads null as False.
				Dim colvarInseriuRegistoManual As New TableSchema.TableColumn(schema)
				colvarInseriuRegistoManual.ColumnName = "InseriuRegistoManual"
				colvarInseriuRegistoManual.DataType = DbType.Boolean
				colvarInseriuRegistoManual.MaxLength = 0
				colvarInseriuRegistoManual.AutoIncrement = False
				colvarInseriuRegistoManual.IsNullable = True
				colvarInseriuRegistoManual.IsPrimaryKey = False
				colvarInseriuRegistoManual.IsForeignKey = False
				colvarInseriuRegistoManual.IsReadOnly = False
				schema.Columns.Add(colvarInseriuRegistoManual)

				' NumeroPrestacao is Int32, while TotalPrestacoes, added next, is Double. Their
				' properties follow those types.
				Dim colvarNumeroPrestacao As New TableSchema.TableColumn(schema)
				colvarNumeroPrestacao.ColumnName = "NumeroPrestacao"
				colvarNumeroPrestacao.DataType = DbType.Int32
				colvarNumeroPrestacao.MaxLength = 0
				colvarNumeroPrestacao.AutoIncrement = False
				colvarNumeroPrestacao.IsNullable = True
				colvarNumeroPrestacao.IsPrimaryKey = False
				colvarNumeroPrestacao.IsForeignKey = False
				colvarNumeroPrestacao.IsReadOnly = False
				schema.Columns.Add(colvarNumeroPrestacao)

				Dim colvarTotalPrestacoes As New TableSchema.TableColumn(schema)
				colvarTotalPrestacoes.ColumnName = "TotalPrestacoes"
				colvarTotalPrestacoes.DataType = DbType.Double
				colvarTotalPrestacoes.MaxLength = 0
				colvarTotalPrestacoes.AutoIncrement = False
				colvarTotalPrestacoes.IsNullable = True
				colvarTotalPrestacoes.IsPrimaryKey = False
				colvarTotalPrestacoes.IsForeignKey = False
				colvarTotalPrestacoes.IsReadOnly = False
				schema.Columns.Add(colvarTotalPrestacoes)

				' Publishes the finished definition to the base class. From here on, Schema
				' returns it without calling SetSQLProps again.
				BaseSchema = schema
				' Registers the definition with the provider under the table name, so provider
				' lookups by "VencimentosDescontosCGA" resolve to this column list.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosDescontosCGA", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table on each call. Reading Schema first guarantees that
		''' the metadata exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Integer view of the nullable FK_Vencimento column. A null reads as 0, so the value alone
		''' cannot tell a missing value from a stored zero; Fk_VencimentoHasValue can. Any
		''' assignment stores a non-null Integer. Because only this value form is an XML attribute,
		''' an XML round trip turns a null column into a stored 0.
		''' </summary>
		<XmlAttribute("Fk_Vencimento")> _
		Public Property Fk_Vencimento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Vencimento, value)
			End Set
		End Property

		''' <summary>
		''' Null-state companion, kept out of XML. Reading it reports whether the column is
		''' non-null. Setting False writes Nothing. Setting True writes 0 only when the column is
		''' null and leaves an existing value alone, so a stored 42 stays 42.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_VencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If Not value Then
					SetColumnValue(Columns.Fk_Vencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Vencimento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null DataEfeito reads back as a fixed placeholder date rather than DateTime.MinValue.
		''' Test DataEfeitoHasValue instead of comparing dates.
		''' </summary>
		<XmlAttribute("DataEfeito")> _
		Public Property DataEfeito() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEfeito)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataEfeito, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores the same placeholder date the getter already shows.
		''' The visible value does not change, but the column stops being null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataEfeitoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEfeito) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEfeito)
				If Not value Then
					SetColumnValue(Columns.DataEfeito, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataEfeito, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Index 2, with the same null-to-0 Integer mapping as Fk_Vencimento.
		''' </summary>
		<XmlAttribute("Fk_CodigoSituacaoCGA")> _
		Public Property Fk_CodigoSituacaoCGA() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CodigoSituacaoCGA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_CodigoSituacaoCGA, value)
			End Set
		End Property

		''' <summary>
		''' Trace from a null column: the getter returns False. Setting True stores 0, the getter
		''' turns True and Fk_CodigoSituacaoCGA reads 0. Setting False stores Nothing and the getter
		''' returns False again.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_CodigoSituacaoCGAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CodigoSituacaoCGA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CodigoSituacaoCGA)
				If Not value Then
					SetColumnValue(Columns.Fk_CodigoSituacaoCGA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_CodigoSituacaoCGA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns get no HasValue companion. The getter passes the stored value through, so
		''' a null column comes back as Nothing rather than an empty string.
		''' </summary>
		<XmlAttribute("CodigoMovimento")> _
		Public Property CodigoMovimento() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoMovimento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoMovimento, value)
			End Set
		End Property

		''' <summary>
		''' Double with null read as 0. A null row and a row holding 0.0 both return 0 here, and
		''' only RemuneracaoHasValue tells them apart.
		''' </summary>
		<XmlAttribute("Remuneracao")> _
		Public Property Remuneracao() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Remuneracao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Remuneracao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RemuneracaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Remuneracao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Remuneracao)
				If Not value Then
					SetColumnValue(Columns.Remuneracao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Remuneracao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 5. Assigning a number never clears the column; returning it to null goes through
		''' EntidadePatronalHasValue = False.
		''' </summary>
		<XmlAttribute("EntidadePatronal")> _
		Public Property EntidadePatronal() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.EntidadePatronal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.EntidadePatronal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property EntidadePatronalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.EntidadePatronal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.EntidadePatronal)
				If Not value Then
					SetColumnValue(Columns.EntidadePatronal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EntidadePatronal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 6. Assigning 0 stores a real zero, after which DescontoHasValue reports True even
		''' though the getter shows the same 0 it shows for null.
		''' </summary>
		<XmlAttribute("Desconto")> _
		Public Property Desconto() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Desconto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Desconto, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DescontoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Desconto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Desconto)
				If Not value Then
					SetColumnValue(Columns.Desconto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Desconto, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Summing NumeroDias over rows treats nulls as 0: the values 2.5, null and 1.0 give 3.5.
		''' </summary>
		<XmlAttribute("NumeroDias")> _
		Public Property NumeroDias() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.NumeroDias, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroDiasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDias)
				If Not value Then
					SetColumnValue(Columns.NumeroDias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroDias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Passed through unchanged in both directions. This accessor enforces no length, and the
		''' schema records none.
		''' </summary>
		<XmlAttribute("CodigoRegisto")> _
		Public Property CodigoRegisto() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoRegisto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoRegisto, value)
			End Set
		End Property

		''' <summary>
		''' The key is read as a plain Integer with no Nullable step and has no HasValue companion,
		''' which matches its non-nullable, auto-incremented column.
		''' </summary>
		<XmlAttribute("Pk_VencimentoDescontoCGA")> _
		Public Property Pk_VencimentoDescontoCGA() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentoDescontoCGA)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentoDescontoCGA, value)
			End Set
		End Property

		''' <summary>
		''' CategoriaProfissional, HorarioCompleto, HorarioParcial and NivelVencimento (indices 10
		''' to 13) are plain string pass-throughs, like CodigoMovimento.
		''' </summary>
		<XmlAttribute("CategoriaProfissional")> _
		Public Property CategoriaProfissional() As String
			Get
				Return GetColumnValue(Of String)(Columns.CategoriaProfissional)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CategoriaProfissional, value)
			End Set
		End Property

		<XmlAttribute("HorarioCompleto")> _
		Public Property HorarioCompleto() As String
			Get
				Return GetColumnValue(Of String)(Columns.HorarioCompleto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HorarioCompleto, value)
			End Set
		End Property

		<XmlAttribute("HorarioParcial")> _
		Public Property HorarioParcial() As String
			Get
				Return GetColumnValue(Of String)(Columns.HorarioParcial)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HorarioParcial, value)
			End Set
		End Property

		<XmlAttribute("NivelVencimento")> _
		Public Property NivelVencimento() As String
			Get
				Return GetColumnValue(Of String)(Columns.NivelVencimento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NivelVencimento, value)
			End Set
		End Property

		''' <summary>
		''' A null flag reads as False, identical to a stored False. InseriuRegistoManualHasValue
		''' separates the two.
		''' </summary>
		<XmlAttribute("InseriuRegistoManual")> _
		Public Property InseriuRegistoManual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.InseriuRegistoManual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.InseriuRegistoManual, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null flag stores False, not True, because it only makes the column
		''' non-null. To switch the flag on, assign InseriuRegistoManual = True.
		''' </summary>
		<XmlIgnore()> _
		Public Property InseriuRegistoManualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.InseriuRegistoManual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.InseriuRegistoManual)
				If Not value Then
					SetColumnValue(Columns.InseriuRegistoManual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.InseriuRegistoManual, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Int32 column at index 15, read as Integer with null as 0.
		''' </summary>
		<XmlAttribute("NumeroPrestacao")> _
		Public Property NumeroPrestacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroPrestacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroPrestacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroPrestacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroPrestacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroPrestacao)
				If Not value Then
					SetColumnValue(Columns.NumeroPrestacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroPrestacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Last column, index 16, stored as Double, so a count of 12 reads back as 12.0. Null reads
		''' as 0.
		''' </summary>
		<XmlAttribute("TotalPrestacoes")> _
		Public Property TotalPrestacoes() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalPrestacoes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TotalPrestacoes, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TotalPrestacoesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TotalPrestacoes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalPrestacoes)
				If Not value Then
					SetColumnValue(Columns.TotalPrestacoes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalPrestacoes, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed accessors return schema metadata by position, not by name. Each index must equal
		''' the Add order in GetTableSchema; this one is 0 because FK_Vencimento is added first.
		''' </summary>
		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataEfeitoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CodigoSituacaoCGAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoMovimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property RemuneracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property EntidadePatronalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property DescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroDiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoRegistoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 is the key column, the tenth Add in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_VencimentoDescontoCGAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property CategoriaProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property HorarioCompletoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property HorarioParcialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property NivelVencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property InseriuRegistoManualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroPrestacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property TotalPrestacoesColumn() As TableSchema.TableColumn
			Get
				' Index 16 is the final entry of the 17-column list.
				Return Schema.Columns(16)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names held as shared strings, used by every property accessor and usable
		''' with the name/value constructor. They keep the table spelling, so
		''' Columns.Pk_VencimentoDescontoCGA holds "PK_VencimentoDescontoCGA".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member, and this field
			''' meets that rule.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared DataEfeito As String = "DataEfeito"
			Public Shared Fk_CodigoSituacaoCGA As String = "FK_CodigoSituacaoCGA"
			Public Shared CodigoMovimento As String = "CodigoMovimento"
			Public Shared Remuneracao As String = "Remuneracao"
			Public Shared EntidadePatronal As String = "EntidadePatronal"
			Public Shared Desconto As String = "Desconto"
			Public Shared NumeroDias As String = "NumeroDias"
			Public Shared CodigoRegisto As String = "CodigoRegisto"
			Public Shared Pk_VencimentoDescontoCGA As String = "PK_VencimentoDescontoCGA"
			Public Shared CategoriaProfissional As String = "CategoriaProfissional"
			Public Shared HorarioCompleto As String = "HorarioCompleto"
			Public Shared HorarioParcial As String = "HorarioParcial"
			Public Shared NivelVencimento As String = "NivelVencimento"
			Public Shared InseriuRegistoManual As String = "InseriuRegistoManual"
			Public Shared NumeroPrestacao As String = "NumeroPrestacao"
			Public Shared TotalPrestacoes As String = "TotalPrestacoes"
		End Structure
#End Region
	End Class
End Namespace
