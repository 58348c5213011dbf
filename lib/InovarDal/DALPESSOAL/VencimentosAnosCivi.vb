Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosAnosCivis table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosAnosCivi
		Inherits ActiveRecord(Of VencimentosAnosCivi)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps rows of the VencimentosAnosCivis table (schema dbo, provider
		''' SubSonicProviderPessoal) to SubSonic ActiveRecord objects with five columns: Ano, the
		''' auto-increment key PK_VencimentosAnosCivis, Activo, AnoLectivoActivo and AnoLectivo.
		''' Every constructor calls SetSQLProps first, which builds the table schema once and
		''' registers it with the provider, so column reads and writes have a schema to work
		''' against. Nullable columns are exposed as plain Integer or Boolean properties that read
		''' null as 0 or False. Each has a matching HasValue property that tells null apart and can
		''' set or clear it. The shared typed column accessors index into the schema by the order in
		''' which GetTableSchema adds the columns.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one skips SetDefaults. ForceDefaults runs
		''' only when useDatabaseDefaults is True, so passing False leaves a new record with neither
		''' default step run.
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
		''' Builds the schema and sets defaults before LoadByKey, so the load works against a ready
		''' schema; keyID is matched against the PK_VencimentosAnosCivis key.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is a database column name, such as those held in the Columns structure (for
		''' example Columns.AnoLectivo holds "AnoLectivo").
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point used by every constructor and by the Schema property to make sure the
		''' table schema exists before anything touches a column.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access, so shared callers such as CreateQuery and the typed
		''' column accessors work even before any instance has been constructed.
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
			' The column definitions below run only while IsSchemaInitialized is False, which
			' keeps the schema from being built and registered more than once.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("VencimentosAnosCivis", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order that the typed column accessors rely on: Ano
				' is index 0, the key 1, Activo 2, AnoLectivoActivo 3 and AnoLectivo 4. Inserting
				' or reordering an Add shifts every later index.
				Dim colvarAno As New TableSchema.TableColumn(schema)
				colvarAno.ColumnName = "Ano"
				colvarAno.DataType = DbType.Int32
				colvarAno.MaxLength = 0
				colvarAno.AutoIncrement = False
				colvarAno.IsNullable = True
				colvarAno.IsPrimaryKey = False
				colvarAno.IsForeignKey = False
				colvarAno.IsReadOnly = False
				schema.Columns.Add(colvarAno)

				Dim colvarPk_VencimentosAnosCivis As New TableSchema.TableColumn(schema)
				colvarPk_VencimentosAnosCivis.ColumnName = "PK_VencimentosAnosCivis"
				colvarPk_VencimentosAnosCivis.DataType = DbType.Int32
				colvarPk_VencimentosAnosCivis.MaxLength = 0
				' The key is the only column marked auto-increment and the only one declared
				' non-nullable.
				colvarPk_VencimentosAnosCivis.AutoIncrement = True
				colvarPk_VencimentosAnosCivis.IsNullable = False
				colvarPk_VencimentosAnosCivis.IsPrimaryKey = True
				colvarPk_VencimentosAnosCivis.IsForeignKey = False
				colvarPk_VencimentosAnosCivis.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentosAnosCivis)

				Dim colvarActivo As New TableSchema.TableColumn(schema)
				colvarActivo.ColumnName = "Activo"
				colvarActivo.DataType = DbType.Boolean
				colvarActivo.MaxLength = 0
				colvarActivo.AutoIncrement = False
				colvarActivo.IsNullable = True
				colvarActivo.IsPrimaryKey = False
				colvarActivo.IsForeignKey = False
				colvarActivo.IsReadOnly = False
				schema.Columns.Add(colvarActivo)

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

				' Stores the schema for this class and registers it with the same provider under
				' the table name, so lookups through that provider find it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosAnosCivis", schema)
			End If
		End Sub

		''' <summary>
		''' Reads Schema rather than BaseSchema, so the schema is built on demand if no instance has
		''' been created yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Ano")> _
		Public Property Ano() As Integer
			Get
				' A null Ano reads as 0, so a stored 0 and a missing year look the same here; use
				' AnoHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores null. Setting True only fills a null with 0 and leaves an
				' existing value alone: an Ano of 2020 stays 2020, while a null becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If Not value Then
					SetColumnValue(Columns.Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_VencimentosAnosCivis")> _
		Public Property Pk_VencimentosAnosCivis() As Integer
			Get
				' Read as a plain Integer with no null check, unlike the other columns, because
				' the schema declares the key non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentosAnosCivis)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentosAnosCivis, value)
			End Set
		End Property

		<XmlAttribute("Activo")> _
		Public Property Activo() As Boolean
			Get
				' A null Activo reads as False, the same as a stored False; ActivoHasValue tells
				' the two apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Activo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ActivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column writes False, not True; it only turns null into a
				' value. Setting False clears the column to null.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If Not value Then
					SetColumnValue(Columns.Activo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activo, False)
				End If
			End Set
		End Property

		<XmlAttribute("AnoLectivoActivo")> _
		Public Property AnoLectivoActivo() As Boolean
			Get
				' Null reads as False, the same pattern as Activo.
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
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AnoLectivoActivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivoActivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivoActivo, False)
				End If
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' Null reads as 0; AnoLectivoHasValue tells a null apart from a stored 0.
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

		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				' Index 0 is valid only while Ano stays the first column added in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_VencimentosAnosCivisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ActivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoActivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that the properties pass to GetColumnValue and
		''' SetColumnValue. The key field is spelled Pk_ while the column name it holds is PK_.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member, and every
			''' other member here is Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Ano As String = "Ano"
			Public Shared Pk_VencimentosAnosCivis As String = "PK_VencimentosAnosCivis"
			Public Shared Activo As String = "Activo"
			Public Shared AnoLectivoActivo As String = "AnoLectivoActivo"
			Public Shared AnoLectivo As String = "AnoLectivo"
		End Structure
#End Region
	End Class
End Namespace
