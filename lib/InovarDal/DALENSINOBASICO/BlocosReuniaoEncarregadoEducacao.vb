Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_BlocosReuniaoEncarregadoEducacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class BlocosReuniaoEncarregadoEducacao
		Inherits ActiveRecord(Of BlocosReuniaoEncarregadoEducacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' New-record constructor: the schema is built before SetDefaults and MarkNew, which both
		''' depend on it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' No SetDefaults here. False leaves every column unset; True applies ForceDefaults.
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
		''' Loads the row whose PK_BlocosReuniaoEncarregadoEducacao equals keyID. Defaults are set
		''' before the load, and MarkNew is not called.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must be a database column name from Columns; for example,
		''' Columns.Fk_ReuniaoEncarregadoEducacao with a meeting key loads from a row holding that
		''' key.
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
		''' Lazily builds the schema on first access, so the shared typed column properties and
		''' CreateQuery work without an instance.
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
		''' The guard makes this a one-time build of five columns. Their Add order (key,
		''' FK_ReuniaoEncarregadoEducacao, Hora, Data, NumeroMaximoDeParticipantes) is the order
		''' behind indexes 0 to 4 in the typed column properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_BlocosReuniaoEncarregadoEducacao", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_BlocosReuniaoEncarregadoEducacao As New TableSchema.TableColumn(schema)
				colvarPk_BlocosReuniaoEncarregadoEducacao.ColumnName = "PK_BlocosReuniaoEncarregadoEducacao"
				colvarPk_BlocosReuniaoEncarregadoEducacao.DataType = DbType.Int32
				colvarPk_BlocosReuniaoEncarregadoEducacao.MaxLength = 0
				colvarPk_BlocosReuniaoEncarregadoEducacao.AutoIncrement = True
				colvarPk_BlocosReuniaoEncarregadoEducacao.IsNullable = False
				colvarPk_BlocosReuniaoEncarregadoEducacao.IsPrimaryKey = True
				colvarPk_BlocosReuniaoEncarregadoEducacao.IsForeignKey = False
				colvarPk_BlocosReuniaoEncarregadoEducacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_BlocosReuniaoEncarregadoEducacao)

				Dim colvarFk_ReuniaoEncarregadoEducacao As New TableSchema.TableColumn(schema)
				colvarFk_ReuniaoEncarregadoEducacao.ColumnName = "FK_ReuniaoEncarregadoEducacao"
				colvarFk_ReuniaoEncarregadoEducacao.DataType = DbType.Int32
				colvarFk_ReuniaoEncarregadoEducacao.MaxLength = 0
				colvarFk_ReuniaoEncarregadoEducacao.AutoIncrement = False
				colvarFk_ReuniaoEncarregadoEducacao.IsNullable = True
				colvarFk_ReuniaoEncarregadoEducacao.IsPrimaryKey = False
				colvarFk_ReuniaoEncarregadoEducacao.IsForeignKey = False
				colvarFk_ReuniaoEncarregadoEducacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_ReuniaoEncarregadoEducacao)

				' Hora is stored as a nullable string, not as a time type, and its property passes
				' the value through with no substitute.
				Dim colvarHora As New TableSchema.TableColumn(schema)
				colvarHora.ColumnName = "Hora"
				colvarHora.DataType = DbType.String
				colvarHora.MaxLength = 0
				colvarHora.AutoIncrement = False
				colvarHora.IsNullable = True
				colvarHora.IsPrimaryKey = False
				colvarHora.IsForeignKey = False
				colvarHora.IsReadOnly = False
				schema.Columns.Add(colvarHora)

				' The only DateTime column; its property substitutes 1 January 1900 for a null.
				Dim colvarData As New TableSchema.TableColumn(schema)
				colvarData.ColumnName = "Data"
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = False
				colvarData.IsNullable = True
				colvarData.IsPrimaryKey = False
				colvarData.IsForeignKey = False
				colvarData.IsReadOnly = False
				schema.Columns.Add(colvarData)

				' Nullable Integer: NumeroMaximoDeParticipantes returns 0 for a null, and its
				' HasValue companion reports the null state.
				Dim colvarNumeroMaximoDeParticipantes As New TableSchema.TableColumn(schema)
				colvarNumeroMaximoDeParticipantes.ColumnName = "NumeroMaximoDeParticipantes"
				colvarNumeroMaximoDeParticipantes.DataType = DbType.Int32
				colvarNumeroMaximoDeParticipantes.MaxLength = 0
				colvarNumeroMaximoDeParticipantes.AutoIncrement = False
				colvarNumeroMaximoDeParticipantes.IsNullable = True
				colvarNumeroMaximoDeParticipantes.IsPrimaryKey = False
				colvarNumeroMaximoDeParticipantes.IsForeignKey = False
				colvarNumeroMaximoDeParticipantes.IsReadOnly = False
				schema.Columns.Add(colvarNumeroMaximoDeParticipantes)

				BaseSchema = schema
				' The provider name and the table name must match the ones given to the
				' TableSchema.Table constructor above.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_BlocosReuniaoEncarregadoEducacao", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_BlocosReuniaoEncarregadoEducacao")> _
		Public Property Pk_BlocosReuniaoEncarregadoEducacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_BlocosReuniaoEncarregadoEducacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_BlocosReuniaoEncarregadoEducacao, value)
			End Set
		End Property

		<XmlAttribute("Fk_ReuniaoEncarregadoEducacao")> _
		Public Property Fk_ReuniaoEncarregadoEducacao() As Integer
			Get
				' Null maps to 0; for example, a block row with no FK_ReuniaoEncarregadoEducacao
				' reads 0, the same as a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ReuniaoEncarregadoEducacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ReuniaoEncarregadoEducacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ReuniaoEncarregadoEducacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ReuniaoEncarregadoEducacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears to null. True writes 0 only when the column is null, so an existing
				' meeting key is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ReuniaoEncarregadoEducacao)
				If Not value Then
					SetColumnValue(Columns.Fk_ReuniaoEncarregadoEducacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ReuniaoEncarregadoEducacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Hora")> _
		Public Property Hora() As String
			Get
				' Direct string read with no null branch and no HasValue companion.
				Return GetColumnValue(Of String)(Columns.Hora)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Hora, value)
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' A null Data returns New DateTime(1900, 1, 1), so a stored 1900-01-01 and a null
				' look the same here; DataHasValue distinguishes them.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null Data writes 1 January 1900, the same placeholder the
				' getter returns. False writes null, and a date already stored is left as it is.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("NumeroMaximoDeParticipantes")> _
		Public Property NumeroMaximoDeParticipantes() As Integer
			Get
				' A null limit reads as 0, so callers cannot tell "no limit stored" from a stored
				' 0 without NumeroMaximoDeParticipantesHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMaximoDeParticipantes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroMaximoDeParticipantes, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroMaximoDeParticipantesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMaximoDeParticipantes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same three cases as the other HasValue setters: False sets null, True on null
				' sets 0, and True on a stored limit keeps it.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMaximoDeParticipantes)
				If Not value Then
					SetColumnValue(Columns.NumeroMaximoDeParticipantes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroMaximoDeParticipantes, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed columns are fetched by position, so each index must track the Add order in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_BlocosReuniaoEncarregadoEducacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ReuniaoEncarregadoEducacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property HoraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is the last column added; inserting a column earlier in GetTableSchema would
		''' shift it.
		''' </summary>
		Public Shared ReadOnly Property NumeroMaximoDeParticipantesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each string must equal the ColumnName used in GetTableSchema, because every property
		''' passes these strings to GetColumnValue and SetColumnValue; the key and foreign key names
		''' use upper-case PK_ and FK_ prefixes.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_BlocosReuniaoEncarregadoEducacao As String = "PK_BlocosReuniaoEncarregadoEducacao"
			Public Shared Fk_ReuniaoEncarregadoEducacao As String = "FK_ReuniaoEncarregadoEducacao"
			Public Shared Hora As String = "Hora"
			Public Shared Data As String = "Data"
			Public Shared NumeroMaximoDeParticipantes As String = "NumeroMaximoDeParticipantes"
		End Structure
#End Region
	End Class
End Namespace
