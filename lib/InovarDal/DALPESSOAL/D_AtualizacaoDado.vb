Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_AtualizacaoDados table.
	''' </summary>
	<Serializable()> _
	Public Partial Class D_AtualizacaoDado
		Inherits ActiveRecord(Of D_AtualizacaoDado)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps one row of the dbo.D_AtualizacaoDados table onto a SubSonic ActiveRecord that talks
		''' to the SubSonicProviderPessoal provider; the class name lacks the table's final s. Every
		''' constructor runs SetSQLProps first, so the eight-column schema exists and is registered.
		''' After that, a constructor either applies defaults and marks the record new, or loads an
		''' existing row by key or by one column's value. Each nullable non-string column is exposed
		''' twice: a typed property that turns NULL into 0, False or 1 January 1900, and a HasValue
		''' property that reads and writes the NULL itself. The Columns structure and the positional
		''' typed column accessors both depend on the column order built in GetTableSchema.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With True, ForceDefaults is used in place of SetDefaults; with False, no defaults are
		''' applied before MarkNew.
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
		''' Loads the row whose PK_AtualizacaoDados equals keyID and, unlike the two constructors
		''' above, does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is matched as a database column name, so pass one of the Columns structure
		''' strings such as Columns.Fk_Pessoal.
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
		''' <summary>
		''' Builds the schema on first access, so CreateQuery and the typed column accessors work
		''' without an instance.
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
			' The IsSchemaInitialized check makes this block build and register the schema only
			' once for this type.
			If Not IsSchemaInitialized Then
				' The table name keeps the final s that the class name drops; the schema and the
				' provider registration below both use this table name, not the class name.
				Dim schema As New TableSchema.Table("D_AtualizacaoDados", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_AtualizacaoDados As New TableSchema.TableColumn(schema)
				colvarPk_AtualizacaoDados.ColumnName = "PK_AtualizacaoDados"
				colvarPk_AtualizacaoDados.DataType = DbType.Int32
				colvarPk_AtualizacaoDados.MaxLength = 0
				colvarPk_AtualizacaoDados.AutoIncrement = True
				colvarPk_AtualizacaoDados.IsNullable = False
				colvarPk_AtualizacaoDados.IsPrimaryKey = True
				colvarPk_AtualizacaoDados.IsForeignKey = False
				colvarPk_AtualizacaoDados.IsReadOnly = False
				schema.Columns.Add(colvarPk_AtualizacaoDados)

				Dim colvarDataSubmissao As New TableSchema.TableColumn(schema)
				colvarDataSubmissao.ColumnName = "DataSubmissao"
				colvarDataSubmissao.DataType = DbType.DateTime
				colvarDataSubmissao.MaxLength = 0
				colvarDataSubmissao.AutoIncrement = False
				colvarDataSubmissao.IsNullable = True
				colvarDataSubmissao.IsPrimaryKey = False
				colvarDataSubmissao.IsForeignKey = False
				colvarDataSubmissao.IsReadOnly = False
				schema.Columns.Add(colvarDataSubmissao)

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

				Dim colvarPedidoTratado As New TableSchema.TableColumn(schema)
				colvarPedidoTratado.ColumnName = "PedidoTratado"
				colvarPedidoTratado.DataType = DbType.Boolean
				colvarPedidoTratado.MaxLength = 0
				colvarPedidoTratado.AutoIncrement = False
				colvarPedidoTratado.IsNullable = True
				colvarPedidoTratado.IsPrimaryKey = False
				colvarPedidoTratado.IsForeignKey = False
				colvarPedidoTratado.IsReadOnly = False
				schema.Columns.Add(colvarPedidoTratado)

				Dim colvarDataPedidoTratado As New TableSchema.TableColumn(schema)
				colvarDataPedidoTratado.ColumnName = "DataPedidoTratado"
				colvarDataPedidoTratado.DataType = DbType.DateTime
				colvarDataPedidoTratado.MaxLength = 0
				colvarDataPedidoTratado.AutoIncrement = False
				colvarDataPedidoTratado.IsNullable = True
				colvarDataPedidoTratado.IsPrimaryKey = False
				colvarDataPedidoTratado.IsForeignKey = False
				colvarDataPedidoTratado.IsReadOnly = False
				schema.Columns.Add(colvarDataPedidoTratado)

				Dim colvarMotivoRecusouPedido As New TableSchema.TableColumn(schema)
				colvarMotivoRecusouPedido.ColumnName = "MotivoRecusouPedido"
				colvarMotivoRecusouPedido.DataType = DbType.String
				colvarMotivoRecusouPedido.MaxLength = 0
				colvarMotivoRecusouPedido.AutoIncrement = False
				colvarMotivoRecusouPedido.IsNullable = True
				colvarMotivoRecusouPedido.IsPrimaryKey = False
				colvarMotivoRecusouPedido.IsForeignKey = False
				colvarMotivoRecusouPedido.IsReadOnly = False
				schema.Columns.Add(colvarMotivoRecusouPedido)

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

				' The provider registers the schema under the table name D_AtualizacaoDados, and
				' BaseSchema keeps it for the Schema property.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("D_AtualizacaoDados", schema)
			End If
		End Sub

		''' <summary>
		''' Going through Schema rather than BaseSchema makes sure the schema is built before the
		''' Query is created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_AtualizacaoDados")> _
		Public Property Pk_AtualizacaoDados() As Integer
			Get
				' Read as a plain Integer; the column is AutoIncrement, so the database assigns
				' its value on insert.
				Return GetColumnValue(Of Integer)(Columns.Pk_AtualizacaoDados)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AtualizacaoDados, value)
			End Set
		End Property

		<XmlAttribute("DataSubmissao")> _
		Public Property DataSubmissao() As DateTime
			Get
				' A NULL date reads as 1 January 1900, so a stored date of 1 January 1900 cannot
				' be told from NULL here; use DataSubmissaoHasValue.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSubmissao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Setting 1 January 1900 stores that date, not NULL; to clear the column, set
				' DataSubmissaoHasValue to False.
				SetColumnValue(Columns.DataSubmissao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataSubmissaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSubmissao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL, while True writes 1 January 1900 only when the column is
				' NULL, leaving any stored date untouched.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSubmissao)
				If Not value Then
					SetColumnValue(Columns.DataSubmissao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSubmissao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				' A NULL FK_Pessoal reads as 0, the same as a stored 0; Fk_PessoalHasValue tells
				' the two apart.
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				' For example, with FK_Pessoal NULL, setting True stores 0; with FK_Pessoal 42,
				' setting True keeps 42 and setting False clears it to NULL.
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				' String columns have no HasValue companion; whatever GetColumnValue returns for
				' NULL is passed through unchanged.
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property

		<XmlAttribute("PedidoTratado")> _
		Public Property PedidoTratado() As Boolean
			Get
				' A NULL flag reads as False, the same as a stored False; PedidoTratadoHasValue
				' tells the two apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PedidoTratado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PedidoTratado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PedidoTratadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PedidoTratado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL, while True on a NULL column stores False, not True, so this
				' setter never turns the flag on.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PedidoTratado)
				If Not value Then
					SetColumnValue(Columns.PedidoTratado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PedidoTratado, False)
				End If
			End Set
		End Property

		<XmlAttribute("DataPedidoTratado")> _
		Public Property DataPedidoTratado() As DateTime
			Get
				' Same mapping as DataSubmissao: a NULL date reads as 1 January 1900, and
				' DataPedidoTratadoHasValue is the only way to detect NULL.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPedidoTratado)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataPedidoTratado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataPedidoTratadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPedidoTratado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL; True fills 1 January 1900 only when it is NULL,
				' leaving any stored date unchanged.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPedidoTratado)
				If Not value Then
					SetColumnValue(Columns.DataPedidoTratado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataPedidoTratado, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("MotivoRecusouPedido")> _
		Public Property MotivoRecusouPedido() As String
			Get
				' Like Observacoes, this string column is passed through from GetColumnValue with
				' no HasValue companion.
				Return GetColumnValue(Of String)(Columns.MotivoRecusouPedido)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MotivoRecusouPedido, value)
			End Set
		End Property

		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				' The getter always returns a date, with 1 January 1900 for NULL, so check
				' DeletedOnHasValue to see whether DeletedOn is set.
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
				' False writes NULL; True writes 1 January 1900 only when the column is NULL, so
				' an existing DeletedOn date is kept.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_AtualizacaoDadosColumn() As TableSchema.TableColumn
			Get
				' Index 0 depends on PK_AtualizacaoDados being the first column added in
				' GetTableSchema; the indices below follow that same order.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataSubmissaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property PedidoTratadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DataPedidoTratadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property MotivoRecusouPedidoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				' Index 7 is the last of the eight columns added in GetTableSchema; adding or
				' reordering columns there shifts the indices in this region.
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the exact database column names passed to GetColumnValue and SetColumnValue;
		''' PK_AtualizacaoDados and FK_Pessoal differ in case from the property and XML attribute
		''' names Pk_ and Fk_.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_AtualizacaoDados As String = "PK_AtualizacaoDados"
			Public Shared DataSubmissao As String = "DataSubmissao"
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared PedidoTratado As String = "PedidoTratado"
			Public Shared DataPedidoTratado As String = "DataPedidoTratado"
			Public Shared MotivoRecusouPedido As String = "MotivoRecusouPedido"
			Public Shared DeletedOn As String = "DeletedOn"
		End Structure
#End Region
	End Class
End Namespace
