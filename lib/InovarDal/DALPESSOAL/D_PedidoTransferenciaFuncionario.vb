Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_PedidoTransferenciaFuncionarios table.
	''' </summary>
	<Serializable()> _
	Public Partial Class D_PedidoTransferenciaFuncionario
		Inherits ActiveRecord(Of D_PedidoTransferenciaFuncionario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema, applies SetDefaults, then calls MarkNew, so a later save treats the
		''' instance as a new request row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' ForceDefaults runs only when useDatabaseDefaults is True. Otherwise the record is marked
		''' new with no default step.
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
		''' Loads the request whose PK_PedidoTransferenciaFuncionario equals keyID. The instance is
		''' not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be a database name from Columns, such as Columns.Nif, matched against
		''' columnValue.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property reach GetTableSchema through here, and it
		''' builds the schema only once.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first read, so CreateQuery and the typed column properties can be
		''' used before any instance exists.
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
		''' Builds twelve column definitions once per type, guarded by IsSchemaInitialized. Unlike
		''' the other two classes, the key is added first here.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name ends in Funcionarios while the class name does not. The same
				' table name must be passed to AddSchema below.
				Dim schema As New TableSchema.Table("D_PedidoTransferenciaFuncionarios", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key goes in position 0, so Pk_PedidoTransferenciaFuncionarioColumn returns
				' Schema.Columns(0). It is AutoIncrement, so the database supplies its value.
				Dim colvarPk_PedidoTransferenciaFuncionario As New TableSchema.TableColumn(schema)
				colvarPk_PedidoTransferenciaFuncionario.ColumnName = "PK_PedidoTransferenciaFuncionario"
				colvarPk_PedidoTransferenciaFuncionario.DataType = DbType.Int32
				colvarPk_PedidoTransferenciaFuncionario.MaxLength = 0
				colvarPk_PedidoTransferenciaFuncionario.AutoIncrement = True
				colvarPk_PedidoTransferenciaFuncionario.IsNullable = False
				colvarPk_PedidoTransferenciaFuncionario.IsPrimaryKey = True
				colvarPk_PedidoTransferenciaFuncionario.IsForeignKey = False
				colvarPk_PedidoTransferenciaFuncionario.IsReadOnly = False
				schema.Columns.Add(colvarPk_PedidoTransferenciaFuncionario)

				' Nif is nullable text, so the Nif property can return Nothing.
				Dim colvarNif As New TableSchema.TableColumn(schema)
				colvarNif.ColumnName = "Nif"
				colvarNif.DataType = DbType.String
				colvarNif.MaxLength = 0
				colvarNif.AutoIncrement = False
				colvarNif.IsNullable = True
				colvarNif.IsPrimaryKey = False
				colvarNif.IsForeignKey = False
				colvarNif.IsReadOnly = False
				schema.Columns.Add(colvarNif)

				Dim colvarTexto As New TableSchema.TableColumn(schema)
				colvarTexto.ColumnName = "Texto"
				colvarTexto.DataType = DbType.String
				colvarTexto.MaxLength = 0
				colvarTexto.AutoIncrement = False
				colvarTexto.IsNullable = True
				colvarTexto.IsPrimaryKey = False
				colvarTexto.IsForeignKey = False
				colvarTexto.IsReadOnly = False
				schema.Columns.Add(colvarTexto)

				' PedidoEnviado is a nullable Boolean. The property reads NULL as False, and
				' PedidoEnviadoHasValue separates NULL from a stored False.
				Dim colvarPedidoEnviado As New TableSchema.TableColumn(schema)
				colvarPedidoEnviado.ColumnName = "PedidoEnviado"
				colvarPedidoEnviado.DataType = DbType.Boolean
				colvarPedidoEnviado.MaxLength = 0
				colvarPedidoEnviado.AutoIncrement = False
				colvarPedidoEnviado.IsNullable = True
				colvarPedidoEnviado.IsPrimaryKey = False
				colvarPedidoEnviado.IsForeignKey = False
				colvarPedidoEnviado.IsReadOnly = False
				schema.Columns.Add(colvarPedidoEnviado)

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

				' DataSubmissaoRececao is nullable. Its property substitutes a fixed placeholder
				' DateTime for NULL.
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

				' PedidoTratado and DataPedidoTratado are separate nullable columns, and nothing
				' in this class keeps them consistent with each other.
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

				' Declared with IsForeignKey False, so this schema records no link to another
				' table for this column.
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

				' DeletedOn and DeletedBy are ordinary nullable columns, and nothing in this class
				' sets or filters on them.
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

				' From here on, the Schema property returns this instance without rebuilding it.
				BaseSchema = schema
				' The table name registered here must match the name used when the table was
				' created above, so the provider can resolve it.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("D_PedidoTransferenciaFuncionarios", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through the Schema property, so the schema is built if needed before the query is
		''' created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is not nullable and is read as a plain Integer with no NULL substitute.
		''' </summary>
		<XmlAttribute("Pk_PedidoTransferenciaFuncionario")> _
		Public Property Pk_PedidoTransferenciaFuncionario() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PedidoTransferenciaFuncionario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PedidoTransferenciaFuncionario, value)
			End Set
		End Property

		''' <summary>
		''' Nif, Texto, CodigoEscola, NomeEscola and DeletedBy are strings that pass straight
		''' through, NULL included.
		''' </summary>
		<XmlAttribute("Nif")> _
		Public Property Nif() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nif)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nif, value)
			End Set
		End Property

		<XmlAttribute("Texto")> _
		Public Property Texto() As String
			Get
				Return GetColumnValue(Of String)(Columns.Texto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Texto, value)
			End Set
		End Property

		''' <summary>
		''' Exposes a nullable column as a plain Boolean, with NULL read as False. A request whose
		''' flag is NULL and one stored as False therefore look the same here.
		''' </summary>
		<XmlAttribute("PedidoEnviado")> _
		Public Property PedidoEnviado() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PedidoEnviado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PedidoEnviado, value)
			End Set
		End Property

		''' <summary>
		''' True whenever the column holds any value, including a stored False.
		''' </summary>
		<XmlIgnore()> _
		Public Property PedidoEnviadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PedidoEnviado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True writes False only if the column is NULL,
				' so a stored True stays True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PedidoEnviado)
				If Not value Then
					SetColumnValue(Columns.PedidoEnviado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PedidoEnviado, False)
				End If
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

		''' <summary>
		''' NULL reads as the fixed DateTime built below. Check DataSubmissaoRececaoHasValue before
		''' treating the result as a real submission time.
		''' </summary>
		<XmlAttribute("DataSubmissaoRececao")> _
		Public Property DataSubmissaoRececao() As DateTime
			Get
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

		''' <summary>
		''' Reports whether the column is non-NULL, independent of what the DateTime getter
		''' substitutes.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataSubmissaoRececaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSubmissaoRececao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSubmissaoRececao)
				If Not value Then
					SetColumnValue(Columns.DataSubmissaoRececao, Nothing)
				ElseIf columnValue Is Nothing Then
					' Seeds a NULL column with the same placeholder the getter returns for NULL.
					' After this, reads look unchanged but the column holds a real value.
					SetColumnValue(Columns.DataSubmissaoRececao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' PedidoTratado reads NULL as False, exactly like PedidoEnviado.
		''' </summary>
		<XmlAttribute("PedidoTratado")> _
		Public Property PedidoTratado() As Boolean
			Get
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

		''' <summary>
		''' Setting False clears the column to NULL. Setting True seeds False only when the column
		''' is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property PedidoTratadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PedidoTratado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PedidoTratado)
				If Not value Then
					SetColumnValue(Columns.PedidoTratado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PedidoTratado, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as the placeholder DateTime. Use DataPedidoTratadoHasValue to tell NULL apart
		''' from a stored value.
		''' </summary>
		<XmlAttribute("DataPedidoTratado")> _
		Public Property DataPedidoTratado() As DateTime
			Get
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

		''' <summary>
		''' True when DataPedidoTratado is not NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataPedidoTratadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPedidoTratado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPedidoTratado)
				If Not value Then
					SetColumnValue(Columns.DataPedidoTratado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataPedidoTratado, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Exposes the nullable FK_PessoalTratouPedido column as an Integer, with NULL read as 0.
		''' Fk_PessoalTratouPedidoHasValue separates NULL from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_PessoalTratouPedido")> _
		Public Property Fk_PessoalTratouPedido() As Integer
			Get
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

		''' <summary>
		''' Setting False writes NULL. Setting True writes 0 only over a NULL, so an existing 12
		''' stays 12.
		''' </summary>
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

		''' <summary>
		''' NULL reads as the placeholder DateTime. Check DeletedOnHasValue before treating the
		''' result as a real deletion time.
		''' </summary>
		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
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

		''' <summary>
		''' True when DeletedOn is not NULL, whatever value the getter would substitute.
		''' </summary>
		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					' Seeds a NULL DeletedOn with the same placeholder the getter returns for
					' NULL.
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable text passed through as stored.
		''' </summary>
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
		''' The typed column properties index Schema.Columns by Add order: 0 is the key, 1 Nif, and
		''' so on through 11 DeletedBy. Moving an Add call shifts these positions.
		''' </summary>
		Public Shared ReadOnly Property Pk_PedidoTransferenciaFuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property NifColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property TextoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property PedidoEnviadoColumn() As TableSchema.TableColumn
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

		Public Shared ReadOnly Property DataSubmissaoRececaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property PedidoTratadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property DataPedidoTratadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalTratouPedidoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				' Index 10 is DeletedOn only because it is the eleventh column added in
				' GetTableSchema.
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used by the property accessors. Fk_PessoalTratouPedido
		''' maps to the differently cased FK_PessoalTratouPedido.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Supplies the instance member that Visual Basic requires every Structure to declare.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_PedidoTransferenciaFuncionario As String = "PK_PedidoTransferenciaFuncionario"
			Public Shared Nif As String = "Nif"
			Public Shared Texto As String = "Texto"
			Public Shared PedidoEnviado As String = "PedidoEnviado"
			Public Shared CodigoEscola As String = "CodigoEscola"
			Public Shared NomeEscola As String = "NomeEscola"
			Public Shared DataSubmissaoRececao As String = "DataSubmissaoRececao"
			Public Shared PedidoTratado As String = "PedidoTratado"
			Public Shared DataPedidoTratado As String = "DataPedidoTratado"
			Public Shared Fk_PessoalTratouPedido As String = "FK_PessoalTratouPedido"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared DeletedBy As String = "DeletedBy"
		End Structure
#End Region
	End Class
End Namespace
