Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the FolhasVencimentosDescricao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FolhasVencimentosDescricao
		Inherits ActiveRecord(Of FolhasVencimentosDescricao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' New, unsaved record: the schema is ensured, SetDefaults runs, and MarkNew flags the
		''' instance for insertion.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Does not call InitSetDefaults. With useDatabaseDefaults False, neither SetDefaults nor
		''' ForceDefaults runs before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Reached from the parameterless, key and column constructors only.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults first, then LoadByKey with keyID passed on as Object.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is expected to be a Columns value such as Columns.Fk_FolhaVencimentos, with
		''' the value to match in columnValue.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor starts here. The real work happens in GetTableSchema and only while
		''' IsSchemaInitialized is False.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds the schema when BaseSchema is Nothing. This is what lets CreateQuery and
		''' the eleven typed column accessors run before any instance is created.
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
		''' Describes FolhasVencimentosDescricao in the dbo schema with eleven columns, assigns it
		''' to BaseSchema and registers it with the SubSonicProviderPessoal provider. The Add order
		''' here defines indices 0 through 10 used by the typed column properties, so inserting or
		''' moving a column means renumbering those accessors.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("FolhasVencimentosDescricao", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity primary key: the only auto-increment, non-nullable column in this
				' table.
				Dim colvarPk_FolhasVencimentosDescricao As New TableSchema.TableColumn(schema)
				colvarPk_FolhasVencimentosDescricao.ColumnName = "PK_FolhasVencimentosDescricao"
				colvarPk_FolhasVencimentosDescricao.DataType = DbType.Int32
				colvarPk_FolhasVencimentosDescricao.MaxLength = 0
				colvarPk_FolhasVencimentosDescricao.AutoIncrement = True
				colvarPk_FolhasVencimentosDescricao.IsNullable = False
				colvarPk_FolhasVencimentosDescricao.IsPrimaryKey = True
				colvarPk_FolhasVencimentosDescricao.IsForeignKey = False
				colvarPk_FolhasVencimentosDescricao.IsReadOnly = False
				schema.Columns.Add(colvarPk_FolhasVencimentosDescricao)

				' Nullable integer, not flagged as a foreign key in this schema.
				Dim colvarFk_FolhaVencimentos As New TableSchema.TableColumn(schema)
				colvarFk_FolhaVencimentos.ColumnName = "FK_FolhaVencimentos"
				colvarFk_FolhaVencimentos.DataType = DbType.Int32
				colvarFk_FolhaVencimentos.MaxLength = 0
				colvarFk_FolhaVencimentos.AutoIncrement = False
				colvarFk_FolhaVencimentos.IsNullable = True
				colvarFk_FolhaVencimentos.IsPrimaryKey = False
				colvarFk_FolhaVencimentos.IsForeignKey = False
				colvarFk_FolhaVencimentos.IsReadOnly = False
				schema.Columns.Add(colvarFk_FolhaVencimentos)

				' ValorFolha and NumeroFolha are both nullable Double columns. Their properties
				' map NULL to 0 and offer HasValue companions.
				Dim colvarValorFolha As New TableSchema.TableColumn(schema)
				colvarValorFolha.ColumnName = "ValorFolha"
				colvarValorFolha.DataType = DbType.Double
				colvarValorFolha.MaxLength = 0
				colvarValorFolha.AutoIncrement = False
				colvarValorFolha.IsNullable = True
				colvarValorFolha.IsPrimaryKey = False
				colvarValorFolha.IsForeignKey = False
				colvarValorFolha.IsReadOnly = False
				schema.Columns.Add(colvarValorFolha)

				' The string columns EntidadePatronalSS, Descricao, the two other EntidadePatronal
				' columns, CreatedBy and ModifiedBy are all nullable. None of them has a HasValue
				' property, so their getters can return Nothing.
				Dim colvarEntidadePatronalSS As New TableSchema.TableColumn(schema)
				colvarEntidadePatronalSS.ColumnName = "EntidadePatronalSS"
				colvarEntidadePatronalSS.DataType = DbType.String
				colvarEntidadePatronalSS.MaxLength = 0
				colvarEntidadePatronalSS.AutoIncrement = False
				colvarEntidadePatronalSS.IsNullable = True
				colvarEntidadePatronalSS.IsPrimaryKey = False
				colvarEntidadePatronalSS.IsForeignKey = False
				colvarEntidadePatronalSS.IsReadOnly = False
				schema.Columns.Add(colvarEntidadePatronalSS)

				Dim colvarNumeroFolha As New TableSchema.TableColumn(schema)
				colvarNumeroFolha.ColumnName = "NumeroFolha"
				colvarNumeroFolha.DataType = DbType.Double
				colvarNumeroFolha.MaxLength = 0
				colvarNumeroFolha.AutoIncrement = False
				colvarNumeroFolha.IsNullable = True
				colvarNumeroFolha.IsPrimaryKey = False
				colvarNumeroFolha.IsForeignKey = False
				colvarNumeroFolha.IsReadOnly = False
				schema.Columns.Add(colvarNumeroFolha)

				' The only DateTime column. Its property substitutes a fixed sentinel DateTime for
				' NULL instead of 0.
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

				Dim colvarEntidadePatronalADSE As New TableSchema.TableColumn(schema)
				colvarEntidadePatronalADSE.ColumnName = "EntidadePatronalADSE"
				colvarEntidadePatronalADSE.DataType = DbType.String
				colvarEntidadePatronalADSE.MaxLength = 0
				colvarEntidadePatronalADSE.AutoIncrement = False
				colvarEntidadePatronalADSE.IsNullable = True
				colvarEntidadePatronalADSE.IsPrimaryKey = False
				colvarEntidadePatronalADSE.IsForeignKey = False
				colvarEntidadePatronalADSE.IsReadOnly = False
				schema.Columns.Add(colvarEntidadePatronalADSE)

				Dim colvarEntidadePatronalCGA As New TableSchema.TableColumn(schema)
				colvarEntidadePatronalCGA.ColumnName = "EntidadePatronalCGA"
				colvarEntidadePatronalCGA.DataType = DbType.String
				colvarEntidadePatronalCGA.MaxLength = 0
				colvarEntidadePatronalCGA.AutoIncrement = False
				colvarEntidadePatronalCGA.IsNullable = True
				colvarEntidadePatronalCGA.IsPrimaryKey = False
				colvarEntidadePatronalCGA.IsForeignKey = False
				colvarEntidadePatronalCGA.IsReadOnly = False
				schema.Columns.Add(colvarEntidadePatronalCGA)

				' CreatedBy and ModifiedBy are ordinary string columns here. Nothing in this class
				' fills them in, so callers set them like any other property.
				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				colvarCreatedBy.MaxLength = 0
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 0
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

				' BaseSchema is set before registration, ending the lazy rebuild in Schema.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("FolhasVencimentosDescricao", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a query from Schema, which is constructed on first use if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_FolhasVencimentosDescricao")> _
		Public Property Pk_FolhasVencimentosDescricao() As Integer
			Get
				' Read as a non-nullable Integer, matching the non-nullable key column.
				Return GetColumnValue(Of Integer)(Columns.Pk_FolhasVencimentosDescricao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FolhasVencimentosDescricao, value)
			End Set
		End Property

		<XmlAttribute("Fk_FolhaVencimentos")> _
		Public Property Fk_FolhaVencimentos() As Integer
			Get
				' NULL is reported as 0. Fk_FolhaVencimentosHasValue separates a real 0 from a
				' missing value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaVencimentos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FolhaVencimentos, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. False writes Nothing. True writes 0 only when the column is NULL,
		''' so an existing 15 stays 15.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FolhaVencimentosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaVencimentos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaVencimentos)
				If Not value Then
					SetColumnValue(Columns.Fk_FolhaVencimentos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FolhaVencimentos, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ValorFolha")> _
		Public Property ValorFolha() As Double
			Get
				' A NULL amount reads as 0, so an amount that was never entered is
				' indistinguishable from a zero amount without ValorFolhaHasValue.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorFolha)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorFolha, value)
			End Set
		End Property

		''' <summary>
		''' False clears the amount to NULL. True fills NULL with 0 and leaves an existing amount
		''' such as 1250.5 unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorFolhaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorFolha) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorFolha)
				If Not value Then
					SetColumnValue(Columns.ValorFolha, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorFolha, 0)
				End If
			End Set
		End Property

		<XmlAttribute("EntidadePatronalSS")> _
		Public Property EntidadePatronalSS() As String
			Get
				' Returned as GetColumnValue(Of String) gives it. There is no substitute for NULL,
				' unlike the numeric properties.
				Return GetColumnValue(Of String)(Columns.EntidadePatronalSS)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EntidadePatronalSS, value)
			End Set
		End Property

		<XmlAttribute("NumeroFolha")> _
		Public Property NumeroFolha() As Double
			Get
				' Stored and exposed as Double despite being a sheet number. NULL reads as 0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumeroFolha)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.NumeroFolha, value)
			End Set
		End Property

		''' <summary>
		''' Same behaviour as ValorFolhaHasValue: False clears, True turns NULL into 0 and keeps any
		''' stored number.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroFolhaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.NumeroFolha) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumeroFolha)
				If Not value Then
					SetColumnValue(Columns.NumeroFolha, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroFolha, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataPagamento")> _
		Public Property DataPagamento() As DateTime
			Get
				' For NULL, the getter returns the fixed DateTime built on the next line rather
				' than DateTime.MinValue. Callers comparing dates should check
				' DataPagamentoHasValue first.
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

		''' <summary>
		''' False writes Nothing. True writes the same sentinel DateTime the getter uses, but only
		''' if the column is NULL, so an existing payment date is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataPagamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPagamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPagamento)
				If Not value Then
					SetColumnValue(Columns.DataPagamento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataPagamento, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				' A NULL column comes back as Nothing. No HasValue property exists for this or the
				' other string columns.
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("EntidadePatronalADSE")> _
		Public Property EntidadePatronalADSE() As String
			Get
				Return GetColumnValue(Of String)(Columns.EntidadePatronalADSE)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EntidadePatronalADSE, value)
			End Set
		End Property

		<XmlAttribute("EntidadePatronalCGA")> _
		Public Property EntidadePatronalCGA() As String
			Get
				Return GetColumnValue(Of String)(Columns.EntidadePatronalCGA)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EntidadePatronalCGA, value)
			End Set
		End Property

		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				' No value is supplied automatically here. The caller sets it like any other
				' string property.
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 of Schema.Columns, the primary key. The indices in this region follow the Add
		''' order in GetTableSchema one to one.
		''' </summary>
		Public Shared ReadOnly Property Pk_FolhasVencimentosDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FolhaVencimentosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 is ValorFolha, the third column added.
		''' </summary>
		Public Shared ReadOnly Property ValorFolhaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property EntidadePatronalSSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroFolhaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 is DataPagamento, the sixth column added.
		''' </summary>
		Public Shared ReadOnly Property DataPagamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property EntidadePatronalADSEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property EntidadePatronalCGAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Index 10 is ModifiedBy, the last of the eleven columns added.
		''' </summary>
		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Property-to-column name map for GetColumnValue and SetColumnValue. Each value must match
		''' a ColumnName from GetTableSchema, for example Fk_FolhaVencimentos holds
		''' "FK_FolhaVencimentos".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Required because a Visual Basic structure must contain at least one instance member,
			''' and shared fields do not count.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_FolhasVencimentosDescricao As String = "PK_FolhasVencimentosDescricao"
			Public Shared Fk_FolhaVencimentos As String = "FK_FolhaVencimentos"
			Public Shared ValorFolha As String = "ValorFolha"
			Public Shared EntidadePatronalSS As String = "EntidadePatronalSS"
			Public Shared NumeroFolha As String = "NumeroFolha"
			Public Shared DataPagamento As String = "DataPagamento"
			Public Shared Descricao As String = "Descricao"
			Public Shared EntidadePatronalADSE As String = "EntidadePatronalADSE"
			Public Shared EntidadePatronalCGA As String = "EntidadePatronalCGA"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared ModifiedBy As String = "ModifiedBy"
		End Structure
#End Region
	End Class
End Namespace
