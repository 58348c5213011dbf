Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_EscaloesSaseSige table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EscaloesSaseSige
		Inherits ActiveRecord(Of EscaloesSaseSige)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built first so that SetDefaults has the column
		''' definitions to fill in. MarkNew comes last so that a later save inserts the row rather
		''' than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor never runs SetDefaults. With False every column is left unset, and with
		''' True ForceDefaults is used instead; the record is marked new either way.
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
		''' Loads the row whose PK_EscaloesSaseSige equals keyID. The record is not marked new, so
		''' its state comes from the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row matching an arbitrary column, so passing a field of Columns such as
		''' Columns.AnoLectivo keeps the name in step with the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, and all it does is delegate to GetTableSchema, which
		''' skips its work once the schema is initialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access, so shared members such as CreateQuery and the
		''' typed column properties work before any instance exists.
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
		''' Builds the four-column description of dbo.S_EscaloesSaseSige once and registers it with
		''' the SubSonicProviderSase provider. The order in which columns are added fixes the
		''' indexes used by the typed column properties below, so inserting or reordering a column
		''' means renumbering those too.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_EscaloesSaseSige", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is an auto-incremented, non-null Int32, so its value is left to the
				' database on insert.
				Dim colvarPk_EscaloesSaseSige As New TableSchema.TableColumn(schema)
				colvarPk_EscaloesSaseSige.ColumnName = "PK_EscaloesSaseSige"
				colvarPk_EscaloesSaseSige.DataType = DbType.Int32
				colvarPk_EscaloesSaseSige.MaxLength = 0
				colvarPk_EscaloesSaseSige.AutoIncrement = True
				colvarPk_EscaloesSaseSige.IsNullable = False
				colvarPk_EscaloesSaseSige.IsPrimaryKey = True
				colvarPk_EscaloesSaseSige.IsForeignKey = False
				colvarPk_EscaloesSaseSige.IsReadOnly = False
				schema.Columns.Add(colvarPk_EscaloesSaseSige)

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

				Dim colvarEscalaoSase As New TableSchema.TableColumn(schema)
				colvarEscalaoSase.ColumnName = "EscalaoSase"
				colvarEscalaoSase.DataType = DbType.String
				colvarEscalaoSase.MaxLength = 0
				colvarEscalaoSase.AutoIncrement = False
				colvarEscalaoSase.IsNullable = True
				colvarEscalaoSase.IsPrimaryKey = False
				colvarEscalaoSase.IsForeignKey = False
				colvarEscalaoSase.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoSase)

				' This is the table's only foreign key, pointing at S_EscalaoSige. It is nullable,
				' so a row may carry no link at all.
				Dim colvarFK_EscalaoSige As New TableSchema.TableColumn(schema)
				colvarFK_EscalaoSige.ColumnName = "FK_EscalaoSige"
				colvarFK_EscalaoSige.DataType = DbType.Int32
				colvarFK_EscalaoSige.MaxLength = 0
				colvarFK_EscalaoSige.AutoIncrement = False
				colvarFK_EscalaoSige.IsNullable = True
				colvarFK_EscalaoSige.IsPrimaryKey = False
				colvarFK_EscalaoSige.IsForeignKey = True
				colvarFK_EscalaoSige.IsReadOnly = False
				colvarFK_EscalaoSige.ForeignKeyTableName = "S_EscalaoSige"
				schema.Columns.Add(colvarFK_EscalaoSige)

				' Once BaseSchema is assigned, the Schema property returns this object and stops
				' calling SetSQLProps.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_EscaloesSaseSige", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EscaloesSaseSige")> _
		Public Property Pk_EscaloesSaseSige() As Integer
			Get
				' The key is read as a plain Integer because its column is declared non-nullable,
				' and it has no HasValue companion.
				Return GetColumnValue(Of Integer)(Columns.Pk_EscaloesSaseSige)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EscaloesSaseSige, value)
			End Set
		End Property

		''' <summary>
		''' A database null reads back as 0, exactly like a stored 0, so use AnoLectivoHasValue to
		''' tell the two apart.
		''' </summary>
		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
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
		''' Excluded from XML so that only the value attribute is serialized. Setting False stores
		''' null. Setting True stores 0 only when the column is null and otherwise keeps the current
		''' value, so a stored 2015 stays 2015.
		''' </summary>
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

		<XmlAttribute("EscalaoSase")> _
		Public Property EscalaoSase() As String
			Get
				Return GetColumnValue(Of String)(Columns.EscalaoSase)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscalaoSase, value)
			End Set
		End Property

		''' <summary>
		''' Uses the same null-to-0 mapping as AnoLectivo. Because an unlinked row also reports 0,
		''' check FK_EscalaoSigeHasValue before treating 0 as a real reference.
		''' </summary>
		<XmlAttribute("FK_EscalaoSige")> _
		Public Property FK_EscalaoSige() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_EscalaoSige)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_EscalaoSige, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FK_EscalaoSigeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FK_EscalaoSige) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_EscalaoSige)
				If Not value Then
					SetColumnValue(Columns.FK_EscalaoSige, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FK_EscalaoSige, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first column added in GetTableSchema. These properties go through
		''' Schema, so they also trigger the lazy build.
		''' </summary>
		Public Shared ReadOnly Property Pk_EscaloesSaseSigeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoSaseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property FK_EscalaoSigeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names as shared strings used by every accessor above. The
		''' instance field x exists only because a Visual Basic Structure must declare at least one
		''' instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' The property is spelled Pk_ but the database column is PK_, and it is this string,
			''' not the property name, that reaches the database.
			''' </summary>
			Public Shared Pk_EscaloesSaseSige As String = "PK_EscaloesSaseSige"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared EscalaoSase As String = "EscalaoSase"
			Public Shared FK_EscalaoSige As String = "FK_EscalaoSige"
		End Structure
#End Region
	End Class
End Namespace
