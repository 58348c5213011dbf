Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_AnoEconomico table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AnoEconomico
		Inherits ActiveRecord(Of AnoEconomico)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Schema first, then SetDefaults, then MarkNew, so a later save inserts this record as a
		''' new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False applies no defaults at all, leaving every column unset until assigned; True forces
		''' the defaults through ForceDefaults.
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
		''' Loads the row whose primary key equals keyID; MarkNew is not called, so the loaded state
		''' comes from LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by comparing columnName with columnValue; use a Columns string, for example
		''' Columns.Fk_Escola, so the name matches a column defined below.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema lazily when no instance has been created, so the nine typed
				' column properties and CreateQuery always see a populated schema.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Skips the build once the base class reports the schema initialized, so the columns
			' are added and the schema registered a single time.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_AnoEconomico", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the nine Columns.Add calls sets the indexes 0 to 8 used by the
				' typed column properties; adding or moving a column here changes every later
				' index.
				Dim colvarPk_AnoEconomico As New TableSchema.TableColumn(schema)
				colvarPk_AnoEconomico.ColumnName = "PK_AnoEconomico"
				colvarPk_AnoEconomico.DataType = DbType.Int32
				colvarPk_AnoEconomico.MaxLength = 0
				' Auto-increment primary key, filled in by the database on insert.
				colvarPk_AnoEconomico.AutoIncrement = True
				colvarPk_AnoEconomico.IsNullable = False
				colvarPk_AnoEconomico.IsPrimaryKey = True
				colvarPk_AnoEconomico.IsForeignKey = False
				colvarPk_AnoEconomico.IsReadOnly = False
				schema.Columns.Add(colvarPk_AnoEconomico)

				Dim colvarActivo As New TableSchema.TableColumn(schema)
				colvarActivo.ColumnName = "Activo"
				' A nullable Boolean, so the column holds true, false or null; the Activo property
				' below reads null as False.
				colvarActivo.DataType = DbType.Boolean
				colvarActivo.MaxLength = 0
				colvarActivo.AutoIncrement = False
				colvarActivo.IsNullable = True
				colvarActivo.IsPrimaryKey = False
				colvarActivo.IsForeignKey = False
				colvarActivo.IsReadOnly = False
				schema.Columns.Add(colvarActivo)

				Dim colvarAnoEconomicoX As New TableSchema.TableColumn(schema)
				' The ColumnName is AnoEconomico while the variable, the property and the Columns
				' field all use AnoEconomicoX; the lookups work because Columns.AnoEconomicoX
				' holds the string AnoEconomico.
				colvarAnoEconomicoX.ColumnName = "AnoEconomico"
				colvarAnoEconomicoX.DataType = DbType.String
				colvarAnoEconomicoX.MaxLength = 0
				colvarAnoEconomicoX.AutoIncrement = False
				colvarAnoEconomicoX.IsNullable = True
				colvarAnoEconomicoX.IsPrimaryKey = False
				colvarAnoEconomicoX.IsForeignKey = False
				colvarAnoEconomicoX.IsReadOnly = False
				schema.Columns.Add(colvarAnoEconomicoX)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				' Nullable foreign key to S_Escola, so a row may exist without a school.
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "S_Escola"
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarSaldoInicialCredito As New TableSchema.TableColumn(schema)
				colvarSaldoInicialCredito.ColumnName = "SaldoInicialCredito"
				' The four balances and the total are nullable decimals, each read as 0 when null
				' by its property.
				colvarSaldoInicialCredito.DataType = DbType.Decimal
				colvarSaldoInicialCredito.MaxLength = 0
				colvarSaldoInicialCredito.AutoIncrement = False
				colvarSaldoInicialCredito.IsNullable = True
				colvarSaldoInicialCredito.IsPrimaryKey = False
				colvarSaldoInicialCredito.IsForeignKey = False
				colvarSaldoInicialCredito.IsReadOnly = False
				schema.Columns.Add(colvarSaldoInicialCredito)

				Dim colvarSaldoInicialDebito As New TableSchema.TableColumn(schema)
				colvarSaldoInicialDebito.ColumnName = "SaldoInicialDebito"
				colvarSaldoInicialDebito.DataType = DbType.Decimal
				colvarSaldoInicialDebito.MaxLength = 0
				colvarSaldoInicialDebito.AutoIncrement = False
				colvarSaldoInicialDebito.IsNullable = True
				colvarSaldoInicialDebito.IsPrimaryKey = False
				colvarSaldoInicialDebito.IsForeignKey = False
				colvarSaldoInicialDebito.IsReadOnly = False
				schema.Columns.Add(colvarSaldoInicialDebito)

				Dim colvarSaldoInicialDeposito As New TableSchema.TableColumn(schema)
				colvarSaldoInicialDeposito.ColumnName = "SaldoInicialDeposito"
				colvarSaldoInicialDeposito.DataType = DbType.Decimal
				colvarSaldoInicialDeposito.MaxLength = 0
				colvarSaldoInicialDeposito.AutoIncrement = False
				colvarSaldoInicialDeposito.IsNullable = True
				colvarSaldoInicialDeposito.IsPrimaryKey = False
				colvarSaldoInicialDeposito.IsForeignKey = False
				colvarSaldoInicialDeposito.IsReadOnly = False
				schema.Columns.Add(colvarSaldoInicialDeposito)

				Dim colvarSaldoInicialNumerario As New TableSchema.TableColumn(schema)
				colvarSaldoInicialNumerario.ColumnName = "SaldoInicialNumerario"
				colvarSaldoInicialNumerario.DataType = DbType.Decimal
				colvarSaldoInicialNumerario.MaxLength = 0
				colvarSaldoInicialNumerario.AutoIncrement = False
				colvarSaldoInicialNumerario.IsNullable = True
				colvarSaldoInicialNumerario.IsPrimaryKey = False
				colvarSaldoInicialNumerario.IsForeignKey = False
				colvarSaldoInicialNumerario.IsReadOnly = False
				schema.Columns.Add(colvarSaldoInicialNumerario)

				Dim colvarSaldoInicialTotal As New TableSchema.TableColumn(schema)
				' Stored as its own column; nothing in this class derives it from the four
				' balances above, so it is only as current as the last value assigned.
				colvarSaldoInicialTotal.ColumnName = "SaldoInicialTotal"
				colvarSaldoInicialTotal.DataType = DbType.Decimal
				colvarSaldoInicialTotal.MaxLength = 0
				colvarSaldoInicialTotal.AutoIncrement = False
				colvarSaldoInicialTotal.IsNullable = True
				colvarSaldoInicialTotal.IsPrimaryKey = False
				colvarSaldoInicialTotal.IsForeignKey = False
				colvarSaldoInicialTotal.IsReadOnly = False
				schema.Columns.Add(colvarSaldoInicialTotal)

				BaseSchema = schema
				' Registers the schema with the provider named in the Table constructor above,
				' under the same table name.
				DataService.Providers("SubSonicProviderSase").AddSchema("S_AnoEconomico", schema)
			End If
		End Sub

		''' <summary>
		''' Uses the Schema property so the schema is built before the query is created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_AnoEconomico")> _
		Public Property Pk_AnoEconomico() As Integer
			Get
				' Read as a plain Integer because the key column is declared not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_AnoEconomico)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AnoEconomico, value)
			End Set
		End Property

		<XmlAttribute("Activo")> _
		Public Property Activo() As Boolean
			Get
				' Null reads as False, so an unset Activo looks the same as an explicit False;
				' ActivoHasValue tells them apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Activo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ActivoHasValue() As Boolean
			Get
				' XmlIgnore leaves this flag out of XML, so a null Activo is written as False and
				' reads back as a stored False.
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				' False stores null; True stores False only when the column is null, so an
				' existing True is kept.
				If Not value Then
					SetColumnValue(Columns.Activo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activo, False)
				End If
			End Set
		End Property

		<XmlAttribute("AnoEconomicoX")> _
		Public Property AnoEconomicoX() As String
			Get
				' Returned as is, so a null column comes back as Nothing; unlike the other
				' nullable columns it has no HasValue companion.
				Return GetColumnValue(Of String)(Columns.AnoEconomicoX)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoEconomicoX, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' Null reads as 0, making a row without a school look like one pointing at 0;
				' check Fk_EscolaHasValue first.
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
				' False clears the school link to null; True writes 0 only when it is null, so an
				' existing 3 stays 3.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("SaldoInicialCredito")> _
		Public Property SaldoInicialCredito() As Decimal
			Get
				' Null reads as 0, so an unset balance and a balance of 0 give the same value
				' here; SaldoInicialCreditoHasValue tells them apart.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.SaldoInicialCredito)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.SaldoInicialCredito, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SaldoInicialCreditoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.SaldoInicialCredito) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null; True stores 0 only when the column is null, so a stored
				' 150.25 is kept.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.SaldoInicialCredito)
				If Not value Then
					SetColumnValue(Columns.SaldoInicialCredito, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SaldoInicialCredito, 0)
				End If
			End Set
		End Property

		<XmlAttribute("SaldoInicialDebito")> _
		Public Property SaldoInicialDebito() As Decimal
			Get
				' Same null-to-0 mapping as SaldoInicialCredito; use SaldoInicialDebitoHasValue to
				' detect an unset balance.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.SaldoInicialDebito)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.SaldoInicialDebito, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SaldoInicialDebitoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.SaldoInicialDebito) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null; True fills only a null with 0 and leaves a stored amount
				' unchanged.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.SaldoInicialDebito)
				If Not value Then
					SetColumnValue(Columns.SaldoInicialDebito, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SaldoInicialDebito, 0)
				End If
			End Set
		End Property

		<XmlAttribute("SaldoInicialDeposito")> _
		Public Property SaldoInicialDeposito() As Decimal
			Get
				' Null reads as 0; SaldoInicialDepositoHasValue distinguishes an unset deposit
				' balance from 0.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.SaldoInicialDeposito)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.SaldoInicialDeposito, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SaldoInicialDepositoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.SaldoInicialDeposito) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null; True writes 0 only when the column is null, never over an
				' existing amount.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.SaldoInicialDeposito)
				If Not value Then
					SetColumnValue(Columns.SaldoInicialDeposito, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SaldoInicialDeposito, 0)
				End If
			End Set
		End Property

		<XmlAttribute("SaldoInicialNumerario")> _
		Public Property SaldoInicialNumerario() As Decimal
			Get
				' Null reads as 0; check SaldoInicialNumerarioHasValue before treating 0 as a real
				' balance.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.SaldoInicialNumerario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.SaldoInicialNumerario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SaldoInicialNumerarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.SaldoInicialNumerario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null; True fills a null with 0 and keeps any stored amount.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.SaldoInicialNumerario)
				If Not value Then
					SetColumnValue(Columns.SaldoInicialNumerario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SaldoInicialNumerario, 0)
				End If
			End Set
		End Property

		<XmlAttribute("SaldoInicialTotal")> _
		Public Property SaldoInicialTotal() As Decimal
			Get
				' Null reads as 0, and the value is whatever was stored; setting the four balances
				' does not update it.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.SaldoInicialTotal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.SaldoInicialTotal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SaldoInicialTotalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.SaldoInicialTotal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null; True writes 0 only if the total is null, so a stored total
				' such as 900 stays 900.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.SaldoInicialTotal)
				If Not value Then
					SetColumnValue(Columns.SaldoInicialTotal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SaldoInicialTotal, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_AnoEconomicoColumn() As TableSchema.TableColumn
			Get
				' Index 0 is the primary key, the first column added in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ActivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoEconomicoXColumn() As TableSchema.TableColumn
			Get
				' Index 2 returns the column named AnoEconomico, the third one added.
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				' Index 3 must stay in step with the position of FK_Escola in GetTableSchema.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property SaldoInicialCreditoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property SaldoInicialDebitoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property SaldoInicialDepositoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property SaldoInicialNumerarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property SaldoInicialTotalColumn() As TableSchema.TableColumn
			Get
				' Index 8 is the last of the nine columns; adding a column after it leaves these
				' indexes unchanged.
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A VB Structure must contain an instance member, so this field exists only to make
			''' the type valid.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_AnoEconomico As String = "PK_AnoEconomico"
			Public Shared Activo As String = "Activo"
			''' <summary>
			''' The field name ends in X but the value is the real column name AnoEconomico, which
			''' the property accessors pass to GetColumnValue and SetColumnValue.
			''' </summary>
			Public Shared AnoEconomicoX As String = "AnoEconomico"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared SaldoInicialCredito As String = "SaldoInicialCredito"
			Public Shared SaldoInicialDebito As String = "SaldoInicialDebito"
			Public Shared SaldoInicialDeposito As String = "SaldoInicialDeposito"
			Public Shared SaldoInicialNumerario As String = "SaldoInicialNumerario"
			''' <summary>
			''' Each string must equal its ColumnName in GetTableSchema exactly, or the accessor for
			''' that column finds no match.
			''' </summary>
			Public Shared SaldoInicialTotal As String = "SaldoInicialTotal"
		End Structure
#End Region
	End Class
End Namespace
