Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_HabilitacaoVocacional table.
	''' </summary>
	<Serializable()> _
	Public Partial Class HabilitacaoVocacional
		Inherits ActiveRecord(Of HabilitacaoVocacional)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema must be built before SetDefaults and column access; MarkNew then makes the
		''' blank record save as an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False no defaults are set, so every nullable column starts empty and its HasValue
		''' property reads False; with True, ForceDefaults is used instead.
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
		''' Loads by primary key without calling MarkNew, so the record's state follows the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName takes the database spelling held in Columns, for example "FK_Aluno", not the
		''' property name Fk_Aluno.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called by every constructor, but the schema is built only once per type.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily so shared members such as the typed columns work before any
		''' instance exists.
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
		''' Declares five columns on the SubSonicProviderIdentificacao provider in dbo; the order of
		''' the Add calls fixes the indexes the typed column properties use, so reordering or
		''' inserting here means updating them.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_HabilitacaoVocacional", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_HabilitacaoVocacional As New TableSchema.TableColumn(schema)
				colvarPk_HabilitacaoVocacional.ColumnName = "PK_HabilitacaoVocacional"
				colvarPk_HabilitacaoVocacional.DataType = DbType.Int32
				colvarPk_HabilitacaoVocacional.MaxLength = 0
				' Only the key is an identity and non-nullable; all other columns accept null,
				' which is why their properties come with HasValue companions.
				colvarPk_HabilitacaoVocacional.AutoIncrement = True
				colvarPk_HabilitacaoVocacional.IsNullable = False
				colvarPk_HabilitacaoVocacional.IsPrimaryKey = True
				colvarPk_HabilitacaoVocacional.IsForeignKey = False
				colvarPk_HabilitacaoVocacional.IsReadOnly = False
				schema.Columns.Add(colvarPk_HabilitacaoVocacional)

				Dim colvarDataConclusao As New TableSchema.TableColumn(schema)
				colvarDataConclusao.ColumnName = "DataConclusao"
				colvarDataConclusao.DataType = DbType.DateTime
				colvarDataConclusao.MaxLength = 0
				colvarDataConclusao.AutoIncrement = False
				colvarDataConclusao.IsNullable = True
				colvarDataConclusao.IsPrimaryKey = False
				colvarDataConclusao.IsForeignKey = False
				colvarDataConclusao.IsReadOnly = False
				schema.Columns.Add(colvarDataConclusao)

				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = True
				colvarFk_Aluno.IsReadOnly = False
				' Marked as a foreign key to D_Aluno; FK_Curso below points to D_Curso in the same
				' way.
				colvarFk_Aluno.ForeignKeyTableName = "D_Aluno"
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarFk_Curso As New TableSchema.TableColumn(schema)
				colvarFk_Curso.ColumnName = "FK_Curso"
				colvarFk_Curso.DataType = DbType.Int32
				colvarFk_Curso.MaxLength = 0
				colvarFk_Curso.AutoIncrement = False
				colvarFk_Curso.IsNullable = True
				colvarFk_Curso.IsPrimaryKey = False
				colvarFk_Curso.IsForeignKey = True
				colvarFk_Curso.IsReadOnly = False
				colvarFk_Curso.ForeignKeyTableName = "D_Curso"
				schema.Columns.Add(colvarFk_Curso)

				Dim colvarPaf As New TableSchema.TableColumn(schema)
				colvarPaf.ColumnName = "Paf"
				colvarPaf.DataType = DbType.String
				' MaxLength 0 is given for this string column as for every other column here.
				colvarPaf.MaxLength = 0
				colvarPaf.AutoIncrement = False
				colvarPaf.IsNullable = True
				colvarPaf.IsPrimaryKey = False
				colvarPaf.IsForeignKey = False
				colvarPaf.IsReadOnly = False
				schema.Columns.Add(colvarPaf)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_HabilitacaoVocacional", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' Goes through Schema so the query is built over an initialized description.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_HabilitacaoVocacional")> _
		Public Property Pk_HabilitacaoVocacional() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_HabilitacaoVocacional)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_HabilitacaoVocacional, value)
			End Set
		End Property

		<XmlAttribute("DataConclusao")> _
		Public Property DataConclusao() As DateTime
			Get
				' Null is returned as the sentinel 1900-01-01, so a stored 1900-01-01 and a
				' missing date read the same; use DataConclusaoHasValue to tell them apart.
				' Because the XML attribute is read through this getter, a null date appears there
				' as 1900-01-01 too.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Any date assigned here is stored as a value; clearing to null is done only
				' through DataConclusaoHasValue = False.
				SetColumnValue(Columns.DataConclusao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataConclusaoHasValue() As Boolean
			Get
				' True only when the column holds a date, including one equal to the 1900-01-01
				' sentinel.
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to null. True writes 1900-01-01 only if the column was
				' null, and leaves an existing date untouched. Example: null, set True, reads
				' 1900-01-01 with HasValue True.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao)
				If Not value Then
					SetColumnValue(Columns.DataConclusao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataConclusao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' Null reads as 0, so a missing student key and a stored 0 look the same here;
				' check Fk_AlunoHasValue.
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
				' False stores null. True fills 0 only when null and keeps any existing key, so
				' True on a row holding 17 leaves 17.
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
				' Null reads as 0, so use Fk_CursoHasValue to tell a missing course key from a
				' stored 0.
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
				' Same rules as for Fk_Aluno: False clears to null, True writes 0 only if the
				' column was empty.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
				If Not value Then
					SetColumnValue(Columns.Fk_Curso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Curso, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Paf")> _
		Public Property Paf() As String
			Get
				' No sentinel or HasValue companion: the string is passed through as
				' GetColumnValue returns it.
				Return GetColumnValue(Of String)(Columns.Paf)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Paf, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_HabilitacaoVocacionalColumn() As TableSchema.TableColumn
			Get
				' Indexes 0 to 4 follow the Add order in GetTableSchema: key, DataConclusao,
				' FK_Aluno, FK_Curso, Paf.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataConclusaoColumn() As TableSchema.TableColumn
			Get
				' Index 1 relies on DataConclusao being the second column added.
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

		Public Shared ReadOnly Property PafColumn() As TableSchema.TableColumn
			Get
				' Index 4 relies on Paf being the last of the five columns added.
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' x satisfies the VB rule that a structure has an instance member; the shared strings
			''' are the database column names, with the uppercase "FK_" spelling the database uses.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_HabilitacaoVocacional As String = "PK_HabilitacaoVocacional"
			Public Shared DataConclusao As String = "DataConclusao"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Curso As String = "FK_Curso"
			Public Shared Paf As String = "Paf"
		End Structure
#End Region
	End Class
End Namespace
