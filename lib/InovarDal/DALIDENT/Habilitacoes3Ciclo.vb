Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Habilitacoes3Ciclo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Habilitacoes3Ciclo
		Inherits ActiveRecord(Of Habilitacoes3Ciclo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' SetSQLProps runs first so the shared table schema exists before SetDefaults reads column
		''' definitions. MarkNew then flags the instance as a row not yet in the table, rather than
		''' one that was loaded.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, no defaults are applied at all, because this constructor
		''' never calls InitSetDefaults. With True, ForceDefaults is used instead. In both cases the
		''' record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The parameterless, key and column constructors share this wrapper, so each applies
		''' SetDefaults the same way, after the schema has been built.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key, PK_Habilitacoes3Ciclo. MarkNew is not called
		''' here, because the record's state comes from the load. Defaults are set first, so any
		''' column the load fills replaces its default.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' The column name must be one of the strings in Columns, for example Columns.Fk_Aluno with
		''' a value of 42. Only names defined in GetTableSchema exist in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Constructors and the Schema property share this single entry point. GetTableSchema does
		''' the real work and returns at once after the first build, because IsSchemaInitialized is
		''' then true.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access. Shared callers such as CreateQuery and the
		''' typed column properties therefore work before any instance has been constructed.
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
		''' Builds the table definition once for this type. Columns are added in a fixed order, and
		''' the Typed Columns properties rely on that order by index. Inserting or reordering a
		''' column here shifts every index after it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name and provider name here must match the ones passed to AddSchema at
				' the end. The provider string selects which configured SubSonic data provider
				' serves this table.
				Dim schema As New TableSchema.Table("D_Habilitacoes3Ciclo", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Habilitacoes3Ciclo As New TableSchema.TableColumn(schema)
				colvarPk_Habilitacoes3Ciclo.ColumnName = "PK_Habilitacoes3Ciclo"
				colvarPk_Habilitacoes3Ciclo.DataType = DbType.Int32
				' Every column in this schema, strings included, has MaxLength set to 0.
				colvarPk_Habilitacoes3Ciclo.MaxLength = 0
				' AutoIncrement together with IsPrimaryKey marks the key as a database-generated
				' identity. The other thirteen columns are all nullable.
				colvarPk_Habilitacoes3Ciclo.AutoIncrement = True
				colvarPk_Habilitacoes3Ciclo.IsNullable = False
				colvarPk_Habilitacoes3Ciclo.IsPrimaryKey = True
				colvarPk_Habilitacoes3Ciclo.IsForeignKey = False
				colvarPk_Habilitacoes3Ciclo.IsReadOnly = False
				schema.Columns.Add(colvarPk_Habilitacoes3Ciclo)

				Dim colvarAnoLect7Ano As New TableSchema.TableColumn(schema)
				colvarAnoLect7Ano.ColumnName = "AnoLect7Ano"
				colvarAnoLect7Ano.DataType = DbType.String
				colvarAnoLect7Ano.MaxLength = 0
				colvarAnoLect7Ano.AutoIncrement = False
				colvarAnoLect7Ano.IsNullable = True
				colvarAnoLect7Ano.IsPrimaryKey = False
				colvarAnoLect7Ano.IsForeignKey = False
				colvarAnoLect7Ano.IsReadOnly = False
				schema.Columns.Add(colvarAnoLect7Ano)

				Dim colvarAnoLect7AnoTexto As New TableSchema.TableColumn(schema)
				colvarAnoLect7AnoTexto.ColumnName = "AnoLect7AnoTexto"
				colvarAnoLect7AnoTexto.DataType = DbType.String
				colvarAnoLect7AnoTexto.MaxLength = 0
				colvarAnoLect7AnoTexto.AutoIncrement = False
				colvarAnoLect7AnoTexto.IsNullable = True
				colvarAnoLect7AnoTexto.IsPrimaryKey = False
				colvarAnoLect7AnoTexto.IsForeignKey = False
				colvarAnoLect7AnoTexto.IsReadOnly = False
				schema.Columns.Add(colvarAnoLect7AnoTexto)

				Dim colvarAnoLect8Ano As New TableSchema.TableColumn(schema)
				colvarAnoLect8Ano.ColumnName = "AnoLect8Ano"
				colvarAnoLect8Ano.DataType = DbType.String
				colvarAnoLect8Ano.MaxLength = 0
				colvarAnoLect8Ano.AutoIncrement = False
				colvarAnoLect8Ano.IsNullable = True
				colvarAnoLect8Ano.IsPrimaryKey = False
				colvarAnoLect8Ano.IsForeignKey = False
				colvarAnoLect8Ano.IsReadOnly = False
				schema.Columns.Add(colvarAnoLect8Ano)

				Dim colvarAnoLect8AnoTexto As New TableSchema.TableColumn(schema)
				colvarAnoLect8AnoTexto.ColumnName = "AnoLect8AnoTexto"
				colvarAnoLect8AnoTexto.DataType = DbType.String
				colvarAnoLect8AnoTexto.MaxLength = 0
				colvarAnoLect8AnoTexto.AutoIncrement = False
				colvarAnoLect8AnoTexto.IsNullable = True
				colvarAnoLect8AnoTexto.IsPrimaryKey = False
				colvarAnoLect8AnoTexto.IsForeignKey = False
				colvarAnoLect8AnoTexto.IsReadOnly = False
				schema.Columns.Add(colvarAnoLect8AnoTexto)

				Dim colvarAnoLect9Ano As New TableSchema.TableColumn(schema)
				colvarAnoLect9Ano.ColumnName = "AnoLect9Ano"
				colvarAnoLect9Ano.DataType = DbType.String
				colvarAnoLect9Ano.MaxLength = 0
				colvarAnoLect9Ano.AutoIncrement = False
				colvarAnoLect9Ano.IsNullable = True
				colvarAnoLect9Ano.IsPrimaryKey = False
				colvarAnoLect9Ano.IsForeignKey = False
				colvarAnoLect9Ano.IsReadOnly = False
				schema.Columns.Add(colvarAnoLect9Ano)

				Dim colvarAnoLect9AnoTexto As New TableSchema.TableColumn(schema)
				colvarAnoLect9AnoTexto.ColumnName = "AnoLect9AnoTexto"
				colvarAnoLect9AnoTexto.DataType = DbType.String
				colvarAnoLect9AnoTexto.MaxLength = 0
				colvarAnoLect9AnoTexto.AutoIncrement = False
				colvarAnoLect9AnoTexto.IsNullable = True
				colvarAnoLect9AnoTexto.IsPrimaryKey = False
				colvarAnoLect9AnoTexto.IsForeignKey = False
				colvarAnoLect9AnoTexto.IsReadOnly = False
				schema.Columns.Add(colvarAnoLect9AnoTexto)

				Dim colvarDataDiploma As New TableSchema.TableColumn(schema)
				colvarDataDiploma.ColumnName = "DataDiploma"
				colvarDataDiploma.DataType = DbType.DateTime
				colvarDataDiploma.MaxLength = 0
				colvarDataDiploma.AutoIncrement = False
				colvarDataDiploma.IsNullable = True
				colvarDataDiploma.IsPrimaryKey = False
				colvarDataDiploma.IsForeignKey = False
				colvarDataDiploma.IsReadOnly = False
				schema.Columns.Add(colvarDataDiploma)

				' FK_Aluno is a nullable foreign key to D_Aluno. Its typed property maps null to
				' 0, so use Fk_AlunoHasValue to tell an unset link from a stored 0.
				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = True
				colvarFk_Aluno.IsReadOnly = False
				colvarFk_Aluno.ForeignKeyTableName = "D_Aluno"
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarFk_Curriculo As New TableSchema.TableColumn(schema)
				colvarFk_Curriculo.ColumnName = "FK_Curriculo"
				colvarFk_Curriculo.DataType = DbType.Int32
				colvarFk_Curriculo.MaxLength = 0
				colvarFk_Curriculo.AutoIncrement = False
				colvarFk_Curriculo.IsNullable = True
				colvarFk_Curriculo.IsPrimaryKey = False
				colvarFk_Curriculo.IsForeignKey = True
				colvarFk_Curriculo.IsReadOnly = False
				' The referenced table name is D_Curriculoes, exactly as written.
				colvarFk_Curriculo.ForeignKeyTableName = "D_Curriculoes"
				schema.Columns.Add(colvarFk_Curriculo)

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

				Dim colvarLivro As New TableSchema.TableColumn(schema)
				colvarLivro.ColumnName = "Livro"
				colvarLivro.DataType = DbType.String
				colvarLivro.MaxLength = 0
				colvarLivro.AutoIncrement = False
				colvarLivro.IsNullable = True
				colvarLivro.IsPrimaryKey = False
				colvarLivro.IsForeignKey = False
				colvarLivro.IsReadOnly = False
				schema.Columns.Add(colvarLivro)

				Dim colvarMedia As New TableSchema.TableColumn(schema)
				colvarMedia.ColumnName = "Media"
				' Media is the only Decimal column. Its property reads a null as 0.
				colvarMedia.DataType = DbType.Decimal
				colvarMedia.MaxLength = 0
				colvarMedia.AutoIncrement = False
				colvarMedia.IsNullable = True
				colvarMedia.IsPrimaryKey = False
				colvarMedia.IsForeignKey = False
				colvarMedia.IsReadOnly = False
				schema.Columns.Add(colvarMedia)

				Dim colvarNomeCurriculo As New TableSchema.TableColumn(schema)
				colvarNomeCurriculo.ColumnName = "NomeCurriculo"
				colvarNomeCurriculo.DataType = DbType.String
				colvarNomeCurriculo.MaxLength = 0
				colvarNomeCurriculo.AutoIncrement = False
				colvarNomeCurriculo.IsNullable = True
				colvarNomeCurriculo.IsPrimaryKey = False
				colvarNomeCurriculo.IsForeignKey = False
				colvarNomeCurriculo.IsReadOnly = False
				schema.Columns.Add(colvarNomeCurriculo)

				' BaseSchema is assigned before the table is registered with the provider, so
				' Schema returns the finished table. All fourteen columns must be added before
				' this point.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_Habilitacoes3Ciclo", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema rather than BaseSchema, so a query built before any instance exists still
		''' gets an initialized table.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' XmlAttribute writes each property as an attribute with the given name. Properties backed
		''' by String columns pass null straight through, unlike the value-type properties further
		''' down.
		''' </summary>
		<XmlAttribute("Pk_Habilitacoes3Ciclo")> _
		Public Property Pk_Habilitacoes3Ciclo() As Integer
			Get
				' Read as a plain Integer because this column is declared not nullable, so no null
				' mapping is needed.
				Return GetColumnValue(Of Integer)(Columns.Pk_Habilitacoes3Ciclo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Habilitacoes3Ciclo, value)
			End Set
		End Property

		<XmlAttribute("AnoLect7Ano")> _
		Public Property AnoLect7Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLect7Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLect7Ano, value)
			End Set
		End Property

		<XmlAttribute("AnoLect7AnoTexto")> _
		Public Property AnoLect7AnoTexto() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLect7AnoTexto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLect7AnoTexto, value)
			End Set
		End Property

		<XmlAttribute("AnoLect8Ano")> _
		Public Property AnoLect8Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLect8Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLect8Ano, value)
			End Set
		End Property

		<XmlAttribute("AnoLect8AnoTexto")> _
		Public Property AnoLect8AnoTexto() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLect8AnoTexto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLect8AnoTexto, value)
			End Set
		End Property

		<XmlAttribute("AnoLect9Ano")> _
		Public Property AnoLect9Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLect9Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLect9Ano, value)
			End Set
		End Property

		<XmlAttribute("AnoLect9AnoTexto")> _
		Public Property AnoLect9AnoTexto() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLect9AnoTexto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLect9AnoTexto, value)
			End Set
		End Property

		''' <summary>
		''' A null DataDiploma reads as 1 January 1900. A real date of 1900-01-01 and a missing date
		''' therefore look the same; use DataDiplomaHasValue to tell them apart.
		''' </summary>
		<XmlAttribute("DataDiploma")> _
		Public Property DataDiploma() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDiploma)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' This setter always stores a non-null date. To store null, set
				' DataDiplomaHasValue to False.
				SetColumnValue(Columns.DataDiploma, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this helper flag out of the XML. Only the DataDiploma attribute, with
		''' its 1900 mapping, is written.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataDiplomaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDiploma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The setter has three cases. False always clears the column to null. True on a
				' null column writes 1900-01-01. True on a column that already holds a date leaves
				' it unchanged. For example, with 2015-07-10 stored, setting True keeps it;
				' setting False makes it null; setting True again gives 1900-01-01.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDiploma)
				If Not value Then
					SetColumnValue(Columns.DataDiploma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataDiploma, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same null mapping for FK_Aluno: null reads as 0. A result of 0 therefore means either no
		''' link or a stored key of 0.
		''' </summary>
		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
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
				' False stores null. True on a null column stores 0, which makes the column
				' non-null with a value that does not come from a D_Aluno row.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 mapping for FK_Curriculo, the link to D_Curriculoes.
		''' </summary>
		<XmlAttribute("Fk_Curriculo")> _
		Public Property Fk_Curriculo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curriculo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Curriculo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_CurriculoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curriculo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same three-way setter as Fk_AlunoHasValue: False gives null, True on null gives
				' 0, and True on an existing value leaves it unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curriculo)
				If Not value Then
					SetColumnValue(Columns.Fk_Curriculo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Curriculo, 0)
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

		<XmlAttribute("Livro")> _
		Public Property Livro() As String
			Get
				Return GetColumnValue(Of String)(Columns.Livro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Livro, value)
			End Set
		End Property

		''' <summary>
		''' A null Media reads as Decimal 0, which cannot be told apart from a stored 0 without
		''' MediaHasValue.
		''' </summary>
		<XmlAttribute("Media")> _
		Public Property Media() As Decimal
			Get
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
				' False stores null and True on null stores 0. An existing value, for example 3.5,
				' stays 3.5 when set to True.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Media)
				If Not value Then
					SetColumnValue(Columns.Media, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Media, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeCurriculo")> _
		Public Property NomeCurriculo() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeCurriculo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeCurriculo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property indexes Schema.Columns by position. This holds only while
		''' GetTableSchema adds columns in this order; index 0 is PK_Habilitacoes3Ciclo.
		''' </summary>
		Public Shared ReadOnly Property Pk_Habilitacoes3CicloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLect7AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLect7AnoTextoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLect8AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLect8AnoTextoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLect9AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLect9AnoTextoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property DataDiplomaColumn() As TableSchema.TableColumn
			Get
				' Index 7 is DataDiploma: the key and six AnoLect columns are added before it.
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CurriculoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property FolhaColumn() As TableSchema.TableColumn
			Get
				' Folha is index 10 and Livro is index 11 here, matching the order in which
				' GetTableSchema adds them.
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property LivroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property MediaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property NomeCurriculoColumn() As TableSchema.TableColumn
			Get
				' Index 13 is NomeCurriculo, the last of the fourteen columns.
				Return Schema.Columns(13)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings are the column names passed to GetColumnValue, SetColumnValue and
		''' LoadByParam, so each must equal a ColumnName in GetTableSchema. The field name and the
		''' stored string can differ in case, as with Pk_Habilitacoes3Ciclo holding
		''' "PK_Habilitacoes3Ciclo"; the string is what is used.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member. This unused
			''' field lets a type that otherwise holds only shared fields compile.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Habilitacoes3Ciclo As String = "PK_Habilitacoes3Ciclo"
			Public Shared AnoLect7Ano As String = "AnoLect7Ano"
			Public Shared AnoLect7AnoTexto As String = "AnoLect7AnoTexto"
			Public Shared AnoLect8Ano As String = "AnoLect8Ano"
			Public Shared AnoLect8AnoTexto As String = "AnoLect8AnoTexto"
			Public Shared AnoLect9Ano As String = "AnoLect9Ano"
			Public Shared AnoLect9AnoTexto As String = "AnoLect9AnoTexto"
			Public Shared DataDiploma As String = "DataDiploma"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Curriculo As String = "FK_Curriculo"
			Public Shared Folha As String = "Folha"
			Public Shared Livro As String = "Livro"
			Public Shared Media As String = "Media"
			Public Shared NomeCurriculo As String = "NomeCurriculo"
		End Structure
#End Region
	End Class
End Namespace
