Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_ControloAcessos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ControloAcesso
		Inherits ActiveRecord(Of ControloAcesso)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema if needed, applies SetDefaults, and marks the record as new. A save
		''' then inserts a fresh access row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Never calls SetDefaults. ForceDefaults runs only when the flag is True, otherwise no
		''' defaults are applied.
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
		''' Loads an existing access row by its primary key, PK_ControloAcesso. Defaults applied
		''' beforehand are replaced by loaded values.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any named column, for example New(Columns.Fk_Utilizador, userKey).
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
		''' Returns BaseSchema, first running SetSQLProps when it is still Nothing, so shared
		''' accessors never see an unbuilt schema.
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
		''' Describes six columns in order: key, DataEntrada, DataSaida, EnderecoIP, FK_Utilizador,
		''' TipoUtilizador. The typed column properties read indexes 0 to 5 in this same order.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_ControloAcessos", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ControloAcesso As New TableSchema.TableColumn(schema)
				colvarPk_ControloAcesso.ColumnName = "PK_ControloAcesso"
				colvarPk_ControloAcesso.DataType = DbType.Int32
				colvarPk_ControloAcesso.MaxLength = 0
				colvarPk_ControloAcesso.AutoIncrement = True
				colvarPk_ControloAcesso.IsNullable = False
				colvarPk_ControloAcesso.IsPrimaryKey = True
				colvarPk_ControloAcesso.IsForeignKey = False
				colvarPk_ControloAcesso.IsReadOnly = False
				schema.Columns.Add(colvarPk_ControloAcesso)

				' Both DateTime columns are nullable, and their properties substitute a fixed
				' placeholder DateTime for null.
				Dim colvarDataEntrada As New TableSchema.TableColumn(schema)
				colvarDataEntrada.ColumnName = "DataEntrada"
				colvarDataEntrada.DataType = DbType.DateTime
				colvarDataEntrada.MaxLength = 0
				colvarDataEntrada.AutoIncrement = False
				colvarDataEntrada.IsNullable = True
				colvarDataEntrada.IsPrimaryKey = False
				colvarDataEntrada.IsForeignKey = False
				colvarDataEntrada.IsReadOnly = False
				schema.Columns.Add(colvarDataEntrada)

				Dim colvarDataSaida As New TableSchema.TableColumn(schema)
				colvarDataSaida.ColumnName = "DataSaida"
				colvarDataSaida.DataType = DbType.DateTime
				colvarDataSaida.MaxLength = 0
				colvarDataSaida.AutoIncrement = False
				colvarDataSaida.IsNullable = True
				colvarDataSaida.IsPrimaryKey = False
				colvarDataSaida.IsForeignKey = False
				colvarDataSaida.IsReadOnly = False
				schema.Columns.Add(colvarDataSaida)

				' Declares MaxLength 50 in the schema, while TipoUtilizador declares 255.
				Dim colvarEnderecoIP As New TableSchema.TableColumn(schema)
				colvarEnderecoIP.ColumnName = "EnderecoIP"
				colvarEnderecoIP.DataType = DbType.String
				colvarEnderecoIP.MaxLength = 50
				colvarEnderecoIP.AutoIncrement = False
				colvarEnderecoIP.IsNullable = True
				colvarEnderecoIP.IsPrimaryKey = False
				colvarEnderecoIP.IsForeignKey = False
				colvarEnderecoIP.IsReadOnly = False
				schema.Columns.Add(colvarEnderecoIP)

				' A nullable foreign key to RM_Utilizador; the Fk_Utilizador property maps its
				' null to 0.
				Dim colvarFk_Utilizador As New TableSchema.TableColumn(schema)
				colvarFk_Utilizador.ColumnName = "FK_Utilizador"
				colvarFk_Utilizador.DataType = DbType.Int32
				colvarFk_Utilizador.MaxLength = 0
				colvarFk_Utilizador.AutoIncrement = False
				colvarFk_Utilizador.IsNullable = True
				colvarFk_Utilizador.IsPrimaryKey = False
				colvarFk_Utilizador.IsForeignKey = True
				colvarFk_Utilizador.IsReadOnly = False
				colvarFk_Utilizador.ForeignKeyTableName = "RM_Utilizador"
				schema.Columns.Add(colvarFk_Utilizador)

				Dim colvarTipoUtilizador As New TableSchema.TableColumn(schema)
				colvarTipoUtilizador.ColumnName = "TipoUtilizador"
				colvarTipoUtilizador.DataType = DbType.String
				colvarTipoUtilizador.MaxLength = 255
				colvarTipoUtilizador.AutoIncrement = False
				colvarTipoUtilizador.IsNullable = True
				colvarTipoUtilizador.IsPrimaryKey = False
				colvarTipoUtilizador.IsForeignKey = False
				colvarTipoUtilizador.IsReadOnly = False
				schema.Columns.Add(colvarTipoUtilizador)

				' Stores the finished schema in the shared BaseSchema and registers it with the
				' provider so the build is not repeated.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_ControloAcessos", schema)
			End If
		End Sub

		''' <summary>
		''' A query factory over this table; going through Schema ensures it is built.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ControloAcesso")> _
		Public Property Pk_ControloAcesso() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ControloAcesso)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ControloAcesso, value)
			End Set
		End Property

		''' <summary>
		''' Returns a fixed placeholder DateTime, built by New DateTime in the getter, when the
		''' column is null. A stored value equal to that placeholder reads the same as null;
		''' DataEntradaHasValue tells them apart.
		''' </summary>
		<XmlAttribute("DataEntrada")> _
		Public Property DataEntrada() As DateTime
			Get
				' Read as Nullable(Of DateTime), since a plain DateTime read could not carry the
				' null the schema allows.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEntrada)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataEntrada, value)
			End Set
		End Property

		''' <summary>
		''' Hidden from XML. It exposes and controls the null state that the DataEntrada getter
		''' masks.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataEntradaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEntrada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The existing value is fetched so that True can keep a real entry time instead of
				' overwriting it.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEntrada)
				If Not value Then
					SetColumnValue(Columns.DataEntrada, Nothing)
				ElseIf columnValue Is Nothing Then
					' Only a null column is filled, and it is filled with the same placeholder the
					' getter returns for null, so the value read back does not change; only
					' HasValue does.
					SetColumnValue(Columns.DataEntrada, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same null handling as DataEntrada. For example, a row with DataSaida null reads as the
		''' placeholder, and DataSaidaHasValue reads False.
		''' </summary>
		<XmlAttribute("DataSaida")> _
		Public Property DataSaida() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSaida)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataSaida, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized. Set it False to clear DataSaida back to null, or True to make the column
		''' non-null without changing an existing time.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataSaidaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSaida) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value decides whether setting True writes anything; a non-null
				' DataSaida is left as it is.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSaida)
				If Not value Then
					SetColumnValue(Columns.DataSaida, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSaida, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("EnderecoIP")> _
		Public Property EnderecoIP() As String
			Get
				Return GetColumnValue(Of String)(Columns.EnderecoIP)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EnderecoIP, value)
			End Set
		End Property

		''' <summary>
		''' Returns 0 for a null user key. A record with no user and one storing 0 look alike here;
		''' use Fk_UtilizadorHasValue.
		''' </summary>
		<XmlAttribute("Fk_Utilizador")> _
		Public Property Fk_Utilizador() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Utilizador, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML serialization. It reports whether FK_Utilizador is null and can clear
		''' or fill it.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_UtilizadorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador)
				' False always writes Nothing, and True writes 0 only if the column is currently
				' null. For example, 0 stays 0 and 9 stays 9.
				If Not value Then
					SetColumnValue(Columns.Fk_Utilizador, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Utilizador, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TipoUtilizador")> _
		Public Property TipoUtilizador() As String
			Get
				' Returned unchanged, which includes Nothing for a null column.
				Return GetColumnValue(Of String)(Columns.TipoUtilizador)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoUtilizador, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ControloAcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 is DataEntrada, the second column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property DataEntradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataSaidaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property EnderecoIPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is FK_Utilizador, the fifth column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_UtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property TipoUtilizadorColumn() As TableSchema.TableColumn
			Get
				' Index 5, the last column. Reordering or inserting Add calls in GetTableSchema
				' would shift it.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name strings used by the accessors. Each must exactly match a ColumnName from
		''' GetTableSchema, such as "FK_Utilizador" for the Fk_Utilizador property.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Exists only to satisfy VB's rule that a Structure declares at least one instance
			''' member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ControloAcesso As String = "PK_ControloAcesso"
			Public Shared DataEntrada As String = "DataEntrada"
			Public Shared DataSaida As String = "DataSaida"
			Public Shared EnderecoIP As String = "EnderecoIP"
			Public Shared Fk_Utilizador As String = "FK_Utilizador"
			Public Shared TipoUtilizador As String = "TipoUtilizador"
		End Structure
#End Region
	End Class
End Namespace
