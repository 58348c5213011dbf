Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the A_SumarioFaltaApoioIndividual table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SumarioFaltaApoioIndividual
		Inherits ActiveRecord(Of SumarioFaltaApoioIndividual)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record: schema first, then column defaults, then MarkNew, so a
		''' subsequent save inserts a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False leaves every column without defaults. True uses ForceDefaults in place of
		''' SetDefaults. Both paths mark the record new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared defaults step for the parameterless and loading constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose key equals keyID. MarkNew is not called, so the loaded state from
		''' LoadByKey is kept.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads using one column name and value, e.g. Columns.Fk_Aluno and an id.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called at the start of every constructor so column metadata exists before defaults or
		''' loads are applied.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily creates the schema when it is first read. Static members such as CreateQuery and
		''' the typed column properties rely on this.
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
			' Builds once per type and reuses the result afterwards.
			If Not IsSchemaInitialized Then
				' The table is bound to "SubSonicProvider", the same provider it is registered
				' with at the end of this method.
				Dim schema As New TableSchema.Table("A_SumarioFaltaApoioIndividual", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_SumarioFaltaApoioIndividual As New TableSchema.TableColumn(schema)
				colvarPk_SumarioFaltaApoioIndividual.ColumnName = "PK_SumarioFaltaApoioIndividual"
				colvarPk_SumarioFaltaApoioIndividual.DataType = DbType.Int32
				colvarPk_SumarioFaltaApoioIndividual.MaxLength = 0
				colvarPk_SumarioFaltaApoioIndividual.AutoIncrement = True
				colvarPk_SumarioFaltaApoioIndividual.IsNullable = False
				colvarPk_SumarioFaltaApoioIndividual.IsPrimaryKey = True
				colvarPk_SumarioFaltaApoioIndividual.IsForeignKey = False
				colvarPk_SumarioFaltaApoioIndividual.IsReadOnly = False
				' Append order defines positions 0 to 7: key, DataFalta, FK_Aluno, FK_Disciplina,
				' FK_MotivoJustificacaoFalta, FK_SumarioApoio, FK_TempoLectivo, FK_TipoFalta. The
				' typed column properties index into these.
				schema.Columns.Add(colvarPk_SumarioFaltaApoioIndividual)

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

				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				' Nullable, and not flagged as a foreign key in this schema, even though its name
				' suggests a link.
				colvarFk_Aluno.IsForeignKey = False
				colvarFk_Aluno.IsReadOnly = False
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = True
				colvarFk_Disciplina.IsReadOnly = False
				' FK_Disciplina is the only column here marked as a foreign key, and it targets
				' C_Disciplina.
				colvarFk_Disciplina.ForeignKeyTableName = "C_Disciplina"
				schema.Columns.Add(colvarFk_Disciplina)

				Dim colvarFk_MotivoJustificacaoFalta As New TableSchema.TableColumn(schema)
				colvarFk_MotivoJustificacaoFalta.ColumnName = "FK_MotivoJustificacaoFalta"
				colvarFk_MotivoJustificacaoFalta.DataType = DbType.Int32
				colvarFk_MotivoJustificacaoFalta.MaxLength = 0
				colvarFk_MotivoJustificacaoFalta.AutoIncrement = False
				colvarFk_MotivoJustificacaoFalta.IsNullable = True
				colvarFk_MotivoJustificacaoFalta.IsPrimaryKey = False
				colvarFk_MotivoJustificacaoFalta.IsForeignKey = False
				colvarFk_MotivoJustificacaoFalta.IsReadOnly = False
				schema.Columns.Add(colvarFk_MotivoJustificacaoFalta)

				Dim colvarFk_SumarioApoio As New TableSchema.TableColumn(schema)
				colvarFk_SumarioApoio.ColumnName = "FK_SumarioApoio"
				colvarFk_SumarioApoio.DataType = DbType.Int32
				colvarFk_SumarioApoio.MaxLength = 0
				colvarFk_SumarioApoio.AutoIncrement = False
				colvarFk_SumarioApoio.IsNullable = True
				colvarFk_SumarioApoio.IsPrimaryKey = False
				colvarFk_SumarioApoio.IsForeignKey = False
				colvarFk_SumarioApoio.IsReadOnly = False
				schema.Columns.Add(colvarFk_SumarioApoio)

				Dim colvarFk_TempoLectivo As New TableSchema.TableColumn(schema)
				colvarFk_TempoLectivo.ColumnName = "FK_TempoLectivo"
				colvarFk_TempoLectivo.DataType = DbType.Int32
				colvarFk_TempoLectivo.MaxLength = 0
				colvarFk_TempoLectivo.AutoIncrement = False
				colvarFk_TempoLectivo.IsNullable = True
				colvarFk_TempoLectivo.IsPrimaryKey = False
				colvarFk_TempoLectivo.IsForeignKey = False
				colvarFk_TempoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarFk_TempoLectivo)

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

				' Assigned before registration; after this the Schema getter returns it without
				' rebuilding.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("A_SumarioFaltaApoioIndividual", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' Uses the Schema property, so a query can be built before any record exists.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_SumarioFaltaApoioIndividual")> _
		Public Property Pk_SumarioFaltaApoioIndividual() As Integer
			Get
				' Plain Integer key; the column is auto-increment, so the database fills it when
				' the row is inserted.
				Return GetColumnValue(Of Integer)(Columns.Pk_SumarioFaltaApoioIndividual)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SumarioFaltaApoioIndividual, value)
			End Set
		End Property

		<XmlAttribute("DataFalta")> _
		Public Property DataFalta() As DateTime
			Get
				' A null date comes back as 1 January 1900, so that date doubles as "no date". Use
				' DataFaltaHasValue to tell a real 1900 date from null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Writing any date makes the column non-null.
				SetColumnValue(Columns.DataFalta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null. True on a null column stores 1 January 1900, matching the
				' getter fallback. True on a set date keeps it.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta)
				If Not value Then
					SetColumnValue(Columns.DataFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataFalta, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' A null student link reads as 0, e.g. a freshly defaulted record with no FK_Aluno
				' default returns 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Aluno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears to null. True fills a null with 0. True on an existing id such as
				' 42 keeps 42.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' A null discipline reads as 0. Check Fk_DisciplinaHasValue before using it to
				' look up C_Disciplina.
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
				' The same three outcomes as the other flag setters: clear, fill a null with 0, or
				' leave the existing value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_MotivoJustificacaoFalta")> _
		Public Property Fk_MotivoJustificacaoFalta() As Integer
			Get
				' A missing justification reason reads as 0, which the getter cannot tell apart
				' from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoJustificacaoFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MotivoJustificacaoFalta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MotivoJustificacaoFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoJustificacaoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False removes the reason; setting True only adds 0 when the column is
				' null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoJustificacaoFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_MotivoJustificacaoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MotivoJustificacaoFalta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_SumarioApoio")> _
		Public Property Fk_SumarioApoio() As Integer
			Get
				' A null support summary link reads as 0. Fk_SumarioApoioHasValue reports whether
				' one is really stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SumarioApoio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_SumarioApoio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_SumarioApoioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SumarioApoio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes 0 only when the column is null, and otherwise
				' changes nothing.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SumarioApoio)
				If Not value Then
					SetColumnValue(Columns.Fk_SumarioApoio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_SumarioApoio, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TempoLectivo")> _
		Public Property Fk_TempoLectivo() As Integer
			Get
				' A null lesson-time link reads as 0, so an unset value looks like a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TempoLectivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TempoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clearing stores null; setting True on a null column stores 0; an existing value
				' survives setting True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivo)
				If Not value Then
					SetColumnValue(Columns.Fk_TempoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TempoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoFalta")> _
		Public Property Fk_TipoFalta() As Integer
			Get
				' A null absence type reads as 0. Fk_TipoFaltaHasValue distinguishes that from a
				' stored 0.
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
				' Same rule as the other flags: False clears, and True fills a null with 0 without
				' overwriting a set value.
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
		''' <summary>
		''' Position 0, the key, as long as it stays the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_SumarioFaltaApoioIndividualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MotivoJustificacaoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SumarioApoioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TempoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoFaltaColumn() As TableSchema.TableColumn
			Get
				' Index 7, the last column appended, FK_TipoFalta. Adding or reordering columns
				' shifts these indices.
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name strings used by every property accessor. Each must equal the ColumnName in
		''' GetTableSchema, e.g. "FK_TipoFalta", whatever the member is called.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Satisfies the VB rule that a structure declares at least one instance member; it
			''' carries no data that is used.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_SumarioFaltaApoioIndividual As String = "PK_SumarioFaltaApoioIndividual"
			Public Shared DataFalta As String = "DataFalta"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_MotivoJustificacaoFalta As String = "FK_MotivoJustificacaoFalta"
			Public Shared Fk_SumarioApoio As String = "FK_SumarioApoio"
			Public Shared Fk_TempoLectivo As String = "FK_TempoLectivo"
			Public Shared Fk_TipoFalta As String = "FK_TipoFalta"
		End Structure
#End Region
	End Class
End Namespace
