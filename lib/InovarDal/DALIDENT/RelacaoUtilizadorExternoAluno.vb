Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the U_RelacaoUtilizadorExternoAluno table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RelacaoUtilizadorExternoAluno
		Inherits ActiveRecord(Of RelacaoUtilizadorExternoAluno)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built before SetDefaults runs, because the
		''' defaults step works over the schema's columns, and MarkNew comes last so the record is
		''' treated as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, the record is left without defaults. When it is True,
		''' ForceDefaults applies them instead of SetDefaults. In both cases the instance is marked
		''' new.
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
		''' Loads the row whose key equals keyID. Defaults are applied first, so any value the load
		''' reads overrides them.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. Use a name from the Columns structure, because a misspelt
		''' name will not match any column in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared by all constructors and by Schema, so that building the table description happens
		''' in one guarded place.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds and returns the shared schema, so static helpers such as CreateQuery and
		''' the typed column properties can be used without first creating an instance.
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
		''' Builds the description of all sixteen columns once, guarded by IsSchemaInitialized. The
		''' order of the Add calls gives each column the index that the typed column properties rely
		''' on: the key is 0 and RecebeMenssagens is 15. Inserting a column anywhere but the end
		''' shifts every later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Uses the same named provider as the registration at the end of this method. Both
				' names must change together.
				Dim schema As New TableSchema.Table("U_RelacaoUtilizadorExternoAluno", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_RelacaoUtilizadorExternoAluno As New TableSchema.TableColumn(schema)
				colvarPk_RelacaoUtilizadorExternoAluno.ColumnName = "PK_RelacaoUtilizadorExternoAluno"
				colvarPk_RelacaoUtilizadorExternoAluno.DataType = DbType.Int32
				colvarPk_RelacaoUtilizadorExternoAluno.MaxLength = 0
				' Auto-increment key: the database assigns it on insert, and it is the only column
				' here that is not nullable.
				colvarPk_RelacaoUtilizadorExternoAluno.AutoIncrement = True
				colvarPk_RelacaoUtilizadorExternoAluno.IsNullable = False
				colvarPk_RelacaoUtilizadorExternoAluno.IsPrimaryKey = True
				colvarPk_RelacaoUtilizadorExternoAluno.IsForeignKey = False
				colvarPk_RelacaoUtilizadorExternoAluno.IsReadOnly = False
				schema.Columns.Add(colvarPk_RelacaoUtilizadorExternoAluno)

				Dim colvarFaturacaoDisponivelApp As New TableSchema.TableColumn(schema)
				colvarFaturacaoDisponivelApp.ColumnName = "FaturacaoDisponivelApp"
				colvarFaturacaoDisponivelApp.DataType = DbType.String
				colvarFaturacaoDisponivelApp.MaxLength = 0
				colvarFaturacaoDisponivelApp.AutoIncrement = False
				colvarFaturacaoDisponivelApp.IsNullable = True
				colvarFaturacaoDisponivelApp.IsPrimaryKey = False
				colvarFaturacaoDisponivelApp.IsForeignKey = False
				colvarFaturacaoDisponivelApp.IsReadOnly = False
				schema.Columns.Add(colvarFaturacaoDisponivelApp)

				Dim colvarFaturacaoDisponivelConsulta As New TableSchema.TableColumn(schema)
				colvarFaturacaoDisponivelConsulta.ColumnName = "FaturacaoDisponivelConsulta"
				colvarFaturacaoDisponivelConsulta.DataType = DbType.String
				colvarFaturacaoDisponivelConsulta.MaxLength = 0
				colvarFaturacaoDisponivelConsulta.AutoIncrement = False
				colvarFaturacaoDisponivelConsulta.IsNullable = True
				colvarFaturacaoDisponivelConsulta.IsPrimaryKey = False
				colvarFaturacaoDisponivelConsulta.IsForeignKey = False
				colvarFaturacaoDisponivelConsulta.IsReadOnly = False
				schema.Columns.Add(colvarFaturacaoDisponivelConsulta)

				' A nullable integer marked as a foreign key into D_Parentescoes. Its property
				' pair, Fk_Parentesco and Fk_ParentescoHasValue, is how callers tell a missing
				' reference from the value 0.
				Dim colvarFk_Parentesco As New TableSchema.TableColumn(schema)
				colvarFk_Parentesco.ColumnName = "FK_Parentesco"
				colvarFk_Parentesco.DataType = DbType.Int32
				colvarFk_Parentesco.MaxLength = 0
				colvarFk_Parentesco.AutoIncrement = False
				colvarFk_Parentesco.IsNullable = True
				colvarFk_Parentesco.IsPrimaryKey = False
				colvarFk_Parentesco.IsForeignKey = True
				colvarFk_Parentesco.IsReadOnly = False
				colvarFk_Parentesco.ForeignKeyTableName = "D_Parentescoes"
				schema.Columns.Add(colvarFk_Parentesco)

				' A second nullable integer foreign key, this one into U_UtilizadorExterno. It is
				' handled through the same value-plus-HasValue property pair as FK_Parentesco.
				Dim colvarFk_UtilizadorExterno As New TableSchema.TableColumn(schema)
				colvarFk_UtilizadorExterno.ColumnName = "FK_UtilizadorExterno"
				colvarFk_UtilizadorExterno.DataType = DbType.Int32
				colvarFk_UtilizadorExterno.MaxLength = 0
				colvarFk_UtilizadorExterno.AutoIncrement = False
				colvarFk_UtilizadorExterno.IsNullable = True
				colvarFk_UtilizadorExterno.IsPrimaryKey = False
				colvarFk_UtilizadorExterno.IsForeignKey = True
				colvarFk_UtilizadorExterno.IsReadOnly = False
				colvarFk_UtilizadorExterno.ForeignKeyTableName = "U_UtilizadorExterno"
				schema.Columns.Add(colvarFk_UtilizadorExterno)

				Dim colvarInovarSigeDisponivelApp As New TableSchema.TableColumn(schema)
				colvarInovarSigeDisponivelApp.ColumnName = "InovarSigeDisponivelApp"
				colvarInovarSigeDisponivelApp.DataType = DbType.String
				colvarInovarSigeDisponivelApp.MaxLength = 0
				colvarInovarSigeDisponivelApp.AutoIncrement = False
				colvarInovarSigeDisponivelApp.IsNullable = True
				colvarInovarSigeDisponivelApp.IsPrimaryKey = False
				colvarInovarSigeDisponivelApp.IsForeignKey = False
				colvarInovarSigeDisponivelApp.IsReadOnly = False
				schema.Columns.Add(colvarInovarSigeDisponivelApp)

				Dim colvarJustificaFaltasConsulta As New TableSchema.TableColumn(schema)
				colvarJustificaFaltasConsulta.ColumnName = "JustificaFaltasConsulta"
				colvarJustificaFaltasConsulta.DataType = DbType.String
				colvarJustificaFaltasConsulta.MaxLength = 0
				colvarJustificaFaltasConsulta.AutoIncrement = False
				colvarJustificaFaltasConsulta.IsNullable = True
				colvarJustificaFaltasConsulta.IsPrimaryKey = False
				colvarJustificaFaltasConsulta.IsForeignKey = False
				colvarJustificaFaltasConsulta.IsReadOnly = False
				schema.Columns.Add(colvarJustificaFaltasConsulta)

				' The first of four nullable Boolean columns. Each Boolean column gets a HasValue
				' companion property below, while the String columns are exposed as plain strings
				' where Nothing already means empty.
				Dim colvarMesmaInfoEEApp As New TableSchema.TableColumn(schema)
				colvarMesmaInfoEEApp.ColumnName = "MesmaInfoEEApp"
				colvarMesmaInfoEEApp.DataType = DbType.Boolean
				colvarMesmaInfoEEApp.MaxLength = 0
				colvarMesmaInfoEEApp.AutoIncrement = False
				colvarMesmaInfoEEApp.IsNullable = True
				colvarMesmaInfoEEApp.IsPrimaryKey = False
				colvarMesmaInfoEEApp.IsForeignKey = False
				colvarMesmaInfoEEApp.IsReadOnly = False
				schema.Columns.Add(colvarMesmaInfoEEApp)

				Dim colvarMesmaInfoEEConsulta As New TableSchema.TableColumn(schema)
				colvarMesmaInfoEEConsulta.ColumnName = "MesmaInfoEEConsulta"
				colvarMesmaInfoEEConsulta.DataType = DbType.Boolean
				colvarMesmaInfoEEConsulta.MaxLength = 0
				colvarMesmaInfoEEConsulta.AutoIncrement = False
				colvarMesmaInfoEEConsulta.IsNullable = True
				colvarMesmaInfoEEConsulta.IsPrimaryKey = False
				colvarMesmaInfoEEConsulta.IsForeignKey = False
				colvarMesmaInfoEEConsulta.IsReadOnly = False
				schema.Columns.Add(colvarMesmaInfoEEConsulta)

				' Stored as a string, whereas the similarly named PodeConsultarConsulta below is
				' Boolean. Each typed property follows its own column's DbType, so the two are
				' read and written differently.
				Dim colvarPodeConsultar As New TableSchema.TableColumn(schema)
				colvarPodeConsultar.ColumnName = "PodeConsultar"
				colvarPodeConsultar.DataType = DbType.String
				colvarPodeConsultar.MaxLength = 0
				colvarPodeConsultar.AutoIncrement = False
				colvarPodeConsultar.IsNullable = True
				colvarPodeConsultar.IsPrimaryKey = False
				colvarPodeConsultar.IsForeignKey = False
				colvarPodeConsultar.IsReadOnly = False
				schema.Columns.Add(colvarPodeConsultar)

				Dim colvarPodeConsultarConsulta As New TableSchema.TableColumn(schema)
				colvarPodeConsultarConsulta.ColumnName = "PodeConsultarConsulta"
				colvarPodeConsultarConsulta.DataType = DbType.Boolean
				colvarPodeConsultarConsulta.MaxLength = 0
				colvarPodeConsultarConsulta.AutoIncrement = False
				colvarPodeConsultarConsulta.IsNullable = True
				colvarPodeConsultarConsulta.IsPrimaryKey = False
				colvarPodeConsultarConsulta.IsForeignKey = False
				colvarPodeConsultarConsulta.IsReadOnly = False
				schema.Columns.Add(colvarPodeConsultarConsulta)

				Dim colvarPodeJustificarFaltas As New TableSchema.TableColumn(schema)
				colvarPodeJustificarFaltas.ColumnName = "PodeJustificarFaltas"
				colvarPodeJustificarFaltas.DataType = DbType.String
				colvarPodeJustificarFaltas.MaxLength = 0
				colvarPodeJustificarFaltas.AutoIncrement = False
				colvarPodeJustificarFaltas.IsNullable = True
				colvarPodeJustificarFaltas.IsPrimaryKey = False
				colvarPodeJustificarFaltas.IsForeignKey = False
				colvarPodeJustificarFaltas.IsReadOnly = False
				schema.Columns.Add(colvarPodeJustificarFaltas)

				Dim colvarProcesso As New TableSchema.TableColumn(schema)
				colvarProcesso.ColumnName = "Processo"
				colvarProcesso.DataType = DbType.String
				colvarProcesso.MaxLength = 0
				colvarProcesso.AutoIncrement = False
				colvarProcesso.IsNullable = True
				colvarProcesso.IsPrimaryKey = False
				colvarProcesso.IsForeignKey = False
				colvarProcesso.IsReadOnly = False
				schema.Columns.Add(colvarProcesso)

				Dim colvarRecebeInfoEE As New TableSchema.TableColumn(schema)
				colvarRecebeInfoEE.ColumnName = "RecebeInfoEE"
				colvarRecebeInfoEE.DataType = DbType.Boolean
				colvarRecebeInfoEE.MaxLength = 0
				colvarRecebeInfoEE.AutoIncrement = False
				colvarRecebeInfoEE.IsNullable = True
				colvarRecebeInfoEE.IsPrimaryKey = False
				colvarRecebeInfoEE.IsForeignKey = False
				colvarRecebeInfoEE.IsReadOnly = False
				schema.Columns.Add(colvarRecebeInfoEE)

				Dim colvarRecebeMensagensConsulta As New TableSchema.TableColumn(schema)
				colvarRecebeMensagensConsulta.ColumnName = "RecebeMensagensConsulta"
				colvarRecebeMensagensConsulta.DataType = DbType.String
				colvarRecebeMensagensConsulta.MaxLength = 0
				colvarRecebeMensagensConsulta.AutoIncrement = False
				colvarRecebeMensagensConsulta.IsNullable = True
				colvarRecebeMensagensConsulta.IsPrimaryKey = False
				colvarRecebeMensagensConsulta.IsForeignKey = False
				colvarRecebeMensagensConsulta.IsReadOnly = False
				schema.Columns.Add(colvarRecebeMensagensConsulta)

				' This name is repeated identically in the Columns structure and in the property
				' of the same name. A change must be made in all three places and must match the
				' database column.
				Dim colvarRecebeMenssagens As New TableSchema.TableColumn(schema)
				colvarRecebeMenssagens.ColumnName = "RecebeMenssagens"
				colvarRecebeMenssagens.DataType = DbType.String
				colvarRecebeMenssagens.MaxLength = 0
				colvarRecebeMenssagens.AutoIncrement = False
				colvarRecebeMenssagens.IsNullable = True
				colvarRecebeMenssagens.IsPrimaryKey = False
				colvarRecebeMenssagens.IsForeignKey = False
				colvarRecebeMenssagens.IsReadOnly = False
				schema.Columns.Add(colvarRecebeMenssagens)

				' Publishes the schema for this class and registers it with the provider under the
				' table name, so later lookups by that name find this column list.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("U_RelacaoUtilizadorExternoAluno", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new query over this table, built from the shared schema that Schema
		''' builds on demand.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_RelacaoUtilizadorExternoAluno")> _
		Public Property Pk_RelacaoUtilizadorExternoAluno() As Integer
			Get
				' The key comes back as a plain Integer with no null handling, which holds because
				' the schema declares this column not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_RelacaoUtilizadorExternoAluno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RelacaoUtilizadorExternoAluno, value)
			End Set
		End Property

		<XmlAttribute("FaturacaoDisponivelApp")> _
		Public Property FaturacaoDisponivelApp() As String
			Get
				Return GetColumnValue(Of String)(Columns.FaturacaoDisponivelApp)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FaturacaoDisponivelApp, value)
			End Set
		End Property

		<XmlAttribute("FaturacaoDisponivelConsulta")> _
		Public Property FaturacaoDisponivelConsulta() As String
			Get
				Return GetColumnValue(Of String)(Columns.FaturacaoDisponivelConsulta)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FaturacaoDisponivelConsulta, value)
			End Set
		End Property

		<XmlAttribute("Fk_Parentesco")> _
		Public Property Fk_Parentesco() As Integer
			Get
				' Reads the column as a nullable integer so that a database null can be detected.
				' A null comes back as 0, so a caller cannot tell an empty reference from 0
				' without Fk_ParentescoHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Parentesco)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Always stores a non-null value. Setting Fk_ParentescoHasValue to False is the
				' only way through these properties to put the column back to null.
				SetColumnValue(Columns.Fk_Parentesco, value)
			End Set
		End Property

		''' <summary>
		''' Marked XmlIgnore, so only Fk_Parentesco is serialised, and a null reference appears in
		''' XML as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ParentescoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Parentesco) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Reads the current value so that a True assignment can tell whether the column is
				' already filled.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Parentesco)
				' False clears the column to null. True on a null column writes 0. True on a
				' filled column changes nothing. For example, a row holding 7 keeps 7 when
				' HasValue is set to True.
				If Not value Then
					SetColumnValue(Columns.Fk_Parentesco, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Parentesco, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_UtilizadorExterno")> _
		Public Property Fk_UtilizadorExterno() As Integer
			Get
				' The same fallback applies as for Fk_Parentesco: a null foreign key reads as 0,
				' and Fk_UtilizadorExternoHasValue tells the two cases apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_UtilizadorExterno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Always writes a concrete integer. To clear the column, set
				' Fk_UtilizadorExternoHasValue to False.
				SetColumnValue(Columns.Fk_UtilizadorExterno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_UtilizadorExternoHasValue() As Boolean
			Get
				' True only when the stored value is not null. A stored 0 still counts as having a
				' value.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_UtilizadorExterno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_UtilizadorExterno)
				' False writes null. True writes 0 only if the column is currently null, so an
				' existing reference is never overwritten by this setter.
				If Not value Then
					SetColumnValue(Columns.Fk_UtilizadorExterno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_UtilizadorExterno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("InovarSigeDisponivelApp")> _
		Public Property InovarSigeDisponivelApp() As String
			Get
				Return GetColumnValue(Of String)(Columns.InovarSigeDisponivelApp)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.InovarSigeDisponivelApp, value)
			End Set
		End Property

		<XmlAttribute("JustificaFaltasConsulta")> _
		Public Property JustificaFaltasConsulta() As String
			Get
				Return GetColumnValue(Of String)(Columns.JustificaFaltasConsulta)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.JustificaFaltasConsulta, value)
			End Set
		End Property

		<XmlAttribute("MesmaInfoEEApp")> _
		Public Property MesmaInfoEEApp() As Boolean
			Get
				' Reads the column as a nullable Boolean. A null comes back as False, which is the
				' same answer as a stored False, so use MesmaInfoEEAppHasValue to tell them apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MesmaInfoEEApp)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MesmaInfoEEApp, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MesmaInfoEEAppHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MesmaInfoEEApp) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MesmaInfoEEApp)
				' False resets the column to null. True on a null column stores False. True on a
				' column holding True or False leaves it as it is.
				If Not value Then
					SetColumnValue(Columns.MesmaInfoEEApp, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MesmaInfoEEApp, False)
				End If
			End Set
		End Property

		<XmlAttribute("MesmaInfoEEConsulta")> _
		Public Property MesmaInfoEEConsulta() As Boolean
			Get
				' Null and False both read as False here. MesmaInfoEEConsultaHasValue is the only
				' way to see whether the column is set.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MesmaInfoEEConsulta)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MesmaInfoEEConsulta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MesmaInfoEEConsultaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MesmaInfoEEConsulta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MesmaInfoEEConsulta)
				' The same three cases as the other HasValue setters: clear to null, fill a null
				' column with False, or leave an existing value untouched.
				If Not value Then
					SetColumnValue(Columns.MesmaInfoEEConsulta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MesmaInfoEEConsulta, False)
				End If
			End Set
		End Property

		<XmlAttribute("PodeConsultar")> _
		Public Property PodeConsultar() As String
			Get
				' Returns the raw string column with no conversion, so Nothing stands for a
				' database null.
				Return GetColumnValue(Of String)(Columns.PodeConsultar)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PodeConsultar, value)
			End Set
		End Property

		<XmlAttribute("PodeConsultarConsulta")> _
		Public Property PodeConsultarConsulta() As Boolean
			Get
				' Unlike PodeConsultar, this column is Boolean, and a null reads as False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeConsultarConsulta)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PodeConsultarConsulta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PodeConsultarConsultaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeConsultarConsulta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeConsultarConsulta)
				' False clears the column. True fills a null column with False, so setting
				' HasValue to True alone never grants True.
				If Not value Then
					SetColumnValue(Columns.PodeConsultarConsulta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PodeConsultarConsulta, False)
				End If
			End Set
		End Property

		<XmlAttribute("PodeJustificarFaltas")> _
		Public Property PodeJustificarFaltas() As String
			Get
				Return GetColumnValue(Of String)(Columns.PodeJustificarFaltas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PodeJustificarFaltas, value)
			End Set
		End Property

		<XmlAttribute("Processo")> _
		Public Property Processo() As String
			Get
				' Plain string column with no null mapping, so callers receive Nothing for a
				' missing value.
				Return GetColumnValue(Of String)(Columns.Processo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Processo, value)
			End Set
		End Property

		<XmlAttribute("RecebeInfoEE")> _
		Public Property RecebeInfoEE() As Boolean
			Get
				' A null comes back as False. Check RecebeInfoEEHasValue before treating False as
				' a stored answer.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RecebeInfoEE)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RecebeInfoEE, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RecebeInfoEEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RecebeInfoEE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RecebeInfoEE)
				' False writes null. True writes False only when the column is null and otherwise
				' keeps the stored value.
				If Not value Then
					SetColumnValue(Columns.RecebeInfoEE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RecebeInfoEE, False)
				End If
			End Set
		End Property

		<XmlAttribute("RecebeMensagensConsulta")> _
		Public Property RecebeMensagensConsulta() As String
			Get
				' Returned as stored. Nothing means the column is null.
				Return GetColumnValue(Of String)(Columns.RecebeMensagensConsulta)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.RecebeMensagensConsulta, value)
			End Set
		End Property

		<XmlAttribute("RecebeMenssagens")> _
		Public Property RecebeMenssagens() As String
			Get
				' The property name repeats the column's spelling exactly, because the lookup goes
				' through Columns.RecebeMenssagens.
				Return GetColumnValue(Of String)(Columns.RecebeMenssagens)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.RecebeMenssagens, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_RelacaoUtilizadorExternoAlunoColumn() As TableSchema.TableColumn
			Get
				' Index 0 is valid only while the key column is the first one added in
				' GetTableSchema. Each typed column property below depends on the same positional
				' rule.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property FaturacaoDisponivelAppColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property FaturacaoDisponivelConsultaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ParentescoColumn() As TableSchema.TableColumn
			Get
				' Position 3 matches FK_Parentesco as the fourth column added. The column returned
				' carries the foreign key table name set in GetTableSchema.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_UtilizadorExternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property InovarSigeDisponivelAppColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property JustificaFaltasConsultaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property MesmaInfoEEAppColumn() As TableSchema.TableColumn
			Get
				' Position 7 matches MesmaInfoEEApp, the first Boolean column, added after the two
				' foreign keys and the two string flags before it.
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property MesmaInfoEEConsultaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property PodeConsultarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property PodeConsultarConsultaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property PodeJustificarFaltasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property ProcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property RecebeInfoEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property RecebeMensagensConsultaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property RecebeMenssagensColumn() As TableSchema.TableColumn
			Get
				' Index 15 is the last column added, so the valid indexes for this table run from
				' 0 to 15.
				Return Schema.Columns(15)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Shared column-name strings used by every property accessor. Each value must equal a
		''' ColumnName set in GetTableSchema. A Visual Basic structure needs at least one instance
		''' member, which x provides.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_RelacaoUtilizadorExternoAluno As String = "PK_RelacaoUtilizadorExternoAluno"
			Public Shared FaturacaoDisponivelApp As String = "FaturacaoDisponivelApp"
			Public Shared FaturacaoDisponivelConsulta As String = "FaturacaoDisponivelConsulta"
			''' <summary>
			''' The uppercase FK prefix follows the database column name, not the property name, so
			''' that GetColumnValue and SetColumnValue find the column.
			''' </summary>
			Public Shared Fk_Parentesco As String = "FK_Parentesco"
			Public Shared Fk_UtilizadorExterno As String = "FK_UtilizadorExterno"
			Public Shared InovarSigeDisponivelApp As String = "InovarSigeDisponivelApp"
			Public Shared JustificaFaltasConsulta As String = "JustificaFaltasConsulta"
			Public Shared MesmaInfoEEApp As String = "MesmaInfoEEApp"
			Public Shared MesmaInfoEEConsulta As String = "MesmaInfoEEConsulta"
			Public Shared PodeConsultar As String = "PodeConsultar"
			Public Shared PodeConsultarConsulta As String = "PodeConsultarConsulta"
			Public Shared PodeJustificarFaltas As String = "PodeJustificarFaltas"
			Public Shared Processo As String = "Processo"
			Public Shared RecebeInfoEE As String = "RecebeInfoEE"
			Public Shared RecebeMensagensConsulta As String = "RecebeMensagensConsulta"
			Public Shared RecebeMenssagens As String = "RecebeMenssagens"
		End Structure
#End Region
	End Class
End Namespace
