Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the GuiasVencimentos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class GuiasVencimento
		Inherits ActiveRecord(Of GuiasVencimento)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Makes sure the shared GuiasVencimentos schema exists before SetDefaults and column
		''' access use it, then marks the record new. Its first save therefore inserts a row, and
		''' the auto-increment PK_GuiaVencimento comes from the database.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With True, ForceDefaults fills the columns. With False, no default step runs at all, so
		''' every nullable column stays unset until it is assigned; either way the record is marked
		''' new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the constructors that want defaults one shared path to SetDefaults. The
		''' useDatabaseDefaults constructor bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Looks up by the primary key, which is PK_GuiaVencimento at schema index 3, not the first
		''' column. Defaults are applied before the load, and MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Selects the row by an arbitrary column and value. Pass a name from the Columns
		''' structure, for example Columns.NumeroGuia, so that it matches a ColumnName defined in
		''' GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Only delegates, so the one-time schema build lives entirely in GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' The null check lets shared members, such as CreateQuery and the typed column
				' properties, trigger the build without constructing a record.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Once the schema is initialized, the whole build is skipped, so the thirty columns
			' are created and registered once per type rather than once per record.
			If Not IsSchemaInitialized Then
				' The table name is plural while the class name is singular. This string and the
				' AddSchema key at the end must stay identical, and the provider name must match a
				' configured provider.
				Dim schema As New TableSchema.Table("GuiasVencimentos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				' Starts a fresh collection. Columns are appended in the order below, and each
				' position becomes the index returned by the matching typed column property.
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' DataGuia gets index 0. Every column in this table except the key is nullable,
				' which is why most non-string properties have a HasValue companion.
				Dim colvarDataGuia As New TableSchema.TableColumn(schema)
				colvarDataGuia.ColumnName = "DataGuia"
				colvarDataGuia.DataType = DbType.DateTime
				colvarDataGuia.MaxLength = 0
				colvarDataGuia.AutoIncrement = False
				colvarDataGuia.IsNullable = True
				colvarDataGuia.IsPrimaryKey = False
				colvarDataGuia.IsForeignKey = False
				colvarDataGuia.IsReadOnly = False
				schema.Columns.Add(colvarDataGuia)

				' Gets index 1. It is an Int32 that the property reads through Nullable(Of
				' Integer), showing null as 0.
				Dim colvarAnoCivil As New TableSchema.TableColumn(schema)
				colvarAnoCivil.ColumnName = "AnoCivil"
				colvarAnoCivil.DataType = DbType.Int32
				colvarAnoCivil.MaxLength = 0
				colvarAnoCivil.AutoIncrement = False
				colvarAnoCivil.IsNullable = True
				colvarAnoCivil.IsPrimaryKey = False
				colvarAnoCivil.IsForeignKey = False
				colvarAnoCivil.IsReadOnly = False
				schema.Columns.Add(colvarAnoCivil)

				' Gets index 2, and like AnoCivil it is a nullable Int32.
				Dim colvarFonteFinanciamento As New TableSchema.TableColumn(schema)
				colvarFonteFinanciamento.ColumnName = "FonteFinanciamento"
				colvarFonteFinanciamento.DataType = DbType.Int32
				colvarFonteFinanciamento.MaxLength = 0
				colvarFonteFinanciamento.AutoIncrement = False
				colvarFonteFinanciamento.IsNullable = True
				colvarFonteFinanciamento.IsPrimaryKey = False
				colvarFonteFinanciamento.IsForeignKey = False
				colvarFonteFinanciamento.IsReadOnly = False
				schema.Columns.Add(colvarFonteFinanciamento)

				' The primary key sits at index 3, so code that assumes the key is Columns(0)
				' would get DataGuia instead. It is auto-incremented and is the only column that
				' is not nullable.
				Dim colvarPk_GuiaVencimento As New TableSchema.TableColumn(schema)
				colvarPk_GuiaVencimento.ColumnName = "PK_GuiaVencimento"
				colvarPk_GuiaVencimento.DataType = DbType.Int32
				colvarPk_GuiaVencimento.MaxLength = 0
				colvarPk_GuiaVencimento.AutoIncrement = True
				colvarPk_GuiaVencimento.IsNullable = False
				colvarPk_GuiaVencimento.IsPrimaryKey = True
				colvarPk_GuiaVencimento.IsForeignKey = False
				colvarPk_GuiaVencimento.IsReadOnly = False
				schema.Columns.Add(colvarPk_GuiaVencimento)

				' Gets index 4. It is a nullable DateTime that the property shows as 1 January
				' 1900 when null.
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

				' Gets index 5 and is stored as Double rather than an integer type, so the
				' property exposes a Double.
				Dim colvarNumeroGuia As New TableSchema.TableColumn(schema)
				colvarNumeroGuia.ColumnName = "NumeroGuia"
				colvarNumeroGuia.DataType = DbType.Double
				colvarNumeroGuia.MaxLength = 0
				colvarNumeroGuia.AutoIncrement = False
				colvarNumeroGuia.IsNullable = True
				colvarNumeroGuia.IsPrimaryKey = False
				colvarNumeroGuia.IsForeignKey = False
				colvarNumeroGuia.IsReadOnly = False
				schema.Columns.Add(colvarNumeroGuia)

				' Gets index 6. Like FK_Escola and FK_Pessoal_Desconto, it is flagged IsForeignKey
				' False, so the schema itself records no link to another table.
				Dim colvarFk_Desconto As New TableSchema.TableColumn(schema)
				colvarFk_Desconto.ColumnName = "FK_Desconto"
				colvarFk_Desconto.DataType = DbType.Int32
				colvarFk_Desconto.MaxLength = 0
				colvarFk_Desconto.AutoIncrement = False
				colvarFk_Desconto.IsNullable = True
				colvarFk_Desconto.IsPrimaryKey = False
				colvarFk_Desconto.IsForeignKey = False
				colvarFk_Desconto.IsReadOnly = False
				schema.Columns.Add(colvarFk_Desconto)

				' Gets index 7, a nullable Int32.
				Dim colvarMesAdicional As New TableSchema.TableColumn(schema)
				colvarMesAdicional.ColumnName = "MesAdicional"
				colvarMesAdicional.DataType = DbType.Int32
				colvarMesAdicional.MaxLength = 0
				colvarMesAdicional.AutoIncrement = False
				colvarMesAdicional.IsNullable = True
				colvarMesAdicional.IsPrimaryKey = False
				colvarMesAdicional.IsForeignKey = False
				colvarMesAdicional.IsReadOnly = False
				schema.Columns.Add(colvarMesAdicional)

				' Gets index 8, a nullable DateTime.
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

				' From Valor at index 9 through FF153Valor_Nd at index 22, every column is a
				' nullable Double except TipoRendimentoIRS at index 20, which is a String.
				Dim colvarValor As New TableSchema.TableColumn(schema)
				colvarValor.ColumnName = "Valor"
				colvarValor.DataType = DbType.Double
				colvarValor.MaxLength = 0
				colvarValor.AutoIncrement = False
				colvarValor.IsNullable = True
				colvarValor.IsPrimaryKey = False
				colvarValor.IsForeignKey = False
				colvarValor.IsReadOnly = False
				schema.Columns.Add(colvarValor)

				' FF111Valor, FF242Valor and FF123Valor take indexes 10 to 12, while FF153Valor
				' comes later at 19, after the _D and _Nd columns of the first three. The typed
				' column indexes follow this order of addition, not the name grouping.
				Dim colvarFF111Valor As New TableSchema.TableColumn(schema)
				colvarFF111Valor.ColumnName = "FF111Valor"
				colvarFF111Valor.DataType = DbType.Double
				colvarFF111Valor.MaxLength = 0
				colvarFF111Valor.AutoIncrement = False
				colvarFF111Valor.IsNullable = True
				colvarFF111Valor.IsPrimaryKey = False
				colvarFF111Valor.IsForeignKey = False
				colvarFF111Valor.IsReadOnly = False
				schema.Columns.Add(colvarFF111Valor)

				Dim colvarFF242Valor As New TableSchema.TableColumn(schema)
				colvarFF242Valor.ColumnName = "FF242Valor"
				colvarFF242Valor.DataType = DbType.Double
				colvarFF242Valor.MaxLength = 0
				colvarFF242Valor.AutoIncrement = False
				colvarFF242Valor.IsNullable = True
				colvarFF242Valor.IsPrimaryKey = False
				colvarFF242Valor.IsForeignKey = False
				colvarFF242Valor.IsReadOnly = False
				schema.Columns.Add(colvarFF242Valor)

				Dim colvarFF123Valor As New TableSchema.TableColumn(schema)
				colvarFF123Valor.ColumnName = "FF123Valor"
				colvarFF123Valor.DataType = DbType.Double
				colvarFF123Valor.MaxLength = 0
				colvarFF123Valor.AutoIncrement = False
				colvarFF123Valor.IsNullable = True
				colvarFF123Valor.IsPrimaryKey = False
				colvarFF123Valor.IsForeignKey = False
				colvarFF123Valor.IsReadOnly = False
				schema.Columns.Add(colvarFF123Valor)

				' The _D and _Nd columns for 111, 242 and 123 occupy indexes 13 to 18 in pairs, _D
				' first each time.
				Dim colvarFF111Valor_D As New TableSchema.TableColumn(schema)
				colvarFF111Valor_D.ColumnName = "FF111Valor_D"
				colvarFF111Valor_D.DataType = DbType.Double
				colvarFF111Valor_D.MaxLength = 0
				colvarFF111Valor_D.AutoIncrement = False
				colvarFF111Valor_D.IsNullable = True
				colvarFF111Valor_D.IsPrimaryKey = False
				colvarFF111Valor_D.IsForeignKey = False
				colvarFF111Valor_D.IsReadOnly = False
				schema.Columns.Add(colvarFF111Valor_D)

				Dim colvarFF111Valor_Nd As New TableSchema.TableColumn(schema)
				colvarFF111Valor_Nd.ColumnName = "FF111Valor_Nd"
				colvarFF111Valor_Nd.DataType = DbType.Double
				colvarFF111Valor_Nd.MaxLength = 0
				colvarFF111Valor_Nd.AutoIncrement = False
				colvarFF111Valor_Nd.IsNullable = True
				colvarFF111Valor_Nd.IsPrimaryKey = False
				colvarFF111Valor_Nd.IsForeignKey = False
				colvarFF111Valor_Nd.IsReadOnly = False
				schema.Columns.Add(colvarFF111Valor_Nd)

				Dim colvarFF242Valor_D As New TableSchema.TableColumn(schema)
				colvarFF242Valor_D.ColumnName = "FF242Valor_D"
				colvarFF242Valor_D.DataType = DbType.Double
				colvarFF242Valor_D.MaxLength = 0
				colvarFF242Valor_D.AutoIncrement = False
				colvarFF242Valor_D.IsNullable = True
				colvarFF242Valor_D.IsPrimaryKey = False
				colvarFF242Valor_D.IsForeignKey = False
				colvarFF242Valor_D.IsReadOnly = False
				schema.Columns.Add(colvarFF242Valor_D)

				Dim colvarFF242Valor_Nd As New TableSchema.TableColumn(schema)
				colvarFF242Valor_Nd.ColumnName = "FF242Valor_Nd"
				colvarFF242Valor_Nd.DataType = DbType.Double
				colvarFF242Valor_Nd.MaxLength = 0
				colvarFF242Valor_Nd.AutoIncrement = False
				colvarFF242Valor_Nd.IsNullable = True
				colvarFF242Valor_Nd.IsPrimaryKey = False
				colvarFF242Valor_Nd.IsForeignKey = False
				colvarFF242Valor_Nd.IsReadOnly = False
				schema.Columns.Add(colvarFF242Valor_Nd)

				Dim colvarFF123Valor_D As New TableSchema.TableColumn(schema)
				colvarFF123Valor_D.ColumnName = "FF123Valor_D"
				colvarFF123Valor_D.DataType = DbType.Double
				colvarFF123Valor_D.MaxLength = 0
				colvarFF123Valor_D.AutoIncrement = False
				colvarFF123Valor_D.IsNullable = True
				colvarFF123Valor_D.IsPrimaryKey = False
				colvarFF123Valor_D.IsForeignKey = False
				colvarFF123Valor_D.IsReadOnly = False
				schema.Columns.Add(colvarFF123Valor_D)

				Dim colvarFF123Valor_Nd As New TableSchema.TableColumn(schema)
				colvarFF123Valor_Nd.ColumnName = "FF123Valor_Nd"
				colvarFF123Valor_Nd.DataType = DbType.Double
				colvarFF123Valor_Nd.MaxLength = 0
				colvarFF123Valor_Nd.AutoIncrement = False
				colvarFF123Valor_Nd.IsNullable = True
				colvarFF123Valor_Nd.IsPrimaryKey = False
				colvarFF123Valor_Nd.IsForeignKey = False
				colvarFF123Valor_Nd.IsReadOnly = False
				schema.Columns.Add(colvarFF123Valor_Nd)

				Dim colvarFF153Valor As New TableSchema.TableColumn(schema)
				colvarFF153Valor.ColumnName = "FF153Valor"
				colvarFF153Valor.DataType = DbType.Double
				colvarFF153Valor.MaxLength = 0
				colvarFF153Valor.AutoIncrement = False
				colvarFF153Valor.IsNullable = True
				colvarFF153Valor.IsPrimaryKey = False
				colvarFF153Valor.IsForeignKey = False
				colvarFF153Valor.IsReadOnly = False
				schema.Columns.Add(colvarFF153Valor)

				' Gets index 20, a nullable String. MaxLength stays 0 here, as for every other
				' column in this table.
				Dim colvarTipoRendimentoIRS As New TableSchema.TableColumn(schema)
				colvarTipoRendimentoIRS.ColumnName = "TipoRendimentoIRS"
				colvarTipoRendimentoIRS.DataType = DbType.String
				colvarTipoRendimentoIRS.MaxLength = 0
				colvarTipoRendimentoIRS.AutoIncrement = False
				colvarTipoRendimentoIRS.IsNullable = True
				colvarTipoRendimentoIRS.IsPrimaryKey = False
				colvarTipoRendimentoIRS.IsForeignKey = False
				colvarTipoRendimentoIRS.IsReadOnly = False
				schema.Columns.Add(colvarTipoRendimentoIRS)

				' FF153Valor_D and FF153Valor_Nd follow the string column, at indexes 21 and 22.
				Dim colvarFF153Valor_D As New TableSchema.TableColumn(schema)
				colvarFF153Valor_D.ColumnName = "FF153Valor_D"
				colvarFF153Valor_D.DataType = DbType.Double
				colvarFF153Valor_D.MaxLength = 0
				colvarFF153Valor_D.AutoIncrement = False
				colvarFF153Valor_D.IsNullable = True
				colvarFF153Valor_D.IsPrimaryKey = False
				colvarFF153Valor_D.IsForeignKey = False
				colvarFF153Valor_D.IsReadOnly = False
				schema.Columns.Add(colvarFF153Valor_D)

				Dim colvarFF153Valor_Nd As New TableSchema.TableColumn(schema)
				colvarFF153Valor_Nd.ColumnName = "FF153Valor_Nd"
				colvarFF153Valor_Nd.DataType = DbType.Double
				colvarFF153Valor_Nd.MaxLength = 0
				colvarFF153Valor_Nd.AutoIncrement = False
				colvarFF153Valor_Nd.IsNullable = True
				colvarFF153Valor_Nd.IsPrimaryKey = False
				colvarFF153Valor_Nd.IsForeignKey = False
				colvarFF153Valor_Nd.IsReadOnly = False
				schema.Columns.Add(colvarFF153Valor_Nd)

				' Gets index 23, a nullable Int32 that is not flagged as a foreign key.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				' Gets index 24, a nullable String with no HasValue companion on the property
				' side.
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

				' Gets index 25 and is the only Boolean column; the property shows null as False.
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

				' Gets index 26, a nullable Int32.
				Dim colvarGuiaExportadaIGEFENoMes As New TableSchema.TableColumn(schema)
				colvarGuiaExportadaIGEFENoMes.ColumnName = "GuiaExportadaIGEFENoMes"
				colvarGuiaExportadaIGEFENoMes.DataType = DbType.Int32
				colvarGuiaExportadaIGEFENoMes.MaxLength = 0
				colvarGuiaExportadaIGEFENoMes.AutoIncrement = False
				colvarGuiaExportadaIGEFENoMes.IsNullable = True
				colvarGuiaExportadaIGEFENoMes.IsPrimaryKey = False
				colvarGuiaExportadaIGEFENoMes.IsForeignKey = False
				colvarGuiaExportadaIGEFENoMes.IsReadOnly = False
				schema.Columns.Add(colvarGuiaExportadaIGEFENoMes)

				' Gets index 27, a nullable Int32 flagged IsForeignKey False.
				Dim colvarFk_Pessoal_Desconto As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal_Desconto.ColumnName = "FK_Pessoal_Desconto"
				colvarFk_Pessoal_Desconto.DataType = DbType.Int32
				colvarFk_Pessoal_Desconto.MaxLength = 0
				colvarFk_Pessoal_Desconto.AutoIncrement = False
				colvarFk_Pessoal_Desconto.IsNullable = True
				colvarFk_Pessoal_Desconto.IsPrimaryKey = False
				colvarFk_Pessoal_Desconto.IsForeignKey = False
				colvarFk_Pessoal_Desconto.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal_Desconto)

				' DeletedOn and DeletedBy close the list at indexes 28 and 29, so any column
				' appended after them would get index 30.
				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 0
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				' Published as the shared BaseSchema only after all thirty columns are in place,
				' then registered with the provider under the same table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("GuiasVencimentos", schema)
			End If
		End Sub

		''' <summary>
		''' Going through Schema ensures the schema is built before the Query is bound to it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("DataGuia")> _
		Public Property DataGuia() As DateTime
			Get
				' A null DataGuia reads as New DateTime(1900, 1, 1) instead of failing. A row with
				' no DataGuia therefore returns 1900-01-01, the same as a stored 1900-01-01,
				' unless DataGuiaHasValue is checked.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGuia)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Any DateTime is stored as given. Storing 1900-01-01 reads back the same as null
				' but makes DataGuiaHasValue True.
				SetColumnValue(Columns.DataGuia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataGuiaHasValue() As Boolean
			Get
				' True only when the column holds a non-null date. XmlIgnore keeps this flag out
				' of the XML form.
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGuia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears DataGuia to null. True on a null column writes 1900-01-01, the
				' value the getter already showed, so the read value stays the same while HasValue
				' turns True. An existing date is left untouched.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGuia)
				If Not value Then
					SetColumnValue(Columns.DataGuia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataGuia, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("AnoCivil")> _
		Public Property AnoCivil() As Integer
			Get
				' A null AnoCivil reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoCivil, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoCivilHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' With AnoCivil null, setting True stores 0. With AnoCivil 5, setting True keeps
				' 5, while setting False stores null, which the getter then shows as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If Not value Then
					SetColumnValue(Columns.AnoCivil, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoCivil, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FonteFinanciamento")> _
		Public Property FonteFinanciamento() As Integer
			Get
				' Null reads as 0, so a missing FonteFinanciamento and a stored 0 look the same
				' through this getter.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FonteFinanciamento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FonteFinanciamento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FonteFinanciamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FonteFinanciamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Fills in 0 only when the column is null, so turning this on never overwrites an
				' existing value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FonteFinanciamento)
				If Not value Then
					SetColumnValue(Columns.FonteFinanciamento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FonteFinanciamento, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_GuiaVencimento")> _
		Public Property Pk_GuiaVencimento() As Integer
			Get
				' The key column is not nullable, so it is read straight as Integer and has no
				' HasValue companion.
				Return GetColumnValue(Of Integer)(Columns.Pk_GuiaVencimento)
			End Get
			Set(ByVal value As Integer)
				' The schema marks the key as not read-only, so it can be assigned here. On
				' insert, the auto-increment column is normally filled by the database.
				SetColumnValue(Columns.Pk_GuiaVencimento, value)
			End Set
		End Property

		<XmlAttribute("DataPagamento")> _
		Public Property DataPagamento() As DateTime
			Get
				' Same sentinel as DataGuia: a null DataPagamento reads as 1 January 1900.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPagamento)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataPagamento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataPagamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPagamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null. True on a null DataPagamento writes 1900-01-01, and an
				' existing payment date stays as it is.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPagamento)
				If Not value Then
					SetColumnValue(Columns.DataPagamento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataPagamento, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("NumeroGuia")> _
		Public Property NumeroGuia() As Double
			Get
				' NumeroGuia is a Double column, so a null reads as 0.0 and any stored fraction
				' comes back unchanged.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumeroGuia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.NumeroGuia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroGuiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.NumeroGuia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a null column stores 0.0. Calling it on a number that is already set,
				' such as 42, leaves 42.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumeroGuia)
				If Not value Then
					SetColumnValue(Columns.NumeroGuia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroGuia, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Desconto")> _
		Public Property Fk_Desconto() As Integer
			Get
				' Null reads as 0, so a missing FK_Desconto and a stored 0 cannot be told apart
				' without Fk_DescontoHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Desconto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Desconto, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DescontoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Desconto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the reference to null; True only ensures the column holds some
				' value, 0 if it was empty.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Desconto)
				If Not value Then
					SetColumnValue(Columns.Fk_Desconto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Desconto, 0)
				End If
			End Set
		End Property

		<XmlAttribute("MesAdicional")> _
		Public Property MesAdicional() As Integer
			Get
				' A null MesAdicional reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MesAdicional)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.MesAdicional, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MesAdicionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.MesAdicional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the same rule as the other Int32 flags: null becomes 0 when set True,
				' and a set value becomes null when set False.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MesAdicional)
				If Not value Then
					SetColumnValue(Columns.MesAdicional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MesAdicional, 0)
				End If
			End Set
		End Property

		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				' A null CreatedOn reads as 1 January 1900, like the other date columns in this
				' class.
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

		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a null CreatedOn stores 1900-01-01, not the current time.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Valor")> _
		Public Property Valor() As Double
			Get
				' A null Valor reads as 0.0, so a zero amount and a missing amount look alike
				' here.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' For example, with Valor at 12.5, setting True keeps 12.5 and setting False
				' stores null, after which Valor reads 0.0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor)
				If Not value Then
					SetColumnValue(Columns.Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FF111Valor")> _
		Public Property FF111Valor() As Double
			Get
				' Index 10 in the schema. Null reads as 0.0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF111Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.FF111Valor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FF111ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.FF111Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True turns null into 0.0; False clears whatever value was there.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF111Valor)
				If Not value Then
					SetColumnValue(Columns.FF111Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FF111Valor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FF242Valor")> _
		Public Property FF242Valor() As Double
			Get
				' Index 11. Null reads as 0.0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF242Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.FF242Valor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FF242ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.FF242Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF242Valor)
				If Not value Then
					SetColumnValue(Columns.FF242Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FF242Valor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FF123Valor")> _
		Public Property FF123Valor() As Double
			Get
				' Index 12. Null reads as 0.0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF123Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.FF123Valor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FF123ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.FF123Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF123Valor)
				If Not value Then
					SetColumnValue(Columns.FF123Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FF123Valor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FF111Valor_D")> _
		Public Property FF111Valor_D() As Double
			Get
				' Index 13. Null reads as 0.0; the value is stored apart from FF111Valor and is
				' not computed from it here.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF111Valor_D)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.FF111Valor_D, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FF111Valor_DHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.FF111Valor_D) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF111Valor_D)
				If Not value Then
					SetColumnValue(Columns.FF111Valor_D, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FF111Valor_D, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FF111Valor_Nd")> _
		Public Property FF111Valor_Nd() As Double
			Get
				' Index 14. Null reads as 0.0; nothing in this class sums or compares it with
				' FF111Valor or FF111Valor_D.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF111Valor_Nd)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.FF111Valor_Nd, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FF111Valor_NdHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.FF111Valor_Nd) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF111Valor_Nd)
				If Not value Then
					SetColumnValue(Columns.FF111Valor_Nd, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FF111Valor_Nd, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FF242Valor_D")> _
		Public Property FF242Valor_D() As Double
			Get
				' Index 15. Null reads as 0.0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF242Valor_D)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.FF242Valor_D, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FF242Valor_DHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.FF242Valor_D) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF242Valor_D)
				If Not value Then
					SetColumnValue(Columns.FF242Valor_D, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FF242Valor_D, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FF242Valor_Nd")> _
		Public Property FF242Valor_Nd() As Double
			Get
				' Index 16. Null reads as 0.0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF242Valor_Nd)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.FF242Valor_Nd, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FF242Valor_NdHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.FF242Valor_Nd) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF242Valor_Nd)
				If Not value Then
					SetColumnValue(Columns.FF242Valor_Nd, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FF242Valor_Nd, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FF123Valor_D")> _
		Public Property FF123Valor_D() As Double
			Get
				' Index 17. Null reads as 0.0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF123Valor_D)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.FF123Valor_D, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FF123Valor_DHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.FF123Valor_D) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF123Valor_D)
				If Not value Then
					SetColumnValue(Columns.FF123Valor_D, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FF123Valor_D, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FF123Valor_Nd")> _
		Public Property FF123Valor_Nd() As Double
			Get
				' Index 18. Null reads as 0.0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF123Valor_Nd)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.FF123Valor_Nd, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FF123Valor_NdHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.FF123Valor_Nd) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF123Valor_Nd)
				If Not value Then
					SetColumnValue(Columns.FF123Valor_Nd, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FF123Valor_Nd, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FF153Valor")> _
		Public Property FF153Valor() As Double
			Get
				' Index 19, placed after the _D and _Nd columns of the other three groups. Null
				' reads as 0.0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF153Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.FF153Valor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FF153ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.FF153Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF153Valor)
				If Not value Then
					SetColumnValue(Columns.FF153Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FF153Valor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TipoRendimentoIRS")> _
		Public Property TipoRendimentoIRS() As String
			Get
				' A String column can already hold Nothing, so it has no HasValue companion.
				Return GetColumnValue(Of String)(Columns.TipoRendimentoIRS)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoRendimentoIRS, value)
			End Set
		End Property

		<XmlAttribute("FF153Valor_D")> _
		Public Property FF153Valor_D() As Double
			Get
				' Index 21. Null reads as 0.0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF153Valor_D)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.FF153Valor_D, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FF153Valor_DHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.FF153Valor_D) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF153Valor_D)
				If Not value Then
					SetColumnValue(Columns.FF153Valor_D, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FF153Valor_D, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FF153Valor_Nd")> _
		Public Property FF153Valor_Nd() As Double
			Get
				' Index 22, the last Double column. Null reads as 0.0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF153Valor_Nd)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.FF153Valor_Nd, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FF153Valor_NdHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.FF153Valor_Nd) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FF153Valor_Nd)
				If Not value Then
					SetColumnValue(Columns.FF153Valor_Nd, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FF153Valor_Nd, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' Null reads as 0, so code that filters on Fk_Escola should check
				' Fk_EscolaHasValue to tell a missing value from a stored 0.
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

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				' Returned as stored; null comes back as Nothing because there is no sentinel for
				' strings.
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("RegistoManual")> _
		Public Property RegistoManual() As Boolean
			Get
				' A null RegistoManual reads as False, the same as a stored False.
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
				' True on a null column stores False, so the getter's result does not change; only
				' RegistoManualHasValue turns True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If Not value Then
					SetColumnValue(Columns.RegistoManual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RegistoManual, False)
				End If
			End Set
		End Property

		<XmlAttribute("GuiaExportadaIGEFENoMes")> _
		Public Property GuiaExportadaIGEFENoMes() As Integer
			Get
				' Null reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.GuiaExportadaIGEFENoMes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.GuiaExportadaIGEFENoMes, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property GuiaExportadaIGEFENoMesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.GuiaExportadaIGEFENoMes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.GuiaExportadaIGEFENoMes)
				If Not value Then
					SetColumnValue(Columns.GuiaExportadaIGEFENoMes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.GuiaExportadaIGEFENoMes, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Pessoal_Desconto")> _
		Public Property Fk_Pessoal_Desconto() As Integer
			Get
				' Null reads as 0, like the other FK_ properties.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal_Desconto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Pessoal_Desconto, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_Pessoal_DescontoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal_Desconto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal_Desconto)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal_Desconto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal_Desconto, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				' A null DeletedOn reads as 1 January 1900, so a row with no deletion date still
				' returns a date. Use DeletedOnHasValue to tell that case from a stored date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null. True on a null column stores 1900-01-01, and an existing date
				' is kept.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				' Plain String with no sentinel; null comes back as Nothing.
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property DataGuiaColumn() As TableSchema.TableColumn
			Get
				' Index 0, matching DataGuia as the first column added in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property FonteFinanciamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_GuiaVencimentoColumn() As TableSchema.TableColumn
			Get
				' Index 3, because the key was added fourth. Keep this in step if the column order
				' in GetTableSchema changes.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataPagamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroGuiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property MesAdicionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property FF111ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property FF242ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property FF123ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property FF111Valor_DColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property FF111Valor_NdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property FF242Valor_DColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property FF242Valor_NdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property FF123Valor_DColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property FF123Valor_NdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property FF153ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property TipoRendimentoIRSColumn() As TableSchema.TableColumn
			Get
				' Index 20, the string column between FF153Valor and FF153Valor_D.
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property FF153Valor_DColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property FF153Valor_NdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property RegistoManualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		Public Shared ReadOnly Property GuiaExportadaIGEFENoMesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Pessoal_DescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				' Index 29, the last column, so the collection holds thirty entries.
				Return Schema.Columns(29)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names for GetColumnValue, SetColumnValue and LoadByParam; each
		''' value must equal a ColumnName in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure must declare at least one instance member, and this field meets that
			''' rule.
			''' </summary>
			Dim x As Integer
			Public Shared DataGuia As String = "DataGuia"
			Public Shared AnoCivil As String = "AnoCivil"
			Public Shared FonteFinanciamento As String = "FonteFinanciamento"
			''' <summary>
			''' The field is named Pk_ but holds the database name "PK_GuiaVencimento" in upper
			''' case; FK_Desconto, FK_Escola and FK_Pessoal_Desconto follow the same pattern.
			''' </summary>
			Public Shared Pk_GuiaVencimento As String = "PK_GuiaVencimento"
			Public Shared DataPagamento As String = "DataPagamento"
			Public Shared NumeroGuia As String = "NumeroGuia"
			Public Shared Fk_Desconto As String = "FK_Desconto"
			Public Shared MesAdicional As String = "MesAdicional"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared Valor As String = "Valor"
			Public Shared FF111Valor As String = "FF111Valor"
			Public Shared FF242Valor As String = "FF242Valor"
			Public Shared FF123Valor As String = "FF123Valor"
			Public Shared FF111Valor_D As String = "FF111Valor_D"
			Public Shared FF111Valor_Nd As String = "FF111Valor_Nd"
			Public Shared FF242Valor_D As String = "FF242Valor_D"
			Public Shared FF242Valor_Nd As String = "FF242Valor_Nd"
			Public Shared FF123Valor_D As String = "FF123Valor_D"
			Public Shared FF123Valor_Nd As String = "FF123Valor_Nd"
			Public Shared FF153Valor As String = "FF153Valor"
			Public Shared TipoRendimentoIRS As String = "TipoRendimentoIRS"
			Public Shared FF153Valor_D As String = "FF153Valor_D"
			Public Shared FF153Valor_Nd As String = "FF153Valor_Nd"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Descricao As String = "Descricao"
			Public Shared RegistoManual As String = "RegistoManual"
			Public Shared GuiaExportadaIGEFENoMes As String = "GuiaExportadaIGEFENoMes"
			Public Shared Fk_Pessoal_Desconto As String = "FK_Pessoal_Desconto"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared DeletedBy As String = "DeletedBy"
		End Structure
#End Region
	End Class
End Namespace
