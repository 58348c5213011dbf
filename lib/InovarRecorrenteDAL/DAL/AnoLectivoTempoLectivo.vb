Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_AnoLectivoTempoLectivo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AnoLectivoTempoLectivo
		Inherits ActiveRecord(Of AnoLectivoTempoLectivo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record. SetSQLProps runs first so the shared schema exists before
		''' SetDefaults and MarkNew touch any column. MarkNew then flags the instance as new rather
		''' than loaded.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Alternative blank record that skips InitSetDefaults. ForceDefaults runs only when
		''' useDatabaseDefaults is True, and MarkNew runs in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wrapper that lets the parameterless, key and column constructors apply defaults through
		''' one call.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fills the instance from the row whose primary key equals keyID. Unlike the two blank
		''' constructors, this path never calls MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fills the instance from the row where columnName equals columnValue. columnName should
		''' be one of the strings in the Columns structure.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before any column access. Repeated calls cost little
		''' because GetTableSchema does nothing once IsSchemaInitialized is True.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor: when BaseSchema is still Nothing it builds the schema first. This lets
		''' CreateQuery and the typed column properties be used without constructing an instance.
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
		''' Describes the table once per type, guarded by IsSchemaInitialized. The order of the
		''' Columns.Add calls is a contract, because the typed column properties read Schema.Columns
		''' by position 0 to 4. Inserting or reordering a column here must be mirrored there.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_AnoLectivoTempoLectivo", TableType.Table, DataService.GetInstance("SubSonicProviderInovarRecorrente"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity key: AutoIncrement and not nullable, so its value comes from the
				' database on insert.
				Dim colvarPk_AnoLectivoTempoLectivo As New TableSchema.TableColumn(schema)
				colvarPk_AnoLectivoTempoLectivo.ColumnName = "PK_AnoLectivoTempoLectivo"
				colvarPk_AnoLectivoTempoLectivo.DataType = DbType.Int32
				colvarPk_AnoLectivoTempoLectivo.MaxLength = 0
				colvarPk_AnoLectivoTempoLectivo.AutoIncrement = True
				colvarPk_AnoLectivoTempoLectivo.IsNullable = False
				colvarPk_AnoLectivoTempoLectivo.IsPrimaryKey = True
				colvarPk_AnoLectivoTempoLectivo.IsForeignKey = False
				colvarPk_AnoLectivoTempoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarPk_AnoLectivoTempoLectivo)

				' Nullable link to D_AnoLectivo. The Integer property below exposes a null here as
				' 0.
				Dim colvarFk_AnoLectivo As New TableSchema.TableColumn(schema)
				colvarFk_AnoLectivo.ColumnName = "FK_AnoLectivo"
				colvarFk_AnoLectivo.DataType = DbType.Int32
				colvarFk_AnoLectivo.MaxLength = 0
				colvarFk_AnoLectivo.AutoIncrement = False
				colvarFk_AnoLectivo.IsNullable = True
				colvarFk_AnoLectivo.IsPrimaryKey = False
				colvarFk_AnoLectivo.IsForeignKey = True
				colvarFk_AnoLectivo.IsReadOnly = False
				colvarFk_AnoLectivo.ForeignKeyTableName = "D_AnoLectivo"
				schema.Columns.Add(colvarFk_AnoLectivo)

				Dim colvarHoraInicio As New TableSchema.TableColumn(schema)
				colvarHoraInicio.ColumnName = "HoraInicio"
				colvarHoraInicio.DataType = DbType.String
				colvarHoraInicio.MaxLength = 0
				colvarHoraInicio.AutoIncrement = False
				colvarHoraInicio.IsNullable = True
				colvarHoraInicio.IsPrimaryKey = False
				colvarHoraInicio.IsForeignKey = False
				colvarHoraInicio.IsReadOnly = False
				schema.Columns.Add(colvarHoraInicio)

				Dim colvarHoraTermo As New TableSchema.TableColumn(schema)
				colvarHoraTermo.ColumnName = "HoraTermo"
				colvarHoraTermo.DataType = DbType.String
				colvarHoraTermo.MaxLength = 0
				colvarHoraTermo.AutoIncrement = False
				colvarHoraTermo.IsNullable = True
				colvarHoraTermo.IsPrimaryKey = False
				colvarHoraTermo.IsForeignKey = False
				colvarHoraTermo.IsReadOnly = False
				schema.Columns.Add(colvarHoraTermo)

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

				' BaseSchema is assigned before registration, so Schema returns the same object
				' the provider holds. The provider name must match the one passed to
				' DataService.GetInstance above.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderInovarRecorrente").AddSchema("D_AnoLectivoTempoLectivo", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_AnoLectivoTempoLectivo")> _
		Public Property Pk_AnoLectivoTempoLectivo() As Integer
			Get
				' Read as a plain Integer with no null check, because the key column is declared
				' not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_AnoLectivoTempoLectivo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AnoLectivoTempoLectivo, value)
			End Set
		End Property

		<XmlAttribute("Fk_AnoLectivo")> _
		Public Property Fk_AnoLectivo() As Integer
			Get
				' A null column reads as 0 and cannot be told apart from a stored 0;
				' Fk_AnoLectivoHasValue makes that distinction. Because this getter feeds the
				' XmlAttribute, a null value is serialised as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Always stores a non-null number, so assigning 0 does not clear the column.
				SetColumnValue(Columns.Fk_AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Setter rules: False clears the column to null. True on a null column stores 0. True on a
		''' column already holding, say, 7 leaves 7 untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.Fk_AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
				' The string is passed straight through with no null-to-empty conversion, unlike
				' the integer properties.
				Return GetColumnValue(Of String)(Columns.HoraInicio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraInicio, value)
			End Set
		End Property

		<XmlAttribute("HoraTermo")> _
		Public Property HoraTermo() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraTermo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraTermo, value)
			End Set
		End Property

		<XmlAttribute("Tempo")> _
		Public Property Tempo() As Integer
			Get
				' Same null-to-0 mapping as Fk_AnoLectivo: a row with Tempo null and a row with
				' Tempo 0 both read 0 here.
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
		''' Example: with Tempo null, setting TempoHasValue = True gives Tempo 0. With Tempo 3 it
		''' stays 3. Setting it to False clears Tempo whatever it held.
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
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the key only because the key is the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_AnoLectivoTempoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property TempoColumn() As TableSchema.TableColumn
			Get
				' Index 4 depends on Tempo being the fifth column added.
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Exact database column names used by every property accessor. Each value must equal the
		''' ColumnName set in GetTableSchema; for example, Pk_AnoLectivoTempoLectivo maps to
		''' "PK_AnoLectivoTempoLectivo", with different casing.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, so this field
			''' lets a type holding only Shared names compile.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_AnoLectivoTempoLectivo As String = "PK_AnoLectivoTempoLectivo"
			Public Shared Fk_AnoLectivo As String = "FK_AnoLectivo"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
			Public Shared Tempo As String = "Tempo"
		End Structure
#End Region
	End Class
End Namespace
