Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALContab
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_Encargo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class M_Encargo
		Inherits ActiveRecord(Of M_Encargo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Registers the schema first, applies SetDefaults, then MarkNew, so the record saves as an
		''' insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Bypasses SetDefaults. True applies ForceDefaults instead, and False leaves all columns
		''' without defaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads by the PK_Encargo value with defaults applied first. It does not call MarkNew,
		''' leaving that state to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column. Names should come from the Columns structure, for example
		''' Columns.FK_Folio.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared, and called by every constructor before any column access.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds the schema so CreateQuery and the typed column properties work without an
		''' instance.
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
			' The build runs once. Afterwards the guard skips it, so the 19 columns are never
			' added twice and the provider registration is not repeated.
			If Not IsSchemaInitialized Then
				' The table is bound to the provider "SubSonicProviderContabilidade". The same
				' name registers the schema at the end, so the two must stay in step.
				Dim schema As New TableSchema.Table("M_Encargo", TableType.Table, DataService.GetInstance("SubSonicProviderContabilidade"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity primary key, assigned by the database on insert.
				Dim colvarPk_Encargo As New TableSchema.TableColumn(schema)
				colvarPk_Encargo.ColumnName = "PK_Encargo"
				colvarPk_Encargo.DataType = DbType.Int32
				colvarPk_Encargo.MaxLength = 0
				colvarPk_Encargo.AutoIncrement = True
				colvarPk_Encargo.IsNullable = False
				colvarPk_Encargo.IsPrimaryKey = True
				colvarPk_Encargo.IsForeignKey = False
				colvarPk_Encargo.IsReadOnly = False
				schema.Columns.Add(colvarPk_Encargo)

				' Every column from here to FK_TipoPagamento is non-nullable except DataPagamento.
				' Each FK_ column is a plain Int32 with IsForeignKey False, so no relation is
				' declared in this schema.
				Dim colvarFK_EncargoSASE As New TableSchema.TableColumn(schema)
				colvarFK_EncargoSASE.ColumnName = "FK_EncargoSASE"
				colvarFK_EncargoSASE.DataType = DbType.Int32
				colvarFK_EncargoSASE.MaxLength = 0
				colvarFK_EncargoSASE.AutoIncrement = False
				colvarFK_EncargoSASE.IsNullable = False
				colvarFK_EncargoSASE.IsPrimaryKey = False
				colvarFK_EncargoSASE.IsForeignKey = False
				colvarFK_EncargoSASE.IsReadOnly = False
				schema.Columns.Add(colvarFK_EncargoSASE)

				Dim colvarNumeroDeCompromisso As New TableSchema.TableColumn(schema)
				colvarNumeroDeCompromisso.ColumnName = "NumeroDeCompromisso"
				colvarNumeroDeCompromisso.DataType = DbType.Int32
				colvarNumeroDeCompromisso.MaxLength = 0
				colvarNumeroDeCompromisso.AutoIncrement = False
				colvarNumeroDeCompromisso.IsNullable = False
				colvarNumeroDeCompromisso.IsPrimaryKey = False
				colvarNumeroDeCompromisso.IsForeignKey = False
				colvarNumeroDeCompromisso.IsReadOnly = False
				schema.Columns.Add(colvarNumeroDeCompromisso)

				Dim colvarNumeroRDF As New TableSchema.TableColumn(schema)
				colvarNumeroRDF.ColumnName = "NumeroRDF"
				colvarNumeroRDF.DataType = DbType.Int32
				colvarNumeroRDF.MaxLength = 0
				colvarNumeroRDF.AutoIncrement = False
				colvarNumeroRDF.IsNullable = False
				colvarNumeroRDF.IsPrimaryKey = False
				colvarNumeroRDF.IsForeignKey = False
				colvarNumeroRDF.IsReadOnly = False
				schema.Columns.Add(colvarNumeroRDF)

				Dim colvarNumAutorizacao As New TableSchema.TableColumn(schema)
				colvarNumAutorizacao.ColumnName = "NumAutorizacao"
				colvarNumAutorizacao.DataType = DbType.Int32
				colvarNumAutorizacao.MaxLength = 0
				colvarNumAutorizacao.AutoIncrement = False
				colvarNumAutorizacao.IsNullable = False
				colvarNumAutorizacao.IsPrimaryKey = False
				colvarNumAutorizacao.IsForeignKey = False
				colvarNumAutorizacao.IsReadOnly = False
				schema.Columns.Add(colvarNumAutorizacao)

				' Same column name and type as F_Fornecedor's FK_FornecedorSASE. Neither schema
				' declares a link between them.
				Dim colvarFK_FornecedorSASE As New TableSchema.TableColumn(schema)
				colvarFK_FornecedorSASE.ColumnName = "FK_FornecedorSASE"
				colvarFK_FornecedorSASE.DataType = DbType.Int32
				colvarFK_FornecedorSASE.MaxLength = 0
				colvarFK_FornecedorSASE.AutoIncrement = False
				colvarFK_FornecedorSASE.IsNullable = False
				colvarFK_FornecedorSASE.IsPrimaryKey = False
				colvarFK_FornecedorSASE.IsForeignKey = False
				colvarFK_FornecedorSASE.IsReadOnly = False
				schema.Columns.Add(colvarFK_FornecedorSASE)

				Dim colvarFK_ClEconomica As New TableSchema.TableColumn(schema)
				colvarFK_ClEconomica.ColumnName = "FK_ClEconomica"
				colvarFK_ClEconomica.DataType = DbType.Int32
				colvarFK_ClEconomica.MaxLength = 0
				colvarFK_ClEconomica.AutoIncrement = False
				colvarFK_ClEconomica.IsNullable = False
				colvarFK_ClEconomica.IsPrimaryKey = False
				colvarFK_ClEconomica.IsForeignKey = False
				colvarFK_ClEconomica.IsReadOnly = False
				schema.Columns.Add(colvarFK_ClEconomica)

				' The three totals and their three Inicial counterparts are separate Decimal
				' columns. Nothing in this class derives one from another, so each is read and
				' written on its own.
				Dim colvarValorTotalSemIva As New TableSchema.TableColumn(schema)
				colvarValorTotalSemIva.ColumnName = "ValorTotalSemIva"
				colvarValorTotalSemIva.DataType = DbType.Decimal
				colvarValorTotalSemIva.MaxLength = 0
				colvarValorTotalSemIva.AutoIncrement = False
				colvarValorTotalSemIva.IsNullable = False
				colvarValorTotalSemIva.IsPrimaryKey = False
				colvarValorTotalSemIva.IsForeignKey = False
				colvarValorTotalSemIva.IsReadOnly = False
				schema.Columns.Add(colvarValorTotalSemIva)

				Dim colvarValorTotalIva As New TableSchema.TableColumn(schema)
				colvarValorTotalIva.ColumnName = "ValorTotalIva"
				colvarValorTotalIva.DataType = DbType.Decimal
				colvarValorTotalIva.MaxLength = 0
				colvarValorTotalIva.AutoIncrement = False
				colvarValorTotalIva.IsNullable = False
				colvarValorTotalIva.IsPrimaryKey = False
				colvarValorTotalIva.IsForeignKey = False
				colvarValorTotalIva.IsReadOnly = False
				schema.Columns.Add(colvarValorTotalIva)

				Dim colvarValorTotalComIva As New TableSchema.TableColumn(schema)
				colvarValorTotalComIva.ColumnName = "ValorTotalComIva"
				colvarValorTotalComIva.DataType = DbType.Decimal
				colvarValorTotalComIva.MaxLength = 0
				colvarValorTotalComIva.AutoIncrement = False
				colvarValorTotalComIva.IsNullable = False
				colvarValorTotalComIva.IsPrimaryKey = False
				colvarValorTotalComIva.IsForeignKey = False
				colvarValorTotalComIva.IsReadOnly = False
				schema.Columns.Add(colvarValorTotalComIva)

				Dim colvarValorTotalSemIvaInicial As New TableSchema.TableColumn(schema)
				colvarValorTotalSemIvaInicial.ColumnName = "ValorTotalSemIvaInicial"
				colvarValorTotalSemIvaInicial.DataType = DbType.Decimal
				colvarValorTotalSemIvaInicial.MaxLength = 0
				colvarValorTotalSemIvaInicial.AutoIncrement = False
				colvarValorTotalSemIvaInicial.IsNullable = False
				colvarValorTotalSemIvaInicial.IsPrimaryKey = False
				colvarValorTotalSemIvaInicial.IsForeignKey = False
				colvarValorTotalSemIvaInicial.IsReadOnly = False
				schema.Columns.Add(colvarValorTotalSemIvaInicial)

				Dim colvarValorTotalIvaInicial As New TableSchema.TableColumn(schema)
				colvarValorTotalIvaInicial.ColumnName = "ValorTotalIvaInicial"
				colvarValorTotalIvaInicial.DataType = DbType.Decimal
				colvarValorTotalIvaInicial.MaxLength = 0
				colvarValorTotalIvaInicial.AutoIncrement = False
				colvarValorTotalIvaInicial.IsNullable = False
				colvarValorTotalIvaInicial.IsPrimaryKey = False
				colvarValorTotalIvaInicial.IsForeignKey = False
				colvarValorTotalIvaInicial.IsReadOnly = False
				schema.Columns.Add(colvarValorTotalIvaInicial)

				Dim colvarValorTotalComIvaInicial As New TableSchema.TableColumn(schema)
				colvarValorTotalComIvaInicial.ColumnName = "ValorTotalComIvaInicial"
				colvarValorTotalComIvaInicial.DataType = DbType.Decimal
				colvarValorTotalComIvaInicial.MaxLength = 0
				colvarValorTotalComIvaInicial.AutoIncrement = False
				colvarValorTotalComIvaInicial.IsNullable = False
				colvarValorTotalComIvaInicial.IsPrimaryKey = False
				colvarValorTotalComIvaInicial.IsForeignKey = False
				colvarValorTotalComIvaInicial.IsReadOnly = False
				schema.Columns.Add(colvarValorTotalComIvaInicial)

				Dim colvarFK_Folio As New TableSchema.TableColumn(schema)
				colvarFK_Folio.ColumnName = "FK_Folio"
				colvarFK_Folio.DataType = DbType.Int32
				colvarFK_Folio.MaxLength = 0
				colvarFK_Folio.AutoIncrement = False
				colvarFK_Folio.IsNullable = False
				colvarFK_Folio.IsPrimaryKey = False
				colvarFK_Folio.IsForeignKey = False
				colvarFK_Folio.IsReadOnly = False
				schema.Columns.Add(colvarFK_Folio)

				Dim colvarFK_EncargoEstornadoSASE As New TableSchema.TableColumn(schema)
				colvarFK_EncargoEstornadoSASE.ColumnName = "FK_EncargoEstornadoSASE"
				colvarFK_EncargoEstornadoSASE.DataType = DbType.Int32
				colvarFK_EncargoEstornadoSASE.MaxLength = 0
				colvarFK_EncargoEstornadoSASE.AutoIncrement = False
				colvarFK_EncargoEstornadoSASE.IsNullable = False
				colvarFK_EncargoEstornadoSASE.IsPrimaryKey = False
				colvarFK_EncargoEstornadoSASE.IsForeignKey = False
				colvarFK_EncargoEstornadoSASE.IsReadOnly = False
				schema.Columns.Add(colvarFK_EncargoEstornadoSASE)

				Dim colvarNumExtraO As New TableSchema.TableColumn(schema)
				colvarNumExtraO.ColumnName = "NumExtraO"
				colvarNumExtraO.DataType = DbType.Int32
				colvarNumExtraO.MaxLength = 0
				colvarNumExtraO.AutoIncrement = False
				colvarNumExtraO.IsNullable = False
				colvarNumExtraO.IsPrimaryKey = False
				colvarNumExtraO.IsForeignKey = False
				colvarNumExtraO.IsReadOnly = False
				schema.Columns.Add(colvarNumExtraO)

				Dim colvarFK_FolhaCofre As New TableSchema.TableColumn(schema)
				colvarFK_FolhaCofre.ColumnName = "FK_FolhaCofre"
				colvarFK_FolhaCofre.DataType = DbType.Int32
				colvarFK_FolhaCofre.MaxLength = 0
				colvarFK_FolhaCofre.AutoIncrement = False
				colvarFK_FolhaCofre.IsNullable = False
				colvarFK_FolhaCofre.IsPrimaryKey = False
				colvarFK_FolhaCofre.IsForeignKey = False
				colvarFK_FolhaCofre.IsReadOnly = False
				schema.Columns.Add(colvarFK_FolhaCofre)

				' DataPagamento is the only nullable column of the 19. Its property below turns a
				' null into a placeholder date, and DataPagamentoHasValue exposes whether it is
				' really null.
				Dim colvarDataPagamento As New TableSchema.TableColumn(schema)
				colvarDataPagamento.ColumnName = "DataPagamento"
				colvarDataPagamento.DataType = DbType.DateTime
				colvarDataPagamento.MaxLength = 0
				colvarDataPagamento.AutoIncrement = False
				colvarDataPagamento.IsNullable = True
				colvarDataPagamento.IsPrimaryKey = False
				colvarDataPagamento.IsForeignKey = False
				colvarDataPagamento.IsReadOnly = False
				schema.Columns.Add(colvarDataPagamento)

				Dim colvarFK_TipoPagamento As New TableSchema.TableColumn(schema)
				colvarFK_TipoPagamento.ColumnName = "FK_TipoPagamento"
				colvarFK_TipoPagamento.DataType = DbType.Int32
				colvarFK_TipoPagamento.MaxLength = 0
				colvarFK_TipoPagamento.AutoIncrement = False
				colvarFK_TipoPagamento.IsNullable = False
				colvarFK_TipoPagamento.IsPrimaryKey = False
				colvarFK_TipoPagamento.IsForeignKey = False
				colvarFK_TipoPagamento.IsReadOnly = False
				schema.Columns.Add(colvarFK_TipoPagamento)

				' The add order above fixes the indexes 0 to 18 used by the Typed Columns region.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderContabilidade").AddSchema("M_Encargo", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new query over M_Encargo on each call, building the schema first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The property is spelled Pk_ while the column is PK_Encargo. Access goes through
		''' Columns.Pk_Encargo, which holds the real name.
		''' </summary>
		<XmlAttribute("Pk_Encargo")> _
		Public Property Pk_Encargo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Encargo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Encargo, value)
			End Set
		End Property

		<XmlAttribute("FK_EncargoSASE")> _
		Public Property FK_EncargoSASE() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.FK_EncargoSASE)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_EncargoSASE, value)
			End Set
		End Property

		<XmlAttribute("NumeroDeCompromisso")> _
		Public Property NumeroDeCompromisso() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.NumeroDeCompromisso)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroDeCompromisso, value)
			End Set
		End Property

		<XmlAttribute("NumeroRDF")> _
		Public Property NumeroRDF() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.NumeroRDF)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroRDF, value)
			End Set
		End Property

		<XmlAttribute("NumAutorizacao")> _
		Public Property NumAutorizacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.NumAutorizacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumAutorizacao, value)
			End Set
		End Property

		<XmlAttribute("FK_FornecedorSASE")> _
		Public Property FK_FornecedorSASE() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.FK_FornecedorSASE)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_FornecedorSASE, value)
			End Set
		End Property

		<XmlAttribute("FK_ClEconomica")> _
		Public Property FK_ClEconomica() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.FK_ClEconomica)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_ClEconomica, value)
			End Set
		End Property

		''' <summary>
		''' Decimal, matching the non-nullable DbType.Decimal column.
		''' </summary>
		<XmlAttribute("ValorTotalSemIva")> _
		Public Property ValorTotalSemIva() As Decimal
			Get
				Return GetColumnValue(Of Decimal)(Columns.ValorTotalSemIva)
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorTotalSemIva, value)
			End Set
		End Property

		<XmlAttribute("ValorTotalIva")> _
		Public Property ValorTotalIva() As Decimal
			Get
				Return GetColumnValue(Of Decimal)(Columns.ValorTotalIva)
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorTotalIva, value)
			End Set
		End Property

		<XmlAttribute("ValorTotalComIva")> _
		Public Property ValorTotalComIva() As Decimal
			Get
				Return GetColumnValue(Of Decimal)(Columns.ValorTotalComIva)
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorTotalComIva, value)
			End Set
		End Property

		<XmlAttribute("ValorTotalSemIvaInicial")> _
		Public Property ValorTotalSemIvaInicial() As Decimal
			Get
				Return GetColumnValue(Of Decimal)(Columns.ValorTotalSemIvaInicial)
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorTotalSemIvaInicial, value)
			End Set
		End Property

		<XmlAttribute("ValorTotalIvaInicial")> _
		Public Property ValorTotalIvaInicial() As Decimal
			Get
				Return GetColumnValue(Of Decimal)(Columns.ValorTotalIvaInicial)
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorTotalIvaInicial, value)
			End Set
		End Property

		<XmlAttribute("ValorTotalComIvaInicial")> _
		Public Property ValorTotalComIvaInicial() As Decimal
			Get
				Return GetColumnValue(Of Decimal)(Columns.ValorTotalComIvaInicial)
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorTotalComIvaInicial, value)
			End Set
		End Property

		<XmlAttribute("FK_Folio")> _
		Public Property FK_Folio() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.FK_Folio)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_Folio, value)
			End Set
		End Property

		<XmlAttribute("FK_EncargoEstornadoSASE")> _
		Public Property FK_EncargoEstornadoSASE() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.FK_EncargoEstornadoSASE)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_EncargoEstornadoSASE, value)
			End Set
		End Property

		<XmlAttribute("NumExtraO")> _
		Public Property NumExtraO() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.NumExtraO)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumExtraO, value)
			End Set
		End Property

		<XmlAttribute("FK_FolhaCofre")> _
		Public Property FK_FolhaCofre() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.FK_FolhaCofre)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_FolhaCofre, value)
			End Set
		End Property

		<XmlAttribute("DataPagamento")> _
		Public Property DataPagamento() As DateTime
			Get
				' The value is read as Nullable(Of DateTime) so a database null can be detected
				' instead of being cast straight to DateTime.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPagamento)
				' A null is reported as the placeholder New DateTime(1900, 1, 1). A stored value
				' of that exact date therefore reads the same as null, and only
				' DataPagamentoHasValue tells the two apart.
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' The setter always stores a real DateTime. Assigning through this property can
				' never clear the column; use DataPagamentoHasValue = False for that.
				SetColumnValue(Columns.DataPagamento, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML serialization. It reads the same column as
		''' DataPagamento and is True only when that column is not null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataPagamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPagamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read first so that setting True on a column that already
				' holds a date leaves that date unchanged.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPagamento)
				' False writes Nothing, making the column null. For example, after this the
				' DataPagamento getter returns the placeholder and this flag reads False.
				If Not value Then
					SetColumnValue(Columns.DataPagamento, Nothing)
				ElseIf columnValue Is Nothing Then
					' True on a null column stores the placeholder date. Afterwards the flag reads
					' True and DataPagamento returns that placeholder, no longer distinguishable
					' from a real payment on it.
					SetColumnValue(Columns.DataPagamento, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' FK_TipoPagamento is a non-nullable Int32 column, added last.
		''' </summary>
		<XmlAttribute("FK_TipoPagamento")> _
		Public Property FK_TipoPagamento() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.FK_TipoPagamento)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_TipoPagamento, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Lookup is by position. Index 0 is PK_Encargo because it is added first in
		''' GetTableSchema, and reordering those adds shifts every index here.
		''' </summary>
		Public Shared ReadOnly Property Pk_EncargoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property FK_EncargoSASEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroDeCompromissoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroRDFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NumAutorizacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property FK_FornecedorSASEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property FK_ClEconomicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' ValorTotalSemIva is the eighth column added, hence index 7.
		''' </summary>
		Public Shared ReadOnly Property ValorTotalSemIvaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property ValorTotalIvaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property ValorTotalComIvaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' The Inicial columns follow the three current totals, taking indexes 10, 11 and 12.
		''' </summary>
		Public Shared ReadOnly Property ValorTotalSemIvaInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property ValorTotalIvaInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property ValorTotalComIvaInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property FK_FolioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property FK_EncargoEstornadoSASEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property NumExtraOColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property FK_FolhaCofreColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		''' <summary>
		''' DataPagamento is the eighteenth column added, hence index 17.
		''' </summary>
		Public Shared ReadOnly Property DataPagamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property FK_TipoPagamentoColumn() As TableSchema.TableColumn
			Get
				' Index 18 is the last of the 19 columns, FK_TipoPagamento.
				Return Schema.Columns(18)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x exists only to meet the VB rule that a structure has an instance member. The Shared
		''' strings are the column names passed to GetColumnValue and SetColumnValue.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' The value "PK_Encargo" has an upper-case K, unlike the Pk_Encargo field and property
			''' name.
			''' </summary>
			Public Shared Pk_Encargo As String = "PK_Encargo"
			Public Shared FK_EncargoSASE As String = "FK_EncargoSASE"
			Public Shared NumeroDeCompromisso As String = "NumeroDeCompromisso"
			Public Shared NumeroRDF As String = "NumeroRDF"
			Public Shared NumAutorizacao As String = "NumAutorizacao"
			Public Shared FK_FornecedorSASE As String = "FK_FornecedorSASE"
			Public Shared FK_ClEconomica As String = "FK_ClEconomica"
			Public Shared ValorTotalSemIva As String = "ValorTotalSemIva"
			Public Shared ValorTotalIva As String = "ValorTotalIva"
			Public Shared ValorTotalComIva As String = "ValorTotalComIva"
			Public Shared ValorTotalSemIvaInicial As String = "ValorTotalSemIvaInicial"
			Public Shared ValorTotalIvaInicial As String = "ValorTotalIvaInicial"
			Public Shared ValorTotalComIvaInicial As String = "ValorTotalComIvaInicial"
			Public Shared FK_Folio As String = "FK_Folio"
			Public Shared FK_EncargoEstornadoSASE As String = "FK_EncargoEstornadoSASE"
			Public Shared NumExtraO As String = "NumExtraO"
			Public Shared FK_FolhaCofre As String = "FK_FolhaCofre"
			''' <summary>
			''' This name is used by both DataPagamento and DataPagamentoHasValue, so they always
			''' act on the same column.
			''' </summary>
			Public Shared DataPagamento As String = "DataPagamento"
			Public Shared FK_TipoPagamento As String = "FK_TipoPagamento"
		End Structure
#End Region
	End Class
End Namespace
