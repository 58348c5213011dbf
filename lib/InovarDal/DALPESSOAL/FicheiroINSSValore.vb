Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the FicheiroINSSValores table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FicheiroINSSValore
		Inherits ActiveRecord(Of FicheiroINSSValore)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps one row of the FicheiroINSSValores table, on the "SubSonicProviderPessoal" data
		''' provider, onto a SubSonic ActiveRecord object with one typed property per column. Every
		''' constructor calls SetSQLProps first, so the shared table schema exists before defaults
		''' are applied or a row is loaded. The schema is built once by GetTableSchema and kept in
		''' the shared BaseSchema. After that, the Schema property, CreateQuery and the typed column
		''' accessors all read it, and the accessors pick columns by their position in it. The row
		''' properties read and write values through GetColumnValue and SetColumnValue, using the
		''' column-name strings held in the Columns structure. Each nullable numeric, date or
		''' boolean column appears as a plain value, which falls back to a default when the column
		''' is null, plus a HasValue flag that can test or clear that null. This parameterless
		''' constructor applies the class defaults through SetDefaults and then marks the object as
		''' a new record.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Differs from the parameterless constructor because SetDefaults is never called here.
		''' With useDatabaseDefaults True, ForceDefaults fills the columns instead. With False, the
		''' columns keep whatever the base class starts them with.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			' Runs in both branches, so the object counts as a new record whether or not any
			' defaults were applied.
			MarkNew()
		End Sub

		''' <summary>
		''' Indirection used by the constructors that apply class defaults. The constructor taking
		''' useDatabaseDefaults skips it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are applied before LoadByKey, so the loaded row's values replace them. This
		''' constructor does not call MarkNew, unlike the two constructors above. The key is matched
		''' against the primary key column PK_FicheiroINSSValor.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. columnName should be the database spelling held in the
		''' Columns structure, such as Columns.Fk_Pessoal, which is "FK_Pessoal". Defaults are set
		''' first and then overwritten by the loaded values.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared and cheap to call repeatedly, because GetTableSchema does nothing once
		''' IsSchemaInitialized is true. That is why every constructor can call it without
		''' rebuilding the schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily built table schema that the query helpers and the typed column accessors share.
		''' Reading it before any instance exists still works, because a missing BaseSchema triggers
		''' the build.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' This check lets static callers such as CreateQuery or NumeroDiasColumn run
				' before any constructor has executed.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Builds the column list in a fixed order: 20 columns, indices 0 to 19. Each column is
		''' nullable except PK_FicheiroINSSValor at index 13, which is the only primary key and the
		''' only auto-increment column. The order of the Add calls defines the indices used by the
		''' Typed Columns region below.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' Guards against building and registering the schema a second time when several
			' constructors or static accessors run.
			If Not IsSchemaInitialized Then
				' The table name and provider name here must match the AddSchema call at the end
				' of this method, or the provider would register the schema under a different
				' table or connection.
				Dim schema As New TableSchema.Table("FicheiroINSSValores", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				' Sets the owning schema name, which SubSonic can use when it builds qualified
				' table names in SQL.
				schema.SchemaName = "dbo"

				' Index 0 in Schema.Columns, read by Fk_FicheiroINSSColumn.
				Dim colvarFk_FicheiroINSS As New TableSchema.TableColumn(schema)
				colvarFk_FicheiroINSS.ColumnName = "FK_FicheiroINSS"
				colvarFk_FicheiroINSS.DataType = DbType.Int32
				' MaxLength is 0 for every column in this method, the string columns included, so
				' this schema imposes no length limit.
				colvarFk_FicheiroINSS.MaxLength = 0
				colvarFk_FicheiroINSS.AutoIncrement = False
				colvarFk_FicheiroINSS.IsNullable = True
				colvarFk_FicheiroINSS.IsPrimaryKey = False
				' None of the FK_ columns are flagged IsForeignKey in this schema, so the schema
				' carries no table relations for them.
				colvarFk_FicheiroINSS.IsForeignKey = False
				colvarFk_FicheiroINSS.IsReadOnly = False
				schema.Columns.Add(colvarFk_FicheiroINSS)

				' Index 1. The day count is stored as Double, so fractional values such as 15.5
				' can be held.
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

				' Indices 2 to 4 hold Double monetary values: ValorRemuneracao, ValorComisaoBonus
				' and ValorSubFerias.
				Dim colvarValorRemuneracao As New TableSchema.TableColumn(schema)
				colvarValorRemuneracao.ColumnName = "ValorRemuneracao"
				colvarValorRemuneracao.DataType = DbType.Double
				colvarValorRemuneracao.MaxLength = 0
				colvarValorRemuneracao.AutoIncrement = False
				colvarValorRemuneracao.IsNullable = True
				colvarValorRemuneracao.IsPrimaryKey = False
				colvarValorRemuneracao.IsForeignKey = False
				colvarValorRemuneracao.IsReadOnly = False
				schema.Columns.Add(colvarValorRemuneracao)

				Dim colvarValorComisaoBonus As New TableSchema.TableColumn(schema)
				colvarValorComisaoBonus.ColumnName = "ValorComisaoBonus"
				colvarValorComisaoBonus.DataType = DbType.Double
				colvarValorComisaoBonus.MaxLength = 0
				colvarValorComisaoBonus.AutoIncrement = False
				colvarValorComisaoBonus.IsNullable = True
				colvarValorComisaoBonus.IsPrimaryKey = False
				colvarValorComisaoBonus.IsForeignKey = False
				colvarValorComisaoBonus.IsReadOnly = False
				schema.Columns.Add(colvarValorComisaoBonus)

				Dim colvarValorSubFerias As New TableSchema.TableColumn(schema)
				colvarValorSubFerias.ColumnName = "ValorSubFerias"
				colvarValorSubFerias.DataType = DbType.Double
				colvarValorSubFerias.MaxLength = 0
				colvarValorSubFerias.AutoIncrement = False
				colvarValorSubFerias.IsNullable = True
				colvarValorSubFerias.IsPrimaryKey = False
				colvarValorSubFerias.IsForeignKey = False
				colvarValorSubFerias.IsReadOnly = False
				schema.Columns.Add(colvarValorSubFerias)

				' Index 5. An Int32 code whose meanings are not defined in this file.
				Dim colvarTipoEvento As New TableSchema.TableColumn(schema)
				colvarTipoEvento.ColumnName = "TipoEvento"
				colvarTipoEvento.DataType = DbType.Int32
				colvarTipoEvento.MaxLength = 0
				colvarTipoEvento.AutoIncrement = False
				colvarTipoEvento.IsNullable = True
				colvarTipoEvento.IsPrimaryKey = False
				colvarTipoEvento.IsForeignKey = False
				colvarTipoEvento.IsReadOnly = False
				schema.Columns.Add(colvarTipoEvento)

				' Index 6. Observacoes and Categoria, at index 7, are the first string columns.
				' Their properties have no HasValue pair.
				Dim colvarObservacoes As New TableSchema.TableColumn(schema)
				colvarObservacoes.ColumnName = "Observacoes"
				colvarObservacoes.DataType = DbType.String
				colvarObservacoes.MaxLength = 0
				colvarObservacoes.AutoIncrement = False
				colvarObservacoes.IsNullable = True
				colvarObservacoes.IsPrimaryKey = False
				colvarObservacoes.IsForeignKey = False
				colvarObservacoes.IsReadOnly = False
				schema.Columns.Add(colvarObservacoes)

				Dim colvarCategoria As New TableSchema.TableColumn(schema)
				colvarCategoria.ColumnName = "Categoria"
				colvarCategoria.DataType = DbType.String
				colvarCategoria.MaxLength = 0
				colvarCategoria.AutoIncrement = False
				colvarCategoria.IsNullable = True
				colvarCategoria.IsPrimaryKey = False
				colvarCategoria.IsForeignKey = False
				colvarCategoria.IsReadOnly = False
				schema.Columns.Add(colvarCategoria)

				' Indices 8 and 9 hold the two rates, and indices 10 and 11 the matching deduction
				' amounts. All four are Double.
				Dim colvarTaxaFuncionario As New TableSchema.TableColumn(schema)
				colvarTaxaFuncionario.ColumnName = "TaxaFuncionario"
				colvarTaxaFuncionario.DataType = DbType.Double
				colvarTaxaFuncionario.MaxLength = 0
				colvarTaxaFuncionario.AutoIncrement = False
				colvarTaxaFuncionario.IsNullable = True
				colvarTaxaFuncionario.IsPrimaryKey = False
				colvarTaxaFuncionario.IsForeignKey = False
				colvarTaxaFuncionario.IsReadOnly = False
				schema.Columns.Add(colvarTaxaFuncionario)

				Dim colvarTaxaEntidade As New TableSchema.TableColumn(schema)
				colvarTaxaEntidade.ColumnName = "TaxaEntidade"
				colvarTaxaEntidade.DataType = DbType.Double
				colvarTaxaEntidade.MaxLength = 0
				colvarTaxaEntidade.AutoIncrement = False
				colvarTaxaEntidade.IsNullable = True
				colvarTaxaEntidade.IsPrimaryKey = False
				colvarTaxaEntidade.IsForeignKey = False
				colvarTaxaEntidade.IsReadOnly = False
				schema.Columns.Add(colvarTaxaEntidade)

				Dim colvarValorDescontoFuncionario As New TableSchema.TableColumn(schema)
				colvarValorDescontoFuncionario.ColumnName = "ValorDescontoFuncionario"
				colvarValorDescontoFuncionario.DataType = DbType.Double
				colvarValorDescontoFuncionario.MaxLength = 0
				colvarValorDescontoFuncionario.AutoIncrement = False
				colvarValorDescontoFuncionario.IsNullable = True
				colvarValorDescontoFuncionario.IsPrimaryKey = False
				colvarValorDescontoFuncionario.IsForeignKey = False
				colvarValorDescontoFuncionario.IsReadOnly = False
				schema.Columns.Add(colvarValorDescontoFuncionario)

				Dim colvarValorDescontoEntidade As New TableSchema.TableColumn(schema)
				colvarValorDescontoEntidade.ColumnName = "ValorDescontoEntidade"
				colvarValorDescontoEntidade.DataType = DbType.Double
				colvarValorDescontoEntidade.MaxLength = 0
				colvarValorDescontoEntidade.AutoIncrement = False
				colvarValorDescontoEntidade.IsNullable = True
				colvarValorDescontoEntidade.IsPrimaryKey = False
				colvarValorDescontoEntidade.IsForeignKey = False
				colvarValorDescontoEntidade.IsReadOnly = False
				schema.Columns.Add(colvarValorDescontoEntidade)

				' Index 12. The only DateTime column. Its property falls back to 1900-01-01 when
				' the value is null.
				Dim colvarDataEvento As New TableSchema.TableColumn(schema)
				colvarDataEvento.ColumnName = "DataEvento"
				colvarDataEvento.DataType = DbType.DateTime
				colvarDataEvento.MaxLength = 0
				colvarDataEvento.AutoIncrement = False
				colvarDataEvento.IsNullable = True
				colvarDataEvento.IsPrimaryKey = False
				colvarDataEvento.IsForeignKey = False
				colvarDataEvento.IsReadOnly = False
				schema.Columns.Add(colvarDataEvento)

				' Index 13, the primary key. AutoIncrement is True and IsNullable is False, so the
				' database generates the value.
				Dim colvarPk_FicheiroINSSValor As New TableSchema.TableColumn(schema)
				colvarPk_FicheiroINSSValor.ColumnName = "PK_FicheiroINSSValor"
				colvarPk_FicheiroINSSValor.DataType = DbType.Int32
				colvarPk_FicheiroINSSValor.MaxLength = 0
				colvarPk_FicheiroINSSValor.AutoIncrement = True
				colvarPk_FicheiroINSSValor.IsNullable = False
				colvarPk_FicheiroINSSValor.IsPrimaryKey = True
				colvarPk_FicheiroINSSValor.IsForeignKey = False
				colvarPk_FicheiroINSSValor.IsReadOnly = False
				schema.Columns.Add(colvarPk_FicheiroINSSValor)

				' Index 14, followed by the string columns NomeBeneficiario (15) and NumeroINSS
				' (16).
				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				colvarFk_Pessoal.IsForeignKey = False
				colvarFk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal)

				Dim colvarNomeBeneficiario As New TableSchema.TableColumn(schema)
				colvarNomeBeneficiario.ColumnName = "NomeBeneficiario"
				colvarNomeBeneficiario.DataType = DbType.String
				colvarNomeBeneficiario.MaxLength = 0
				colvarNomeBeneficiario.AutoIncrement = False
				colvarNomeBeneficiario.IsNullable = True
				colvarNomeBeneficiario.IsPrimaryKey = False
				colvarNomeBeneficiario.IsForeignKey = False
				colvarNomeBeneficiario.IsReadOnly = False
				schema.Columns.Add(colvarNomeBeneficiario)

				Dim colvarNumeroINSS As New TableSchema.TableColumn(schema)
				colvarNumeroINSS.ColumnName = "NumeroINSS"
				colvarNumeroINSS.DataType = DbType.String
				colvarNumeroINSS.MaxLength = 0
				colvarNumeroINSS.AutoIncrement = False
				colvarNumeroINSS.IsNullable = True
				colvarNumeroINSS.IsPrimaryKey = False
				colvarNumeroINSS.IsForeignKey = False
				colvarNumeroINSS.IsReadOnly = False
				schema.Columns.Add(colvarNumeroINSS)

				' Index 17. An Int32 column, unlike NumeroINSS, which is stored as a string.
				Dim colvarNumeroProcesso As New TableSchema.TableColumn(schema)
				colvarNumeroProcesso.ColumnName = "NumeroProcesso"
				colvarNumeroProcesso.DataType = DbType.Int32
				colvarNumeroProcesso.MaxLength = 0
				colvarNumeroProcesso.AutoIncrement = False
				colvarNumeroProcesso.IsNullable = True
				colvarNumeroProcesso.IsPrimaryKey = False
				colvarNumeroProcesso.IsForeignKey = False
				colvarNumeroProcesso.IsReadOnly = False
				schema.Columns.Add(colvarNumeroProcesso)

				' Index 18.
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

				' Index 19, the last column and the only Boolean column.
				Dim colvarRegistoManual As New TableSchema.TableColumn(schema)
				colvarRegistoManual.ColumnName = "RegistoManual"
				colvarRegistoManual.DataType = DbType.Boolean
				colvarRegistoManual.MaxLength = 0
				colvarRegistoManual.AutoIncrement = False
				colvarRegistoManual.IsNullable = True
				colvarRegistoManual.IsPrimaryKey = False
				colvarRegistoManual.IsForeignKey = False
				colvarRegistoManual.IsReadOnly = False
				schema.Columns.Add(colvarRegistoManual)

				' Publishing the schema in BaseSchema is what makes the Schema property return it
				' without calling SetSQLProps again.
				BaseSchema = schema
				' Registers the schema with the same provider named when the table was created, so
				' that provider's queries can look up this table's columns.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("FicheiroINSSValores", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a SubSonic Query against this table. Reading Schema builds the schema first if
		''' needed, so this can be called before any instance exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Nullable Int32 column exposed as a plain Integer. A null column reads as 0, so 0 cannot
		''' be told apart from "not set" without Fk_FicheiroINSSHasValue.
		''' </summary>
		<XmlAttribute("Fk_FicheiroINSS")> _
		Public Property Fk_FicheiroINSS() As Integer
			Get
				' Read as Nullable(Of Integer) so that a database null becomes Nothing instead of
				' failing conversion to Integer.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroINSS)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Always stores a non-null value. Assigning 0 stores 0; it does not clear the
				' column. Clearing is done through Fk_FicheiroINSSHasValue.
				SetColumnValue(Columns.Fk_FicheiroINSS, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML serialization, which writes only the value
		''' attribute.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FicheiroINSSHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroINSS) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setter rules: False sets the column to null. True sets it to 0 only when it is
				' currently null, and otherwise leaves the stored value alone. For example, 7 with
				' True stays 7, False makes it null, and a later True makes it 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroINSS)
				If Not value Then
					SetColumnValue(Columns.Fk_FicheiroINSS, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FicheiroINSS, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 pattern as Fk_FicheiroINSS, for a Double column.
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
				' False clears the day count to null; True on a null value writes 0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDias)
				If Not value Then
					SetColumnValue(Columns.NumeroDias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroDias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. A record with no remuneration and one with a stored 0 look the same
		''' here.
		''' </summary>
		<XmlAttribute("ValorRemuneracao")> _
		Public Property ValorRemuneracao() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorRemuneracao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorRemuneracao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorRemuneracaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorRemuneracao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same clear and restore rules as the other HasValue setters. An existing non-null
				' amount is kept when True is assigned.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorRemuneracao)
				If Not value Then
					SetColumnValue(Columns.ValorRemuneracao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorRemuneracao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double amount with the same null-to-0 getter. The property name matches the column name
		''' spelled "ValorComisaoBonus".
		''' </summary>
		<XmlAttribute("ValorComisaoBonus")> _
		Public Property ValorComisaoBonus() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorComisaoBonus)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorComisaoBonus, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorComisaoBonusHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorComisaoBonus) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null; True writes 0 only when the value is currently null.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorComisaoBonus)
				If Not value Then
					SetColumnValue(Columns.ValorComisaoBonus, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorComisaoBonus, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 pattern for the ValorSubFerias amount.
		''' </summary>
		<XmlAttribute("ValorSubFerias")> _
		Public Property ValorSubFerias() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorSubFerias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorSubFerias, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorSubFeriasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorSubFerias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Restores 0 only from null, so an existing amount survives HasValue = True.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorSubFerias)
				If Not value Then
					SetColumnValue(Columns.ValorSubFerias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorSubFerias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer code. Null reads as 0, so a real code of 0 would be indistinguishable from an
		''' unset one without TipoEventoHasValue.
		''' </summary>
		<XmlAttribute("TipoEvento")> _
		Public Property TipoEvento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEvento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TipoEvento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TipoEventoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEvento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rules: False clears to null; True fills 0 only when the value is null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEvento)
				If Not value Then
					SetColumnValue(Columns.TipoEvento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoEvento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String column with no HasValue pair and no default substitution. The getter hands back
		''' whatever GetColumnValue(Of String) returns for the stored value.
		''' </summary>
		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property

		''' <summary>
		''' Same pass-through handling as Observacoes.
		''' </summary>
		<XmlAttribute("Categoria")> _
		Public Property Categoria() As String
			Get
				Return GetColumnValue(Of String)(Columns.Categoria)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Categoria, value)
			End Set
		End Property

		''' <summary>
		''' Rate stored as Double. Null reads as 0, which a caller multiplying by this rate would
		''' treat as a zero rate.
		''' </summary>
		<XmlAttribute("TaxaFuncionario")> _
		Public Property TaxaFuncionario() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaFuncionario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaFuncionario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaFuncionarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaFuncionario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the rate to null; True writes 0 only when it is null.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaFuncionario)
				If Not value Then
					SetColumnValue(Columns.TaxaFuncionario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaFuncionario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 pattern as TaxaFuncionario.
		''' </summary>
		<XmlAttribute("TaxaEntidade")> _
		Public Property TaxaEntidade() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEntidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaEntidade, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaEntidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEntidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' An existing rate is left untouched when True is assigned.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEntidade)
				If Not value Then
					SetColumnValue(Columns.TaxaEntidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaEntidade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Deduction amount as Double. Null reads as 0.
		''' </summary>
		<XmlAttribute("ValorDescontoFuncionario")> _
		Public Property ValorDescontoFuncionario() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoFuncionario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorDescontoFuncionario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorDescontoFuncionarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoFuncionario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same clear and restore rules as the other Double columns.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoFuncionario)
				If Not value Then
					SetColumnValue(Columns.ValorDescontoFuncionario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDescontoFuncionario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 getter for the second deduction amount.
		''' </summary>
		<XmlAttribute("ValorDescontoEntidade")> _
		Public Property ValorDescontoEntidade() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoEntidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorDescontoEntidade, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorDescontoEntidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoEntidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null; True writes 0 only from null.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoEntidade)
				If Not value Then
					SetColumnValue(Columns.ValorDescontoEntidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDescontoEntidade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null date reads as 1 January 1900 rather than DateTime.MinValue. Callers should test
		''' DataEventoHasValue before relying on the date.
		''' </summary>
		<XmlAttribute("DataEvento")> _
		Public Property DataEvento() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEvento)
				If columnValue Is Nothing Then
					' The same 1900-01-01 value is written by DataEventoHasValue = True, so the
					' getter and that setter agree on the placeholder date.
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataEvento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataEventoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEvento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the date to null. True on a null date stores 1900-01-01, and an
				' existing date is kept.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEvento)
				If Not value Then
					SetColumnValue(Columns.DataEvento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataEvento, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Primary key read as non-nullable Integer with no HasValue pair. Its schema column is
		''' auto-increment, so the database supplies the value.
		''' </summary>
		<XmlAttribute("Pk_FicheiroINSSValor")> _
		Public Property Pk_FicheiroINSSValor() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FicheiroINSSValor)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FicheiroINSSValor, value)
			End Set
		End Property

		''' <summary>
		''' Null-to-0 pattern. A 0 here can also mean the column is null.
		''' </summary>
		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Pessoal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears to null; True fills 0 only when the value is null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Pass-through string like Observacoes, with no default applied.
		''' </summary>
		<XmlAttribute("NomeBeneficiario")> _
		Public Property NomeBeneficiario() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeBeneficiario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeBeneficiario, value)
			End Set
		End Property

		''' <summary>
		''' Kept as a string, while NumeroProcesso below is an Int32.
		''' </summary>
		<XmlAttribute("NumeroINSS")> _
		Public Property NumeroINSS() As String
			Get
				Return GetColumnValue(Of String)(Columns.NumeroINSS)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumeroINSS, value)
			End Set
		End Property

		''' <summary>
		''' Integer column. Null reads as 0.
		''' </summary>
		<XmlAttribute("NumeroProcesso")> _
		Public Property NumeroProcesso() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroProcesso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroProcesso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroProcessoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroProcesso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rules as the other integer HasValue setters.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroProcesso)
				If Not value Then
					SetColumnValue(Columns.NumeroProcesso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroProcesso, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer column with the null-to-0 getter.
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

		<XmlIgnore()> _
		Public Property Fk_VencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null; True writes 0 only from null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If Not value Then
					SetColumnValue(Columns.Fk_Vencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Vencimento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean column. Null reads as False, so an unset value and an explicit False look the
		''' same without RegistoManualHasValue.
		''' </summary>
		<XmlAttribute("RegistoManual")> _
		Public Property RegistoManual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RegistoManual, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RegistoManualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears to null. True stores False, not True, when the value is null,
				' matching what the getter reports for null.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If Not value Then
					SetColumnValue(Columns.RegistoManual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RegistoManual, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor returns a schema column by position, not by name. These indices, 0
		''' here through 19 below, are valid only while the Add order in GetTableSchema stays the
		''' same.
		''' </summary>
		Public Shared ReadOnly Property Fk_FicheiroINSSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 matches NumeroDias, the second column added.
		''' </summary>
		Public Shared ReadOnly Property NumeroDiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ValorRemuneracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ValorComisaoBonusColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ValorSubFeriasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 matches TipoEvento.
		''' </summary>
		Public Shared ReadOnly Property TipoEventoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 matches Observacoes, the first string column added.
		''' </summary>
		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property CategoriaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaFuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaEntidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property ValorDescontoFuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property ValorDescontoEntidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Index 12 matches DataEvento.
		''' </summary>
		Public Shared ReadOnly Property DataEventoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Index 13 is the primary key column PK_FicheiroINSSValor.
		''' </summary>
		Public Shared ReadOnly Property Pk_FicheiroINSSValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property NomeBeneficiarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroINSSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		''' <summary>
		''' Index 17 matches NumeroProcesso.
		''' </summary>
		Public Shared ReadOnly Property NumeroProcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		''' <summary>
		''' Index 19 is the last column added, RegistoManual. A higher index would be out of range
		''' for this 20-column schema.
		''' </summary>
		Public Shared ReadOnly Property RegistoManualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used as keys by GetColumnValue, SetColumnValue and
		''' LoadByParam. Each value must match a ColumnName set in GetTableSchema exactly, including
		''' the "FK_" and "PK_" spellings that differ in case from the field names.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' The field is named Fk_FicheiroINSS, but its value uses the database spelling
			''' "FK_FicheiroINSS".
			''' </summary>
			Public Shared Fk_FicheiroINSS As String = "FK_FicheiroINSS"
			Public Shared NumeroDias As String = "NumeroDias"
			Public Shared ValorRemuneracao As String = "ValorRemuneracao"
			Public Shared ValorComisaoBonus As String = "ValorComisaoBonus"
			Public Shared ValorSubFerias As String = "ValorSubFerias"
			Public Shared TipoEvento As String = "TipoEvento"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared Categoria As String = "Categoria"
			Public Shared TaxaFuncionario As String = "TaxaFuncionario"
			Public Shared TaxaEntidade As String = "TaxaEntidade"
			Public Shared ValorDescontoFuncionario As String = "ValorDescontoFuncionario"
			Public Shared ValorDescontoEntidade As String = "ValorDescontoEntidade"
			Public Shared DataEvento As String = "DataEvento"
			''' <summary>
			''' The value must match the primary key's ColumnName so that the Pk_FicheiroINSSValor
			''' property reaches the key column.
			''' </summary>
			Public Shared Pk_FicheiroINSSValor As String = "PK_FicheiroINSSValor"
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared NomeBeneficiario As String = "NomeBeneficiario"
			Public Shared NumeroINSS As String = "NumeroINSS"
			Public Shared NumeroProcesso As String = "NumeroProcesso"
			''' <summary>
			''' Same uppercase "FK_" spelling rule as the other key columns.
			''' </summary>
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared RegistoManual As String = "RegistoManual"
		End Structure
#End Region
	End Class
End Namespace
