Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALEducacaoFormacaoAdultos
	''' <summary>
	''' This is an ActiveRecord class which wraps the E_ConfiguracaoDiversos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ConfiguracaoDiversos
		Inherits ActiveRecord(Of ConfiguracaoDiversos)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The shared schema is built or reused before SetDefaults and MarkNew run, because both
		''' work against the column definitions registered for E_ConfiguracaoDiversos. After this
		''' constructor the record holds default values and is flagged as new rather than loaded.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, no defaults of any kind are applied, because SetDefaults is never called on
		''' this path. With True, ForceDefaults runs in place of SetDefaults. Either way the record
		''' ends up flagged as new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' This is the single place the constructors go through to apply the base class defaults.
		''' The useDatabaseDefaults constructor is the only one that bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are applied before LoadByKey, so any column the load fills overwrites its
		''' default value. MarkNew is not called here, unlike the parameterless constructor.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' The lookup column is chosen by name, so columnName should be one of the strings in the
		''' Columns structure, for example Columns.AnoLectivo. Defaults are set first and then
		''' overwritten by whatever the load returns.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema getter go through this method. It is cheap to call
		''' repeatedly because GetTableSchema returns at once after the first build.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Building is deferred until first use, so the shared typed-column properties and
		''' CreateQuery can be used without ever constructing an instance.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' A null BaseSchema means GetTableSchema has not yet assigned one.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' The order of the Columns.Add calls below sets the positions that the typed-column
		''' properties read by index. Inserting or reordering a column shifts every later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name and provider name given here must match the AddSchema call at the
				' end of this method. Otherwise the provider registers a schema under a different
				' key from the one this table uses.
				Dim schema As New TableSchema.Table("E_ConfiguracaoDiversos", TableType.Table, DataService.GetInstance("SubSonicProviderEFA"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' This is the only column declared non-nullable, and it is auto-incremented. That
				' is why its property reads a plain Integer instead of a Nullable.
				Dim colvarPk_ConfiguracaoDiversos As New TableSchema.TableColumn(schema)
				colvarPk_ConfiguracaoDiversos.ColumnName = "PK_ConfiguracaoDiversos"
				colvarPk_ConfiguracaoDiversos.DataType = DbType.Int32
				colvarPk_ConfiguracaoDiversos.MaxLength = 0
				colvarPk_ConfiguracaoDiversos.AutoIncrement = True
				colvarPk_ConfiguracaoDiversos.IsNullable = False
				colvarPk_ConfiguracaoDiversos.IsPrimaryKey = True
				colvarPk_ConfiguracaoDiversos.IsForeignKey = False
				colvarPk_ConfiguracaoDiversos.IsReadOnly = False
				schema.Columns.Add(colvarPk_ConfiguracaoDiversos)

				' Every column after the key is declared nullable, so each value-typed property
				' below reads through Nullable(Of T) and also gets a companion HasValue property.
				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				' Boolean columns are declared the same way as the Int32 ones and map to
				' Nullable(Of Boolean) in their properties.
				Dim colvarAnoLectivoActivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivoActivo.ColumnName = "AnoLectivoActivo"
				colvarAnoLectivoActivo.DataType = DbType.Boolean
				colvarAnoLectivoActivo.MaxLength = 0
				colvarAnoLectivoActivo.AutoIncrement = False
				colvarAnoLectivoActivo.IsNullable = True
				colvarAnoLectivoActivo.IsPrimaryKey = False
				colvarAnoLectivoActivo.IsForeignKey = False
				colvarAnoLectivoActivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivoActivo)

				' String columns are given MaxLength 0, as are the numeric ones. No length limit
				' is declared anywhere in this schema.
				Dim colvarGrelhaHoraria As New TableSchema.TableColumn(schema)
				colvarGrelhaHoraria.ColumnName = "GrelhaHoraria"
				colvarGrelhaHoraria.DataType = DbType.String
				colvarGrelhaHoraria.MaxLength = 0
				colvarGrelhaHoraria.AutoIncrement = False
				colvarGrelhaHoraria.IsNullable = True
				colvarGrelhaHoraria.IsPrimaryKey = False
				colvarGrelhaHoraria.IsForeignKey = False
				colvarGrelhaHoraria.IsReadOnly = False
				schema.Columns.Add(colvarGrelhaHoraria)

				Dim colvarLoginSMTP As New TableSchema.TableColumn(schema)
				colvarLoginSMTP.ColumnName = "LoginSMTP"
				colvarLoginSMTP.DataType = DbType.String
				colvarLoginSMTP.MaxLength = 0
				colvarLoginSMTP.AutoIncrement = False
				colvarLoginSMTP.IsNullable = True
				colvarLoginSMTP.IsPrimaryKey = False
				colvarLoginSMTP.IsForeignKey = False
				colvarLoginSMTP.IsReadOnly = False
				schema.Columns.Add(colvarLoginSMTP)

				' The column name is spelled NumMimutosPorTempo here, in the property and in the
				' Columns structure. All three spellings must stay identical for lookups to match.
				Dim colvarNumMimutosPorTempo As New TableSchema.TableColumn(schema)
				colvarNumMimutosPorTempo.ColumnName = "NumMimutosPorTempo"
				colvarNumMimutosPorTempo.DataType = DbType.Int32
				colvarNumMimutosPorTempo.MaxLength = 0
				colvarNumMimutosPorTempo.AutoIncrement = False
				colvarNumMimutosPorTempo.IsNullable = True
				colvarNumMimutosPorTempo.IsPrimaryKey = False
				colvarNumMimutosPorTempo.IsForeignKey = False
				colvarNumMimutosPorTempo.IsReadOnly = False
				schema.Columns.Add(colvarNumMimutosPorTempo)

				Dim colvarNumOrdemTurma As New TableSchema.TableColumn(schema)
				colvarNumOrdemTurma.ColumnName = "NumOrdemTurma"
				colvarNumOrdemTurma.DataType = DbType.Int32
				colvarNumOrdemTurma.MaxLength = 0
				colvarNumOrdemTurma.AutoIncrement = False
				colvarNumOrdemTurma.IsNullable = True
				colvarNumOrdemTurma.IsPrimaryKey = False
				colvarNumOrdemTurma.IsForeignKey = False
				colvarNumOrdemTurma.IsReadOnly = False
				schema.Columns.Add(colvarNumOrdemTurma)

				Dim colvarOrdenacaoAlfabetica As New TableSchema.TableColumn(schema)
				colvarOrdenacaoAlfabetica.ColumnName = "OrdenacaoAlfabetica"
				colvarOrdenacaoAlfabetica.DataType = DbType.Boolean
				colvarOrdenacaoAlfabetica.MaxLength = 0
				colvarOrdenacaoAlfabetica.AutoIncrement = False
				colvarOrdenacaoAlfabetica.IsNullable = True
				colvarOrdenacaoAlfabetica.IsPrimaryKey = False
				colvarOrdenacaoAlfabetica.IsForeignKey = False
				colvarOrdenacaoAlfabetica.IsReadOnly = False
				schema.Columns.Add(colvarOrdenacaoAlfabetica)

				Dim colvarPasswordSMTP As New TableSchema.TableColumn(schema)
				colvarPasswordSMTP.ColumnName = "PasswordSMTP"
				colvarPasswordSMTP.DataType = DbType.String
				colvarPasswordSMTP.MaxLength = 0
				colvarPasswordSMTP.AutoIncrement = False
				colvarPasswordSMTP.IsNullable = True
				colvarPasswordSMTP.IsPrimaryKey = False
				colvarPasswordSMTP.IsForeignKey = False
				colvarPasswordSMTP.IsReadOnly = False
				schema.Columns.Add(colvarPasswordSMTP)

				' Porta is declared as a String column, not Int32, so any numeric handling is left
				' to the caller.
				Dim colvarPorta As New TableSchema.TableColumn(schema)
				colvarPorta.ColumnName = "Porta"
				colvarPorta.DataType = DbType.String
				colvarPorta.MaxLength = 0
				colvarPorta.AutoIncrement = False
				colvarPorta.IsNullable = True
				colvarPorta.IsPrimaryKey = False
				colvarPorta.IsForeignKey = False
				colvarPorta.IsReadOnly = False
				schema.Columns.Add(colvarPorta)

				Dim colvarServidorSMTP As New TableSchema.TableColumn(schema)
				colvarServidorSMTP.ColumnName = "ServidorSMTP"
				colvarServidorSMTP.DataType = DbType.String
				colvarServidorSMTP.MaxLength = 0
				colvarServidorSMTP.AutoIncrement = False
				colvarServidorSMTP.IsNullable = True
				colvarServidorSMTP.IsPrimaryKey = False
				colvarServidorSMTP.IsForeignKey = False
				colvarServidorSMTP.IsReadOnly = False
				schema.Columns.Add(colvarServidorSMTP)

				Dim colvarSumariosPorArea As New TableSchema.TableColumn(schema)
				colvarSumariosPorArea.ColumnName = "SumariosPorArea"
				colvarSumariosPorArea.DataType = DbType.Boolean
				colvarSumariosPorArea.MaxLength = 0
				colvarSumariosPorArea.AutoIncrement = False
				colvarSumariosPorArea.IsNullable = True
				colvarSumariosPorArea.IsPrimaryKey = False
				colvarSumariosPorArea.IsForeignKey = False
				colvarSumariosPorArea.IsReadOnly = False
				schema.Columns.Add(colvarSumariosPorArea)

				Dim colvarSumariosRegistoDiario As New TableSchema.TableColumn(schema)
				colvarSumariosRegistoDiario.ColumnName = "SumariosRegistoDiario"
				colvarSumariosRegistoDiario.DataType = DbType.Boolean
				colvarSumariosRegistoDiario.MaxLength = 0
				colvarSumariosRegistoDiario.AutoIncrement = False
				colvarSumariosRegistoDiario.IsNullable = True
				colvarSumariosRegistoDiario.IsPrimaryKey = False
				colvarSumariosRegistoDiario.IsForeignKey = False
				colvarSumariosRegistoDiario.IsReadOnly = False
				schema.Columns.Add(colvarSumariosRegistoDiario)

				Dim colvarUsaGrelha As New TableSchema.TableColumn(schema)
				colvarUsaGrelha.ColumnName = "UsaGrelha"
				colvarUsaGrelha.DataType = DbType.Boolean
				colvarUsaGrelha.MaxLength = 0
				colvarUsaGrelha.AutoIncrement = False
				colvarUsaGrelha.IsNullable = True
				colvarUsaGrelha.IsPrimaryKey = False
				colvarUsaGrelha.IsForeignKey = False
				colvarUsaGrelha.IsReadOnly = False
				schema.Columns.Add(colvarUsaGrelha)

				Dim colvarUsaProgramaGestReq As New TableSchema.TableColumn(schema)
				colvarUsaProgramaGestReq.ColumnName = "UsaProgramaGestReq"
				colvarUsaProgramaGestReq.DataType = DbType.Boolean
				colvarUsaProgramaGestReq.MaxLength = 0
				colvarUsaProgramaGestReq.AutoIncrement = False
				colvarUsaProgramaGestReq.IsNullable = True
				colvarUsaProgramaGestReq.IsPrimaryKey = False
				colvarUsaProgramaGestReq.IsForeignKey = False
				colvarUsaProgramaGestReq.IsReadOnly = False
				schema.Columns.Add(colvarUsaProgramaGestReq)

				Dim colvarUsaProgramaGestReqP As New TableSchema.TableColumn(schema)
				colvarUsaProgramaGestReqP.ColumnName = "UsaProgramaGestReqP"
				colvarUsaProgramaGestReqP.DataType = DbType.Boolean
				colvarUsaProgramaGestReqP.MaxLength = 0
				colvarUsaProgramaGestReqP.AutoIncrement = False
				colvarUsaProgramaGestReqP.IsNullable = True
				colvarUsaProgramaGestReqP.IsPrimaryKey = False
				colvarUsaProgramaGestReqP.IsForeignKey = False
				colvarUsaProgramaGestReqP.IsReadOnly = False
				schema.Columns.Add(colvarUsaProgramaGestReqP)

				Dim colvarUsaProgramaWinga As New TableSchema.TableColumn(schema)
				colvarUsaProgramaWinga.ColumnName = "UsaProgramaWinga"
				colvarUsaProgramaWinga.DataType = DbType.Boolean
				colvarUsaProgramaWinga.MaxLength = 0
				colvarUsaProgramaWinga.AutoIncrement = False
				colvarUsaProgramaWinga.IsNullable = True
				colvarUsaProgramaWinga.IsPrimaryKey = False
				colvarUsaProgramaWinga.IsForeignKey = False
				colvarUsaProgramaWinga.IsReadOnly = False
				schema.Columns.Add(colvarUsaProgramaWinga)

				Dim colvarUsaSSL As New TableSchema.TableColumn(schema)
				colvarUsaSSL.ColumnName = "UsaSSL"
				colvarUsaSSL.DataType = DbType.Boolean
				colvarUsaSSL.MaxLength = 0
				colvarUsaSSL.AutoIncrement = False
				colvarUsaSSL.IsNullable = True
				colvarUsaSSL.IsPrimaryKey = False
				colvarUsaSSL.IsForeignKey = False
				colvarUsaSSL.IsReadOnly = False
				schema.Columns.Add(colvarUsaSSL)

				' Once BaseSchema is assigned, the Schema getter skips rebuilding on later calls.
				' The same schema object is also registered with the named provider under the
				' table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEFA").AddSchema("E_ConfiguracaoDiversos", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new Query bound to the shared schema. Going through Schema means the
		''' schema is built first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute is named Pk_ConfiguracaoDiversos, while the database column is
		''' PK_ConfiguracaoDiversos. Only the Columns constant is used for database access.
		''' </summary>
		<XmlAttribute("Pk_ConfiguracaoDiversos")> _
		Public Property Pk_ConfiguracaoDiversos() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ConfiguracaoDiversos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ConfiguracaoDiversos, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A database null and a stored 0 both read back as 0. Use AnoLectivoHasValue to
				' tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so a serialized record cannot carry the difference between null and
		''' 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False always stores null. Setting True only writes 0 when the column is
				' null. For example, if AnoLectivo holds 2010, setting True leaves it at 2010, and
				' setting False clears it to null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("AnoLectivoActivo")> _
		Public Property AnoLectivoActivo() As Boolean
			Get
				' A null column reads as False here. Because of that, a False result cannot
				' distinguish null from a stored False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AnoLectivoActivo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AnoLectivoActivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoLectivoActivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AnoLectivoActivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' If the value is currently null, setting True stores False, not True. It only
				' makes the column non-null. Setting False writes null regardless of the current
				' value.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AnoLectivoActivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivoActivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivoActivo, False)
				End If
			End Set
		End Property

		''' <summary>
		''' There is no null mapping for strings, so the getter can return Nothing when the column
		''' is null.
		''' </summary>
		<XmlAttribute("GrelhaHoraria")> _
		Public Property GrelhaHoraria() As String
			Get
				Return GetColumnValue(Of String)(Columns.GrelhaHoraria)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.GrelhaHoraria, value)
			End Set
		End Property

		''' <summary>
		''' This reads and writes the raw string unchanged; no trimming or validation happens here.
		''' </summary>
		<XmlAttribute("LoginSMTP")> _
		Public Property LoginSMTP() As String
			Get
				Return GetColumnValue(Of String)(Columns.LoginSMTP)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.LoginSMTP, value)
			End Set
		End Property

		<XmlAttribute("NumMimutosPorTempo")> _
		Public Property NumMimutosPorTempo() As Integer
			Get
				' A null column reads as 0, the same as a stored 0, so check
				' NumMimutosPorTempoHasValue when 0 is a meaningful value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumMimutosPorTempo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumMimutosPorTempo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumMimutosPorTempoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumMimutosPorTempo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Trace: if the column is null, setting True stores 0 and the getter then returns
				' 0 with HasValue True. Setting False afterwards puts null back.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumMimutosPorTempo)
				If Not value Then
					SetColumnValue(Columns.NumMimutosPorTempo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumMimutosPorTempo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NumOrdemTurma")> _
		Public Property NumOrdemTurma() As Integer
			Get
				' A null column returns 0, matching the pattern of the other nullable Int32
				' properties.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumOrdemTurma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumOrdemTurma, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumOrdemTurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumOrdemTurma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' If a value is already present, setting True is a no-op. It never resets an
				' existing value such as 3 to 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumOrdemTurma)
				If Not value Then
					SetColumnValue(Columns.NumOrdemTurma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumOrdemTurma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("OrdenacaoAlfabetica")> _
		Public Property OrdenacaoAlfabetica() As Boolean
			Get
				' Null and stored False are indistinguishable through this getter.
				' OrdenacaoAlfabeticaHasValue exposes the difference.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.OrdenacaoAlfabetica)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.OrdenacaoAlfabetica, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property OrdenacaoAlfabeticaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.OrdenacaoAlfabetica) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read before branching, so the True case can avoid
				' overwriting a stored True with False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.OrdenacaoAlfabetica)
				If Not value Then
					SetColumnValue(Columns.OrdenacaoAlfabetica, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.OrdenacaoAlfabetica, False)
				End If
			End Set
		End Property

		''' <summary>
		''' This is stored and returned as a plain string column, with no transformation in this
		''' layer.
		''' </summary>
		<XmlAttribute("PasswordSMTP")> _
		Public Property PasswordSMTP() As String
			Get
				Return GetColumnValue(Of String)(Columns.PasswordSMTP)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PasswordSMTP, value)
			End Set
		End Property

		''' <summary>
		''' The value is a String because of the column's DbType, so callers that need a number must
		''' convert it themselves.
		''' </summary>
		<XmlAttribute("Porta")> _
		Public Property Porta() As String
			Get
				Return GetColumnValue(Of String)(Columns.Porta)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Porta, value)
			End Set
		End Property

		''' <summary>
		''' This is a direct pass-through to the ServidorSMTP column value.
		''' </summary>
		<XmlAttribute("ServidorSMTP")> _
		Public Property ServidorSMTP() As String
			Get
				Return GetColumnValue(Of String)(Columns.ServidorSMTP)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ServidorSMTP, value)
			End Set
		End Property

		<XmlAttribute("SumariosPorArea")> _
		Public Property SumariosPorArea() As Boolean
			Get
				' A null column returns False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SumariosPorArea)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SumariosPorArea, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SumariosPorAreaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SumariosPorArea) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to null rather than storing False. After that,
				' SumariosPorAreaHasValue reads False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SumariosPorArea)
				If Not value Then
					SetColumnValue(Columns.SumariosPorArea, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SumariosPorArea, False)
				End If
			End Set
		End Property

		<XmlAttribute("SumariosRegistoDiario")> _
		Public Property SumariosRegistoDiario() As Boolean
			Get
				' A null column returns False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SumariosRegistoDiario)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SumariosRegistoDiario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SumariosRegistoDiarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SumariosRegistoDiario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column stores False, so the getter still returns False,
				' but HasValue now returns True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SumariosRegistoDiario)
				If Not value Then
					SetColumnValue(Columns.SumariosRegistoDiario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SumariosRegistoDiario, False)
				End If
			End Set
		End Property

		<XmlAttribute("UsaGrelha")> _
		Public Property UsaGrelha() As Boolean
			Get
				' A null column returns False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaGrelha)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.UsaGrelha, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property UsaGrelhaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaGrelha) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' This follows the same rule as the other HasValue setters: clear to null on
				' False, and fill with False only when currently null.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaGrelha)
				If Not value Then
					SetColumnValue(Columns.UsaGrelha, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.UsaGrelha, False)
				End If
			End Set
		End Property

		<XmlAttribute("UsaProgramaGestReq")> _
		Public Property UsaProgramaGestReq() As Boolean
			Get
				' Null maps to False here.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaProgramaGestReq)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.UsaProgramaGestReq, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property UsaProgramaGestReqHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaProgramaGestReq) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True keeps an existing True. Only a null column is filled with False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaProgramaGestReq)
				If Not value Then
					SetColumnValue(Columns.UsaProgramaGestReq, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.UsaProgramaGestReq, False)
				End If
			End Set
		End Property

		<XmlAttribute("UsaProgramaGestReqP")> _
		Public Property UsaProgramaGestReqP() As Boolean
			Get
				' Null maps to False here.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaProgramaGestReqP)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.UsaProgramaGestReqP, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property UsaProgramaGestReqPHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaProgramaGestReqP) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False always stores null, regardless of the current value.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaProgramaGestReqP)
				If Not value Then
					SetColumnValue(Columns.UsaProgramaGestReqP, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.UsaProgramaGestReqP, False)
				End If
			End Set
		End Property

		<XmlAttribute("UsaProgramaWinga")> _
		Public Property UsaProgramaWinga() As Boolean
			Get
				' Null maps to False here.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaProgramaWinga)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.UsaProgramaWinga, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property UsaProgramaWingaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaProgramaWinga) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The HasValue setter only changes the column when it moves between null and
				' non-null.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaProgramaWinga)
				If Not value Then
					SetColumnValue(Columns.UsaProgramaWinga, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.UsaProgramaWinga, False)
				End If
			End Set
		End Property

		<XmlAttribute("UsaSSL")> _
		Public Property UsaSSL() As Boolean
			Get
				' Null maps to False here.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSSL)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.UsaSSL, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property UsaSSLHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSSL) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' On a null column, setting True stores False. On a stored True, setting True
				' leaves it unchanged.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSSL)
				If Not value Then
					SetColumnValue(Columns.UsaSSL, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.UsaSSL, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed-column property reads Schema.Columns by position. Index 0 is the first column
		''' added in GetTableSchema, the primary key.
		''' </summary>
		Public Shared ReadOnly Property Pk_ConfiguracaoDiversosColumn() As TableSchema.TableColumn
			Get
				' Going through Schema means the schema is built on first access.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoActivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property GrelhaHorariaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property LoginSMTPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NumMimutosPorTempoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NumOrdemTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property OrdenacaoAlfabeticaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property PasswordSMTPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property PortaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property ServidorSMTPColumn() As TableSchema.TableColumn
			Get
				' Index 10 is the eleventh Add in GetTableSchema, ServidorSMTP. It stays correct
				' only while that order is kept.
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property SumariosPorAreaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property SumariosRegistoDiarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property UsaGrelhaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property UsaProgramaGestReqColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property UsaProgramaGestReqPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property UsaProgramaWingaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property UsaSSLColumn() As TableSchema.TableColumn
			Get
				' Index 17 is the last of the eighteen columns added. Adding a new column after
				' UsaSSL would need a new index 18 here.
				Return Schema.Columns(17)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the column-name keys passed to GetColumnValue and SetColumnValue. Each string
		''' must equal the ColumnName set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member. This field meets
			''' that requirement, since every other member is Shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The value uses the database spelling PK_, unlike the member name Pk_, so lookups
			''' match the schema column.
			''' </summary>
			Public Shared Pk_ConfiguracaoDiversos As String = "PK_ConfiguracaoDiversos"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared AnoLectivoActivo As String = "AnoLectivoActivo"
			Public Shared GrelhaHoraria As String = "GrelhaHoraria"
			Public Shared LoginSMTP As String = "LoginSMTP"
			Public Shared NumMimutosPorTempo As String = "NumMimutosPorTempo"
			Public Shared NumOrdemTurma As String = "NumOrdemTurma"
			Public Shared OrdenacaoAlfabetica As String = "OrdenacaoAlfabetica"
			Public Shared PasswordSMTP As String = "PasswordSMTP"
			Public Shared Porta As String = "Porta"
			Public Shared ServidorSMTP As String = "ServidorSMTP"
			Public Shared SumariosPorArea As String = "SumariosPorArea"
			Public Shared SumariosRegistoDiario As String = "SumariosRegistoDiario"
			Public Shared UsaGrelha As String = "UsaGrelha"
			Public Shared UsaProgramaGestReq As String = "UsaProgramaGestReq"
			Public Shared UsaProgramaGestReqP As String = "UsaProgramaGestReqP"
			Public Shared UsaProgramaWinga As String = "UsaProgramaWinga"
			Public Shared UsaSSL As String = "UsaSSL"
		End Structure
#End Region
	End Class
End Namespace
