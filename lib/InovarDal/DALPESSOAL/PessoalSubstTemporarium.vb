Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the PessoalSubstTemporaria table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PessoalSubstTemporarium
		Inherits ActiveRecord(Of PessoalSubstTemporarium)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The order matters. SetDefaults needs the columns that SetSQLProps builds, and MarkNew
		''' comes last so the instance is flagged as a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, no defaults of either kind are applied. With True, ForceDefaults replaces
		''' the SetDefaults path used by the other constructors.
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
		''' keyID is matched against PK_PessoalSubstTemporarium, which in this table is the last
		''' column rather than the first. No MarkNew follows the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' The Columns structure's strings match the declared ColumnName values, so they are the
		''' names to pass as columnName.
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
		''' A lazy accessor over the shared BaseSchema. It triggers GetTableSchema only while
		''' BaseSchema is still Nothing.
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
		''' Five columns at indices 0 to 4. The key column is added last, so Fk_PessoalColumn is
		''' index 0 and Pk_PessoalSubstTemporariumColumn is index 4.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name ends in "Temporaria" while the class name ends in "Temporarium".
				' The schema and its AddSchema registration both use the table name.
				Dim schema As New TableSchema.Table("PessoalSubstTemporaria", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				colvarFk_Pessoal.IsForeignKey = False
				colvarFk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal)

				Dim colvarDataInicio As New TableSchema.TableColumn(schema)
				colvarDataInicio.ColumnName = "DataInicio"
				' DataInicio and DataFim are nullable DateTime columns. Nothing in the schema
				' requires DataFim to fall after DataInicio.
				colvarDataInicio.DataType = DbType.DateTime
				colvarDataInicio.MaxLength = 0
				colvarDataInicio.AutoIncrement = False
				colvarDataInicio.IsNullable = True
				colvarDataInicio.IsPrimaryKey = False
				colvarDataInicio.IsForeignKey = False
				colvarDataInicio.IsReadOnly = False
				schema.Columns.Add(colvarDataInicio)

				Dim colvarDataFim As New TableSchema.TableColumn(schema)
				colvarDataFim.ColumnName = "DataFim"
				colvarDataFim.DataType = DbType.DateTime
				colvarDataFim.MaxLength = 0
				colvarDataFim.AutoIncrement = False
				colvarDataFim.IsNullable = True
				colvarDataFim.IsPrimaryKey = False
				colvarDataFim.IsForeignKey = False
				colvarDataFim.IsReadOnly = False
				schema.Columns.Add(colvarDataFim)

				Dim colvarNIFDocenteSubstituido As New TableSchema.TableColumn(schema)
				colvarNIFDocenteSubstituido.ColumnName = "NIFDocenteSubstituido"
				' Stored as Int32, so nothing above 2,147,483,647 fits, and leading zeros of any
				' entered value are not preserved.
				colvarNIFDocenteSubstituido.DataType = DbType.Int32
				colvarNIFDocenteSubstituido.MaxLength = 0
				colvarNIFDocenteSubstituido.AutoIncrement = False
				colvarNIFDocenteSubstituido.IsNullable = True
				colvarNIFDocenteSubstituido.IsPrimaryKey = False
				colvarNIFDocenteSubstituido.IsForeignKey = False
				colvarNIFDocenteSubstituido.IsReadOnly = False
				schema.Columns.Add(colvarNIFDocenteSubstituido)

				Dim colvarPk_PessoalSubstTemporarium As New TableSchema.TableColumn(schema)
				colvarPk_PessoalSubstTemporarium.ColumnName = "PK_PessoalSubstTemporarium"
				colvarPk_PessoalSubstTemporarium.DataType = DbType.Int32
				colvarPk_PessoalSubstTemporarium.MaxLength = 0
				' An auto-incrementing, non-nullable key whose value the database supplies on
				' insert.
				colvarPk_PessoalSubstTemporarium.AutoIncrement = True
				colvarPk_PessoalSubstTemporarium.IsNullable = False
				colvarPk_PessoalSubstTemporarium.IsPrimaryKey = True
				colvarPk_PessoalSubstTemporarium.IsForeignKey = False
				colvarPk_PessoalSubstTemporarium.IsReadOnly = False
				schema.Columns.Add(colvarPk_PessoalSubstTemporarium)

				BaseSchema = schema
				' The registration key is the table name, the same string given to the
				' TableSchema.Table constructor above.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("PessoalSubstTemporaria", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a Query over the shared schema, going through Schema so that lazy initialization
		''' happens first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A null FK_Pessoal reads as 0; Fk_PessoalHasValue separates that case from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Pessoal, value)
			End Set
		End Property

		''' <summary>
		''' False stores null. True writes 0 only when the column is currently null, so an existing
		''' value such as 17 survives.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null date reads as 1 January 1900, not DateTime.MinValue, so a null compares earlier
		''' than any later real date. DataInicioHasValue tells a null apart from a stored
		''' 1900-01-01.
		''' </summary>
		<XmlAttribute("DataInicio")> _
		Public Property DataInicio() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataInicio, value)
			End Set
		End Property

		''' <summary>
		''' Switching on from null stores the same 1900-01-01 the getter already showed. DataInicio
		''' reads unchanged while the column becomes non-null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataInicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio)
				If Not value Then
					SetColumnValue(Columns.DataInicio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataInicio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same 1900-01-01 substitute. With DataInicio set to any later date, a null DataFim makes
		''' DataFim &lt; DataInicio evaluate True unless DataFimHasValue is checked first.
		''' </summary>
		<XmlAttribute("DataFim")> _
		Public Property DataFim() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFim)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataFim, value)
			End Set
		End Property

		''' <summary>
		''' Clearing stores null, and re-enabling from null writes 1900-01-01, the same date the
		''' getter reports for null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataFimHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFim) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFim)
				If Not value Then
					SetColumnValue(Columns.DataFim, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataFim, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A null reads as 0; NIFDocenteSubstituidoHasValue distinguishes a stored 0 from a missing
		''' value.
		''' </summary>
		<XmlAttribute("NIFDocenteSubstituido")> _
		Public Property NIFDocenteSubstituido() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NIFDocenteSubstituido)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NIFDocenteSubstituido, value)
			End Set
		End Property

		''' <summary>
		''' True on a null column stores 0; False always stores null, whatever the previous value.
		''' </summary>
		<XmlIgnore()> _
		Public Property NIFDocenteSubstituidoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NIFDocenteSubstituido) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NIFDocenteSubstituido)
				If Not value Then
					SetColumnValue(Columns.NIFDocenteSubstituido, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NIFDocenteSubstituido, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The key is read as a plain Integer with no null handling, matching its non-nullable
		''' column.
		''' </summary>
		<XmlAttribute("Pk_PessoalSubstTemporarium")> _
		Public Property Pk_PessoalSubstTemporarium() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PessoalSubstTemporarium)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PessoalSubstTemporarium, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 here is FK_Pessoal, not the key, because of the Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataFimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NIFDocenteSubstituidoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' The key is at index 4, the last position, following the Add order above.
		''' </summary>
		Public Shared ReadOnly Property Pk_PessoalSubstTemporariumColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The unused instance field x exists because a VB Structure must have at least one
		''' instance member. The Shared strings must equal the ColumnName values declared in
		''' GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared DataInicio As String = "DataInicio"
			Public Shared DataFim As String = "DataFim"
			Public Shared NIFDocenteSubstituido As String = "NIFDocenteSubstituido"
			Public Shared Pk_PessoalSubstTemporarium As String = "PK_PessoalSubstTemporarium"
		End Structure
#End Region
	End Class
End Namespace
