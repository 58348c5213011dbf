Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_LogSIGAUnicard table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LogSIGAUnicard
		Inherits ActiveRecord(Of LogSIGAUnicard)

#Region ".ctors and Default Settings"
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, neither SetDefaults nor ForceDefaults runs, so the
		''' new row starts with no defaults applied. When it is True, ForceDefaults is called
		''' instead of the SetDefaults step that the other constructors use.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The default, key and column constructors all call this wrapper, so each of them applies
		''' defaults the same way before it marks the row new or loads it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are applied before LoadByKey, so any column the load does not fill keeps its
		''' default value.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is matched as a column name, so pass one of the Columns strings, for example
		''' Columns.Ficheiro, rather than a property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, and so does Schema, so the table definition exists
		''' before any column is read, written or defaulted.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' The schema is built on first read while BaseSchema is still Nothing. CreateQuery and
		''' every typed column accessor below go through this property, so they never see an unbuilt
		''' schema.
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
		''' The definition is built only while IsSchemaInitialized is False. The order of the Add
		''' calls fixes the indexes the typed accessors use: PK_LogSIGAUnicard is 0 and Tipo is 5.
		''' Inserting or reordering a column here silently shifts those indexes.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_LogSIGAUnicard", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_LogSIGAUnicard As New TableSchema.TableColumn(schema)
				colvarPk_LogSIGAUnicard.ColumnName = "PK_LogSIGAUnicard"
				colvarPk_LogSIGAUnicard.DataType = DbType.Int32
				colvarPk_LogSIGAUnicard.MaxLength = 0
				colvarPk_LogSIGAUnicard.AutoIncrement = True
				colvarPk_LogSIGAUnicard.IsNullable = False
				colvarPk_LogSIGAUnicard.IsPrimaryKey = True
				colvarPk_LogSIGAUnicard.IsForeignKey = False
				colvarPk_LogSIGAUnicard.IsReadOnly = False
				schema.Columns.Add(colvarPk_LogSIGAUnicard)

				Dim colvarDataAcesso As New TableSchema.TableColumn(schema)
				colvarDataAcesso.ColumnName = "DataAcesso"
				colvarDataAcesso.DataType = DbType.DateTime
				colvarDataAcesso.MaxLength = 0
				colvarDataAcesso.AutoIncrement = False
				colvarDataAcesso.IsNullable = True
				colvarDataAcesso.IsPrimaryKey = False
				colvarDataAcesso.IsForeignKey = False
				colvarDataAcesso.IsReadOnly = False
				schema.Columns.Add(colvarDataAcesso)

				Dim colvarErro As New TableSchema.TableColumn(schema)
				colvarErro.ColumnName = "Erro"
				colvarErro.DataType = DbType.String
				colvarErro.MaxLength = 0
				colvarErro.AutoIncrement = False
				colvarErro.IsNullable = True
				colvarErro.IsPrimaryKey = False
				colvarErro.IsForeignKey = False
				colvarErro.IsReadOnly = False
				schema.Columns.Add(colvarErro)

				Dim colvarFicheiro As New TableSchema.TableColumn(schema)
				colvarFicheiro.ColumnName = "Ficheiro"
				colvarFicheiro.DataType = DbType.String
				colvarFicheiro.MaxLength = 0
				colvarFicheiro.AutoIncrement = False
				colvarFicheiro.IsNullable = True
				colvarFicheiro.IsPrimaryKey = False
				colvarFicheiro.IsForeignKey = False
				colvarFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarFicheiro)

				Dim colvarPedidoComSucesso As New TableSchema.TableColumn(schema)
				colvarPedidoComSucesso.ColumnName = "PedidoComSucesso"
				colvarPedidoComSucesso.DataType = DbType.String
				colvarPedidoComSucesso.MaxLength = 0
				colvarPedidoComSucesso.AutoIncrement = False
				colvarPedidoComSucesso.IsNullable = True
				colvarPedidoComSucesso.IsPrimaryKey = False
				colvarPedidoComSucesso.IsForeignKey = False
				colvarPedidoComSucesso.IsReadOnly = False
				schema.Columns.Add(colvarPedidoComSucesso)

				Dim colvarTipo As New TableSchema.TableColumn(schema)
				colvarTipo.ColumnName = "Tipo"
				colvarTipo.DataType = DbType.Int32
				colvarTipo.MaxLength = 0
				colvarTipo.AutoIncrement = False
				colvarTipo.IsNullable = True
				colvarTipo.IsPrimaryKey = False
				colvarTipo.IsForeignKey = False
				colvarTipo.IsReadOnly = False
				schema.Columns.Add(colvarTipo)

				' The finished table is kept as this type's BaseSchema and also registered with
				' the named provider under the table name, so lookups by name through that
				' provider find the same definition.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_LogSIGAUnicard", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is declared non-nullable and auto-increment, so it is read straight as Integer,
		''' with no null fallback or HasValue companion.
		''' </summary>
		<XmlAttribute("Pk_LogSIGAUnicard")> _
		Public Property Pk_LogSIGAUnicard() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LogSIGAUnicard)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LogSIGAUnicard, value)
			End Set
		End Property

		''' <summary>
		''' A NULL column reads as 1 January 1900 instead of failing. Callers that must tell a real
		''' access date from a missing one should check DataAcessoHasValue.
		''' </summary>
		<XmlAttribute("DataAcesso")> _
		Public Property DataAcesso() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAcesso)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataAcesso, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML, so a NULL date serializes as the 1900 sentinel.
		''' Setting False writes NULL. Setting True writes the sentinel only when the column is
		''' NULL, and an existing date stays unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataAcessoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAcesso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAcesso)
				If Not value Then
					SetColumnValue(Columns.DataAcesso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataAcesso, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Plain reference-type pass-through: a NULL column comes back as Nothing, with no fallback
		''' value.
		''' </summary>
		<XmlAttribute("Erro")> _
		Public Property Erro() As String
			Get
				Return GetColumnValue(Of String)(Columns.Erro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Erro, value)
			End Set
		End Property

		<XmlAttribute("Ficheiro")> _
		Public Property Ficheiro() As String
			Get
				Return GetColumnValue(Of String)(Columns.Ficheiro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Ficheiro, value)
			End Set
		End Property

		<XmlAttribute("PedidoComSucesso")> _
		Public Property PedidoComSucesso() As String
			Get
				Return GetColumnValue(Of String)(Columns.PedidoComSucesso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PedidoComSucesso, value)
			End Set
		End Property

		''' <summary>
		''' A NULL column and a stored 0 both read as 0, and only TipoHasValue tells them apart.
		''' </summary>
		<XmlAttribute("Tipo")> _
		Public Property Tipo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Tipo, value)
			End Set
		End Property

		''' <summary>
		''' This follows the same rules as DataAcessoHasValue with 0 as the sentinel. For a NULL
		''' Tipo, assigning True stores 0; assigning False afterwards stores NULL again.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo)
				If Not value Then
					SetColumnValue(Columns.Tipo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Tipo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is valid only because the key column is the first one added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_LogSIGAUnicardColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataAcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ErroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property FicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property PedidoComSucessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property TipoColumn() As TableSchema.TableColumn
			Get
				' Index 5 is the last column, so adding a column after Tipo needs a new accessor
				' at index 6 rather than a change here.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings are the keys passed to GetColumnValue and SetColumnValue, and they must
		''' equal the ColumnName values in GetTableSchema. The key field name Pk_LogSIGAUnicard maps
		''' to the upper-case PK_LogSIGAUnicard.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and x fills that
			''' role; only the shared fields are used.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_LogSIGAUnicard As String = "PK_LogSIGAUnicard"
			Public Shared DataAcesso As String = "DataAcesso"
			Public Shared Erro As String = "Erro"
			Public Shared Ficheiro As String = "Ficheiro"
			Public Shared PedidoComSucesso As String = "PedidoComSucesso"
			Public Shared Tipo As String = "Tipo"
		End Structure
#End Region
	End Class
End Namespace
