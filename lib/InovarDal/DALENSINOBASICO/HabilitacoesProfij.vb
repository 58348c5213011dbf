Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_HabilitacoesProfij table.
	''' </summary>
	<Serializable()> _
	Public Partial Class HabilitacoesProfij
		Inherits ActiveRecord(Of HabilitacoesProfij)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record for insertion. SetSQLProps runs first so the D_HabilitacoesProfij
		''' schema exists before SetDefaults and MarkNew, and MarkNew makes a later save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, SetDefaults is skipped entirely, so columns start
		''' without the defaults the parameterless constructor applies. When it is True,
		''' ForceDefaults is called instead.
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
		''' Fetches the row whose PK_HabilitacoesProfij equals keyID. Unlike the blank constructors,
		''' it does not call MarkNew and leaves the record state to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fetches by an arbitrary column. Pass a name from the Columns structure, such as
		''' Columns.Fk_Aluno, so the string matches the ColumnName registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point used by every constructor and by Schema; it only delegates to the
		''' guarded build in GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Built on demand the first time a shared member needs it, so CreateQuery and the typed
		''' column accessors can be used without constructing a record.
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
		''' Defines sixteen columns in a fixed order, and each typed accessor below relies on that
		''' order as its index. For example, Media is added sixth and read as Schema.Columns(5).
		''' Adding or moving a column here means updating those indexes.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The registration at the end of this method passes the same provider name to
				' DataService.Providers.
				Dim schema As New TableSchema.Table("D_HabilitacoesProfij", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_HabilitacoesProfij As New TableSchema.TableColumn(schema)
				colvarPk_HabilitacoesProfij.ColumnName = "PK_HabilitacoesProfij"
				colvarPk_HabilitacoesProfij.DataType = DbType.Int32
				colvarPk_HabilitacoesProfij.MaxLength = 0
				' Only the key is auto-increment and non-nullable. Every other column below is
				' nullable, which is why each non-string property pairs a getter that returns a
				' fallback value with a HasValue flag.
				colvarPk_HabilitacoesProfij.AutoIncrement = True
				colvarPk_HabilitacoesProfij.IsNullable = False
				colvarPk_HabilitacoesProfij.IsPrimaryKey = True
				colvarPk_HabilitacoesProfij.IsForeignKey = False
				colvarPk_HabilitacoesProfij.IsReadOnly = False
				schema.Columns.Add(colvarPk_HabilitacoesProfij)

				Dim colvarDataDeConclusao As New TableSchema.TableColumn(schema)
				colvarDataDeConclusao.ColumnName = "DataDeConclusao"
				colvarDataDeConclusao.DataType = DbType.DateTime
				colvarDataDeConclusao.MaxLength = 0
				colvarDataDeConclusao.AutoIncrement = False
				colvarDataDeConclusao.IsNullable = True
				colvarDataDeConclusao.IsPrimaryKey = False
				colvarDataDeConclusao.IsForeignKey = False
				colvarDataDeConclusao.IsReadOnly = False
				schema.Columns.Add(colvarDataDeConclusao)

				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				' FK_Aluno and FK_Curso are registered with IsForeignKey False and no
				' ForeignKeyTableName, so the schema records no relation for them despite the FK_
				' prefix.
				colvarFk_Aluno.IsForeignKey = False
				colvarFk_Aluno.IsReadOnly = False
				schema.Columns.Add(colvarFk_Aluno)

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

				Dim colvarFolha As New TableSchema.TableColumn(schema)
				colvarFolha.ColumnName = "Folha"
				colvarFolha.DataType = DbType.String
				colvarFolha.MaxLength = 0
				colvarFolha.AutoIncrement = False
				colvarFolha.IsNullable = True
				colvarFolha.IsPrimaryKey = False
				colvarFolha.IsForeignKey = False
				colvarFolha.IsReadOnly = False
				schema.Columns.Add(colvarFolha)

				Dim colvarMedia As New TableSchema.TableColumn(schema)
				colvarMedia.ColumnName = "Media"
				' Media and the three per-year averages are Decimal columns. Like every column in
				' this method they get MaxLength 0, and no precision or scale is set on the
				' schema.
				colvarMedia.DataType = DbType.Decimal
				colvarMedia.MaxLength = 0
				colvarMedia.AutoIncrement = False
				colvarMedia.IsNullable = True
				colvarMedia.IsPrimaryKey = False
				colvarMedia.IsForeignKey = False
				colvarMedia.IsReadOnly = False
				schema.Columns.Add(colvarMedia)

				Dim colvarMediaAno1 As New TableSchema.TableColumn(schema)
				colvarMediaAno1.ColumnName = "MediaAno1"
				colvarMediaAno1.DataType = DbType.Decimal
				colvarMediaAno1.MaxLength = 0
				colvarMediaAno1.AutoIncrement = False
				colvarMediaAno1.IsNullable = True
				colvarMediaAno1.IsPrimaryKey = False
				colvarMediaAno1.IsForeignKey = False
				colvarMediaAno1.IsReadOnly = False
				schema.Columns.Add(colvarMediaAno1)

				Dim colvarMediaAno2 As New TableSchema.TableColumn(schema)
				colvarMediaAno2.ColumnName = "MediaAno2"
				colvarMediaAno2.DataType = DbType.Decimal
				colvarMediaAno2.MaxLength = 0
				colvarMediaAno2.AutoIncrement = False
				colvarMediaAno2.IsNullable = True
				colvarMediaAno2.IsPrimaryKey = False
				colvarMediaAno2.IsForeignKey = False
				colvarMediaAno2.IsReadOnly = False
				schema.Columns.Add(colvarMediaAno2)

				Dim colvarMediaAno3 As New TableSchema.TableColumn(schema)
				colvarMediaAno3.ColumnName = "MediaAno3"
				colvarMediaAno3.DataType = DbType.Decimal
				colvarMediaAno3.MaxLength = 0
				colvarMediaAno3.AutoIncrement = False
				colvarMediaAno3.IsNullable = True
				colvarMediaAno3.IsPrimaryKey = False
				colvarMediaAno3.IsForeignKey = False
				colvarMediaAno3.IsReadOnly = False
				schema.Columns.Add(colvarMediaAno3)

				Dim colvarNumeroAnos As New TableSchema.TableColumn(schema)
				colvarNumeroAnos.ColumnName = "NumeroAnos"
				colvarNumeroAnos.DataType = DbType.Int32
				colvarNumeroAnos.MaxLength = 0
				colvarNumeroAnos.AutoIncrement = False
				colvarNumeroAnos.IsNullable = True
				colvarNumeroAnos.IsPrimaryKey = False
				colvarNumeroAnos.IsForeignKey = False
				colvarNumeroAnos.IsReadOnly = False
				schema.Columns.Add(colvarNumeroAnos)

				Dim colvarNumeroDiploma As New TableSchema.TableColumn(schema)
				colvarNumeroDiploma.ColumnName = "NumeroDiploma"
				colvarNumeroDiploma.DataType = DbType.Int32
				colvarNumeroDiploma.MaxLength = 0
				colvarNumeroDiploma.AutoIncrement = False
				colvarNumeroDiploma.IsNullable = True
				colvarNumeroDiploma.IsPrimaryKey = False
				colvarNumeroDiploma.IsForeignKey = False
				colvarNumeroDiploma.IsReadOnly = False
				schema.Columns.Add(colvarNumeroDiploma)

				Dim colvarPaf As New TableSchema.TableColumn(schema)
				colvarPaf.ColumnName = "Paf"
				colvarPaf.DataType = DbType.String
				colvarPaf.MaxLength = 0
				colvarPaf.AutoIncrement = False
				colvarPaf.IsNullable = True
				colvarPaf.IsPrimaryKey = False
				colvarPaf.IsForeignKey = False
				colvarPaf.IsReadOnly = False
				schema.Columns.Add(colvarPaf)

				Dim colvarSerie1 As New TableSchema.TableColumn(schema)
				colvarSerie1.ColumnName = "Serie1"
				colvarSerie1.DataType = DbType.String
				colvarSerie1.MaxLength = 0
				colvarSerie1.AutoIncrement = False
				colvarSerie1.IsNullable = True
				colvarSerie1.IsPrimaryKey = False
				colvarSerie1.IsForeignKey = False
				colvarSerie1.IsReadOnly = False
				schema.Columns.Add(colvarSerie1)

				Dim colvarSerie2 As New TableSchema.TableColumn(schema)
				colvarSerie2.ColumnName = "Serie2"
				colvarSerie2.DataType = DbType.String
				colvarSerie2.MaxLength = 0
				colvarSerie2.AutoIncrement = False
				colvarSerie2.IsNullable = True
				colvarSerie2.IsPrimaryKey = False
				colvarSerie2.IsForeignKey = False
				colvarSerie2.IsReadOnly = False
				schema.Columns.Add(colvarSerie2)

				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				' DataPAF is the last column added, at index 15, which is what DataPAFColumn
				' reads.
				Dim colvarDataPAF As New TableSchema.TableColumn(schema)
				colvarDataPAF.ColumnName = "DataPAF"
				colvarDataPAF.DataType = DbType.DateTime
				colvarDataPAF.MaxLength = 0
				colvarDataPAF.AutoIncrement = False
				colvarDataPAF.IsNullable = True
				colvarDataPAF.IsPrimaryKey = False
				colvarDataPAF.IsForeignKey = False
				colvarDataPAF.IsReadOnly = False
				schema.Columns.Add(colvarDataPAF)

				' The Schema accessor tests BaseSchema, so after this assignment later accesses
				' reuse the table. AddSchema then registers it with the provider under
				' D_HabilitacoesProfij.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_HabilitacoesProfij", schema)
			End If
		End Sub

		''' <summary>
		''' Reads Schema rather than BaseSchema, so a query can be created before any record exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_HabilitacoesProfij")> _
		Public Property Pk_HabilitacoesProfij() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_HabilitacoesProfij)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_HabilitacoesProfij, value)
			End Set
		End Property

		<XmlAttribute("DataDeConclusao")> _
		Public Property DataDeConclusao() As DateTime
			Get
				' A NULL DataDeConclusao reads as 1 January 1900, so check DataDeConclusaoHasValue
				' before treating the result as a stored date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDeConclusao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataDeConclusao, value)
			End Set
		End Property

		''' <summary>
		''' This flag is not serialized to XML, so a NULL DataDeConclusao appears in XML output as
		''' the 1900 value returned by the getter.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataDeConclusaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDeConclusao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores NULL. Setting True writes 1 January 1900 only when the
				' column is NULL, so turning the flag on never overwrites a stored date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDeConclusao)
				If Not value Then
					SetColumnValue(Columns.DataDeConclusao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataDeConclusao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' A NULL FK_Aluno reads as 0. Because 0 can also be stored, use Fk_AlunoHasValue
				' to detect a missing value.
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
				' True on a NULL column stores 0, after which Fk_Aluno reads 0 and
				' Fk_AlunoHasValue reads True. True on a non-NULL column does nothing, and False
				' writes NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Curso")> _
		Public Property Fk_Curso() As Integer
			Get
				' FK_Curso uses the same NULL-to-0 reading as Fk_Aluno, so only Fk_CursoHasValue
				' shows whether a value is stored.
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
				' False writes NULL to FK_Curso; True seeds 0 only when the column is still NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
				If Not value Then
					SetColumnValue(Columns.Fk_Curso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Curso, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Folha")> _
		Public Property Folha() As String
			Get
				Return GetColumnValue(Of String)(Columns.Folha)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Folha, value)
			End Set
		End Property

		<XmlAttribute("Media")> _
		Public Property Media() As Decimal
			Get
				' A NULL average reads as 0. For example, a record with Media NULL and another
				' with Media 0.0 both return 0 here, and only MediaHasValue tells them apart.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Media)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Media, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MediaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Media) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Turning the flag on for a NULL Media stores 0, which is then written as a real
				' zero average if the record is saved.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Media)
				If Not value Then
					SetColumnValue(Columns.Media, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Media, 0)
				End If
			End Set
		End Property

		<XmlAttribute("MediaAno1")> _
		Public Property MediaAno1() As Decimal
			Get
				' MediaAno1 follows the Media pattern: NULL reads as 0, and MediaAno1HasValue
				' tells the two cases apart.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.MediaAno1)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.MediaAno1, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MediaAno1HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.MediaAno1) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False sets MediaAno1 to NULL; True seeds 0 only when the column is NULL, leaving
				' an existing average unchanged.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.MediaAno1)
				If Not value Then
					SetColumnValue(Columns.MediaAno1, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MediaAno1, 0)
				End If
			End Set
		End Property

		<XmlAttribute("MediaAno2")> _
		Public Property MediaAno2() As Decimal
			Get
				' MediaAno2 also reads NULL as 0; check MediaAno2HasValue for absence.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.MediaAno2)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.MediaAno2, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MediaAno2HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.MediaAno2) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL to MediaAno2; True fills a NULL column with 0 and otherwise
				' keeps the stored average.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.MediaAno2)
				If Not value Then
					SetColumnValue(Columns.MediaAno2, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MediaAno2, 0)
				End If
			End Set
		End Property

		<XmlAttribute("MediaAno3")> _
		Public Property MediaAno3() As Decimal
			Get
				' MediaAno3 reads NULL as 0, just like the other two per-year averages.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.MediaAno3)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.MediaAno3, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MediaAno3HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.MediaAno3) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears MediaAno3; True seeds 0 only if it is NULL.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.MediaAno3)
				If Not value Then
					SetColumnValue(Columns.MediaAno3, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MediaAno3, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NumeroAnos")> _
		Public Property NumeroAnos() As Integer
			Get
				' NumeroAnos reads 0 when NULL, so a count of zero years and a missing count look
				' the same without NumeroAnosHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroAnos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroAnos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroAnosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroAnos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a NULL NumeroAnos stores 0, turning a missing count into a stored zero;
				' False writes NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroAnos)
				If Not value Then
					SetColumnValue(Columns.NumeroAnos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroAnos, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NumeroDiploma")> _
		Public Property NumeroDiploma() As Integer
			Get
				' NumeroDiploma reads 0 when NULL; NumeroDiplomaHasValue separates that case from
				' a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDiploma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroDiploma, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroDiplomaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDiploma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears NumeroDiploma to NULL; True seeds 0 only when no number is stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDiploma)
				If Not value Then
					SetColumnValue(Columns.NumeroDiploma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroDiploma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Paf")> _
		Public Property Paf() As String
			Get
				' Paf is a String column with no HasValue companion, so the getter returns
				' whatever GetColumnValue yields for it.
				Return GetColumnValue(Of String)(Columns.Paf)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Paf, value)
			End Set
		End Property

		<XmlAttribute("Serie1")> _
		Public Property Serie1() As String
			Get
				' Serie1 and Serie2 are plain String columns read and written directly, with no
				' fallback value.
				Return GetColumnValue(Of String)(Columns.Serie1)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Serie1, value)
			End Set
		End Property

		<XmlAttribute("Serie2")> _
		Public Property Serie2() As String
			Get
				Return GetColumnValue(Of String)(Columns.Serie2)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Serie2, value)
			End Set
		End Property

		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				' A NULL CreatedOn reads as 1 January 1900, the same fallback used by the other
				' date columns.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears CreatedOn; True fills a NULL column with 1 January 1900 and leaves
				' an existing timestamp as is.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataPAF")> _
		Public Property DataPAF() As DateTime
			Get
				' A NULL DataPAF reads as 1 January 1900; DataPAFHasValue shows whether a real
				' date is stored.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPAF)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataPAF, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataPAFHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPAF) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL to DataPAF; True writes the 1900 value only when the column is
				' NULL.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPAF)
				If Not value Then
					SetColumnValue(Columns.DataPAF, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataPAF, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 in the Add order of GetTableSchema. Every accessor in this region indexes by
		''' position, so each must stay in step with that order.
		''' </summary>
		Public Shared ReadOnly Property Pk_HabilitacoesProfijColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataDeConclusaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property FolhaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 is Media, the sixth column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property MediaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property MediaAno1Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property MediaAno2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property MediaAno3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroAnosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroDiplomaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property PafColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property Serie1Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Serie2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		''' <summary>
		''' Index 15 is the last column, DataPAF; the schema has sixteen columns, indexed 0 to 15.
		''' </summary>
		Public Shared ReadOnly Property DataPAFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings passed to GetColumnValue, SetColumnValue and LoadByParam.
		''' PK_HabilitacoesProfij, FK_Aluno and FK_Curso use upper-case prefixes that differ from
		''' the property names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to have at least one instance member, so this
			''' field only makes the holder of shared names valid.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_HabilitacoesProfij As String = "PK_HabilitacoesProfij"
			Public Shared DataDeConclusao As String = "DataDeConclusao"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Curso As String = "FK_Curso"
			Public Shared Folha As String = "Folha"
			Public Shared Media As String = "Media"
			Public Shared MediaAno1 As String = "MediaAno1"
			Public Shared MediaAno2 As String = "MediaAno2"
			Public Shared MediaAno3 As String = "MediaAno3"
			Public Shared NumeroAnos As String = "NumeroAnos"
			Public Shared NumeroDiploma As String = "NumeroDiploma"
			Public Shared Paf As String = "Paf"
			Public Shared Serie1 As String = "Serie1"
			Public Shared Serie2 As String = "Serie2"
			Public Shared CreatedOn As String = "CreatedOn"
			''' <summary>
			''' Keep each value here identical to the ColumnName set in GetTableSchema, since
			''' properties reach their columns only through these strings.
			''' </summary>
			Public Shared DataPAF As String = "DataPAF"
		End Structure
#End Region
	End Class
End Namespace
