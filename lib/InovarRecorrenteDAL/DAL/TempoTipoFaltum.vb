Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_TempoTipoFalta table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TempoTipoFaltum
		Inherits ActiveRecord(Of TempoTipoFaltum)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Ensures the shared schema exists, sets defaults, then flags the instance as a new record
		''' that has not yet been saved.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely; ForceDefaults runs only when useDatabaseDefaults is True, so
		''' False leaves the record with no default step before MarkNew.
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
		''' Loads an existing row through its primary key value instead of marking the record new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row matched on the given column and value; names from the Columns structure,
		''' such as Columns.Tempo, fit the columnName argument.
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
		''' Builds the schema on first use, so CreateQuery and the typed column properties can run
		''' before any instance has been constructed.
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
			' Guarded so the four columns are built and registered with the provider only once;
			' later calls return without doing anything.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_TempoTipoFalta", TableType.Table, DataService.GetInstance("SubSonicProviderInovarRecorrente"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Added first, so the auto-incremented key is at index 0, which
				' Pk_TempoTipoFaltaColumn assumes.
				Dim colvarPk_TempoTipoFalta As New TableSchema.TableColumn(schema)
				colvarPk_TempoTipoFalta.ColumnName = "PK_TempoTipoFalta"
				colvarPk_TempoTipoFalta.DataType = DbType.Int32
				colvarPk_TempoTipoFalta.MaxLength = 0
				colvarPk_TempoTipoFalta.AutoIncrement = True
				colvarPk_TempoTipoFalta.IsNullable = False
				colvarPk_TempoTipoFalta.IsPrimaryKey = True
				colvarPk_TempoTipoFalta.IsForeignKey = False
				colvarPk_TempoTipoFalta.IsReadOnly = False
				schema.Columns.Add(colvarPk_TempoTipoFalta)

				' A nullable foreign key whose ForeignKeyTableName records M_LinhaMatriculaFalta
				' as the referenced table; it is added second, at index 1.
				Dim colvarFk_LinhaMatriculaFalta As New TableSchema.TableColumn(schema)
				colvarFk_LinhaMatriculaFalta.ColumnName = "FK_LinhaMatriculaFalta"
				colvarFk_LinhaMatriculaFalta.DataType = DbType.Int32
				colvarFk_LinhaMatriculaFalta.MaxLength = 0
				colvarFk_LinhaMatriculaFalta.AutoIncrement = False
				colvarFk_LinhaMatriculaFalta.IsNullable = True
				colvarFk_LinhaMatriculaFalta.IsPrimaryKey = False
				colvarFk_LinhaMatriculaFalta.IsForeignKey = True
				colvarFk_LinhaMatriculaFalta.IsReadOnly = False
				colvarFk_LinhaMatriculaFalta.ForeignKeyTableName = "M_LinhaMatriculaFalta"
				schema.Columns.Add(colvarFk_LinhaMatriculaFalta)

				' Follows the same pattern as the previous column but references D_TipoFalta; it
				' is added third, so it sits at index 2.
				Dim colvarFk_TipoFalta As New TableSchema.TableColumn(schema)
				colvarFk_TipoFalta.ColumnName = "FK_TipoFalta"
				colvarFk_TipoFalta.DataType = DbType.Int32
				colvarFk_TipoFalta.MaxLength = 0
				colvarFk_TipoFalta.AutoIncrement = False
				colvarFk_TipoFalta.IsNullable = True
				colvarFk_TipoFalta.IsPrimaryKey = False
				colvarFk_TipoFalta.IsForeignKey = True
				colvarFk_TipoFalta.IsReadOnly = False
				colvarFk_TipoFalta.ForeignKeyTableName = "D_TipoFalta"
				schema.Columns.Add(colvarFk_TipoFalta)

				' A nullable integer with no key role; it is added last, at index 3, which
				' TempoColumn relies on.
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

				' Keeps the schema on the class and registers it with the named provider under the
				' table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderInovarRecorrente").AddSchema("M_TempoTipoFalta", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, so creating a query also triggers schema construction if nothing
		''' has built it yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_TempoTipoFalta")> _
		Public Property Pk_TempoTipoFalta() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TempoTipoFalta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TempoTipoFalta, value)
			End Set
		End Property

		<XmlAttribute("Fk_LinhaMatriculaFalta")> _
		Public Property Fk_LinhaMatriculaFalta() As Integer
			Get
				' Reads the column as a nullable integer and maps a database null to 0, so this
				' getter alone cannot tell a null from a stored 0; Fk_LinhaMatriculaFaltaHasValue
				' can.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LinhaMatriculaFalta, value)
			End Set
		End Property

		''' <summary>
		''' Exposes the null state that the integer property hides, and is left out of XML
		''' serialization because it derives from the same column.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False always stores Nothing; setting True writes 0 only when the column
				' is null, so an existing value such as 7 stays 7 while a null becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_LinhaMatriculaFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LinhaMatriculaFalta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoFalta")> _
		Public Property Fk_TipoFalta() As Integer
			Get
				' Maps null to 0 in the same way as Fk_LinhaMatriculaFalta; check
				' Fk_TipoFaltaHasValue to tell the two apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoFalta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Applies the same rule as the other HasValue setters: False clears the value to
				' null, and True fills in 0 only when the column is currently null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoFalta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Tempo")> _
		Public Property Tempo() As Integer
			Get
				' For example, a null Tempo reads as 0 and a stored Tempo of 30 reads as 30.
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
				' For example, when Tempo is null, TempoHasValue = True stores 0; when Tempo is
				' 30, it keeps 30; and TempoHasValue = False stores Nothing in both cases.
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
		Public Shared ReadOnly Property Pk_TempoTipoFaltaColumn() As TableSchema.TableColumn
			Get
				' These lookups depend on the order of the Columns.Add calls in GetTableSchema, so
				' reordering those calls changes what each of the four typed column properties
				' returns.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property TempoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' This instance field exists only because a Visual Basic structure needs at least one
			''' instance member; the shared strings are the real column names used by the
			''' properties.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_TempoTipoFalta As String = "PK_TempoTipoFalta"
			Public Shared Fk_LinhaMatriculaFalta As String = "FK_LinhaMatriculaFalta"
			Public Shared Fk_TipoFalta As String = "FK_TipoFalta"
			Public Shared Tempo As String = "Tempo"
		End Structure
#End Region
	End Class
End Namespace
