Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_TempoLectivoTurma table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TempoLectivoTurma
		Inherits ActiveRecord(Of TempoLectivoTurma)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built or reused before defaults are applied,
		''' and MarkNew then flags the instance as not yet stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips InitSetDefaults. ForceDefaults runs only when useDatabaseDefaults is True; either
		''' way the record is marked new.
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
		''' Loads an existing row by primary key; MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should come from the Columns structure so that it names a real column, for
		''' example Columns.Fk_Turma.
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
		''' Builds the schema on first read, so the shared accessors and CreateQuery work without an
		''' instance.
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
			' The guard keeps the schema from being rebuilt and re-registered for each new
			' instance.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_TempoLectivoTurma", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Add calls sets the indices used by the typed column accessors:
				' key 0, Fk_Turma 1, Tempo 2, HoraInicio 3, HoraTermo 4, ExecutedBy 5. Reordering
				' them misaligns those accessors.
				Dim colvarPk_TempoLectivoTurma As New TableSchema.TableColumn(schema)
				colvarPk_TempoLectivoTurma.ColumnName = "PK_TempoLectivoTurma"
				colvarPk_TempoLectivoTurma.DataType = DbType.Int32
				colvarPk_TempoLectivoTurma.MaxLength = 0
				colvarPk_TempoLectivoTurma.AutoIncrement = True
				colvarPk_TempoLectivoTurma.IsNullable = False
				colvarPk_TempoLectivoTurma.IsPrimaryKey = True
				colvarPk_TempoLectivoTurma.IsForeignKey = False
				colvarPk_TempoLectivoTurma.IsReadOnly = False
				schema.Columns.Add(colvarPk_TempoLectivoTurma)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = False
				colvarFk_Turma.IsReadOnly = False
				schema.Columns.Add(colvarFk_Turma)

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

				Dim colvarHoraInicio As New TableSchema.TableColumn(schema)
				colvarHoraInicio.ColumnName = "HoraInicio"
				' Start and end hours are declared as strings, so no time parsing or range check
				' happens in this class. Any text is stored as given.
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

				Dim colvarExecutedBy As New TableSchema.TableColumn(schema)
				colvarExecutedBy.ColumnName = "ExecutedBy"
				colvarExecutedBy.DataType = DbType.String
				colvarExecutedBy.MaxLength = 0
				colvarExecutedBy.AutoIncrement = False
				colvarExecutedBy.IsNullable = True
				colvarExecutedBy.IsPrimaryKey = False
				colvarExecutedBy.IsForeignKey = False
				colvarExecutedBy.IsReadOnly = False
				schema.Columns.Add(colvarExecutedBy)

				' BaseSchema is assigned before registration, so the Schema property stops
				' rebuilding from this point on.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_TempoLectivoTurma", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_TempoLectivoTurma")> _
		Public Property Pk_TempoLectivoTurma() As Integer
			Get
				' Read as a plain Integer, which matches the non-nullable auto-increment key
				' declared above.
				Return GetColumnValue(Of Integer)(Columns.Pk_TempoLectivoTurma)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TempoLectivoTurma, value)
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' A NULL class reference reads as 0. Fk_TurmaHasValue distinguishes a real 0 from
				' an empty column.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL. True writes 0 only if the column is NULL, so a stored 7 stays
				' 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Tempo")> _
		Public Property Tempo() As Integer
			Get
				' NULL maps to 0 here as well. If Tempo is NULL, Tempo reads 0 and TempoHasValue
				' reads False.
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

		<XmlIgnore()> _
		Public Property TempoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Tempo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' After TempoHasValue is set to True on a NULL column, Tempo is stored as 0.
				' Setting it to False clears the column again.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tempo)
				If Not value Then
					SetColumnValue(Columns.Tempo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Tempo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
				' Returned as stored; the string properties have no HasValue companion.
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

		<XmlAttribute("ExecutedBy")> _
		Public Property ExecutedBy() As String
			Get
				' ExecutedBy is a nullable string column with no default applied in this class.
				Return GetColumnValue(Of String)(Columns.ExecutedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ExecutedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_TempoLectivoTurmaColumn() As TableSchema.TableColumn
			Get
				' Position 0 matches the first Add in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property TempoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ExecutedByColumn() As TableSchema.TableColumn
			Get
				' Position 5 is the last of the six columns.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Properties read and write through these names. Each must equal a ColumnName in
		''' GetTableSchema, including the PK_ and FK_ casing, which differs from the Pk_ and Fk_ XML
		''' attribute names.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_TempoLectivoTurma As String = "PK_TempoLectivoTurma"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Tempo As String = "Tempo"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
			Public Shared ExecutedBy As String = "ExecutedBy"
		End Structure
#End Region
	End Class
End Namespace
