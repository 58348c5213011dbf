Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosDescontosSegSocial table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosDescontosSegSocial
		Inherits ActiveRecord(Of VencimentosDescontosSegSocial)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Constructs a new record. The schema is built or reused first, then defaults are set, and
		''' the record is then marked new so it is not treated as a loaded row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False skips every default, so all columns start unset. Passing True applies
		''' database defaults through ForceDefaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Applies defaults for the parameterless, key and column/value constructors. The Boolean
		''' constructor bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_VencimentoDescontoSegSocial equals keyID, after the schema is
		''' ensured.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. Use a Columns field such as Columns.AnoMesReferencia so the
		''' name matches the schema exactly.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Entry point for schema setup. Repeated calls do nothing after the first, because
		''' GetTableSchema checks IsSchemaInitialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds the schema, so static helpers can be used before any record exists.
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
		''' Adds ten columns in a fixed order, indices 0 through 9, with the primary key last at
		''' index 9. The typed column accessors depend on these positions, so any reordering here
		''' must be mirrored there.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name here and the key passed to AddSchema at the end of this block are
				' the same string; a rename must change both.
				Dim schema As New TableSchema.Table("VencimentosDescontosSegSocial", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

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

				' The year/month reference is stored as a string, not a date, so any ordering or
				' filtering on it compares text.
				Dim colvarAnoMesReferencia As New TableSchema.TableColumn(schema)
				colvarAnoMesReferencia.ColumnName = "AnoMesReferencia"
				colvarAnoMesReferencia.DataType = DbType.String
				colvarAnoMesReferencia.MaxLength = 0
				colvarAnoMesReferencia.AutoIncrement = False
				colvarAnoMesReferencia.IsNullable = True
				colvarAnoMesReferencia.IsPrimaryKey = False
				colvarAnoMesReferencia.IsForeignKey = False
				colvarAnoMesReferencia.IsReadOnly = False
				schema.Columns.Add(colvarAnoMesReferencia)

				Dim colvarValorAbono As New TableSchema.TableColumn(schema)
				colvarValorAbono.ColumnName = "ValorAbono"
				colvarValorAbono.DataType = DbType.Double
				colvarValorAbono.MaxLength = 0
				colvarValorAbono.AutoIncrement = False
				colvarValorAbono.IsNullable = True
				colvarValorAbono.IsPrimaryKey = False
				colvarValorAbono.IsForeignKey = False
				colvarValorAbono.IsReadOnly = False
				schema.Columns.Add(colvarValorAbono)

				Dim colvarTipoRemuneracao As New TableSchema.TableColumn(schema)
				colvarTipoRemuneracao.ColumnName = "TipoRemuneracao"
				colvarTipoRemuneracao.DataType = DbType.Double
				colvarTipoRemuneracao.MaxLength = 0
				colvarTipoRemuneracao.AutoIncrement = False
				colvarTipoRemuneracao.IsNullable = True
				colvarTipoRemuneracao.IsPrimaryKey = False
				colvarTipoRemuneracao.IsForeignKey = False
				colvarTipoRemuneracao.IsReadOnly = False
				schema.Columns.Add(colvarTipoRemuneracao)

				' SinalDias is declared Double while SinalRemun at index 7 is a String, so the two
				' sign columns go through different property types and NULL handling.
				Dim colvarSinalDias As New TableSchema.TableColumn(schema)
				colvarSinalDias.ColumnName = "SinalDias"
				colvarSinalDias.DataType = DbType.Double
				colvarSinalDias.MaxLength = 0
				colvarSinalDias.AutoIncrement = False
				colvarSinalDias.IsNullable = True
				colvarSinalDias.IsPrimaryKey = False
				colvarSinalDias.IsForeignKey = False
				colvarSinalDias.IsReadOnly = False
				schema.Columns.Add(colvarSinalDias)

				Dim colvarValorDesconto As New TableSchema.TableColumn(schema)
				colvarValorDesconto.ColumnName = "ValorDesconto"
				colvarValorDesconto.DataType = DbType.Double
				colvarValorDesconto.MaxLength = 0
				colvarValorDesconto.AutoIncrement = False
				colvarValorDesconto.IsNullable = True
				colvarValorDesconto.IsPrimaryKey = False
				colvarValorDesconto.IsForeignKey = False
				colvarValorDesconto.IsReadOnly = False
				schema.Columns.Add(colvarValorDesconto)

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

				Dim colvarSinalRemun As New TableSchema.TableColumn(schema)
				colvarSinalRemun.ColumnName = "SinalRemun"
				colvarSinalRemun.DataType = DbType.String
				colvarSinalRemun.MaxLength = 0
				colvarSinalRemun.AutoIncrement = False
				colvarSinalRemun.IsNullable = True
				colvarSinalRemun.IsPrimaryKey = False
				colvarSinalRemun.IsForeignKey = False
				colvarSinalRemun.IsReadOnly = False
				schema.Columns.Add(colvarSinalRemun)

				' Stored as a Double with no scaling or rounding applied anywhere in this class.
				Dim colvarTaxaAplicada As New TableSchema.TableColumn(schema)
				colvarTaxaAplicada.ColumnName = "TaxaAplicada"
				colvarTaxaAplicada.DataType = DbType.Double
				colvarTaxaAplicada.MaxLength = 0
				colvarTaxaAplicada.AutoIncrement = False
				colvarTaxaAplicada.IsNullable = True
				colvarTaxaAplicada.IsPrimaryKey = False
				colvarTaxaAplicada.IsForeignKey = False
				colvarTaxaAplicada.IsReadOnly = False
				schema.Columns.Add(colvarTaxaAplicada)

				Dim colvarPk_VencimentoDescontoSegSocial As New TableSchema.TableColumn(schema)
				colvarPk_VencimentoDescontoSegSocial.ColumnName = "PK_VencimentoDescontoSegSocial"
				colvarPk_VencimentoDescontoSegSocial.DataType = DbType.Int32
				colvarPk_VencimentoDescontoSegSocial.MaxLength = 0
				' Database-generated identity. This is the only non-nullable column in the table;
				' every other column can be NULL.
				colvarPk_VencimentoDescontoSegSocial.AutoIncrement = True
				colvarPk_VencimentoDescontoSegSocial.IsNullable = False
				colvarPk_VencimentoDescontoSegSocial.IsPrimaryKey = True
				colvarPk_VencimentoDescontoSegSocial.IsForeignKey = False
				colvarPk_VencimentoDescontoSegSocial.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentoDescontoSegSocial)

				' From here on, Schema returns this table directly without rebuilding it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosDescontosSegSocial", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a fresh query over this table on each call. Reading Schema sets up the schema
		''' first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A NULL foreign key reads as 0. Check Fk_VencimentoHasValue to tell a missing link from
		''' the value 0.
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
		''' False writes NULL. True writes 0 only when the column is NULL and otherwise keeps the
		''' current value.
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
		''' Returns the raw column value with no substitution for NULL, unlike the numeric
		''' properties, which turn NULL into 0.
		''' </summary>
		<XmlAttribute("AnoMesReferencia")> _
		Public Property AnoMesReferencia() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoMesReferencia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoMesReferencia, value)
			End Set
		End Property

		''' <summary>
		''' A NULL ValorAbono reads as 0.0, the same as a real zero, so sums over this property
		''' count missing values as zero.
		''' </summary>
		<XmlAttribute("ValorAbono")> _
		Public Property ValorAbono() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorAbono)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorAbono, value)
			End Set
		End Property

		''' <summary>
		''' Worked cases: with ValorAbono NULL, setting True stores 0.0. With 12.5 stored, setting
		''' True keeps 12.5. Setting False stores NULL in both cases.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorAbonoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorAbono) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorAbono)
				If Not value Then
					SetColumnValue(Columns.ValorAbono, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorAbono, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Declared as Double in the schema, so it is read and written as a floating-point number,
		''' with NULL read back as 0.
		''' </summary>
		<XmlAttribute("TipoRemuneracao")> _
		Public Property TipoRemuneracao() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TipoRemuneracao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TipoRemuneracao, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores 0, which TipoRemuneracao then returns as an
		''' ordinary value.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoRemuneracaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TipoRemuneracao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TipoRemuneracao)
				If Not value Then
					SetColumnValue(Columns.TipoRemuneracao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoRemuneracao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Holds a Double rather than a text sign, with NULL read back as 0.
		''' </summary>
		<XmlAttribute("SinalDias")> _
		Public Property SinalDias() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.SinalDias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.SinalDias, value)
			End Set
		End Property

		''' <summary>
		''' Reports whether SinalDias is NULL. The getter of SinalDias cannot, since it maps NULL to
		''' 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property SinalDiasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.SinalDias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.SinalDias)
				If Not value Then
					SetColumnValue(Columns.SinalDias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SinalDias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL maps to 0.0. Callers adding up discounts therefore treat a missing discount as zero
		''' unless they test ValorDescontoHasValue.
		''' </summary>
		<XmlAttribute("ValorDesconto")> _
		Public Property ValorDesconto() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDesconto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorDesconto, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears the discount to NULL. Setting True never overwrites a non-NULL
		''' discount.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorDescontoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorDesconto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDesconto)
				If Not value Then
					SetColumnValue(Columns.ValorDesconto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDesconto, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Stored as Double, so fractional day counts such as 0.5 are kept as they are, and NULL
		''' reads as 0.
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

		''' <summary>
		''' Same NULL/0 rule as the other HasValue properties: True fills only a NULL column with 0.
		''' </summary>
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
		''' Read as text with no NULL-to-default mapping, and there is no SinalRemunHasValue
		''' companion.
		''' </summary>
		<XmlAttribute("SinalRemun")> _
		Public Property SinalRemun() As String
			Get
				Return GetColumnValue(Of String)(Columns.SinalRemun)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SinalRemun, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, so a missing rate looks like a rate of zero; use TaxaAplicadaHasValue
		''' to tell them apart.
		''' </summary>
		<XmlAttribute("TaxaAplicada")> _
		Public Property TaxaAplicada() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicada)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaAplicada, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL. True writes 0 only when the column is NULL, leaving an existing rate
		''' untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property TaxaAplicadaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicada)
				If Not value Then
					SetColumnValue(Columns.TaxaAplicada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaAplicada, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer because the key column is non-nullable.
		''' </summary>
		<XmlAttribute("Pk_VencimentoDescontoSegSocial")> _
		Public Property Pk_VencimentoDescontoSegSocial() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentoDescontoSegSocial)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentoDescontoSegSocial, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor from here to the end of the region returns the column at a fixed
		''' index in the order GetTableSchema adds them.
		''' </summary>
		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoMesReferenciaColumn() As TableSchema.TableColumn
			Get
				' Index 1 is AnoMesReferencia because it is the second column added.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ValorAbonoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property TipoRemuneracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property SinalDiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ValorDescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroDiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property SinalRemunColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaAplicadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_VencimentoDescontoSegSocialColumn() As TableSchema.TableColumn
			Get
				' Index 9 is the primary key, the last column added. Adding a column before it in
				' GetTableSchema would shift this index.
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name strings shared by all property accessors. They must stay identical to the
		''' ColumnName values set in GetTableSchema, or reads and writes will target the wrong name.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared AnoMesReferencia As String = "AnoMesReferencia"
			Public Shared ValorAbono As String = "ValorAbono"
			Public Shared TipoRemuneracao As String = "TipoRemuneracao"
			Public Shared SinalDias As String = "SinalDias"
			Public Shared ValorDesconto As String = "ValorDesconto"
			Public Shared NumeroDias As String = "NumeroDias"
			Public Shared SinalRemun As String = "SinalRemun"
			Public Shared TaxaAplicada As String = "TaxaAplicada"
			Public Shared Pk_VencimentoDescontoSegSocial As String = "PK_VencimentoDescontoSegSocial"
		End Structure
#End Region
	End Class
End Namespace
