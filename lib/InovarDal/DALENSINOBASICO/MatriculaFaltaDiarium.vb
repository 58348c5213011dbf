Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaFaltaDiaria table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaFaltaDiarium
		Inherits ActiveRecord(Of MatriculaFaltaDiarium)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The class name differs from the table it maps to (M_MatriculaFaltaDiaria), but the
		''' schema, the properties and the Columns names all use the table's spelling. The
		''' constructor builds that schema before defaults and then marks the record as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is skipped here. Only when useDatabaseDefaults is True are defaults forced;
		''' otherwise DataFalta reads 1900-01-01 and the integer columns read 0 until they are set.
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
		''' Loads an existing row by key; no MarkNew, so it is not handled as a new record.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Pass a name from the Columns structure, such as Columns.Fk_LinhaMatricula
		''' ("FK_LinhaMatricula"), rather than a property name.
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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema on demand, so the shared members work without a prior
				' constructor call.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' This guard runs the build and the provider registration once per class.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_MatriculaFaltaDiaria", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_MatriculaFaltaDiaria As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaFaltaDiaria.ColumnName = "PK_MatriculaFaltaDiaria"
				colvarPk_MatriculaFaltaDiaria.DataType = DbType.Int32
				colvarPk_MatriculaFaltaDiaria.MaxLength = 0
				colvarPk_MatriculaFaltaDiaria.AutoIncrement = True
				colvarPk_MatriculaFaltaDiaria.IsNullable = False
				colvarPk_MatriculaFaltaDiaria.IsPrimaryKey = True
				colvarPk_MatriculaFaltaDiaria.IsForeignKey = False
				colvarPk_MatriculaFaltaDiaria.IsReadOnly = False
				' The identity key is added first and becomes index 0; the later blocks fix
				' DataFalta at 1, FK_LinhaMatricula at 2 and FK_TipoFalta at 3 for the typed
				' accessors.
				schema.Columns.Add(colvarPk_MatriculaFaltaDiaria)

				Dim colvarDataFalta As New TableSchema.TableColumn(schema)
				colvarDataFalta.ColumnName = "DataFalta"
				colvarDataFalta.DataType = DbType.DateTime
				colvarDataFalta.MaxLength = 0
				colvarDataFalta.AutoIncrement = False
				colvarDataFalta.IsNullable = True
				colvarDataFalta.IsPrimaryKey = False
				colvarDataFalta.IsForeignKey = False
				colvarDataFalta.IsReadOnly = False
				schema.Columns.Add(colvarDataFalta)

				Dim colvarFk_LinhaMatricula As New TableSchema.TableColumn(schema)
				colvarFk_LinhaMatricula.ColumnName = "FK_LinhaMatricula"
				colvarFk_LinhaMatricula.DataType = DbType.Int32
				colvarFk_LinhaMatricula.MaxLength = 0
				colvarFk_LinhaMatricula.AutoIncrement = False
				colvarFk_LinhaMatricula.IsNullable = True
				colvarFk_LinhaMatricula.IsPrimaryKey = False
				colvarFk_LinhaMatricula.IsForeignKey = False
				colvarFk_LinhaMatricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_LinhaMatricula)

				Dim colvarFk_TipoFalta As New TableSchema.TableColumn(schema)
				colvarFk_TipoFalta.ColumnName = "FK_TipoFalta"
				colvarFk_TipoFalta.DataType = DbType.Int32
				colvarFk_TipoFalta.MaxLength = 0
				colvarFk_TipoFalta.AutoIncrement = False
				colvarFk_TipoFalta.IsNullable = True
				colvarFk_TipoFalta.IsPrimaryKey = False
				colvarFk_TipoFalta.IsForeignKey = False
				colvarFk_TipoFalta.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoFalta)

				' BaseSchema is set only after all four columns exist, and then registered under
				' the table name with the same provider used above.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_MatriculaFaltaDiaria", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatriculaFaltaDiaria")> _
		Public Property Pk_MatriculaFaltaDiaria() As Integer
			Get
				' The key is read as a plain Integer with no null substitution; its value comes
				' from the identity column on insert.
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaFaltaDiaria)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaFaltaDiaria, value)
			End Set
		End Property

		<XmlAttribute("DataFalta")> _
		Public Property DataFalta() As DateTime
			Get
				' A null DataFalta reads as 1 January 1900. XML serialization uses this getter and
				' ignores DataFaltaHasValue, so a missing date is written as 1900-01-01.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataFalta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting the flag True stores the 1900-01-01 sentinel only when the date is null,
				' leaving a real date untouched; setting it False clears the date to null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta)
				If Not value Then
					SetColumnValue(Columns.DataFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataFalta, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_LinhaMatricula")> _
		Public Property Fk_LinhaMatricula() As Integer
			Get
				' A null FK_LinhaMatricula reads as 0; check Fk_LinhaMatriculaHasValue before
				' treating 0 as a real value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LinhaMatricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula)
				If Not value Then
					SetColumnValue(Columns.Fk_LinhaMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LinhaMatricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoFalta")> _
		Public Property Fk_TipoFalta() As Integer
			Get
				' A null FK_TipoFalta reads as 0, with the same ambiguity.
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
				' The current value is read first so that switching on writes 0 only for a null
				' and keeps any stored type.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoFalta, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_MatriculaFaltaDiariaColumn() As TableSchema.TableColumn
			Get
				' Typed accessors rely on the Add order in GetTableSchema; reading Schema also
				' builds it lazily.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' This instance field exists only because a Visual Basic structure must declare one;
			''' the column names are the Shared strings below.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_MatriculaFaltaDiaria As String = "PK_MatriculaFaltaDiaria"
			Public Shared DataFalta As String = "DataFalta"
			Public Shared Fk_LinhaMatricula As String = "FK_LinhaMatricula"
			Public Shared Fk_TipoFalta As String = "FK_TipoFalta"
		End Structure
#End Region
	End Class
End Namespace
