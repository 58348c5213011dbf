Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_ContaGerencia table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ContaGerencium
		Inherits ActiveRecord(Of ContaGerencium)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved record. The schema is built first so that SetDefaults and later
		''' column access have the table definition. MarkNew comes last so that a save of this
		''' instance is treated as an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, neither SetDefaults nor ForceDefaults runs, so this
		''' constructor applies no defaults to the columns.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps SetDefaults. Three of the four constructors call it; the useDatabaseDefaults
		''' constructor does not.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_ContaGerencia matches keyID. Defaults are applied before the
		''' load, and the record is not marked new here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. Pass a name from the Columns structure, such as
		''' Columns.NumeroActa, so that the name matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Runs first in every constructor and is also called from Schema, so the shared table
		''' definition exists before any column is touched.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand while BaseSchema is still Nothing. This lets shared members
		''' such as CreateQuery and the typed column accessors be used before any record exists.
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
			' The column list is built and registered with the provider only while
			' IsSchemaInitialized is false, not on every constructor call.
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named SubSonicProviderSase. The same name is
				' used again when the finished schema is registered, so both must change together.
				Dim schema As New TableSchema.Table("S_ContaGerencia", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Only this key column is non-nullable and auto-incremented. Every other column
				' below is nullable, which is why the non-string ones come with a value property
				' and a HasValue property.
				Dim colvarPk_ContaGerencia As New TableSchema.TableColumn(schema)
				colvarPk_ContaGerencia.ColumnName = "PK_ContaGerencia"
				colvarPk_ContaGerencia.DataType = DbType.Int32
				colvarPk_ContaGerencia.MaxLength = 0
				colvarPk_ContaGerencia.AutoIncrement = True
				colvarPk_ContaGerencia.IsNullable = False
				colvarPk_ContaGerencia.IsPrimaryKey = True
				colvarPk_ContaGerencia.IsForeignKey = False
				colvarPk_ContaGerencia.IsReadOnly = False
				schema.Columns.Add(colvarPk_ContaGerencia)

				' From here the blocks run in a fixed order that the typed column accessors depend
				' on, from Activa at index 1 through ValorJuros at index 11.
				Dim colvarActiva As New TableSchema.TableColumn(schema)
				colvarActiva.ColumnName = "Activa"
				colvarActiva.DataType = DbType.Boolean
				colvarActiva.MaxLength = 0
				colvarActiva.AutoIncrement = False
				colvarActiva.IsNullable = True
				colvarActiva.IsPrimaryKey = False
				colvarActiva.IsForeignKey = False
				colvarActiva.IsReadOnly = False
				schema.Columns.Add(colvarActiva)

				Dim colvarDataAprovacao As New TableSchema.TableColumn(schema)
				colvarDataAprovacao.ColumnName = "DataAprovacao"
				colvarDataAprovacao.DataType = DbType.DateTime
				colvarDataAprovacao.MaxLength = 0
				colvarDataAprovacao.AutoIncrement = False
				colvarDataAprovacao.IsNullable = True
				colvarDataAprovacao.IsPrimaryKey = False
				colvarDataAprovacao.IsForeignKey = False
				colvarDataAprovacao.IsReadOnly = False
				schema.Columns.Add(colvarDataAprovacao)

				Dim colvarDataFim As New TableSchema.TableColumn(schema)
				colvarDataFim.ColumnName = "DataFim"
				colvarDataFim.DataType = DbType.DateTime
				colvarDataFim.MaxLength = 0
				colvarDataFim.AutoIncrement = False
				colvarDataFim.IsNullable = True
				colvarDataFim.IsPrimaryKey = False
				colvarDataFim.IsForeignKey = False
				colvarDataFim.IsReadOnly = False
				schema.Columns.Add(colvarDataFim)

				Dim colvarDataInicio As New TableSchema.TableColumn(schema)
				colvarDataInicio.ColumnName = "DataInicio"
				colvarDataInicio.DataType = DbType.DateTime
				colvarDataInicio.MaxLength = 0
				colvarDataInicio.AutoIncrement = False
				colvarDataInicio.IsNullable = True
				colvarDataInicio.IsPrimaryKey = False
				colvarDataInicio.IsForeignKey = False
				colvarDataInicio.IsReadOnly = False
				schema.Columns.Add(colvarDataInicio)

				' DescActa and Descricao are nullable strings; their properties pass through
				' whatever GetColumnValue returns, with no substitute for null.
				Dim colvarDescActa As New TableSchema.TableColumn(schema)
				colvarDescActa.ColumnName = "DescActa"
				colvarDescActa.DataType = DbType.String
				colvarDescActa.MaxLength = 0
				colvarDescActa.AutoIncrement = False
				colvarDescActa.IsNullable = True
				colvarDescActa.IsPrimaryKey = False
				colvarDescActa.IsForeignKey = False
				colvarDescActa.IsReadOnly = False
				schema.Columns.Add(colvarDescActa)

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

				Dim colvarNumeroActa As New TableSchema.TableColumn(schema)
				colvarNumeroActa.ColumnName = "NumeroActa"
				colvarNumeroActa.DataType = DbType.Int32
				colvarNumeroActa.MaxLength = 0
				colvarNumeroActa.AutoIncrement = False
				colvarNumeroActa.IsNullable = True
				colvarNumeroActa.IsPrimaryKey = False
				colvarNumeroActa.IsForeignKey = False
				colvarNumeroActa.IsReadOnly = False
				schema.Columns.Add(colvarNumeroActa)

				' The three decimal amount columns are nullable, and their properties read null as
				' 0.
				Dim colvarValorCheques As New TableSchema.TableColumn(schema)
				colvarValorCheques.ColumnName = "ValorCheques"
				colvarValorCheques.DataType = DbType.Decimal
				colvarValorCheques.MaxLength = 0
				colvarValorCheques.AutoIncrement = False
				colvarValorCheques.IsNullable = True
				colvarValorCheques.IsPrimaryKey = False
				colvarValorCheques.IsForeignKey = False
				colvarValorCheques.IsReadOnly = False
				schema.Columns.Add(colvarValorCheques)

				Dim colvarValorDepositos As New TableSchema.TableColumn(schema)
				colvarValorDepositos.ColumnName = "ValorDepositos"
				colvarValorDepositos.DataType = DbType.Decimal
				colvarValorDepositos.MaxLength = 0
				colvarValorDepositos.AutoIncrement = False
				colvarValorDepositos.IsNullable = True
				colvarValorDepositos.IsPrimaryKey = False
				colvarValorDepositos.IsForeignKey = False
				colvarValorDepositos.IsReadOnly = False
				schema.Columns.Add(colvarValorDepositos)

				Dim colvarValorJuros As New TableSchema.TableColumn(schema)
				colvarValorJuros.ColumnName = "ValorJuros"
				colvarValorJuros.DataType = DbType.Decimal
				colvarValorJuros.MaxLength = 0
				colvarValorJuros.AutoIncrement = False
				colvarValorJuros.IsNullable = True
				colvarValorJuros.IsPrimaryKey = False
				colvarValorJuros.IsForeignKey = False
				colvarValorJuros.IsReadOnly = False
				schema.Columns.Add(colvarValorJuros)

				' BaseSchema is assigned only after all twelve columns are added. The same schema
				' is then registered with the provider under S_ContaGerencia.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_ContaGerencia", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over this table. It goes through Schema, so the definition is built even
		''' if no record has been constructed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ContaGerencia")> _
		Public Property Pk_ContaGerencia() As Integer
			Get
				' The key is read as a plain Integer with no null check, because the key column is
				' declared non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_ContaGerencia)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ContaGerencia, value)
			End Set
		End Property

		<XmlAttribute("Activa")> _
		Public Property Activa() As Boolean
			Get
				' Null reads as False, so an unset flag and an explicit False look the same here;
				' ActivaHasValue tells them apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activa)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Activa, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ActivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Activa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to Nothing. True writes False only when the column is
				' null and otherwise keeps the stored value. Example: a stored True set to True
				' stays True; a null set to True becomes False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activa)
				If Not value Then
					SetColumnValue(Columns.Activa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activa, False)
				End If
			End Set
		End Property

		<XmlAttribute("DataAprovacao")> _
		Public Property DataAprovacao() As DateTime
			Get
				' Null reads as 1 January 1900, the fallback used by every date property in this
				' class. Check DataAprovacaoHasValue rather than testing for that date, because a
				' stored 1 January 1900 reads the same.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAprovacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataAprovacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataAprovacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAprovacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column stores 1 January 1900, the same value the getter
				' already showed, so DataAprovacao reads the same before and after.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAprovacao)
				If Not value Then
					SetColumnValue(Columns.DataAprovacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataAprovacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataFim")> _
		Public Property DataFim() As DateTime
			Get
				' Follows the same null-to-1900 rule as DataAprovacao.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFim)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataFim, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataFimHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFim) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the same clear-or-fill rule as DataAprovacaoHasValue.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFim)
				If Not value Then
					SetColumnValue(Columns.DataFim, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataFim, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataInicio")> _
		Public Property DataInicio() As DateTime
			Get
				' Follows the same rule. Code comparing DataInicio with DataFim should check both
				' HasValue flags, because two null dates both read as 1 January 1900 and compare
				' equal.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataInicio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataInicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio)
				If Not value Then
					SetColumnValue(Columns.DataInicio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataInicio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DescActa")> _
		Public Property DescActa() As String
			Get
				' There is no substitute for null: whatever GetColumnValue returns for a null
				' column goes straight to the caller.
				Return GetColumnValue(Of String)(Columns.DescActa)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescActa, value)
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' Null reads as 1 January 1900; ModifiedOnHasValue tells a missing value apart.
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

		<XmlAttribute("NumeroActa")> _
		Public Property NumeroActa() As Integer
			Get
				' Null reads as 0, so an unset NumeroActa and a stored 0 look alike; check
				' NumeroActaHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroActa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroActa, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroActaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroActa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes Nothing; True writes 0 only if the column is currently null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroActa)
				If Not value Then
					SetColumnValue(Columns.NumeroActa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroActa, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ValorCheques")> _
		Public Property ValorCheques() As Decimal
			Get
				' Null reads as 0, so summing ValorCheques, ValorDepositos and ValorJuros across
				' records counts missing amounts as zero.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorCheques)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorCheques, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorChequesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorCheques) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' All three amount flags share this clear-or-fill rule. False stores Nothing, and
				' True stores 0 only over a null and keeps any existing amount; for example,
				' 150.25 stays 150.25.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorCheques)
				If Not value Then
					SetColumnValue(Columns.ValorCheques, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorCheques, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ValorDepositos")> _
		Public Property ValorDepositos() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorDepositos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorDepositos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorDepositosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorDepositos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorDepositos)
				If Not value Then
					SetColumnValue(Columns.ValorDepositos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDepositos, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ValorJuros")> _
		Public Property ValorJuros() As Decimal
			Get
				' Follows the same null-to-0 rule as the other amounts.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorJuros)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorJuros, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorJurosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorJuros) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the same rule as ValorChequesHasValue.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorJuros)
				If Not value Then
					SetColumnValue(Columns.ValorJuros, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorJuros, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ContaGerenciaColumn() As TableSchema.TableColumn
			Get
				' Index 0 is the first column added in GetTableSchema, and indexes 1 to 11 below
				' follow the same insertion order.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ActivaColumn() As TableSchema.TableColumn
			Get
				' Returns the column by position rather than by name, so it depends on the block
				' order in GetTableSchema.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataAprovacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataFimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DescActaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroActaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property ValorChequesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property ValorDepositosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property ValorJurosColumn() As TableSchema.TableColumn
			Get
				' Index 11 is the last column added, ValorJuros. Adding a column anywhere but at
				' the end of GetTableSchema would shift these indexes.
				Return Schema.Columns(11)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds shared column-name strings used as keys by every property getter and setter and
		''' suitable for LoadByParam. Their values must match the ColumnName values set in
		''' GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ContaGerencia As String = "PK_ContaGerencia"
			Public Shared Activa As String = "Activa"
			Public Shared DataAprovacao As String = "DataAprovacao"
			Public Shared DataFim As String = "DataFim"
			Public Shared DataInicio As String = "DataInicio"
			Public Shared DescActa As String = "DescActa"
			Public Shared Descricao As String = "Descricao"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared NumeroActa As String = "NumeroActa"
			Public Shared ValorCheques As String = "ValorCheques"
			Public Shared ValorDepositos As String = "ValorDepositos"
			Public Shared ValorJuros As String = "ValorJuros"
		End Structure
#End Region
	End Class
End Namespace
