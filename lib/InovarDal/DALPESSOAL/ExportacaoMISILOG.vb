Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ExportacaoMISILOG table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ExportacaoMISILOG
		Inherits ActiveRecord(Of ExportacaoMISILOG)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new unsaved record. The schema is ensured first, then SetDefaults runs, then
		''' MarkNew flags the instance as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. True applies ForceDefaults before MarkNew; False marks the
		''' record new with no defaults applied.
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
		''' Fetches the row whose PK_ExportacaoMISILOG equals keyID, after the schema and defaults
		''' are in place.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fetches a row by any column. Pass a name from Columns so the string matches the database
		''' column.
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
		''' Builds the schema on demand when BaseSchema is still Nothing, so static members can be
		''' used without creating an instance.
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
			' The table definition is built only while IsSchemaInitialized is false. This keeps
			' repeated constructor calls from rebuilding it and from registering it again with the
			' provider.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ExportacaoMISILOG", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarResultadoIGEFE As New TableSchema.TableColumn(schema)
				colvarResultadoIGEFE.ColumnName = "ResultadoIGEFE"
				colvarResultadoIGEFE.DataType = DbType.String
				colvarResultadoIGEFE.MaxLength = 0
				colvarResultadoIGEFE.AutoIncrement = False
				colvarResultadoIGEFE.IsNullable = True
				colvarResultadoIGEFE.IsPrimaryKey = False
				colvarResultadoIGEFE.IsForeignKey = False
				colvarResultadoIGEFE.IsReadOnly = False
				schema.Columns.Add(colvarResultadoIGEFE)

				Dim colvarEnviouFicheiro As New TableSchema.TableColumn(schema)
				colvarEnviouFicheiro.ColumnName = "EnviouFicheiro"
				colvarEnviouFicheiro.DataType = DbType.Boolean
				colvarEnviouFicheiro.MaxLength = 0
				colvarEnviouFicheiro.AutoIncrement = False
				colvarEnviouFicheiro.IsNullable = True
				colvarEnviouFicheiro.IsPrimaryKey = False
				colvarEnviouFicheiro.IsForeignKey = False
				colvarEnviouFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarEnviouFicheiro)

				Dim colvarEnvioComSucesso As New TableSchema.TableColumn(schema)
				colvarEnvioComSucesso.ColumnName = "EnvioComSucesso"
				colvarEnvioComSucesso.DataType = DbType.Boolean
				colvarEnvioComSucesso.MaxLength = 0
				colvarEnvioComSucesso.AutoIncrement = False
				colvarEnvioComSucesso.IsNullable = True
				colvarEnvioComSucesso.IsPrimaryKey = False
				colvarEnvioComSucesso.IsForeignKey = False
				colvarEnvioComSucesso.IsReadOnly = False
				schema.Columns.Add(colvarEnvioComSucesso)

				' The primary key is added last here, so its typed property reads Columns(3)
				' rather than index 0. Inserting a column before it shifts that index.
				Dim colvarPk_ExportacaoMISILOG As New TableSchema.TableColumn(schema)
				colvarPk_ExportacaoMISILOG.ColumnName = "PK_ExportacaoMISILOG"
				colvarPk_ExportacaoMISILOG.DataType = DbType.Int32
				colvarPk_ExportacaoMISILOG.MaxLength = 0
				colvarPk_ExportacaoMISILOG.AutoIncrement = True
				colvarPk_ExportacaoMISILOG.IsNullable = False
				colvarPk_ExportacaoMISILOG.IsPrimaryKey = True
				colvarPk_ExportacaoMISILOG.IsForeignKey = False
				colvarPk_ExportacaoMISILOG.IsReadOnly = False
				schema.Columns.Add(colvarPk_ExportacaoMISILOG)

				' BaseSchema is assigned before the provider registration. The Schema getter tests
				' BaseSchema, so once it is set, later accesses skip rebuilding.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ExportacaoMISILOG", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, so calling this before any instance exists still triggers the
		''' schema build.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("ResultadoIGEFE")> _
		Public Property ResultadoIGEFE() As String
			Get
				Return GetColumnValue(Of String)(Columns.ResultadoIGEFE)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ResultadoIGEFE, value)
			End Set
		End Property

		<XmlAttribute("EnviouFicheiro")> _
		Public Property EnviouFicheiro() As Boolean
			Get
				' A database NULL reads as False, so it cannot be told apart from a stored False
				' here. EnviouFicheiroHasValue makes that distinction.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EnviouFicheiro)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EnviouFicheiro, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property EnviouFicheiroHasValue() As Boolean
			Get
				' XmlIgnore keeps this helper out of XML output, so only the EnviouFicheiro
				' attribute is serialized.
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EnviouFicheiro) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True on a NULL column stores False. True on a
				' column that already has a value changes nothing. For example, with a stored
				' True, setting True keeps True; setting False makes the column NULL, and
				' EnviouFicheiro then reads False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EnviouFicheiro)
				If Not value Then
					SetColumnValue(Columns.EnviouFicheiro, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EnviouFicheiro, False)
				End If
			End Set
		End Property

		<XmlAttribute("EnvioComSucesso")> _
		Public Property EnvioComSucesso() As Boolean
			Get
				' Same NULL-to-False mapping as EnviouFicheiro; use EnvioComSucessoHasValue to
				' tell an unset result from a stored False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EnvioComSucesso)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EnvioComSucesso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property EnvioComSucessoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EnvioComSucesso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False nulls the column, while setting True seeds False only if the
				' column is currently NULL, so an existing True or False survives.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EnvioComSucesso)
				If Not value Then
					SetColumnValue(Columns.EnvioComSucesso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EnvioComSucesso, False)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_ExportacaoMISILOG")> _
		Public Property Pk_ExportacaoMISILOG() As Integer
			Get
				' Read as a plain Integer with no null handling, since the schema declares this
				' column non-nullable and auto-incremented.
				Return GetColumnValue(Of Integer)(Columns.Pk_ExportacaoMISILOG)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ExportacaoMISILOG, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property ResultadoIGEFEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property EnviouFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property EnvioComSucessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_ExportacaoMISILOGColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names keyed by property name; each value must equal the matching
		''' ColumnName in GetTableSchema, e.g. "PK_ExportacaoMISILOG" for property
		''' Pk_ExportacaoMISILOG.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared ResultadoIGEFE As String = "ResultadoIGEFE"
			Public Shared EnviouFicheiro As String = "EnviouFicheiro"
			Public Shared EnvioComSucesso As String = "EnvioComSucesso"
			Public Shared Pk_ExportacaoMISILOG As String = "PK_ExportacaoMISILOG"
		End Structure
#End Region
	End Class
End Namespace
