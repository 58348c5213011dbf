Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_CalendarioEpocaRecuperacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CalendarioEpocaRecuperacao
		Inherits ActiveRecord(Of CalendarioEpocaRecuperacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new unsaved record: the schema is built first, then defaults are applied, then
		''' MarkNew makes Save insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' ForceDefaults runs only when requested, and SetDefaults never runs here; the record is
		''' new either way.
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
		''' Loads the calendar row with this PK_CalendarioEpocaRecuperacao. It is treated as
		''' existing, so Save updates it.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' For instance, New(Columns.Fk_Disciplina, 12) loads a row whose FK_Disciplina is 12. The
		''' column name must use the database spelling held in Columns.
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
		''' Builds the schema on first access, so the eight typed column accessors work without an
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
			' Builds eight columns while the schema is uninitialized; their Add order fixes the
			' indexes 0 to 7 that the typed column accessors use.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_CalendarioEpocaRecuperacao", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_CalendarioEpocaRecuperacao As New TableSchema.TableColumn(schema)
				colvarPk_CalendarioEpocaRecuperacao.ColumnName = "PK_CalendarioEpocaRecuperacao"
				colvarPk_CalendarioEpocaRecuperacao.DataType = DbType.Int32
				colvarPk_CalendarioEpocaRecuperacao.MaxLength = 0
				colvarPk_CalendarioEpocaRecuperacao.AutoIncrement = True
				colvarPk_CalendarioEpocaRecuperacao.IsNullable = False
				colvarPk_CalendarioEpocaRecuperacao.IsPrimaryKey = True
				colvarPk_CalendarioEpocaRecuperacao.IsForeignKey = False
				colvarPk_CalendarioEpocaRecuperacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_CalendarioEpocaRecuperacao)

				' Nullable exam date; the DataProva property maps NULL to 1 January 1900.
				Dim colvarDataProva As New TableSchema.TableColumn(schema)
				colvarDataProva.ColumnName = "DataProva"
				colvarDataProva.DataType = DbType.DateTime
				colvarDataProva.MaxLength = 0
				colvarDataProva.AutoIncrement = False
				colvarDataProva.IsNullable = True
				colvarDataProva.IsPrimaryKey = False
				colvarDataProva.IsForeignKey = False
				colvarDataProva.IsReadOnly = False
				schema.Columns.Add(colvarDataProva)

				' Nullable foreign key to C_Disciplina.
				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = True
				colvarFk_Disciplina.IsReadOnly = False
				colvarFk_Disciplina.ForeignKeyTableName = "C_Disciplina"
				schema.Columns.Add(colvarFk_Disciplina)

				' Declared without a foreign-key table, so the schema records no relation for
				' FK_EpocaRecuperacao, unlike FK_Disciplina and FK_Professor.
				Dim colvarFk_EpocaRecuperacao As New TableSchema.TableColumn(schema)
				colvarFk_EpocaRecuperacao.ColumnName = "FK_EpocaRecuperacao"
				colvarFk_EpocaRecuperacao.DataType = DbType.Int32
				colvarFk_EpocaRecuperacao.MaxLength = 0
				colvarFk_EpocaRecuperacao.AutoIncrement = False
				colvarFk_EpocaRecuperacao.IsNullable = True
				colvarFk_EpocaRecuperacao.IsPrimaryKey = False
				colvarFk_EpocaRecuperacao.IsForeignKey = False
				colvarFk_EpocaRecuperacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_EpocaRecuperacao)

				' Like FK_EpocaRecuperacao, this is a plain nullable integer with no foreign-key
				' table recorded.
				Dim colvarFk_Modulo As New TableSchema.TableColumn(schema)
				colvarFk_Modulo.ColumnName = "FK_Modulo"
				colvarFk_Modulo.DataType = DbType.Int32
				colvarFk_Modulo.MaxLength = 0
				colvarFk_Modulo.AutoIncrement = False
				colvarFk_Modulo.IsNullable = True
				colvarFk_Modulo.IsPrimaryKey = False
				colvarFk_Modulo.IsForeignKey = False
				colvarFk_Modulo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Modulo)

				' Nullable foreign key to P_Professor.
				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = True
				colvarFk_Professor.IsReadOnly = False
				colvarFk_Professor.ForeignKeyTableName = "P_Professor"
				schema.Columns.Add(colvarFk_Professor)

				' The exam time is stored as a string of up to 50 characters, separate from the
				' DateTime in DataProva; nothing here combines the two.
				Dim colvarHoraProva As New TableSchema.TableColumn(schema)
				colvarHoraProva.ColumnName = "HoraProva"
				colvarHoraProva.DataType = DbType.String
				colvarHoraProva.MaxLength = 50
				colvarHoraProva.AutoIncrement = False
				colvarHoraProva.IsNullable = True
				colvarHoraProva.IsPrimaryKey = False
				colvarHoraProva.IsForeignKey = False
				colvarHoraProva.IsReadOnly = False
				schema.Columns.Add(colvarHoraProva)

				' Free-text exam room of up to 255 characters.
				Dim colvarSalaProva As New TableSchema.TableColumn(schema)
				colvarSalaProva.ColumnName = "SalaProva"
				colvarSalaProva.DataType = DbType.String
				colvarSalaProva.MaxLength = 255
				colvarSalaProva.AutoIncrement = False
				colvarSalaProva.IsNullable = True
				colvarSalaProva.IsPrimaryKey = False
				colvarSalaProva.IsForeignKey = False
				colvarSalaProva.IsReadOnly = False
				schema.Columns.Add(colvarSalaProva)

				BaseSchema = schema
				' Registration under "D_CalendarioEpocaRecuperacao" makes the schema available
				' from the shared provider by table name.
				DataService.Providers("SubSonicProvider").AddSchema("D_CalendarioEpocaRecuperacao", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_CalendarioEpocaRecuperacao")> _
		Public Property Pk_CalendarioEpocaRecuperacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_CalendarioEpocaRecuperacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CalendarioEpocaRecuperacao, value)
			End Set
		End Property

		<XmlAttribute("DataProva")> _
		Public Property DataProva() As DateTime
			Get
				' A NULL date reads as 1 January 1900, so that date cannot be told apart from a
				' missing one except through DataProvaHasValue.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataProva)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataProva, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataProvaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataProva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True stores 1900-01-01 only when the date is NULL, so an
				' existing date such as 15 July is kept.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataProva)
				If Not value Then
					SetColumnValue(Columns.DataProva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataProva, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' NULL reads as 0, which is also what a row with no discipline returns.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Disciplina, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears FK_Disciplina to NULL; True turns a NULL into 0 and leaves any
				' stored key alone.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_EpocaRecuperacao")> _
		Public Property Fk_EpocaRecuperacao() As Integer
			Get
				' Uses the same NULL-to-0 mapping; Fk_EpocaRecuperacaoHasValue is the only way to
				' see whether a value is stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EpocaRecuperacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EpocaRecuperacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EpocaRecuperacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EpocaRecuperacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False always writes NULL; True writes 0 only if nothing is stored yet.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EpocaRecuperacao)
				If Not value Then
					SetColumnValue(Columns.Fk_EpocaRecuperacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EpocaRecuperacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Modulo")> _
		Public Property Fk_Modulo() As Integer
			Get
				' Returns 0 when FK_Modulo is NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Modulo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' A stored module such as 4 survives setting True; only a NULL becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo)
				If Not value Then
					SetColumnValue(Columns.Fk_Modulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Modulo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				' Returns 0 when no professor is linked; Fk_ProfessorHasValue distinguishes that
				' from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Professor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False unlinks the professor by writing NULL, and setting True fills 0
				' only into a NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Not value Then
					SetColumnValue(Columns.Fk_Professor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Professor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("HoraProva")> _
		Public Property HoraProva() As String
			Get
				' Passed through without a HasValue companion, unlike the nullable integer and
				' date columns.
				Return GetColumnValue(Of String)(Columns.HoraProva)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraProva, value)
			End Set
		End Property

		<XmlAttribute("SalaProva")> _
		Public Property SalaProva() As String
			Get
				' Same pass-through as HoraProva, limited by the schema to 255 characters.
				Return GetColumnValue(Of String)(Columns.SalaProva)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SalaProva, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is correct only while the key is the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_CalendarioEpocaRecuperacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataProvaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EpocaRecuperacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 depends on FK_Modulo being the fifth Add; moving a column shifts this and every
		''' later index.
		''' </summary>
		Public Shared ReadOnly Property Fk_ModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property HoraProvaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 is the last of the eight columns added.
		''' </summary>
		Public Shared ReadOnly Property SalaProvaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that every property and the column-name constructor use.
		''' The field x exists because a Visual Basic structure must declare an instance variable.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_CalendarioEpocaRecuperacao As String = "PK_CalendarioEpocaRecuperacao"
			Public Shared DataProva As String = "DataProva"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_EpocaRecuperacao As String = "FK_EpocaRecuperacao"
			Public Shared Fk_Modulo As String = "FK_Modulo"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared HoraProva As String = "HoraProva"
			Public Shared SalaProva As String = "SalaProva"
		End Structure
#End Region
	End Class
End Namespace
