Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_DisciplinasSecundarioOfertaEscolas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DisciplinasSecundarioOfertaEscola
		Inherits ActiveRecord(Of DisciplinasSecundarioOfertaEscola)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Prepares a new row for insertion. SetSQLProps comes first because SetDefaults works from
		''' the column definitions. MarkNew comes last so saving issues an insert rather than an
		''' update.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' InitSetDefaults is skipped entirely here. With True, the defaults come from
		''' ForceDefaults, which uses the database-side settings. With False, nothing is assigned,
		''' so all twelve columns start unset.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The single path to SetDefaults, shared by the constructors that start from application
		''' defaults rather than database defaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches the row whose PK_DisciplinaSecundarioOferta equals keyID. Defaults are applied
		''' first and then replaced by whatever LoadByKey reads from the table.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should come from the Columns structure, for example Columns.AnoLectivo, so it
		''' names a column registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema getter reach GetTableSchema through this one shared
		''' method.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the table definition on demand, so shared members such as CreateQuery and the
		''' typed column properties can be used without creating a record.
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
			' The definition is built only while the schema is not yet initialized. After that,
			' the twelve columns are reused rather than rebuilt.
			If Not IsSchemaInitialized Then
				' The provider named here must exist in configuration. The same name is used again
				' when the schema is registered at the end.
				Dim schema As New TableSchema.Table("D_DisciplinasSecundarioOfertaEscolas", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is an auto-increment, non-nullable Int32, so a new record gets its value
				' from the database on insert.
				Dim colvarPk_DisciplinaSecundarioOferta As New TableSchema.TableColumn(schema)
				colvarPk_DisciplinaSecundarioOferta.ColumnName = "PK_DisciplinaSecundarioOferta"
				colvarPk_DisciplinaSecundarioOferta.DataType = DbType.Int32
				colvarPk_DisciplinaSecundarioOferta.MaxLength = 0
				colvarPk_DisciplinaSecundarioOferta.AutoIncrement = True
				colvarPk_DisciplinaSecundarioOferta.IsNullable = False
				colvarPk_DisciplinaSecundarioOferta.IsPrimaryKey = True
				colvarPk_DisciplinaSecundarioOferta.IsForeignKey = False
				colvarPk_DisciplinaSecundarioOferta.IsReadOnly = False
				schema.Columns.Add(colvarPk_DisciplinaSecundarioOferta)

				' Every column after the key is nullable. That is why each one has a companion
				' HasValue property alongside its typed getter.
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

				' The three Bloq columns and, further down, the three Uso columns are nullable
				' Boolean. Each can therefore hold True, False or NULL, and the getters fold NULL
				' into False.
				Dim colvarBloq10Ano As New TableSchema.TableColumn(schema)
				colvarBloq10Ano.ColumnName = "Bloq10Ano"
				colvarBloq10Ano.DataType = DbType.Boolean
				colvarBloq10Ano.MaxLength = 0
				colvarBloq10Ano.AutoIncrement = False
				colvarBloq10Ano.IsNullable = True
				colvarBloq10Ano.IsPrimaryKey = False
				colvarBloq10Ano.IsForeignKey = False
				colvarBloq10Ano.IsReadOnly = False
				schema.Columns.Add(colvarBloq10Ano)

				Dim colvarBloq11Ano As New TableSchema.TableColumn(schema)
				colvarBloq11Ano.ColumnName = "Bloq11Ano"
				colvarBloq11Ano.DataType = DbType.Boolean
				colvarBloq11Ano.MaxLength = 0
				colvarBloq11Ano.AutoIncrement = False
				colvarBloq11Ano.IsNullable = True
				colvarBloq11Ano.IsPrimaryKey = False
				colvarBloq11Ano.IsForeignKey = False
				colvarBloq11Ano.IsReadOnly = False
				schema.Columns.Add(colvarBloq11Ano)

				Dim colvarBloq12Ano As New TableSchema.TableColumn(schema)
				colvarBloq12Ano.ColumnName = "Bloq12Ano"
				colvarBloq12Ano.DataType = DbType.Boolean
				colvarBloq12Ano.MaxLength = 0
				colvarBloq12Ano.AutoIncrement = False
				colvarBloq12Ano.IsNullable = True
				colvarBloq12Ano.IsPrimaryKey = False
				colvarBloq12Ano.IsForeignKey = False
				colvarBloq12Ano.IsReadOnly = False
				schema.Columns.Add(colvarBloq12Ano)

				' The four FK columns are Int32 with IsForeignKey False, so no relation to other
				' tables is declared in this schema.
				Dim colvarFk_Curso As New TableSchema.TableColumn(schema)
				colvarFk_Curso.ColumnName = "FK_Curso"
				colvarFk_Curso.DataType = DbType.Int32
				colvarFk_Curso.MaxLength = 0
				colvarFk_Curso.AutoIncrement = False
				colvarFk_Curso.IsNullable = True
				colvarFk_Curso.IsPrimaryKey = False
				colvarFk_Curso.IsForeignKey = False
				colvarFk_Curso.IsReadOnly = False
				schema.Columns.Add(colvarFk_Curso)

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

				Dim colvarFk_GrupoOpcaoDisciplinar As New TableSchema.TableColumn(schema)
				colvarFk_GrupoOpcaoDisciplinar.ColumnName = "FK_GrupoOpcaoDisciplinar"
				colvarFk_GrupoOpcaoDisciplinar.DataType = DbType.Int32
				colvarFk_GrupoOpcaoDisciplinar.MaxLength = 0
				colvarFk_GrupoOpcaoDisciplinar.AutoIncrement = False
				colvarFk_GrupoOpcaoDisciplinar.IsNullable = True
				colvarFk_GrupoOpcaoDisciplinar.IsPrimaryKey = False
				colvarFk_GrupoOpcaoDisciplinar.IsForeignKey = False
				colvarFk_GrupoOpcaoDisciplinar.IsReadOnly = False
				schema.Columns.Add(colvarFk_GrupoOpcaoDisciplinar)

				Dim colvarFk_TipoDisciplina As New TableSchema.TableColumn(schema)
				colvarFk_TipoDisciplina.ColumnName = "FK_TipoDisciplina"
				colvarFk_TipoDisciplina.DataType = DbType.Int32
				colvarFk_TipoDisciplina.MaxLength = 0
				colvarFk_TipoDisciplina.AutoIncrement = False
				colvarFk_TipoDisciplina.IsNullable = True
				colvarFk_TipoDisciplina.IsPrimaryKey = False
				colvarFk_TipoDisciplina.IsForeignKey = False
				colvarFk_TipoDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoDisciplina)

				' Adding the Uso columns last puts them at indexes 9 to 11, which the typed column
				' properties depend on.
				Dim colvarUso10Ano As New TableSchema.TableColumn(schema)
				colvarUso10Ano.ColumnName = "Uso10Ano"
				colvarUso10Ano.DataType = DbType.Boolean
				colvarUso10Ano.MaxLength = 0
				colvarUso10Ano.AutoIncrement = False
				colvarUso10Ano.IsNullable = True
				colvarUso10Ano.IsPrimaryKey = False
				colvarUso10Ano.IsForeignKey = False
				colvarUso10Ano.IsReadOnly = False
				schema.Columns.Add(colvarUso10Ano)

				Dim colvarUso11Ano As New TableSchema.TableColumn(schema)
				colvarUso11Ano.ColumnName = "Uso11Ano"
				colvarUso11Ano.DataType = DbType.Boolean
				colvarUso11Ano.MaxLength = 0
				colvarUso11Ano.AutoIncrement = False
				colvarUso11Ano.IsNullable = True
				colvarUso11Ano.IsPrimaryKey = False
				colvarUso11Ano.IsForeignKey = False
				colvarUso11Ano.IsReadOnly = False
				schema.Columns.Add(colvarUso11Ano)

				Dim colvarUso12Ano As New TableSchema.TableColumn(schema)
				colvarUso12Ano.ColumnName = "Uso12Ano"
				colvarUso12Ano.DataType = DbType.Boolean
				colvarUso12Ano.MaxLength = 0
				colvarUso12Ano.AutoIncrement = False
				colvarUso12Ano.IsNullable = True
				colvarUso12Ano.IsPrimaryKey = False
				colvarUso12Ano.IsForeignKey = False
				colvarUso12Ano.IsReadOnly = False
				schema.Columns.Add(colvarUso12Ano)

				' Once stored in BaseSchema, the guard above skips rebuilding. Registering with
				' the provider under the table name makes the definition available to lookups by
				' that name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_DisciplinasSecundarioOfertaEscolas", schema)
			End If
		End Sub

		''' <summary>
		''' The query is built from Schema, so it carries this table's name and column list, and it
		''' triggers schema setup if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DisciplinaSecundarioOferta")> _
		Public Property Pk_DisciplinaSecundarioOferta() As Integer
			Get
				' The key is non-nullable, so it is read as Integer without a null check.
				Return GetColumnValue(Of Integer)(Columns.Pk_DisciplinaSecundarioOferta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DisciplinaSecundarioOferta, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A NULL year comes back as 0. AnoLectivoHasValue distinguishes a stored 0 from no
				' value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' The value is stored as given; no range check is applied to the year.
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				' False stores NULL. True only turns a NULL into 0 and leaves an existing year
				' untouched. Example: with 2020 stored, True keeps 2020; False clears it, and
				' AnoLectivo then reads 0.
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Bloq10Ano")> _
		Public Property Bloq10Ano() As Boolean
			Get
				' NULL reads as False, so a False result may mean either a stored False or no
				' value. Bloq10AnoHasValue tells the two apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Bloq10Ano)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Bloq10Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Bloq10AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Bloq10Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Bloq10Ano)
				' Setting True on a NULL column stores False, not True. Example: Bloq10Ano is
				' NULL; setting this flag to True gives Bloq10Ano = False with HasValue True.
				' Setting it to False returns the column to NULL.
				If Not value Then
					SetColumnValue(Columns.Bloq10Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Bloq10Ano, False)
				End If
			End Set
		End Property

		<XmlAttribute("Bloq11Ano")> _
		Public Property Bloq11Ano() As Boolean
			Get
				' Same three-state handling as Bloq10Ano: a stored True is returned as is, while
				' both False and NULL give False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Bloq11Ano)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Bloq11Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Bloq11AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Bloq11Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Bloq11Ano)
				If Not value Then
					SetColumnValue(Columns.Bloq11Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Bloq11Ano, False)
				End If
			End Set
		End Property

		<XmlAttribute("Bloq12Ano")> _
		Public Property Bloq12Ano() As Boolean
			Get
				' Same NULL-to-False rule as the other Bloq columns; Bloq12AnoHasValue reports
				' whether anything is stored.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Bloq12Ano)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Bloq12Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Bloq12AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Bloq12Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Bloq12Ano)
				' False clears the column. True writes False only when the column is NULL.
				If Not value Then
					SetColumnValue(Columns.Bloq12Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Bloq12Ano, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Curso")> _
		Public Property Fk_Curso() As Integer
			Get
				' Fk_Curso and the other FK getters below report NULL as 0. Callers that treat 0
				' as "no course" cannot tell it from a stored 0 unless they check
				' Fk_CursoHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Curso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_CursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
				' Clearing the flag writes NULL. Raising it on an empty column stores 0, which
				' Fk_Curso then reads back as 0 with HasValue True.
				If Not value Then
					SetColumnValue(Columns.Fk_Curso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Curso, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' Same NULL-to-0 mapping as Fk_Curso.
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_GrupoOpcaoDisciplinar")> _
		Public Property Fk_GrupoOpcaoDisciplinar() As Integer
			Get
				' Same NULL-to-0 mapping; use Fk_GrupoOpcaoDisciplinarHasValue to detect an unset
				' group.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplinar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_GrupoOpcaoDisciplinarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplinar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplinar)
				' A value already present is never overwritten by setting True; only a NULL
				' becomes 0.
				If Not value Then
					SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoDisciplina")> _
		Public Property Fk_TipoDisciplina() As Integer
			Get
				' Same NULL-to-0 mapping; Fk_TipoDisciplinaHasValue separates an unset type from a
				' stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDisciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoDisciplina, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoDisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDisciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDisciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoDisciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoDisciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Uso10Ano")> _
		Public Property Uso10Ano() As Boolean
			Get
				' Same three-state Boolean as the Bloq columns: NULL and False both read as False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso10Ano)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Uso10Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Uso10AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso10Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso10Ano)
				' False clears Uso10Ano. True stores False only if the column was NULL, so a
				' stored True stays True.
				If Not value Then
					SetColumnValue(Columns.Uso10Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Uso10Ano, False)
				End If
			End Set
		End Property

		<XmlAttribute("Uso11Ano")> _
		Public Property Uso11Ano() As Boolean
			Get
				' Same NULL-to-False reading as Uso10Ano.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso11Ano)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Uso11Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Uso11AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso11Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso11Ano)
				If Not value Then
					SetColumnValue(Columns.Uso11Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Uso11Ano, False)
				End If
			End Set
		End Property

		<XmlAttribute("Uso12Ano")> _
		Public Property Uso12Ano() As Boolean
			Get
				' Same NULL-to-False reading as Uso10Ano.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso12Ano)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Uso12Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Uso12AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso12Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso12Ano)
				' Same rule as the other HasValue setters: clear on False, fill with False only
				' when NULL.
				If Not value Then
					SetColumnValue(Columns.Uso12Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Uso12Ano, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes follow the Add order in GetTableSchema: 0 key, 1 AnoLectivo, 2 to 4 Bloq10Ano to
		''' Bloq12Ano, 5 Fk_Curso, 6 Fk_Disciplina, 7 Fk_GrupoOpcaoDisciplinar, 8 Fk_TipoDisciplina,
		''' 9 to 11 Uso10Ano to Uso12Ano.
		''' </summary>
		Public Shared ReadOnly Property Pk_DisciplinaSecundarioOfertaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Bloq10AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Bloq11AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Bloq12AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_GrupoOpcaoDisciplinarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Uso10AnoColumn() As TableSchema.TableColumn
			Get
				' Index 9 is the first Uso column; inserting a new column earlier in
				' GetTableSchema would shift this and every later index.
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Uso11AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Uso12AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x satisfies VB's rule that a Structure declare at least one instance member. The shared
		''' strings are the column names used for every GetColumnValue and SetColumnValue call, so
		''' each must match the ColumnName set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_DisciplinaSecundarioOferta As String = "PK_DisciplinaSecundarioOferta"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Bloq10Ano As String = "Bloq10Ano"
			Public Shared Bloq11Ano As String = "Bloq11Ano"
			Public Shared Bloq12Ano As String = "Bloq12Ano"
			Public Shared Fk_Curso As String = "FK_Curso"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_GrupoOpcaoDisciplinar As String = "FK_GrupoOpcaoDisciplinar"
			Public Shared Fk_TipoDisciplina As String = "FK_TipoDisciplina"
			Public Shared Uso10Ano As String = "Uso10Ano"
			Public Shared Uso11Ano As String = "Uso11Ano"
			Public Shared Uso12Ano As String = "Uso12Ano"
		End Structure
#End Region
	End Class
End Namespace
