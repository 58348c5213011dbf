Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaRegistoAvaliacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaRegistoAvaliacao
		Inherits ActiveRecord(Of MatriculaRegistoAvaliacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record for insertion. The schema is built first because the default step
		''' and MarkNew both act on its columns. MarkNew then flags the record so a later save
		''' inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. True applies
		''' ForceDefaults in its place. False leaves the record with neither kind of default before
		''' MarkNew runs.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wrapper shared by the blank constructor and the loading constructors, so they all run
		''' the same default step once the schema exists.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value. Defaults are applied before the load, so
		''' any column the load fills replaces its default. MarkNew is not called here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Same flow as the key constructor but matches on any column. Pass a Columns string such
		''' as Columns.Fk_Matricula so the name equals the one registered in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. It only delegates to GetTableSchema, whose guard
		''' turns every call after the first into a no-op.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand. This lets static callers such as CreateQuery and the typed
		''' column properties work even if no instance has been constructed.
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
		''' Builds the table description once per type and stores it in the shared BaseSchema. The
		''' IsSchemaInitialized guard stops later constructions from rebuilding and re-registering
		''' it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name and the provider name each appear twice in this method: here and
				' at registration below. Both uses must be changed together.
				Dim schema As New TableSchema.Table("M_MatriculaRegistoAvaliacao", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Add calls below fixes each column's position. The typed column
				' properties read Schema.Columns by index 0 to 9, so inserting or reordering an
				' Add changes which column each of them returns.
				Dim colvarPk_MatriculaRegistoAvaliacao As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaRegistoAvaliacao.ColumnName = "PK_MatriculaRegistoAvaliacao"
				colvarPk_MatriculaRegistoAvaliacao.DataType = DbType.Int32
				colvarPk_MatriculaRegistoAvaliacao.MaxLength = 0
				' The database assigns this key on insert. It is the only column in this table
				' marked non-nullable.
				colvarPk_MatriculaRegistoAvaliacao.AutoIncrement = True
				colvarPk_MatriculaRegistoAvaliacao.IsNullable = False
				colvarPk_MatriculaRegistoAvaliacao.IsPrimaryKey = True
				colvarPk_MatriculaRegistoAvaliacao.IsForeignKey = False
				colvarPk_MatriculaRegistoAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatriculaRegistoAvaliacao)

				Dim colvarComentarios As New TableSchema.TableColumn(schema)
				colvarComentarios.ColumnName = "Comentarios"
				colvarComentarios.DataType = DbType.String
				colvarComentarios.MaxLength = 0
				colvarComentarios.AutoIncrement = False
				colvarComentarios.IsNullable = True
				colvarComentarios.IsPrimaryKey = False
				colvarComentarios.IsForeignKey = False
				colvarComentarios.IsReadOnly = False
				schema.Columns.Add(colvarComentarios)

				Dim colvarDataAvaliacao As New TableSchema.TableColumn(schema)
				colvarDataAvaliacao.ColumnName = "DataAvaliacao"
				colvarDataAvaliacao.DataType = DbType.DateTime
				colvarDataAvaliacao.MaxLength = 0
				colvarDataAvaliacao.AutoIncrement = False
				colvarDataAvaliacao.IsNullable = True
				colvarDataAvaliacao.IsPrimaryKey = False
				colvarDataAvaliacao.IsForeignKey = False
				colvarDataAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarDataAvaliacao)

				Dim colvarFk_Matricula As New TableSchema.TableColumn(schema)
				colvarFk_Matricula.ColumnName = "FK_Matricula"
				colvarFk_Matricula.DataType = DbType.Int32
				colvarFk_Matricula.MaxLength = 0
				colvarFk_Matricula.AutoIncrement = False
				colvarFk_Matricula.IsNullable = True
				colvarFk_Matricula.IsPrimaryKey = False
				colvarFk_Matricula.IsForeignKey = False
				colvarFk_Matricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_Matricula)

				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = False
				colvarFk_Professor.IsReadOnly = False
				schema.Columns.Add(colvarFk_Professor)

				Dim colvarTipoAvaliacao As New TableSchema.TableColumn(schema)
				colvarTipoAvaliacao.ColumnName = "TipoAvaliacao"
				colvarTipoAvaliacao.DataType = DbType.String
				colvarTipoAvaliacao.MaxLength = 0
				colvarTipoAvaliacao.AutoIncrement = False
				colvarTipoAvaliacao.IsNullable = True
				colvarTipoAvaliacao.IsPrimaryKey = False
				colvarTipoAvaliacao.IsForeignKey = False
				colvarTipoAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarTipoAvaliacao)

				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = False
				colvarFk_Disciplina.IsReadOnly = False
				schema.Columns.Add(colvarFk_Disciplina)

				Dim colvarNota As New TableSchema.TableColumn(schema)
				colvarNota.ColumnName = "Nota"
				colvarNota.DataType = DbType.String
				colvarNota.MaxLength = 0
				colvarNota.AutoIncrement = False
				colvarNota.IsNullable = True
				colvarNota.IsPrimaryKey = False
				colvarNota.IsForeignKey = False
				colvarNota.IsReadOnly = False
				schema.Columns.Add(colvarNota)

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

				' Once BaseSchema is assigned, the Schema property stops calling SetSQLProps.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_MatriculaRegistoAvaliacao", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, so a query can be started before any record has been constructed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer, without the NULL fallback the other integer columns
		''' use.
		''' </summary>
		<XmlAttribute("Pk_MatriculaRegistoAvaliacao")> _
		Public Property Pk_MatriculaRegistoAvaliacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaRegistoAvaliacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaRegistoAvaliacao, value)
			End Set
		End Property

		''' <summary>
		''' String columns pass the stored value straight through. They have no HasValue companion
		''' and no placeholder value.
		''' </summary>
		<XmlAttribute("Comentarios")> _
		Public Property Comentarios() As String
			Get
				Return GetColumnValue(Of String)(Columns.Comentarios)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Comentarios, value)
			End Set
		End Property

		<XmlAttribute("DataAvaliacao")> _
		Public Property DataAvaliacao() As DateTime
			Get
				' A NULL date is returned as 1 January 1900, so this getter alone cannot tell NULL
				' from a stored date of that day. DataAvaliacaoHasValue is XmlIgnore, so
				' serialized XML shows the 1900 date for NULL.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAvaliacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' A DateTime argument can never be Nothing here, so this setter always stores a
				' date. Clearing the column to NULL is only possible by setting
				' DataAvaliacaoHasValue to False.
				SetColumnValue(Columns.DataAvaliacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataAvaliacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAvaliacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL. True replaces a NULL with the 1 January 1900 placeholder.
				' True never overwrites a date that is already present.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAvaliacao)
				If Not value Then
					SetColumnValue(Columns.DataAvaliacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataAvaliacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				' A NULL FK_Matricula reads as 0 and Fk_MatriculaHasValue returns False. A stored
				' 0 also reads as 0, but HasValue returns True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a row holding 57 keeps 57, and setting True on a NULL row stores
				' 0. Setting False always stores NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				' Same rule as Fk_Matricula: NULL comes back as 0, and only Fk_ProfessorHasValue
				' tells the two apart.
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Not value Then
					SetColumnValue(Columns.Fk_Professor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Professor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TipoAvaliacao")> _
		Public Property TipoAvaliacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoAvaliacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoAvaliacao, value)
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' A NULL FK_Disciplina reads as 0. The XML attribute therefore carries 0 when the
				' value is missing.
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
				' Same switch as the other HasValue setters: False clears to NULL, and True turns
				' NULL into 0 while keeping any existing number.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Nota")> _
		Public Property Nota() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota, value)
			End Set
		End Property

		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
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
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_MatriculaRegistoAvaliacaoColumn() As TableSchema.TableColumn
			Get
				' Index 0 is the first Add in GetTableSchema, the primary key. Each typed column
				' property here depends on that insertion order.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ComentariosColumn() As TableSchema.TableColumn
			Get
				' Comentarios is index 1 in this table but the last column in
				' MatriculaRegistoAvaliacaoModulo. Indexes cannot be copied between these classes.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property TipoAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				' HoraTermo is the tenth and last Add. A column appended to the schema would take
				' index 10 and leave these indexes unchanged.
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that every property getter and setter looks up. Each
		''' string must equal the ColumnName set in GetTableSchema, including the upper-case PK_ and
		''' FK_ prefixes that the member names do not share.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance field. This field meets
			''' that rule; every real member is Shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These are Shared fields rather than constants, so assigning one at run time would
			''' redirect every property that reads it.
			''' </summary>
			Public Shared Pk_MatriculaRegistoAvaliacao As String = "PK_MatriculaRegistoAvaliacao"
			Public Shared Comentarios As String = "Comentarios"
			Public Shared DataAvaliacao As String = "DataAvaliacao"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared TipoAvaliacao As String = "TipoAvaliacao"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Nota As String = "Nota"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
		End Structure
#End Region
	End Class
End Namespace
