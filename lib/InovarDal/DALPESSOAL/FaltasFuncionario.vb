Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the FaltasFuncionarios table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FaltasFuncionario
		Inherits ActiveRecord(Of FaltasFuncionario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record for insertion. The schema is resolved first so that SetDefaults
		''' and any later column writes have a column list to work against. MarkNew then flags the
		''' instance so that it is treated as a new row rather than one loaded from the table.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Alternative blank-record constructor that skips InitSetDefaults. When
		''' useDatabaseDefaults is True it calls ForceDefaults instead. When it is False, neither
		''' defaults routine runs before MarkNew. SetSQLProps still runs first, so the schema exists
		''' before anything touches a column.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wrapper through which the parameterless, key and column constructors reach the inherited
		''' SetDefaults. Each of them calls it after SetSQLProps and before loading or marking.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key value, which in the schema built below is
		''' PK_FaltaFuncionario. Unlike the blank-record constructors it does not call MarkNew.
		''' Defaults are applied first, and the load then overwrites whatever columns it fills.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by matching one column. columnName is expected to be a database spelling
		''' like those held in the Columns structure. For example, Columns.Id_Funcionario carries
		''' "ID_Funcionario" rather than the property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor and by the Schema property. It only delegates to
		''' GetTableSchema, whose own guard skips the construction work once IsSchemaInitialized
		''' reports True.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor used by CreateQuery and by every typed column property. If BaseSchema has
		''' not been set yet it builds it. This lets shared callers reach column metadata before any
		''' FaltasFuncionario instance exists.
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
		''' Builds the table definition for FaltasFuncionarios in schema dbo, bound to the provider
		''' named SubSonicProviderPessoal. It then publishes the definition twice: into BaseSchema
		''' for this class and into that provider's schema registry. Columns are added in a fixed
		''' order that the typed column properties depend on, since they read Schema.Columns by
		''' position 0 through 23.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' Guard that makes the repeated calls from constructors and from Schema cheap. Once
			' the schema counts as initialized, none of the column building below runs again.
			If Not IsSchemaInitialized Then
				' The provider name here and the one passed to DataService.Providers at the end
				' name the same data source. Change them together so the schema is registered with
				' the provider it was built for.
				Dim schema As New TableSchema.Table("FaltasFuncionarios", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Position 0, read back by Data_FaltaColumn. Every column in this schema is
				' declared with MaxLength 0, including the three String columns further down.
				Dim colvarData_Falta As New TableSchema.TableColumn(schema)
				colvarData_Falta.ColumnName = "Data_Falta"
				colvarData_Falta.DataType = DbType.DateTime
				colvarData_Falta.MaxLength = 0
				colvarData_Falta.AutoIncrement = False
				colvarData_Falta.IsNullable = True
				colvarData_Falta.IsPrimaryKey = False
				colvarData_Falta.IsForeignKey = False
				colvarData_Falta.IsReadOnly = False
				schema.Columns.Add(colvarData_Falta)

				' Position 1. The column is a nullable Int32, so the Horas property falls back to
				' 0 when it is NULL.
				Dim colvarHoras As New TableSchema.TableColumn(schema)
				colvarHoras.ColumnName = "Horas"
				colvarHoras.DataType = DbType.Int32
				colvarHoras.MaxLength = 0
				colvarHoras.AutoIncrement = False
				colvarHoras.IsNullable = True
				colvarHoras.IsPrimaryKey = False
				colvarHoras.IsForeignKey = False
				colvarHoras.IsReadOnly = False
				schema.Columns.Add(colvarHoras)

				' Position 2. The database spelling is ID_Falta, while the property and the
				' Columns field are named Id_Falta. The ColumnName set here is the spelling used
				' against the table.
				Dim colvarId_Falta As New TableSchema.TableColumn(schema)
				colvarId_Falta.ColumnName = "ID_Falta"
				colvarId_Falta.DataType = DbType.Int32
				colvarId_Falta.MaxLength = 0
				colvarId_Falta.AutoIncrement = False
				colvarId_Falta.IsNullable = True
				colvarId_Falta.IsPrimaryKey = False
				colvarId_Falta.IsForeignKey = False
				colvarId_Falta.IsReadOnly = False
				schema.Columns.Add(colvarId_Falta)

				' Position 3, a nullable Boolean. The MeioDia property reports False when it is
				' NULL.
				Dim colvarMeioDia As New TableSchema.TableColumn(schema)
				colvarMeioDia.ColumnName = "MeioDia"
				colvarMeioDia.DataType = DbType.Boolean
				colvarMeioDia.MaxLength = 0
				colvarMeioDia.AutoIncrement = False
				colvarMeioDia.IsNullable = True
				colvarMeioDia.IsPrimaryKey = False
				colvarMeioDia.IsForeignKey = False
				colvarMeioDia.IsReadOnly = False
				schema.Columns.Add(colvarMeioDia)

				' Position 4, another nullable Int32 with a 0 fallback in its property.
				Dim colvarTempo As New TableSchema.TableColumn(schema)
				colvarTempo.ColumnName = "Tempo"
				colvarTempo.DataType = DbType.Int32
				colvarTempo.MaxLength = 0
				colvarTempo.AutoIncrement = False
				colvarTempo.IsNullable = True
				colvarTempo.IsPrimaryKey = False
				colvarTempo.IsForeignKey = False
				colvarTempo.IsReadOnly = False
				schema.Columns.Add(colvarTempo)

				' Position 5, with database spelling ID_Funcionario. IsForeignKey is False, so the
				' schema records no relationship for this column.
				Dim colvarId_Funcionario As New TableSchema.TableColumn(schema)
				colvarId_Funcionario.ColumnName = "ID_Funcionario"
				colvarId_Funcionario.DataType = DbType.Int32
				colvarId_Funcionario.MaxLength = 0
				colvarId_Funcionario.AutoIncrement = False
				colvarId_Funcionario.IsNullable = True
				colvarId_Funcionario.IsPrimaryKey = False
				colvarId_Funcionario.IsForeignKey = False
				colvarId_Funcionario.IsReadOnly = False
				schema.Columns.Add(colvarId_Funcionario)

				' Position 6 and the only column that is not nullable. It is also the only primary
				' key and the only auto-increment column. That is why its property reads a plain
				' Integer with no HasValue companion, and why the keyID constructor loads through
				' it.
				Dim colvarPk_FaltaFuncionario As New TableSchema.TableColumn(schema)
				colvarPk_FaltaFuncionario.ColumnName = "PK_FaltaFuncionario"
				colvarPk_FaltaFuncionario.DataType = DbType.Int32
				colvarPk_FaltaFuncionario.MaxLength = 0
				colvarPk_FaltaFuncionario.AutoIncrement = True
				colvarPk_FaltaFuncionario.IsNullable = False
				colvarPk_FaltaFuncionario.IsPrimaryKey = True
				colvarPk_FaltaFuncionario.IsForeignKey = False
				colvarPk_FaltaFuncionario.IsReadOnly = False
				schema.Columns.Add(colvarPk_FaltaFuncionario)

				' Position 7. Despite the FK_ prefix, IsForeignKey is False here, as it is for
				' every column added in this method.
				Dim colvarFk_Vencimento As New TableSchema.TableColumn(schema)
				colvarFk_Vencimento.ColumnName = "FK_Vencimento"
				colvarFk_Vencimento.DataType = DbType.Int32
				colvarFk_Vencimento.MaxLength = 0
				colvarFk_Vencimento.AutoIncrement = False
				colvarFk_Vencimento.IsNullable = True
				colvarFk_Vencimento.IsPrimaryKey = False
				colvarFk_Vencimento.IsForeignKey = False
				colvarFk_Vencimento.IsReadOnly = False
				schema.Columns.Add(colvarFk_Vencimento)

				' Position 8, a nullable Int32 declared without a foreign-key flag.
				Dim colvarFk_ComunicacaoFalta As New TableSchema.TableColumn(schema)
				colvarFk_ComunicacaoFalta.ColumnName = "FK_ComunicacaoFalta"
				colvarFk_ComunicacaoFalta.DataType = DbType.Int32
				colvarFk_ComunicacaoFalta.MaxLength = 0
				colvarFk_ComunicacaoFalta.AutoIncrement = False
				colvarFk_ComunicacaoFalta.IsNullable = True
				colvarFk_ComunicacaoFalta.IsPrimaryKey = False
				colvarFk_ComunicacaoFalta.IsForeignKey = False
				colvarFk_ComunicacaoFalta.IsReadOnly = False
				schema.Columns.Add(colvarFk_ComunicacaoFalta)

				' Position 9, a nullable Int32.
				Dim colvarGrupoRegistoFalta As New TableSchema.TableColumn(schema)
				colvarGrupoRegistoFalta.ColumnName = "GrupoRegistoFalta"
				colvarGrupoRegistoFalta.DataType = DbType.Int32
				colvarGrupoRegistoFalta.MaxLength = 0
				colvarGrupoRegistoFalta.AutoIncrement = False
				colvarGrupoRegistoFalta.IsNullable = True
				colvarGrupoRegistoFalta.IsPrimaryKey = False
				colvarGrupoRegistoFalta.IsForeignKey = False
				colvarGrupoRegistoFalta.IsReadOnly = False
				schema.Columns.Add(colvarGrupoRegistoFalta)

				' Position 10, a nullable Boolean.
				Dim colvarFaltaSegDia As New TableSchema.TableColumn(schema)
				colvarFaltaSegDia.ColumnName = "FaltaSegDia"
				colvarFaltaSegDia.DataType = DbType.Boolean
				colvarFaltaSegDia.MaxLength = 0
				colvarFaltaSegDia.AutoIncrement = False
				colvarFaltaSegDia.IsNullable = True
				colvarFaltaSegDia.IsPrimaryKey = False
				colvarFaltaSegDia.IsForeignKey = False
				colvarFaltaSegDia.IsReadOnly = False
				schema.Columns.Add(colvarFaltaSegDia)

				' Position 11, a nullable DateTime. Its property shares the 1900-01-01 fallback
				' used by the other DateTime columns.
				Dim colvarDataDeferido As New TableSchema.TableColumn(schema)
				colvarDataDeferido.ColumnName = "DataDeferido"
				colvarDataDeferido.DataType = DbType.DateTime
				colvarDataDeferido.MaxLength = 0
				colvarDataDeferido.AutoIncrement = False
				colvarDataDeferido.IsNullable = True
				colvarDataDeferido.IsPrimaryKey = False
				colvarDataDeferido.IsForeignKey = False
				colvarDataDeferido.IsReadOnly = False
				schema.Columns.Add(colvarDataDeferido)

				' Position 12, a nullable Int32 declared without a foreign-key flag.
				Dim colvarFk_MunicipioExpFaltasLOG As New TableSchema.TableColumn(schema)
				colvarFk_MunicipioExpFaltasLOG.ColumnName = "FK_MunicipioExpFaltasLOG"
				colvarFk_MunicipioExpFaltasLOG.DataType = DbType.Int32
				colvarFk_MunicipioExpFaltasLOG.MaxLength = 0
				colvarFk_MunicipioExpFaltasLOG.AutoIncrement = False
				colvarFk_MunicipioExpFaltasLOG.IsNullable = True
				colvarFk_MunicipioExpFaltasLOG.IsPrimaryKey = False
				colvarFk_MunicipioExpFaltasLOG.IsForeignKey = False
				colvarFk_MunicipioExpFaltasLOG.IsReadOnly = False
				schema.Columns.Add(colvarFk_MunicipioExpFaltasLOG)

				' Position 13, a nullable Boolean.
				Dim colvarFaltaComponenteLetiva As New TableSchema.TableColumn(schema)
				colvarFaltaComponenteLetiva.ColumnName = "FaltaComponenteLetiva"
				colvarFaltaComponenteLetiva.DataType = DbType.Boolean
				colvarFaltaComponenteLetiva.MaxLength = 0
				colvarFaltaComponenteLetiva.AutoIncrement = False
				colvarFaltaComponenteLetiva.IsNullable = True
				colvarFaltaComponenteLetiva.IsPrimaryKey = False
				colvarFaltaComponenteLetiva.IsForeignKey = False
				colvarFaltaComponenteLetiva.IsReadOnly = False
				schema.Columns.Add(colvarFaltaComponenteLetiva)

				' Position 14, a nullable Boolean.
				Dim colvarRectificarRegistoFalta As New TableSchema.TableColumn(schema)
				colvarRectificarRegistoFalta.ColumnName = "RectificarRegistoFalta"
				colvarRectificarRegistoFalta.DataType = DbType.Boolean
				colvarRectificarRegistoFalta.MaxLength = 0
				colvarRectificarRegistoFalta.AutoIncrement = False
				colvarRectificarRegistoFalta.IsNullable = True
				colvarRectificarRegistoFalta.IsPrimaryKey = False
				colvarRectificarRegistoFalta.IsForeignKey = False
				colvarRectificarRegistoFalta.IsReadOnly = False
				schema.Columns.Add(colvarRectificarRegistoFalta)

				' Position 15, a nullable Int32.
				Dim colvarAnoCivil As New TableSchema.TableColumn(schema)
				colvarAnoCivil.ColumnName = "AnoCivil"
				colvarAnoCivil.DataType = DbType.Int32
				colvarAnoCivil.MaxLength = 0
				colvarAnoCivil.AutoIncrement = False
				colvarAnoCivil.IsNullable = True
				colvarAnoCivil.IsPrimaryKey = False
				colvarAnoCivil.IsForeignKey = False
				colvarAnoCivil.IsReadOnly = False
				schema.Columns.Add(colvarAnoCivil)

				' Position 16, a nullable Boolean.
				Dim colvarDeferido As New TableSchema.TableColumn(schema)
				colvarDeferido.ColumnName = "Deferido"
				colvarDeferido.DataType = DbType.Boolean
				colvarDeferido.MaxLength = 0
				colvarDeferido.AutoIncrement = False
				colvarDeferido.IsNullable = True
				colvarDeferido.IsPrimaryKey = False
				colvarDeferido.IsForeignKey = False
				colvarDeferido.IsReadOnly = False
				schema.Columns.Add(colvarDeferido)

				' Position 17, the first of three String columns. String columns get no fallback
				' value and no HasValue companion in the properties below.
				Dim colvarMotivoFalta As New TableSchema.TableColumn(schema)
				colvarMotivoFalta.ColumnName = "MotivoFalta"
				colvarMotivoFalta.DataType = DbType.String
				colvarMotivoFalta.MaxLength = 0
				colvarMotivoFalta.AutoIncrement = False
				colvarMotivoFalta.IsNullable = True
				colvarMotivoFalta.IsPrimaryKey = False
				colvarMotivoFalta.IsForeignKey = False
				colvarMotivoFalta.IsReadOnly = False
				schema.Columns.Add(colvarMotivoFalta)

				' Position 18, a nullable DateTime.
				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				' Position 19, a String column.
				Dim colvarInformServicos As New TableSchema.TableColumn(schema)
				colvarInformServicos.ColumnName = "InformServicos"
				colvarInformServicos.DataType = DbType.String
				colvarInformServicos.MaxLength = 0
				colvarInformServicos.AutoIncrement = False
				colvarInformServicos.IsNullable = True
				colvarInformServicos.IsPrimaryKey = False
				colvarInformServicos.IsForeignKey = False
				colvarInformServicos.IsReadOnly = False
				schema.Columns.Add(colvarInformServicos)

				' Position 20, a nullable Boolean.
				Dim colvarJustificada As New TableSchema.TableColumn(schema)
				colvarJustificada.ColumnName = "Justificada"
				colvarJustificada.DataType = DbType.Boolean
				colvarJustificada.MaxLength = 0
				colvarJustificada.AutoIncrement = False
				colvarJustificada.IsNullable = True
				colvarJustificada.IsPrimaryKey = False
				colvarJustificada.IsForeignKey = False
				colvarJustificada.IsReadOnly = False
				schema.Columns.Add(colvarJustificada)

				' Position 21, a nullable Boolean.
				Dim colvarJustificacaoWeb As New TableSchema.TableColumn(schema)
				colvarJustificacaoWeb.ColumnName = "JustificacaoWeb"
				colvarJustificacaoWeb.DataType = DbType.Boolean
				colvarJustificacaoWeb.MaxLength = 0
				colvarJustificacaoWeb.AutoIncrement = False
				colvarJustificacaoWeb.IsNullable = True
				colvarJustificacaoWeb.IsPrimaryKey = False
				colvarJustificacaoWeb.IsForeignKey = False
				colvarJustificacaoWeb.IsReadOnly = False
				schema.Columns.Add(colvarJustificacaoWeb)

				' Position 22, a nullable DateTime.
				Dim colvarDataInformServicos As New TableSchema.TableColumn(schema)
				colvarDataInformServicos.ColumnName = "DataInformServicos"
				colvarDataInformServicos.DataType = DbType.DateTime
				colvarDataInformServicos.MaxLength = 0
				colvarDataInformServicos.AutoIncrement = False
				colvarDataInformServicos.IsNullable = True
				colvarDataInformServicos.IsPrimaryKey = False
				colvarDataInformServicos.IsForeignKey = False
				colvarDataInformServicos.IsReadOnly = False
				schema.Columns.Add(colvarDataInformServicos)

				' Position 23, the last column. Adding a column after it needs three matching
				' pieces: a typed accessor at position 24, a property pair, and a Columns field.
				Dim colvarObservacoesSA As New TableSchema.TableColumn(schema)
				colvarObservacoesSA.ColumnName = "ObservacoesSA"
				colvarObservacoesSA.DataType = DbType.String
				colvarObservacoesSA.MaxLength = 0
				colvarObservacoesSA.AutoIncrement = False
				colvarObservacoesSA.IsNullable = True
				colvarObservacoesSA.IsPrimaryKey = False
				colvarObservacoesSA.IsForeignKey = False
				colvarObservacoesSA.IsReadOnly = False
				schema.Columns.Add(colvarObservacoesSA)

				' BaseSchema is assigned only after all 24 columns have been added. Within this
				' method, therefore, it never holds a partially filled column list.
				BaseSchema = schema
				' Registers the definition under the table name. Provider-level lookups by
				' "FaltasFuncionarios" then resolve to this same schema object.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("FaltasFuncionarios", schema)
			End If
		End Sub

		''' <summary>
		''' Factory for an ad hoc query over this table. It goes through Schema, so it also works
		''' when no FaltasFuncionario has been constructed yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Nullable DateTime exposed as a plain DateTime, with a database NULL read back as 1
		''' January 1900. A caller that must distinguish a missing date from a stored 1900-01-01 has
		''' to check Data_FaltaHasValue. Because of XmlAttribute, XML serialization writes whatever
		''' this getter returns, including that fallback.
		''' </summary>
		<XmlAttribute("Data_Falta")> _
		Public Property Data_Falta() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Falta)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' The setter takes a non-nullable DateTime, so writing through it always leaves
				' the column non-null. Only Data_FaltaHasValue can put NULL back.
				SetColumnValue(Columns.Data_Falta, value)
			End Set
		End Property

		''' <summary>
		''' Reports and controls nullness of Data_Falta. It is excluded from XML, so serialized
		''' output carries only the date, not whether it was NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Data_FaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Falta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Falta)
				' False clears the column to NULL. True fills in the 1900-01-01 fallback only when
				' the column is currently NULL, so an existing date is left as it is.
				If Not value Then
					SetColumnValue(Columns.Data_Falta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data_Falta, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable Int32 read as Integer, with NULL mapped to 0. For example, a row with Horas
		''' NULL and a row with Horas 0 both read 0 here. HorasHasValue is False for the first and
		''' True for the second.
		''' </summary>
		<XmlAttribute("Horas")> _
		Public Property Horas() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Horas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Horas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property HorasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Horas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same contract as Data_FaltaHasValue, with 0 as the filler. Setting True on a row
				' holding 7 keeps 7, while setting True on a NULL row stores 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Horas)
				If Not value Then
					SetColumnValue(Columns.Horas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The XML attribute name is Id_Falta and the database column is ID_Falta. The two
		''' spellings are maintained separately, in the attribute here and in Columns.Id_Falta.
		''' </summary>
		<XmlAttribute("Id_Falta")> _
		Public Property Id_Falta() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Falta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Falta, value)
			End Set
		End Property

		''' <summary>
		''' Nullness switch for Id_Falta. Setting True on a NULL column stores 0; setting False
		''' writes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_FaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Falta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Falta)
				If Not value Then
					SetColumnValue(Columns.Id_Falta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Falta, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean column where NULL reads as False. A False from this getter can therefore mean
		''' either a stored False or no value, and MeioDiaHasValue separates the two.
		''' </summary>
		<XmlAttribute("MeioDia")> _
		Public Property MeioDia() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MeioDia)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MeioDia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MeioDiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MeioDia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a NULL column stores an explicit False. After that, MeioDia
				' still reads False but MeioDiaHasValue reads True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MeioDia)
				If Not value Then
					SetColumnValue(Columns.MeioDia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MeioDia, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable Int32 with NULL read as 0, following the same pattern as Horas.
		''' </summary>
		<XmlAttribute("Tempo")> _
		Public Property Tempo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tempo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Tempo, value)
			End Set
		End Property

		''' <summary>
		''' Setting this False writes NULL to Tempo. Setting it True writes 0 only if Tempo is
		''' currently NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property TempoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Tempo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tempo)
				If Not value Then
					SetColumnValue(Columns.Tempo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Tempo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable Int32 with NULL read as 0. A NULL and a stored 0 look identical here, so
		''' filters built on this value need Id_FuncionarioHasValue to tell them apart.
		''' </summary>
		<XmlAttribute("Id_Funcionario")> _
		Public Property Id_Funcionario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Funcionario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Funcionario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Id_FuncionarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Funcionario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Funcionario)
				If Not value Then
					SetColumnValue(Columns.Id_Funcionario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Funcionario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Primary key read as a plain Integer, with no NULL fallback and no HasValue companion,
		''' because the schema declares it non-nullable. The setter exists even though the schema
		''' marks the column AutoIncrement.
		''' </summary>
		<XmlAttribute("Pk_FaltaFuncionario")> _
		Public Property Pk_FaltaFuncionario() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FaltaFuncionario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FaltaFuncionario, value)
			End Set
		End Property

		''' <summary>
		''' Nullable Int32 where 0 stands in for NULL on read. Fk_VencimentoHasValue reports the
		''' real state.
		''' </summary>
		<XmlAttribute("Fk_Vencimento")> _
		Public Property Fk_Vencimento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Vencimento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_VencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If Not value Then
					SetColumnValue(Columns.Fk_Vencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Vencimento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same nullable-integer pattern. The getter returns 0 both for NULL and for a stored 0.
		''' </summary>
		<XmlAttribute("Fk_ComunicacaoFalta")> _
		Public Property Fk_ComunicacaoFalta() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ComunicacaoFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ComunicacaoFalta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ComunicacaoFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ComunicacaoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ComunicacaoFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_ComunicacaoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ComunicacaoFalta, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same nullable-integer pattern with a 0 fallback. GrupoRegistoFaltaHasValue distinguishes
		''' NULL from 0.
		''' </summary>
		<XmlAttribute("GrupoRegistoFalta")> _
		Public Property GrupoRegistoFalta() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.GrupoRegistoFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.GrupoRegistoFalta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property GrupoRegistoFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.GrupoRegistoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.GrupoRegistoFalta)
				If Not value Then
					SetColumnValue(Columns.GrupoRegistoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.GrupoRegistoFalta, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean with NULL read as False. FaltaSegDiaHasValue below reports whether a value is
		''' actually stored.
		''' </summary>
		<XmlAttribute("FaltaSegDia")> _
		Public Property FaltaSegDia() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.FaltaSegDia)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.FaltaSegDia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FaltaSegDiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.FaltaSegDia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.FaltaSegDia)
				If Not value Then
					SetColumnValue(Columns.FaltaSegDia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FaltaSegDia, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Second DateTime column with the 1900-01-01 fallback. As with Data_Falta, that fallback
		''' is what XML serialization emits for a NULL.
		''' </summary>
		<XmlAttribute("DataDeferido")> _
		Public Property DataDeferido() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDeferido)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataDeferido, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL. True stores 1900-01-01 only when DataDeferido is currently NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataDeferidoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDeferido) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDeferido)
				If Not value Then
					SetColumnValue(Columns.DataDeferido, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataDeferido, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable Int32 with NULL read as 0. Its column is declared without a foreign-key flag in
		''' the schema.
		''' </summary>
		<XmlAttribute("Fk_MunicipioExpFaltasLOG")> _
		Public Property Fk_MunicipioExpFaltasLOG() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MunicipioExpFaltasLOG)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MunicipioExpFaltasLOG, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MunicipioExpFaltasLOGHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MunicipioExpFaltasLOG) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MunicipioExpFaltasLOG)
				If Not value Then
					SetColumnValue(Columns.Fk_MunicipioExpFaltasLOG, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MunicipioExpFaltasLOG, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean with NULL read as False. FaltaComponenteLetivaHasValue separates NULL from a
		''' stored False.
		''' </summary>
		<XmlAttribute("FaltaComponenteLetiva")> _
		Public Property FaltaComponenteLetiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.FaltaComponenteLetiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.FaltaComponenteLetiva, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FaltaComponenteLetivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.FaltaComponenteLetiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.FaltaComponenteLetiva)
				If Not value Then
					SetColumnValue(Columns.FaltaComponenteLetiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FaltaComponenteLetiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean with NULL read as False, following the same pattern as MeioDia.
		''' </summary>
		<XmlAttribute("RectificarRegistoFalta")> _
		Public Property RectificarRegistoFalta() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RectificarRegistoFalta)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RectificarRegistoFalta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RectificarRegistoFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RectificarRegistoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RectificarRegistoFalta)
				If Not value Then
					SetColumnValue(Columns.RectificarRegistoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RectificarRegistoFalta, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable Int32 with NULL read as 0. A stored 0 can only be told apart from NULL through
		''' AnoCivilHasValue.
		''' </summary>
		<XmlAttribute("AnoCivil")> _
		Public Property AnoCivil() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoCivil, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoCivilHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If Not value Then
					SetColumnValue(Columns.AnoCivil, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoCivil, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean with NULL read as False. Setting DeferidoHasValue True on a NULL row makes that
		''' False explicit.
		''' </summary>
		<XmlAttribute("Deferido")> _
		Public Property Deferido() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Deferido)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Deferido, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DeferidoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Deferido) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Deferido)
				If Not value Then
					SetColumnValue(Columns.Deferido, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Deferido, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String column returned as stored, with no fallback substituted. Unlike the value-type
		''' columns it has no HasValue companion, so callers handle a missing value themselves.
		''' </summary>
		<XmlAttribute("MotivoFalta")> _
		Public Property MotivoFalta() As String
			Get
				Return GetColumnValue(Of String)(Columns.MotivoFalta)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MotivoFalta, value)
			End Set
		End Property

		''' <summary>
		''' DateTime with the 1900-01-01 fallback on NULL. CreatedOnHasValue reports whether a real
		''' value is present.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' String column passed straight through in both directions, with no fallback and no
		''' nullness companion.
		''' </summary>
		<XmlAttribute("InformServicos")> _
		Public Property InformServicos() As String
			Get
				Return GetColumnValue(Of String)(Columns.InformServicos)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.InformServicos, value)
			End Set
		End Property

		''' <summary>
		''' Boolean with NULL read as False. JustificadaHasValue below separates the two cases.
		''' </summary>
		<XmlAttribute("Justificada")> _
		Public Property Justificada() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Justificada)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Justificada, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property JustificadaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Justificada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Justificada)
				If Not value Then
					SetColumnValue(Columns.Justificada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Justificada, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean with NULL read as False, following the same pattern as Justificada.
		''' </summary>
		<XmlAttribute("JustificacaoWeb")> _
		Public Property JustificacaoWeb() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.JustificacaoWeb)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.JustificacaoWeb, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property JustificacaoWebHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.JustificacaoWeb) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.JustificacaoWeb)
				If Not value Then
					SetColumnValue(Columns.JustificacaoWeb, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.JustificacaoWeb, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Last DateTime column, again falling back to 1900-01-01 when NULL.
		''' </summary>
		<XmlAttribute("DataInformServicos")> _
		Public Property DataInformServicos() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInformServicos)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataInformServicos, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL. True stores 1900-01-01 only if DataInformServicos is currently NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataInformServicosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInformServicos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInformServicos)
				If Not value Then
					SetColumnValue(Columns.DataInformServicos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataInformServicos, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Third String column, passed through unchanged with no fallback.
		''' </summary>
		<XmlAttribute("ObservacoesSA")> _
		Public Property ObservacoesSA() As String
			Get
				Return GetColumnValue(Of String)(Columns.ObservacoesSA)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObservacoesSA, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed column accessors index Schema.Columns by position, so each number must match the
		''' order of the Add calls in GetTableSchema. Data_Falta is added first, hence 0. Going
		''' through Schema also triggers the lazy build if needed.
		''' </summary>
		Public Shared ReadOnly Property Data_FaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property HorasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Id_FaltaColumn() As TableSchema.TableColumn
			Get
				' Position 2 is the column whose database spelling is ID_Falta.
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property MeioDiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property TempoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Id_FuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_FaltaFuncionarioColumn() As TableSchema.TableColumn
			Get
				' Position 6 is the seventh Add, the primary key PK_FaltaFuncionario.
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				' Position 7 follows the primary key in the Add order.
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ComunicacaoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property GrupoRegistoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property FaltaSegDiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property DataDeferidoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MunicipioExpFaltasLOGColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property FaltaComponenteLetivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property RectificarRegistoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property AnoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property DeferidoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property MotivoFaltaColumn() As TableSchema.TableColumn
			Get
				' Position 17 is the first String column.
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property InformServicosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property JustificadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property JustificacaoWebColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property DataInformServicosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesSAColumn() As TableSchema.TableColumn
			Get
				' Position 23 is the last of the 24 columns. Inserting a column earlier in
				' GetTableSchema would shift this and every later index.
				Return Schema.Columns(23)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings named after the properties but holding the exact database spellings.
		''' The property getters and setters pass them to GetColumnValue and SetColumnValue, and
		''' they are suitable as the columnName argument of the two-argument constructor.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Every other member here is Shared. A Visual Basic structure must declare at least
			''' one instance field or event, so without this field the structure would not compile.
			''' </summary>
			Dim x As Integer
			Public Shared Data_Falta As String = "Data_Falta"
			Public Shared Horas As String = "Horas"
			''' <summary>
			''' The value ID_Falta differs in case from the field name. The value, not the field
			''' name, is what is used against the database.
			''' </summary>
			Public Shared Id_Falta As String = "ID_Falta"
			Public Shared MeioDia As String = "MeioDia"
			Public Shared Tempo As String = "Tempo"
			''' <summary>
			''' Holds ID_Funcionario in capitals, matching the ColumnName set in GetTableSchema.
			''' </summary>
			Public Shared Id_Funcionario As String = "ID_Funcionario"
			''' <summary>
			''' Names the primary key column, the one LoadByKey resolves against.
			''' </summary>
			Public Shared Pk_FaltaFuncionario As String = "PK_FaltaFuncionario"
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared Fk_ComunicacaoFalta As String = "FK_ComunicacaoFalta"
			Public Shared GrupoRegistoFalta As String = "GrupoRegistoFalta"
			Public Shared FaltaSegDia As String = "FaltaSegDia"
			Public Shared DataDeferido As String = "DataDeferido"
			Public Shared Fk_MunicipioExpFaltasLOG As String = "FK_MunicipioExpFaltasLOG"
			Public Shared FaltaComponenteLetiva As String = "FaltaComponenteLetiva"
			Public Shared RectificarRegistoFalta As String = "RectificarRegistoFalta"
			Public Shared AnoCivil As String = "AnoCivil"
			Public Shared Deferido As String = "Deferido"
			Public Shared MotivoFalta As String = "MotivoFalta"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared InformServicos As String = "InformServicos"
			Public Shared Justificada As String = "Justificada"
			Public Shared JustificacaoWeb As String = "JustificacaoWeb"
			Public Shared DataInformServicos As String = "DataInformServicos"
			''' <summary>
			''' Last entry, matching position 23 in the schema.
			''' </summary>
			Public Shared ObservacoesSA As String = "ObservacoesSA"
		End Structure
#End Region
	End Class
End Namespace
