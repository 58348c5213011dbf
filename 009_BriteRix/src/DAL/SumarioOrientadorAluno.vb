Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_SumarioOrientadorAluno table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SumarioOrientadorAluno
		Inherits ActiveRecord(Of SumarioOrientadorAluno)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record for a new row. The schema is built first so that SetDefaults has
		''' the column definitions to work on, and MarkNew comes last so the object counts as a new
		''' record rather than one read from the table.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. With True the
		''' inherited ForceDefaults is applied instead; with False no defaults are applied at all
		''' before the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps the inherited SetDefaults so that the parameterless constructor and both loading
		''' constructors apply defaults the same way.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its PK_SumarioOrientadorAluno value. The schema must exist
		''' first because the key column is found through it, and MarkNew is not called because the
		''' record comes from the table.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching any single column. Pass a name from the Columns structure, such as
		''' Columns.DataSumario, so that it matches the name registered in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. It only forwards to GetTableSchema, whose
		''' IsSchemaInitialized guard turns repeated calls into no-ops once the table has been
		''' built.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the shared schema on first access, so static helpers such as CreateQuery and the
		''' typed column properties work even before any instance has been constructed.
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
		''' Builds the table definition once, then stores it both in BaseSchema and in the provider
		''' named SubSonicProvider under the table name. The order of the Columns.Add calls fixes
		''' positions 0 to 7, which the typed column properties read by index, so any column added
		''' or moved here must be matched there.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_SumarioOrientadorAluno", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity primary key: AutoIncrement together with IsNullable False marks it as
				' generated by the database rather than supplied by the caller.
				Dim colvarPk_SumarioOrientadorAluno As New TableSchema.TableColumn(schema)
				colvarPk_SumarioOrientadorAluno.ColumnName = "PK_SumarioOrientadorAluno"
				colvarPk_SumarioOrientadorAluno.DataType = DbType.Int32
				colvarPk_SumarioOrientadorAluno.MaxLength = 0
				colvarPk_SumarioOrientadorAluno.AutoIncrement = True
				colvarPk_SumarioOrientadorAluno.IsNullable = False
				colvarPk_SumarioOrientadorAluno.IsPrimaryKey = True
				colvarPk_SumarioOrientadorAluno.IsForeignKey = False
				colvarPk_SumarioOrientadorAluno.IsReadOnly = False
				schema.Columns.Add(colvarPk_SumarioOrientadorAluno)

				Dim colvarDataSumario As New TableSchema.TableColumn(schema)
				colvarDataSumario.ColumnName = "DataSumario"
				colvarDataSumario.DataType = DbType.DateTime
				colvarDataSumario.MaxLength = 0
				colvarDataSumario.AutoIncrement = False
				colvarDataSumario.IsNullable = True
				colvarDataSumario.IsPrimaryKey = False
				colvarDataSumario.IsForeignKey = False
				colvarDataSumario.IsReadOnly = False
				schema.Columns.Add(colvarDataSumario)

				' Marked as a foreign key to M_MatriculaAlunoFCT. Only the referenced table name
				' is recorded, not the referenced column.
				Dim colvarFk_MatriculaAlunoFCT As New TableSchema.TableColumn(schema)
				colvarFk_MatriculaAlunoFCT.ColumnName = "FK_MatriculaAlunoFCT"
				colvarFk_MatriculaAlunoFCT.DataType = DbType.Int32
				colvarFk_MatriculaAlunoFCT.MaxLength = 0
				colvarFk_MatriculaAlunoFCT.AutoIncrement = False
				colvarFk_MatriculaAlunoFCT.IsNullable = True
				colvarFk_MatriculaAlunoFCT.IsPrimaryKey = False
				colvarFk_MatriculaAlunoFCT.IsForeignKey = True
				colvarFk_MatriculaAlunoFCT.IsReadOnly = False
				colvarFk_MatriculaAlunoFCT.ForeignKeyTableName = "M_MatriculaAlunoFCT"
				schema.Columns.Add(colvarFk_MatriculaAlunoFCT)

				' Foreign key to D_TipoSumario. It sits alongside the free-text TipoSumario column
				' defined further down, and both are nullable; this class does not derive either
				' one from the other.
				Dim colvarFk_TipoSumario As New TableSchema.TableColumn(schema)
				colvarFk_TipoSumario.ColumnName = "FK_TipoSumario"
				colvarFk_TipoSumario.DataType = DbType.Int32
				colvarFk_TipoSumario.MaxLength = 0
				colvarFk_TipoSumario.AutoIncrement = False
				colvarFk_TipoSumario.IsNullable = True
				colvarFk_TipoSumario.IsPrimaryKey = False
				colvarFk_TipoSumario.IsForeignKey = True
				colvarFk_TipoSumario.IsReadOnly = False
				colvarFk_TipoSumario.ForeignKeyTableName = "D_TipoSumario"
				schema.Columns.Add(colvarFk_TipoSumario)

				' Start and end times are held as text of at most 50 characters, not as DateTime
				' values, so nothing here parses them or checks that the end time comes after the
				' start time.
				Dim colvarHoraFimSumario As New TableSchema.TableColumn(schema)
				colvarHoraFimSumario.ColumnName = "HoraFimSumario"
				colvarHoraFimSumario.DataType = DbType.String
				colvarHoraFimSumario.MaxLength = 50
				colvarHoraFimSumario.AutoIncrement = False
				colvarHoraFimSumario.IsNullable = True
				colvarHoraFimSumario.IsPrimaryKey = False
				colvarHoraFimSumario.IsForeignKey = False
				colvarHoraFimSumario.IsReadOnly = False
				schema.Columns.Add(colvarHoraFimSumario)

				Dim colvarHoraInicioSumario As New TableSchema.TableColumn(schema)
				colvarHoraInicioSumario.ColumnName = "HoraInicioSumario"
				colvarHoraInicioSumario.DataType = DbType.String
				colvarHoraInicioSumario.MaxLength = 50
				colvarHoraInicioSumario.AutoIncrement = False
				colvarHoraInicioSumario.IsNullable = True
				colvarHoraInicioSumario.IsPrimaryKey = False
				colvarHoraInicioSumario.IsForeignKey = False
				colvarHoraInicioSumario.IsReadOnly = False
				schema.Columns.Add(colvarHoraInicioSumario)

				Dim colvarSumario As New TableSchema.TableColumn(schema)
				colvarSumario.ColumnName = "Sumario"
				colvarSumario.DataType = DbType.String
				colvarSumario.MaxLength = 0
				colvarSumario.AutoIncrement = False
				colvarSumario.IsNullable = True
				colvarSumario.IsPrimaryKey = False
				colvarSumario.IsForeignKey = False
				colvarSumario.IsReadOnly = False
				schema.Columns.Add(colvarSumario)

				Dim colvarTipoSumario As New TableSchema.TableColumn(schema)
				colvarTipoSumario.ColumnName = "TipoSumario"
				colvarTipoSumario.DataType = DbType.String
				colvarTipoSumario.MaxLength = 50
				colvarTipoSumario.AutoIncrement = False
				colvarTipoSumario.IsNullable = True
				colvarTipoSumario.IsPrimaryKey = False
				colvarTipoSumario.IsForeignKey = False
				colvarTipoSumario.IsReadOnly = False
				schema.Columns.Add(colvarTipoSumario)

				' BaseSchema is assigned only once all eight columns are in place.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("M_SumarioOrientadorAluno", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema rather than BaseSchema, so calling it triggers the schema build if
		''' that has not happened yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer with no null handling, which matches the non-nullable key
		''' column.
		''' </summary>
		<XmlAttribute("Pk_SumarioOrientadorAluno")> _
		Public Property Pk_SumarioOrientadorAluno() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_SumarioOrientadorAluno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SumarioOrientadorAluno, value)
			End Set
		End Property

		''' <summary>
		''' A null DataSumario reads back as 1 January 1900 instead of failing. Setting any DateTime
		''' stores it as non-null, including 1900-01-01 itself, so only DataSumarioHasValue can tell
		''' a real date from the null case.
		''' </summary>
		<XmlAttribute("DataSumario")> _
		Public Property DataSumario() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataSumario, value)
			End Set
		End Property

		''' <summary>
		''' This flag is excluded from XML, so after serialization a null date and a stored
		''' 1900-01-01 look the same. Setting False writes null. Setting True writes 1 January 1900
		''' only when the column is null, and leaves an existing date untouched. Example: with a
		''' null column, setting True makes DataSumario read 1900-01-01 and this flag read True.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If Not value Then
					SetColumnValue(Columns.DataSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSumario, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable foreign key exposed as an Integer: a null value reads as 0, so check
		''' Fk_MatriculaAlunoFCTHasValue before using the result as a key.
		''' </summary>
		<XmlAttribute("Fk_MatriculaAlunoFCT")> _
		Public Property Fk_MatriculaAlunoFCT() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoFCT)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatriculaAlunoFCT, value)
			End Set
		End Property

		''' <summary>
		''' False clears the link to null. True on a null column stores 0 as the key value; on a
		''' non-null column it leaves the existing key unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatriculaAlunoFCTHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoFCT) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoFCT)
				If Not value Then
					SetColumnValue(Columns.Fk_MatriculaAlunoFCT, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatriculaAlunoFCT, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same null-as-0 mapping as the other foreign key, and the setter always stores a
		''' non-null value.
		''' </summary>
		<XmlAttribute("Fk_TipoSumario")> _
		Public Property Fk_TipoSumario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoSumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoSumario, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same rules as Fk_MatriculaAlunoFCTHasValue, applied to the FK_TipoSumario
		''' column.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TipoSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoSumario)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoSumario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns Nothing for a null column. The string passes through with no format or length
		''' check in this property, even though the schema declares 50 characters.
		''' </summary>
		<XmlAttribute("HoraFimSumario")> _
		Public Property HoraFimSumario() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraFimSumario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraFimSumario, value)
			End Set
		End Property

		<XmlAttribute("HoraInicioSumario")> _
		Public Property HoraInicioSumario() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraInicioSumario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraInicioSumario, value)
			End Set
		End Property

		<XmlAttribute("Sumario")> _
		Public Property Sumario() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sumario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sumario, value)
			End Set
		End Property

		''' <summary>
		''' Free-text type, separate from the Fk_TipoSumario key. Setting one does not update the
		''' other.
		''' </summary>
		<XmlAttribute("TipoSumario")> _
		Public Property TipoSumario() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoSumario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoSumario, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property reads a fixed position in Schema.Columns, from 0 for the key
		''' up to 7 for TipoSumario, matching the order of the Add calls in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_SumarioOrientadorAlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaAlunoFCTColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property HoraFimSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property SumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property TipoSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names exactly as registered in the schema, for use with LoadByParam and
		''' GetColumnValue. The database spellings PK_ and FK_ differ in case from the property
		''' names. The instance field x is there because a Visual Basic structure must declare at
		''' least one non-shared member, and shared fields do not count.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_SumarioOrientadorAluno As String = "PK_SumarioOrientadorAluno"
			Public Shared DataSumario As String = "DataSumario"
			Public Shared Fk_MatriculaAlunoFCT As String = "FK_MatriculaAlunoFCT"
			Public Shared Fk_TipoSumario As String = "FK_TipoSumario"
			Public Shared HoraFimSumario As String = "HoraFimSumario"
			Public Shared HoraInicioSumario As String = "HoraInicioSumario"
			Public Shared Sumario As String = "Sumario"
			Public Shared TipoSumario As String = "TipoSumario"
		End Structure
#End Region
	End Class
End Namespace
