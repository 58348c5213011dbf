Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_TransferenciaFuncionario table.
	''' </summary>
	<Serializable()> _
	Public Partial Class D_TransferenciaFuncionario
		Inherits ActiveRecord(Of D_TransferenciaFuncionario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema, applies SetDefaults and then marks the record as new. The
		''' schema must exist before the other two calls use it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False skips defaults entirely. True calls ForceDefaults, and SetDefaults is never called
		''' on this path.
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
		''' Loads the row whose primary key PK_TransferenciaFuncionario equals keyID, after defaults
		''' are set. Loaded values replace those defaults.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row matching columnName and columnValue. Names taken from Columns match the
		''' registered ColumnName strings.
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
		''' Builds the schema on first use, so the shared members work without a prior instance.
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
		''' The fifteen columns are built once, while IsSchemaInitialized is false. The typed column
		''' properties read them by index, so the Add order below must stay in step with those
		''' indexes.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_TransferenciaFuncionario", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' FK_Pessoal is added first, at index 0, and is nullable; hence
				' Fk_PessoalHasValue.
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

				' The auto-increment primary key sits at index 1, second in the list, and
				' Pk_TransferenciaFuncionarioColumn reads that slot.
				Dim colvarPk_TransferenciaFuncionario As New TableSchema.TableColumn(schema)
				colvarPk_TransferenciaFuncionario.ColumnName = "PK_TransferenciaFuncionario"
				colvarPk_TransferenciaFuncionario.DataType = DbType.Int32
				colvarPk_TransferenciaFuncionario.MaxLength = 0
				colvarPk_TransferenciaFuncionario.AutoIncrement = True
				colvarPk_TransferenciaFuncionario.IsNullable = False
				colvarPk_TransferenciaFuncionario.IsPrimaryKey = True
				colvarPk_TransferenciaFuncionario.IsForeignKey = False
				colvarPk_TransferenciaFuncionario.IsReadOnly = False
				schema.Columns.Add(colvarPk_TransferenciaFuncionario)

				Dim colvarEnvioDeFicheiro As New TableSchema.TableColumn(schema)
				colvarEnvioDeFicheiro.ColumnName = "EnvioDeFicheiro"
				colvarEnvioDeFicheiro.DataType = DbType.String
				colvarEnvioDeFicheiro.MaxLength = 0
				colvarEnvioDeFicheiro.AutoIncrement = False
				colvarEnvioDeFicheiro.IsNullable = True
				colvarEnvioDeFicheiro.IsPrimaryKey = False
				colvarEnvioDeFicheiro.IsForeignKey = False
				colvarEnvioDeFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarEnvioDeFicheiro)

				Dim colvarNomeFuncionario As New TableSchema.TableColumn(schema)
				colvarNomeFuncionario.ColumnName = "NomeFuncionario"
				colvarNomeFuncionario.DataType = DbType.String
				colvarNomeFuncionario.MaxLength = 0
				colvarNomeFuncionario.AutoIncrement = False
				colvarNomeFuncionario.IsNullable = True
				colvarNomeFuncionario.IsPrimaryKey = False
				colvarNomeFuncionario.IsForeignKey = False
				colvarNomeFuncionario.IsReadOnly = False
				schema.Columns.Add(colvarNomeFuncionario)

				Dim colvarCodigoEscola As New TableSchema.TableColumn(schema)
				colvarCodigoEscola.ColumnName = "CodigoEscola"
				colvarCodigoEscola.DataType = DbType.String
				colvarCodigoEscola.MaxLength = 0
				colvarCodigoEscola.AutoIncrement = False
				colvarCodigoEscola.IsNullable = True
				colvarCodigoEscola.IsPrimaryKey = False
				colvarCodigoEscola.IsForeignKey = False
				colvarCodigoEscola.IsReadOnly = False
				schema.Columns.Add(colvarCodigoEscola)

				Dim colvarNomeEscola As New TableSchema.TableColumn(schema)
				colvarNomeEscola.ColumnName = "NomeEscola"
				colvarNomeEscola.DataType = DbType.String
				colvarNomeEscola.MaxLength = 0
				colvarNomeEscola.AutoIncrement = False
				colvarNomeEscola.IsNullable = True
				colvarNomeEscola.IsPrimaryKey = False
				colvarNomeEscola.IsForeignKey = False
				colvarNomeEscola.IsReadOnly = False
				schema.Columns.Add(colvarNomeEscola)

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

				' Nullable date at index 7. Its property returns 1900-01-01 when the column is
				' null.
				Dim colvarDataSubmissaoRececao As New TableSchema.TableColumn(schema)
				colvarDataSubmissaoRececao.ColumnName = "DataSubmissaoRececao"
				colvarDataSubmissaoRececao.DataType = DbType.DateTime
				colvarDataSubmissaoRececao.MaxLength = 0
				colvarDataSubmissaoRececao.AutoIncrement = False
				colvarDataSubmissaoRececao.IsNullable = True
				colvarDataSubmissaoRececao.IsPrimaryKey = False
				colvarDataSubmissaoRececao.IsForeignKey = False
				colvarDataSubmissaoRececao.IsReadOnly = False
				schema.Columns.Add(colvarDataSubmissaoRececao)

				' Nullable Boolean at index 8. Its property reads null as False.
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

				Dim colvarFk_PessoalTratouPedido As New TableSchema.TableColumn(schema)
				colvarFk_PessoalTratouPedido.ColumnName = "FK_PessoalTratouPedido"
				colvarFk_PessoalTratouPedido.DataType = DbType.Int32
				colvarFk_PessoalTratouPedido.MaxLength = 0
				colvarFk_PessoalTratouPedido.AutoIncrement = False
				colvarFk_PessoalTratouPedido.IsNullable = True
				colvarFk_PessoalTratouPedido.IsPrimaryKey = False
				colvarFk_PessoalTratouPedido.IsForeignKey = False
				colvarFk_PessoalTratouPedido.IsReadOnly = False
				schema.Columns.Add(colvarFk_PessoalTratouPedido)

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

				' Dados is a Binary column at index 13 and maps to a Byte array property. Unlike
				' the other nullable columns, it has no placeholder value.
				Dim colvarDados As New TableSchema.TableColumn(schema)
				colvarDados.ColumnName = "Dados"
				colvarDados.DataType = DbType.Binary
				colvarDados.MaxLength = 0
				colvarDados.AutoIncrement = False
				colvarDados.IsNullable = True
				colvarDados.IsPrimaryKey = False
				colvarDados.IsForeignKey = False
				colvarDados.IsReadOnly = False
				schema.Columns.Add(colvarDados)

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

				' Publishes the table through BaseSchema and registers it with the provider under
				' "D_TransferenciaFuncionario".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("D_TransferenciaFuncionario", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table, building the schema first if it is not yet built.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				' A null FK_Pessoal reads as 0. Fk_PessoalHasValue shows whether 0 was actually
				' stored.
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
				' False clears the column. True writes 0 only when the column is null, so a stored
				' key such as 12 is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_TransferenciaFuncionario")> _
		Public Property Pk_TransferenciaFuncionario() As Integer
			Get
				' Plain Integer read with no null handling; the column is declared non-nullable
				' and auto-increment.
				Return GetColumnValue(Of Integer)(Columns.Pk_TransferenciaFuncionario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TransferenciaFuncionario, value)
			End Set
		End Property

		<XmlAttribute("EnvioDeFicheiro")> _
		Public Property EnvioDeFicheiro() As String
			Get
				Return GetColumnValue(Of String)(Columns.EnvioDeFicheiro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EnvioDeFicheiro, value)
			End Set
		End Property

		<XmlAttribute("NomeFuncionario")> _
		Public Property NomeFuncionario() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeFuncionario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeFuncionario, value)
			End Set
		End Property

		<XmlAttribute("CodigoEscola")> _
		Public Property CodigoEscola() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoEscola)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoEscola, value)
			End Set
		End Property

		<XmlAttribute("NomeEscola")> _
		Public Property NomeEscola() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeEscola)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeEscola, value)
			End Set
		End Property

		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property

		<XmlAttribute("DataSubmissaoRececao")> _
		Public Property DataSubmissaoRececao() As DateTime
			Get
				' A null DataSubmissaoRececao reads as 1 January 1900, indistinguishable here from
				' that stored date. DataSubmissaoRececaoHasValue tells them apart.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSubmissaoRececao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataSubmissaoRececao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataSubmissaoRececaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSubmissaoRececao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the date. True writes the 1900-01-01 placeholder only if the column
				' is null, keeping any existing date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSubmissaoRececao)
				If Not value Then
					SetColumnValue(Columns.DataSubmissaoRececao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSubmissaoRececao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("PedidoTratado")> _
		Public Property PedidoTratado() As Boolean
			Get
				' A null PedidoTratado reads as False, the same as a stored False.
				' PedidoTratadoHasValue separates the two.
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
				' False sets the column to null. True stores False only when the column is null,
				' so a stored True survives.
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
				' A null DataPedidoTratado reads as 1 January 1900. For example, a row with null
				' here returns 1900-01-01 while DataPedidoTratadoHasValue is False.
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
				' Continuing the example, setting True on the null column stores 1900-01-01. The
				' getter still returns 1900-01-01, but HasValue now reports True. Setting False
				' puts the column back to null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPedidoTratado)
				If Not value Then
					SetColumnValue(Columns.DataPedidoTratado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataPedidoTratado, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_PessoalTratouPedido")> _
		Public Property Fk_PessoalTratouPedido() As Integer
			Get
				' A null FK_PessoalTratouPedido reads as 0. Use Fk_PessoalTratouPedidoHasValue to
				' know whether a value is stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalTratouPedido)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_PessoalTratouPedido, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_PessoalTratouPedidoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalTratouPedido) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalTratouPedido)
				If Not value Then
					SetColumnValue(Columns.Fk_PessoalTratouPedido, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_PessoalTratouPedido, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				' A null DeletedOn reads as 1 January 1900. DeletedOnHasValue distinguishes it
				' from a stored date.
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
				' False clears DeletedOn. True writes the 1900 placeholder only when the column is
				' null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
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

		<XmlAttribute("Dados")> _
		Public Property Dados() As Byte()
			Get
				' The array is returned as GetColumnValue provides it, with no substitute for
				' null.
				Return GetColumnValue(Of Byte())(Columns.Dados)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.Dados, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DadosHasValue() As Boolean
			Get
				' True when the column holds a non-Nothing array.
				Return GetColumnValue(Of Byte())(Columns.Dados) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears Dados to null. Setting True has no effect, because there is
				' no placeholder array to write, so content must be assigned through Dados.
				If Not value Then SetColumnValue(Columns.Dados, Nothing)
			End Set
		End Property

		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookups into Schema.Columns. Each index must match the Add order in
		''' GetTableSchema: FK_Pessoal 0, the primary key 1, and so on up to DeletedBy 14.
		''' </summary>
		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_TransferenciaFuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property EnvioDeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NomeEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property DataSubmissaoRececaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property PedidoTratadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property DataPedidoTratadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalTratouPedidoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Index 13 is the Binary Dados column.
		''' </summary>
		Public Shared ReadOnly Property DadosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				' Index 14 is the last column added, DeletedBy.
				Return Schema.Columns(14)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Shared strings with each column's exact registered name, including the upper-case K in
		''' "FK_Pessoal", "PK_TransferenciaFuncionario" and "FK_PessoalTratouPedido". These are the
		''' keys passed to GetColumnValue and SetColumnValue.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared Pk_TransferenciaFuncionario As String = "PK_TransferenciaFuncionario"
			Public Shared EnvioDeFicheiro As String = "EnvioDeFicheiro"
			Public Shared NomeFuncionario As String = "NomeFuncionario"
			Public Shared CodigoEscola As String = "CodigoEscola"
			Public Shared NomeEscola As String = "NomeEscola"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared DataSubmissaoRececao As String = "DataSubmissaoRececao"
			Public Shared PedidoTratado As String = "PedidoTratado"
			Public Shared DataPedidoTratado As String = "DataPedidoTratado"
			Public Shared Fk_PessoalTratouPedido As String = "FK_PessoalTratouPedido"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared Dados As String = "Dados"
			Public Shared DeletedBy As String = "DeletedBy"
		End Structure
#End Region
	End Class
End Namespace
