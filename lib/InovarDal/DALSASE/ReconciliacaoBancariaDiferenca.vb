Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_ReconciliacaoBancariaDiferenca table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ReconciliacaoBancariaDiferenca
		Inherits ActiveRecord(Of ReconciliacaoBancariaDiferenca)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank difference record for insertion. The schema is built first, then defaults
		''' are applied through SetDefaults, then MarkNew flags the record so that saving inserts a
		''' new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Alternative to the default constructor that does not run SetDefaults. ForceDefaults runs
		''' only when useDatabaseDefaults is True, so False yields a new record with no column
		''' values set.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Used only by the constructors that apply defaults before marking the record new or
		''' loading it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Applies defaults, then LoadByKey overwrites the columns with the values of the row whose
		''' primary key is keyID.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column name and value; the names in Columns, for instance Columns.Tipo,
		''' match the database column names.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property go through here, so metadata is available
		''' before GetColumnValue or SetColumnValue are used.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand, so shared members such as CreateQuery and TipoColumn work
		''' before any instance exists.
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
		''' The IsSchemaInitialized guard makes repeated calls cheap. The first call builds the
		''' eight columns, stores them in BaseSchema and registers the table with the
		''' "SubSonicProviderSase" provider.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_ReconciliacaoBancariaDiferenca", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Add calls defines the positions read by the typed column
				' accessors, from the key at 0 to Valor at 7.
				Dim colvarPk_ReconciliacaoBancariaDiferenca As New TableSchema.TableColumn(schema)
				colvarPk_ReconciliacaoBancariaDiferenca.ColumnName = "PK_ReconciliacaoBancariaDiferenca"
				colvarPk_ReconciliacaoBancariaDiferenca.DataType = DbType.Int32
				colvarPk_ReconciliacaoBancariaDiferenca.MaxLength = 0
				colvarPk_ReconciliacaoBancariaDiferenca.AutoIncrement = True
				colvarPk_ReconciliacaoBancariaDiferenca.IsNullable = False
				colvarPk_ReconciliacaoBancariaDiferenca.IsPrimaryKey = True
				colvarPk_ReconciliacaoBancariaDiferenca.IsForeignKey = False
				colvarPk_ReconciliacaoBancariaDiferenca.IsReadOnly = False
				schema.Columns.Add(colvarPk_ReconciliacaoBancariaDiferenca)

				' Both date columns are nullable, and their properties substitute 1 January 1900
				' when the stored value is null.
				Dim colvarDataAnulacaoDiferenca As New TableSchema.TableColumn(schema)
				colvarDataAnulacaoDiferenca.ColumnName = "DataAnulacaoDiferenca"
				colvarDataAnulacaoDiferenca.DataType = DbType.DateTime
				colvarDataAnulacaoDiferenca.MaxLength = 0
				colvarDataAnulacaoDiferenca.AutoIncrement = False
				colvarDataAnulacaoDiferenca.IsNullable = True
				colvarDataAnulacaoDiferenca.IsPrimaryKey = False
				colvarDataAnulacaoDiferenca.IsForeignKey = False
				colvarDataAnulacaoDiferenca.IsReadOnly = False
				schema.Columns.Add(colvarDataAnulacaoDiferenca)

				Dim colvarDataDiferenca As New TableSchema.TableColumn(schema)
				colvarDataDiferenca.ColumnName = "DataDiferenca"
				colvarDataDiferenca.DataType = DbType.DateTime
				colvarDataDiferenca.MaxLength = 0
				colvarDataDiferenca.AutoIncrement = False
				colvarDataDiferenca.IsNullable = True
				colvarDataDiferenca.IsPrimaryKey = False
				colvarDataDiferenca.IsForeignKey = False
				colvarDataDiferenca.IsReadOnly = False
				schema.Columns.Add(colvarDataDiferenca)

				Dim colvarDiferenca As New TableSchema.TableColumn(schema)
				colvarDiferenca.ColumnName = "Diferenca"
				colvarDiferenca.DataType = DbType.Decimal
				colvarDiferenca.MaxLength = 0
				colvarDiferenca.AutoIncrement = False
				colvarDiferenca.IsNullable = True
				colvarDiferenca.IsPrimaryKey = False
				colvarDiferenca.IsForeignKey = False
				colvarDiferenca.IsReadOnly = False
				schema.Columns.Add(colvarDiferenca)

				Dim colvarFk_ReconciliacaoBancaria As New TableSchema.TableColumn(schema)
				colvarFk_ReconciliacaoBancaria.ColumnName = "FK_ReconciliacaoBancaria"
				colvarFk_ReconciliacaoBancaria.DataType = DbType.Int32
				colvarFk_ReconciliacaoBancaria.MaxLength = 0
				colvarFk_ReconciliacaoBancaria.AutoIncrement = False
				colvarFk_ReconciliacaoBancaria.IsNullable = True
				colvarFk_ReconciliacaoBancaria.IsPrimaryKey = False
				colvarFk_ReconciliacaoBancaria.IsForeignKey = True
				colvarFk_ReconciliacaoBancaria.IsReadOnly = False
				' Links to S_ReconciliacaoBancaria, the same parent table as the deposit records,
				' yet null is allowed.
				colvarFk_ReconciliacaoBancaria.ForeignKeyTableName = "S_ReconciliacaoBancaria"
				schema.Columns.Add(colvarFk_ReconciliacaoBancaria)

				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				' Tipo is the only string column; its MaxLength is left at 0 like every other
				' column here.
				Dim colvarTipo As New TableSchema.TableColumn(schema)
				colvarTipo.ColumnName = "Tipo"
				colvarTipo.DataType = DbType.String
				colvarTipo.MaxLength = 0
				colvarTipo.AutoIncrement = False
				colvarTipo.IsNullable = True
				colvarTipo.IsPrimaryKey = False
				colvarTipo.IsForeignKey = False
				colvarTipo.IsReadOnly = False
				schema.Columns.Add(colvarTipo)

				Dim colvarValor As New TableSchema.TableColumn(schema)
				colvarValor.ColumnName = "Valor"
				colvarValor.DataType = DbType.Decimal
				colvarValor.MaxLength = 0
				colvarValor.AutoIncrement = False
				colvarValor.IsNullable = True
				colvarValor.IsPrimaryKey = False
				colvarValor.IsForeignKey = False
				colvarValor.IsReadOnly = False
				schema.Columns.Add(colvarValor)

				' BaseSchema is set after the column list is complete, so callers of Schema see
				' all eight columns.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_ReconciliacaoBancariaDiferenca", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to this table, triggering the schema build if it has not yet run.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ReconciliacaoBancariaDiferenca")> _
		Public Property Pk_ReconciliacaoBancariaDiferenca() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ReconciliacaoBancariaDiferenca)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ReconciliacaoBancariaDiferenca, value)
			End Set
		End Property

		<XmlAttribute("DataAnulacaoDiferenca")> _
		Public Property DataAnulacaoDiferenca() As DateTime
			Get
				' The annulment date falls back to 1 January 1900 when null. Check
				' DataAnulacaoDiferencaHasValue rather than comparing with that date to know
				' whether a date was set.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAnulacaoDiferenca)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataAnulacaoDiferenca, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataAnulacaoDiferencaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAnulacaoDiferenca) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes 1 January 1900 only when the column is null,
				' keeping any existing date. For example, with a null annulment date, setting True
				' makes DataAnulacaoDiferenca read 1900-01-01 and the flag read True.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAnulacaoDiferenca)
				If Not value Then
					SetColumnValue(Columns.DataAnulacaoDiferenca, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataAnulacaoDiferenca, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataDiferenca")> _
		Public Property DataDiferenca() As DateTime
			Get
				' Uses the same 1900-01-01 fallback as the annulment date, so without
				' DataDiferencaHasValue an unset DataDiferenca cannot be told apart from a stored
				' 1900-01-01.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDiferenca)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataDiferenca, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataDiferencaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDiferenca) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDiferenca)
				If Not value Then
					SetColumnValue(Columns.DataDiferenca, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataDiferenca, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Diferenca")> _
		Public Property Diferenca() As Decimal
			Get
				' A null Diferenca reads as 0. A stored zero reads the same, so use
				' DiferencaHasValue to tell them apart.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Diferenca)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Diferenca, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiferencaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Diferenca) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' When the flag is set True, only a null column is filled, so a Diferenca of
				' -12.50 stays -12.50. Setting False clears the value to null.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Diferenca)
				If Not value Then
					SetColumnValue(Columns.Diferenca, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Diferenca, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ReconciliacaoBancaria")> _
		Public Property Fk_ReconciliacaoBancaria() As Integer
			Get
				' A missing parent link reads as 0; Fk_ReconciliacaoBancariaHasValue reports
				' whether a key is really stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ReconciliacaoBancaria)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ReconciliacaoBancaria, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ReconciliacaoBancariaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ReconciliacaoBancaria) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ReconciliacaoBancaria)
				If Not value Then
					SetColumnValue(Columns.Fk_ReconciliacaoBancaria, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ReconciliacaoBancaria, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' Reads 1900-01-01 when null, the same date its HasValue setter writes when
				' turning a null into a value.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Tipo")> _
		Public Property Tipo() As String
			Get
				' Unlike the decimal and date properties, Tipo has no fallback and no HasValue
				' companion; it returns whatever GetColumnValue yields for the string column.
				Return GetColumnValue(Of String)(Columns.Tipo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Tipo, value)
			End Set
		End Property

		<XmlAttribute("Valor")> _
		Public Property Valor() As Decimal
			Get
				' A null Valor reads as 0, the same rule as Diferenca.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Valor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorHasValue() As Boolean
			Get
				' Checks the stored nullable value directly, so it stays False for a null Valor
				' even though Valor reads 0.
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor)
				If Not value Then
					SetColumnValue(Columns.Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 is the key column, the first one added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ReconciliacaoBancariaDiferencaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataAnulacaoDiferencaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataDiferencaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DiferencaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ReconciliacaoBancariaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Tipo is the seventh column added, so it sits at index 6; these indexes must stay in step
		''' with the Add order.
		''' </summary>
		Public Shared ReadOnly Property TipoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names passed to GetColumnValue and SetColumnValue. The instance field x is
		''' present because a VB structure must declare at least one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ReconciliacaoBancariaDiferenca As String = "PK_ReconciliacaoBancariaDiferenca"
			Public Shared DataAnulacaoDiferenca As String = "DataAnulacaoDiferenca"
			Public Shared DataDiferenca As String = "DataDiferenca"
			Public Shared Diferenca As String = "Diferenca"
			Public Shared Fk_ReconciliacaoBancaria As String = "FK_ReconciliacaoBancaria"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared Tipo As String = "Tipo"
			Public Shared Valor As String = "Valor"
		End Structure
#End Region
	End Class
End Namespace
