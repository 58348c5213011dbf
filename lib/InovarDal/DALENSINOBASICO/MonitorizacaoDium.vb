Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MonitorizacaoDia table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MonitorizacaoDium
		Inherits ActiveRecord(Of MonitorizacaoDium)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new row for M_MonitorizacaoDia: schema first, then defaults, then MarkNew, so
		''' that saving it performs an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False skips both SetDefaults and ForceDefaults. Passing True uses ForceDefaults
		''' instead of SetDefaults. The object is marked new in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the default-setting constructors a single shared call to SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Looks up an existing row by primary key. MarkNew is not called, so whether the object
		''' counts as loaded is decided by LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must be a database name such as Columns.Fk_Monitorizacao
		''' ("FK_Monitorizacao"), which differs in casing from the property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Makes sure the table definition is built before any column access, whichever constructor
		''' or shared member is reached first.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Triggers the schema build when BaseSchema is still Nothing, so static callers get a
		''' populated table without creating an instance.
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
			' Once the schema is initialized, later calls skip both the build and the provider
			' registration.
			If Not IsSchemaInitialized Then
				' Uses the "SubSonicProviderEnsinoBasico" provider, the same name passed to
				' AddSchema below.
				Dim schema As New TableSchema.Table("M_MonitorizacaoDia", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Column order is PK_DiaMonitorizacao, Data, FK_Avaliacao, FK_Monitorizacao,
				' ObsAvaliacao. This differs from MonitorizacaoCrecheDium, where FK_Avaliacao
				' comes fourth: here Fk_AvaliacaoColumn is index 2, there it is index 3.
				Dim colvarPk_DiaMonitorizacao As New TableSchema.TableColumn(schema)
				colvarPk_DiaMonitorizacao.ColumnName = "PK_DiaMonitorizacao"
				colvarPk_DiaMonitorizacao.DataType = DbType.Int32
				colvarPk_DiaMonitorizacao.MaxLength = 0
				' This is the auto-increment, non-nullable primary key, filled by the database
				' when the row is inserted.
				colvarPk_DiaMonitorizacao.AutoIncrement = True
				colvarPk_DiaMonitorizacao.IsNullable = False
				colvarPk_DiaMonitorizacao.IsPrimaryKey = True
				colvarPk_DiaMonitorizacao.IsForeignKey = False
				colvarPk_DiaMonitorizacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_DiaMonitorizacao)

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

				' The FK_ columns are nullable Int32 with IsForeignKey False, so no relation
				' metadata is attached to them in this schema.
				Dim colvarFk_Avaliacao As New TableSchema.TableColumn(schema)
				colvarFk_Avaliacao.ColumnName = "FK_Avaliacao"
				colvarFk_Avaliacao.DataType = DbType.Int32
				colvarFk_Avaliacao.MaxLength = 0
				colvarFk_Avaliacao.AutoIncrement = False
				colvarFk_Avaliacao.IsNullable = True
				colvarFk_Avaliacao.IsPrimaryKey = False
				colvarFk_Avaliacao.IsForeignKey = False
				colvarFk_Avaliacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_Avaliacao)

				Dim colvarFk_Monitorizacao As New TableSchema.TableColumn(schema)
				colvarFk_Monitorizacao.ColumnName = "FK_Monitorizacao"
				colvarFk_Monitorizacao.DataType = DbType.Int32
				colvarFk_Monitorizacao.MaxLength = 0
				colvarFk_Monitorizacao.AutoIncrement = False
				colvarFk_Monitorizacao.IsNullable = True
				colvarFk_Monitorizacao.IsPrimaryKey = False
				colvarFk_Monitorizacao.IsForeignKey = False
				colvarFk_Monitorizacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_Monitorizacao)

				Dim colvarObsAvaliacao As New TableSchema.TableColumn(schema)
				colvarObsAvaliacao.ColumnName = "ObsAvaliacao"
				' The string column has MaxLength 0, so the schema carries no length limit for it.
				colvarObsAvaliacao.DataType = DbType.String
				colvarObsAvaliacao.MaxLength = 0
				colvarObsAvaliacao.AutoIncrement = False
				colvarObsAvaliacao.IsNullable = True
				colvarObsAvaliacao.IsPrimaryKey = False
				colvarObsAvaliacao.IsForeignKey = False
				colvarObsAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarObsAvaliacao)

				' Storing BaseSchema first means the Schema getter stops calling SetSQLProps from
				' this point on.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_MonitorizacaoDia", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a Query over M_MonitorizacaoDia. Going through Schema forces initialization if it
		''' is still pending.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DiaMonitorizacao")> _
		Public Property Pk_DiaMonitorizacao() As Integer
			Get
				' The primary key is read as Integer directly, unlike the nullable columns, which
				' are read as Nullable and substituted.
				Return GetColumnValue(Of Integer)(Columns.Pk_DiaMonitorizacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DiaMonitorizacao, value)
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' A null date is returned as 1900-01-01, so a stored 1900-01-01 and a null look
				' the same here; DataHasValue separates them.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Any date written here makes the column non-null. Only DataHasValue = False
				' stores Nothing.
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				' Reports whether the Data column currently holds a non-null date.
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores Nothing. True fills a null column with 1900-01-01 and leaves an
				' existing date unchanged. For example, Data = 5 March followed by DataHasValue =
				' True still reads 5 March.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Avaliacao")> _
		Public Property Fk_Avaliacao() As Integer
			Get
				' A null FK_Avaliacao is returned as 0. Use Fk_AvaliacaoHasValue when 0 could be a
				' real key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Avaliacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Avaliacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AvaliacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Avaliacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears FK_Avaliacao. True writes 0 only if it was null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Avaliacao)
				If Not value Then
					SetColumnValue(Columns.Fk_Avaliacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Avaliacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Monitorizacao")> _
		Public Property Fk_Monitorizacao() As Integer
			Get
				' A null FK_Monitorizacao also reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Monitorizacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Monitorizacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MonitorizacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Monitorizacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same pattern: False sets Nothing, and True replaces a null with 0 while keeping
				' any set value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Monitorizacao)
				If Not value Then
					SetColumnValue(Columns.Fk_Monitorizacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Monitorizacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ObsAvaliacao")> _
		Public Property ObsAvaliacao() As String
			Get
				' Returned as stored, so null stays Nothing with no empty-string substitution.
				Return GetColumnValue(Of String)(Columns.ObsAvaliacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObsAvaliacao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position-based access: indexes 0 to 4 must follow the Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_DiaMonitorizacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MonitorizacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ObsAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names used by the accessors and suitable as the columnName argument to
		''' the column/value constructor.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' An instance field is required because a VB Structure cannot consist of Shared
			''' members only.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_DiaMonitorizacao As String = "PK_DiaMonitorizacao"
			Public Shared Data As String = "Data"
			Public Shared Fk_Avaliacao As String = "FK_Avaliacao"
			Public Shared Fk_Monitorizacao As String = "FK_Monitorizacao"
			Public Shared ObsAvaliacao As String = "ObsAvaliacao"
		End Structure
#End Region
	End Class
End Namespace
