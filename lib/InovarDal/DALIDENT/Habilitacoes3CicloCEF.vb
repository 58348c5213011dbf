Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Habilitacoes3CicloCEF table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Habilitacoes3CicloCEF
		Inherits ActiveRecord(Of Habilitacoes3CicloCEF)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Building the schema comes first because SetDefaults works from the column definitions.
		''' MarkNew then records that this instance is not yet a stored row of
		''' D_Habilitacoes3CicloCEF.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This is the only constructor that skips InitSetDefaults. Passing False leaves every
		''' column without defaults; passing True applies ForceDefaults instead. The instance is
		''' marked new either way.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The three constructors that apply defaults all route through this one private call, so
		''' the ordering after SetSQLProps stays the same in each.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads one row by the primary key, PK_Habilitacoes3CicloCEF. Defaults set just before are
		''' replaced by whatever the load fills, and MarkNew is not called because the record comes
		''' from the table.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. Pass a name from Columns, such as Columns.Fk_Curso with the
		''' wanted key, so it matches a ColumnName defined in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property funnel through this call. After the first run,
		''' GetTableSchema does nothing while IsSchemaInitialized is true.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' The Schema getter builds the table on first use, so shared members such as CreateQuery
		''' and the typed column properties work with no instance created.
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
		''' Defines the twenty-three columns once for this type. Their order of addition is what the
		''' Typed Columns properties index by, from 0 for the key to 22 for CertificadoDiplomaDL54.
		''' Adding a column anywhere but the end shifts later indexes.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name here and in AddSchema must be the same string so the table is
				' served and registered by the same SubSonic provider.
				Dim schema As New TableSchema.Table("D_Habilitacoes3CicloCEF", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Habilitacoes3CicloCEF As New TableSchema.TableColumn(schema)
				colvarPk_Habilitacoes3CicloCEF.ColumnName = "PK_Habilitacoes3CicloCEF"
				colvarPk_Habilitacoes3CicloCEF.DataType = DbType.Int32
				' MaxLength is 0 for every column of this table, the string columns included.
				colvarPk_Habilitacoes3CicloCEF.MaxLength = 0
				' The key is marked AutoIncrement and IsPrimaryKey, so the database generates it.
				' Every other column is declared nullable.
				colvarPk_Habilitacoes3CicloCEF.AutoIncrement = True
				colvarPk_Habilitacoes3CicloCEF.IsNullable = False
				colvarPk_Habilitacoes3CicloCEF.IsPrimaryKey = True
				colvarPk_Habilitacoes3CicloCEF.IsForeignKey = False
				colvarPk_Habilitacoes3CicloCEF.IsReadOnly = False
				schema.Columns.Add(colvarPk_Habilitacoes3CicloCEF)

				' DataConclusao and DataDiploma are both nullable DateTime columns. Their
				' properties map null to 1900-01-01.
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

				' The foreign key to D_Aluno is nullable, so an unlinked record reads as 0 through
				' Fk_Aluno.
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

				' The foreign key to D_Curso is nullable as well, and is read through the same
				' null-to-0 mapping.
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

				Dim colvarNomeCurso As New TableSchema.TableColumn(schema)
				colvarNomeCurso.ColumnName = "NomeCurso"
				colvarNomeCurso.DataType = DbType.String
				colvarNomeCurso.MaxLength = 0
				colvarNomeCurso.AutoIncrement = False
				colvarNomeCurso.IsNullable = True
				colvarNomeCurso.IsPrimaryKey = False
				colvarNomeCurso.IsForeignKey = False
				colvarNomeCurso.IsReadOnly = False
				schema.Columns.Add(colvarNomeCurso)

				Dim colvarEct As New TableSchema.TableColumn(schema)
				colvarEct.ColumnName = "Ect"
				colvarEct.DataType = DbType.String
				colvarEct.MaxLength = 0
				colvarEct.AutoIncrement = False
				colvarEct.IsNullable = True
				colvarEct.IsPrimaryKey = False
				colvarEct.IsForeignKey = False
				colvarEct.IsReadOnly = False
				schema.Columns.Add(colvarEct)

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

				' MediaSociocultural, MediaCientifica and MediaTecnologica are String columns, not
				' numbers. Their properties return null or any stored text as is, without the 0
				' mapping used for numeric columns.
				Dim colvarMediaSociocultural As New TableSchema.TableColumn(schema)
				colvarMediaSociocultural.ColumnName = "MediaSociocultural"
				colvarMediaSociocultural.DataType = DbType.String
				colvarMediaSociocultural.MaxLength = 0
				colvarMediaSociocultural.AutoIncrement = False
				colvarMediaSociocultural.IsNullable = True
				colvarMediaSociocultural.IsPrimaryKey = False
				colvarMediaSociocultural.IsForeignKey = False
				colvarMediaSociocultural.IsReadOnly = False
				schema.Columns.Add(colvarMediaSociocultural)

				Dim colvarMediaCientifica As New TableSchema.TableColumn(schema)
				colvarMediaCientifica.ColumnName = "MediaCientifica"
				colvarMediaCientifica.DataType = DbType.String
				colvarMediaCientifica.MaxLength = 0
				colvarMediaCientifica.AutoIncrement = False
				colvarMediaCientifica.IsNullable = True
				colvarMediaCientifica.IsPrimaryKey = False
				colvarMediaCientifica.IsForeignKey = False
				colvarMediaCientifica.IsReadOnly = False
				schema.Columns.Add(colvarMediaCientifica)

				Dim colvarMediaTecnologica As New TableSchema.TableColumn(schema)
				colvarMediaTecnologica.ColumnName = "MediaTecnologica"
				colvarMediaTecnologica.DataType = DbType.String
				colvarMediaTecnologica.MaxLength = 0
				colvarMediaTecnologica.AutoIncrement = False
				colvarMediaTecnologica.IsNullable = True
				colvarMediaTecnologica.IsPrimaryKey = False
				colvarMediaTecnologica.IsForeignKey = False
				colvarMediaTecnologica.IsReadOnly = False
				schema.Columns.Add(colvarMediaTecnologica)

				' Here Livro (index 11) is added before Folha (index 12), so LivroColumn and
				' FolhaColumn use those positions.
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

				' NumeroDocumentoDiploma and NumeroDocumentoCertificado are nullable Int32
				' columns. The matching Codigo and PasseJovem columns are strings.
				Dim colvarNumeroDocumentoDiploma As New TableSchema.TableColumn(schema)
				colvarNumeroDocumentoDiploma.ColumnName = "NumeroDocumentoDiploma"
				colvarNumeroDocumentoDiploma.DataType = DbType.Int32
				colvarNumeroDocumentoDiploma.MaxLength = 0
				colvarNumeroDocumentoDiploma.AutoIncrement = False
				colvarNumeroDocumentoDiploma.IsNullable = True
				colvarNumeroDocumentoDiploma.IsPrimaryKey = False
				colvarNumeroDocumentoDiploma.IsForeignKey = False
				colvarNumeroDocumentoDiploma.IsReadOnly = False
				schema.Columns.Add(colvarNumeroDocumentoDiploma)

				Dim colvarCodigoDocumentoDiploma As New TableSchema.TableColumn(schema)
				colvarCodigoDocumentoDiploma.ColumnName = "CodigoDocumentoDiploma"
				colvarCodigoDocumentoDiploma.DataType = DbType.String
				colvarCodigoDocumentoDiploma.MaxLength = 0
				colvarCodigoDocumentoDiploma.AutoIncrement = False
				colvarCodigoDocumentoDiploma.IsNullable = True
				colvarCodigoDocumentoDiploma.IsPrimaryKey = False
				colvarCodigoDocumentoDiploma.IsForeignKey = False
				colvarCodigoDocumentoDiploma.IsReadOnly = False
				schema.Columns.Add(colvarCodigoDocumentoDiploma)

				Dim colvarPasseJovemDiploma As New TableSchema.TableColumn(schema)
				colvarPasseJovemDiploma.ColumnName = "PasseJovemDiploma"
				colvarPasseJovemDiploma.DataType = DbType.String
				colvarPasseJovemDiploma.MaxLength = 0
				colvarPasseJovemDiploma.AutoIncrement = False
				colvarPasseJovemDiploma.IsNullable = True
				colvarPasseJovemDiploma.IsPrimaryKey = False
				colvarPasseJovemDiploma.IsForeignKey = False
				colvarPasseJovemDiploma.IsReadOnly = False
				schema.Columns.Add(colvarPasseJovemDiploma)

				Dim colvarNumeroDocumentoCertificado As New TableSchema.TableColumn(schema)
				colvarNumeroDocumentoCertificado.ColumnName = "NumeroDocumentoCertificado"
				colvarNumeroDocumentoCertificado.DataType = DbType.Int32
				colvarNumeroDocumentoCertificado.MaxLength = 0
				colvarNumeroDocumentoCertificado.AutoIncrement = False
				colvarNumeroDocumentoCertificado.IsNullable = True
				colvarNumeroDocumentoCertificado.IsPrimaryKey = False
				colvarNumeroDocumentoCertificado.IsForeignKey = False
				colvarNumeroDocumentoCertificado.IsReadOnly = False
				schema.Columns.Add(colvarNumeroDocumentoCertificado)

				Dim colvarCodigoDocumentoCertificado As New TableSchema.TableColumn(schema)
				colvarCodigoDocumentoCertificado.ColumnName = "CodigoDocumentoCertificado"
				colvarCodigoDocumentoCertificado.DataType = DbType.String
				colvarCodigoDocumentoCertificado.MaxLength = 0
				colvarCodigoDocumentoCertificado.AutoIncrement = False
				colvarCodigoDocumentoCertificado.IsNullable = True
				colvarCodigoDocumentoCertificado.IsPrimaryKey = False
				colvarCodigoDocumentoCertificado.IsForeignKey = False
				colvarCodigoDocumentoCertificado.IsReadOnly = False
				schema.Columns.Add(colvarCodigoDocumentoCertificado)

				Dim colvarPasseJovemCertificado As New TableSchema.TableColumn(schema)
				colvarPasseJovemCertificado.ColumnName = "PasseJovemCertificado"
				colvarPasseJovemCertificado.DataType = DbType.String
				colvarPasseJovemCertificado.MaxLength = 0
				colvarPasseJovemCertificado.AutoIncrement = False
				colvarPasseJovemCertificado.IsNullable = True
				colvarPasseJovemCertificado.IsPrimaryKey = False
				colvarPasseJovemCertificado.IsForeignKey = False
				colvarPasseJovemCertificado.IsReadOnly = False
				schema.Columns.Add(colvarPasseJovemCertificado)

				Dim colvarAreaExperienciasDesenvolvidasPIT As New TableSchema.TableColumn(schema)
				colvarAreaExperienciasDesenvolvidasPIT.ColumnName = "AreaExperienciasDesenvolvidasPIT"
				colvarAreaExperienciasDesenvolvidasPIT.DataType = DbType.String
				colvarAreaExperienciasDesenvolvidasPIT.MaxLength = 0
				colvarAreaExperienciasDesenvolvidasPIT.AutoIncrement = False
				colvarAreaExperienciasDesenvolvidasPIT.IsNullable = True
				colvarAreaExperienciasDesenvolvidasPIT.IsPrimaryKey = False
				colvarAreaExperienciasDesenvolvidasPIT.IsForeignKey = False
				colvarAreaExperienciasDesenvolvidasPIT.IsReadOnly = False
				schema.Columns.Add(colvarAreaExperienciasDesenvolvidasPIT)

				Dim colvarLinkDiploma As New TableSchema.TableColumn(schema)
				colvarLinkDiploma.ColumnName = "LinkDiploma"
				colvarLinkDiploma.DataType = DbType.String
				colvarLinkDiploma.MaxLength = 0
				colvarLinkDiploma.AutoIncrement = False
				colvarLinkDiploma.IsNullable = True
				colvarLinkDiploma.IsPrimaryKey = False
				colvarLinkDiploma.IsForeignKey = False
				colvarLinkDiploma.IsReadOnly = False
				schema.Columns.Add(colvarLinkDiploma)

				Dim colvarLinkCertificado As New TableSchema.TableColumn(schema)
				colvarLinkCertificado.ColumnName = "LinkCertificado"
				colvarLinkCertificado.DataType = DbType.String
				colvarLinkCertificado.MaxLength = 0
				colvarLinkCertificado.AutoIncrement = False
				colvarLinkCertificado.IsNullable = True
				colvarLinkCertificado.IsPrimaryKey = False
				colvarLinkCertificado.IsForeignKey = False
				colvarLinkCertificado.IsReadOnly = False
				schema.Columns.Add(colvarLinkCertificado)

				' CertificadoDiplomaDL54 is the last column added, giving it index 22.
				Dim colvarCertificadoDiplomaDL54 As New TableSchema.TableColumn(schema)
				colvarCertificadoDiplomaDL54.ColumnName = "CertificadoDiplomaDL54"
				colvarCertificadoDiplomaDL54.DataType = DbType.String
				colvarCertificadoDiplomaDL54.MaxLength = 0
				colvarCertificadoDiplomaDL54.AutoIncrement = False
				colvarCertificadoDiplomaDL54.IsNullable = True
				colvarCertificadoDiplomaDL54.IsPrimaryKey = False
				colvarCertificadoDiplomaDL54.IsForeignKey = False
				colvarCertificadoDiplomaDL54.IsReadOnly = False
				schema.Columns.Add(colvarCertificadoDiplomaDL54)

				' BaseSchema is set before registration, so the finished table is what Schema
				' returns. All twenty-three columns must already be in schema.Columns here.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_Habilitacoes3CicloCEF", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through the Schema property so the table is built on demand before the query is
		''' created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' XmlAttribute names match the property names. Properties over String columns write
		''' whatever is stored, while the Nullable-backed ones write their mapped value.
		''' </summary>
		<XmlAttribute("Pk_Habilitacoes3CicloCEF")> _
		Public Property Pk_Habilitacoes3CicloCEF() As Integer
			Get
				' The key column is not nullable, so it is read directly as Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_Habilitacoes3CicloCEF)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Habilitacoes3CicloCEF, value)
			End Set
		End Property

		''' <summary>
		''' A null DataConclusao reads as 1 January 1900, so a real date of 1900-01-01 looks the
		''' same as a missing date. DataConclusaoHasValue separates the two.
		''' </summary>
		<XmlAttribute("DataConclusao")> _
		Public Property DataConclusao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' The setter always writes a real date. Null can only be stored by setting
				' DataConclusaoHasValue to False.
				SetColumnValue(Columns.DataConclusao, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore leaves this flag out of the XML, where only the DataConclusao attribute
		''' appears.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataConclusaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to null. True writes 1900-01-01 only if the column is
				' null. For example, with 2020-06-30 stored, True keeps 2020-06-30, while False
				' and then True gives 1900-01-01.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao)
				If Not value Then
					SetColumnValue(Columns.DataConclusao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataConclusao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same 1900-01-01 mapping for a null DataDiploma as for DataConclusao.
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
				SetColumnValue(Columns.DataDiploma, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataDiplomaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDiploma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same three cases as DataConclusaoHasValue: False gives null, True on null gives
				' 1900-01-01, and True on a date leaves it unchanged.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDiploma)
				If Not value Then
					SetColumnValue(Columns.DataDiploma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataDiploma, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_Aluno reads as 0, so callers that need to know whether a student is linked
		''' should check Fk_AlunoHasValue.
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
				' True on a null column stores 0, making the foreign key non-null with a value not
				' taken from D_Aluno. False stores null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_Curso reads as 0, so 0 here means no course link or a stored key of 0.
		''' </summary>
		<XmlAttribute("Fk_Curso")> _
		Public Property Fk_Curso() As Integer
			Get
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
				' False stores null, True on null stores 0, and True on an existing key leaves it
				' unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
				If Not value Then
					SetColumnValue(Columns.Fk_Curso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Curso, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null passes straight through from a String column; no empty-string mapping is applied.
		''' </summary>
		<XmlAttribute("NomeCurso")> _
		Public Property NomeCurso() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeCurso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeCurso, value)
			End Set
		End Property

		<XmlAttribute("Ect")> _
		Public Property Ect() As String
			Get
				Return GetColumnValue(Of String)(Columns.Ect)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Ect, value)
			End Set
		End Property

		<XmlAttribute("Paf")> _
		Public Property Paf() As String
			Get
				Return GetColumnValue(Of String)(Columns.Paf)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Paf, value)
			End Set
		End Property

		''' <summary>
		''' Stored as text; no numeric conversion or range check happens on read or write.
		''' </summary>
		<XmlAttribute("MediaSociocultural")> _
		Public Property MediaSociocultural() As String
			Get
				Return GetColumnValue(Of String)(Columns.MediaSociocultural)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MediaSociocultural, value)
			End Set
		End Property

		<XmlAttribute("MediaCientifica")> _
		Public Property MediaCientifica() As String
			Get
				Return GetColumnValue(Of String)(Columns.MediaCientifica)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MediaCientifica, value)
			End Set
		End Property

		<XmlAttribute("MediaTecnologica")> _
		Public Property MediaTecnologica() As String
			Get
				Return GetColumnValue(Of String)(Columns.MediaTecnologica)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MediaTecnologica, value)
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

		<XmlAttribute("Folha")> _
		Public Property Folha() As String
			Get
				Return GetColumnValue(Of String)(Columns.Folha)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Folha, value)
			End Set
		End Property

		''' <summary>
		''' A null NumeroDocumentoDiploma reads as 0, so a stored 0 and a missing number look alike
		''' without NumeroDocumentoDiplomaHasValue.
		''' </summary>
		<XmlAttribute("NumeroDocumentoDiploma")> _
		Public Property NumeroDocumentoDiploma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDocumentoDiploma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroDocumentoDiploma, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroDocumentoDiplomaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDocumentoDiploma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the number to null. Setting True on a null column stores 0,
				' and on an existing number, for example 17, keeps 17.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDocumentoDiploma)
				If Not value Then
					SetColumnValue(Columns.NumeroDocumentoDiploma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroDocumentoDiploma, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A string column, unlike NumeroDocumentoDiploma, so null is returned as null.
		''' </summary>
		<XmlAttribute("CodigoDocumentoDiploma")> _
		Public Property CodigoDocumentoDiploma() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoDocumentoDiploma)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoDocumentoDiploma, value)
			End Set
		End Property

		<XmlAttribute("PasseJovemDiploma")> _
		Public Property PasseJovemDiploma() As String
			Get
				Return GetColumnValue(Of String)(Columns.PasseJovemDiploma)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PasseJovemDiploma, value)
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 mapping as NumeroDocumentoDiploma, for the certificate number.
		''' </summary>
		<XmlAttribute("NumeroDocumentoCertificado")> _
		Public Property NumeroDocumentoCertificado() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDocumentoCertificado)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroDocumentoCertificado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroDocumentoCertificadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDocumentoCertificado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Three cases as for the diploma number: False gives null, True on null gives 0,
				' and True on a number leaves it.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDocumentoCertificado)
				If Not value Then
					SetColumnValue(Columns.NumeroDocumentoCertificado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroDocumentoCertificado, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String column; null and text pass through without mapping.
		''' </summary>
		<XmlAttribute("CodigoDocumentoCertificado")> _
		Public Property CodigoDocumentoCertificado() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoDocumentoCertificado)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoDocumentoCertificado, value)
			End Set
		End Property

		<XmlAttribute("PasseJovemCertificado")> _
		Public Property PasseJovemCertificado() As String
			Get
				Return GetColumnValue(Of String)(Columns.PasseJovemCertificado)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PasseJovemCertificado, value)
			End Set
		End Property

		<XmlAttribute("AreaExperienciasDesenvolvidasPIT")> _
		Public Property AreaExperienciasDesenvolvidasPIT() As String
			Get
				Return GetColumnValue(Of String)(Columns.AreaExperienciasDesenvolvidasPIT)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AreaExperienciasDesenvolvidasPIT, value)
			End Set
		End Property

		''' <summary>
		''' LinkDiploma and LinkCertificado are plain strings; nothing here checks their format.
		''' </summary>
		<XmlAttribute("LinkDiploma")> _
		Public Property LinkDiploma() As String
			Get
				Return GetColumnValue(Of String)(Columns.LinkDiploma)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.LinkDiploma, value)
			End Set
		End Property

		<XmlAttribute("LinkCertificado")> _
		Public Property LinkCertificado() As String
			Get
				Return GetColumnValue(Of String)(Columns.LinkCertificado)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.LinkCertificado, value)
			End Set
		End Property

		''' <summary>
		''' The property for the last column, index 22; the string passes through unchanged.
		''' </summary>
		<XmlAttribute("CertificadoDiplomaDL54")> _
		Public Property CertificadoDiplomaDL54() As String
			Get
				Return GetColumnValue(Of String)(Columns.CertificadoDiplomaDL54)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CertificadoDiplomaDL54, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed column properties read Schema.Columns by position, so each index must track the
		''' addition order in GetTableSchema; 0 is the primary key.
		''' </summary>
		Public Shared ReadOnly Property Pk_Habilitacoes3CicloCEFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 is DataConclusao, the first column added after the key.
		''' </summary>
		Public Shared ReadOnly Property DataConclusaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataDiplomaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is FK_Curso, added after the key, the two date columns and FK_Aluno.
		''' </summary>
		Public Shared ReadOnly Property Fk_CursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NomeCursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property EctColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property PafColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Indexes 8 to 10 are the three Media string columns, in the order Sociocultural,
		''' Cientifica, Tecnologica.
		''' </summary>
		Public Shared ReadOnly Property MediaSocioculturalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property MediaCientificaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property MediaTecnologicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property LivroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property FolhaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Index 13 is NumeroDocumentoDiploma, the first column after Livro (11) and Folha (12).
		''' </summary>
		Public Shared ReadOnly Property NumeroDocumentoDiplomaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoDocumentoDiplomaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property PasseJovemDiplomaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		''' <summary>
		''' Index 16 is NumeroDocumentoCertificado, which follows the three diploma document columns
		''' at 13 to 15.
		''' </summary>
		Public Shared ReadOnly Property NumeroDocumentoCertificadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoDocumentoCertificadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property PasseJovemCertificadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property AreaExperienciasDesenvolvidasPITColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property LinkDiplomaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property LinkCertificadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		''' <summary>
		''' Index 22 is the last of the twenty-three columns, CertificadoDiplomaDL54.
		''' </summary>
		Public Shared ReadOnly Property CertificadoDiplomaDL54Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the column-name strings used by GetColumnValue, SetColumnValue and
		''' LoadByParam. Each must equal a ColumnName in GetTableSchema. Field names and strings can
		''' differ in case, as with Fk_Curso holding "FK_Curso"; the string is what is used.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to have at least one instance member, so this
			''' unused field lets a type of only shared fields compile.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Habilitacoes3CicloCEF As String = "PK_Habilitacoes3CicloCEF"
			Public Shared DataConclusao As String = "DataConclusao"
			Public Shared DataDiploma As String = "DataDiploma"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Curso As String = "FK_Curso"
			Public Shared NomeCurso As String = "NomeCurso"
			Public Shared Ect As String = "Ect"
			Public Shared Paf As String = "Paf"
			Public Shared MediaSociocultural As String = "MediaSociocultural"
			Public Shared MediaCientifica As String = "MediaCientifica"
			Public Shared MediaTecnologica As String = "MediaTecnologica"
			Public Shared Livro As String = "Livro"
			Public Shared Folha As String = "Folha"
			Public Shared NumeroDocumentoDiploma As String = "NumeroDocumentoDiploma"
			Public Shared CodigoDocumentoDiploma As String = "CodigoDocumentoDiploma"
			Public Shared PasseJovemDiploma As String = "PasseJovemDiploma"
			Public Shared NumeroDocumentoCertificado As String = "NumeroDocumentoCertificado"
			Public Shared CodigoDocumentoCertificado As String = "CodigoDocumentoCertificado"
			Public Shared PasseJovemCertificado As String = "PasseJovemCertificado"
			Public Shared AreaExperienciasDesenvolvidasPIT As String = "AreaExperienciasDesenvolvidasPIT"
			Public Shared LinkDiploma As String = "LinkDiploma"
			Public Shared LinkCertificado As String = "LinkCertificado"
			Public Shared CertificadoDiplomaDL54 As String = "CertificadoDiplomaDL54"
		End Structure
#End Region
	End Class
End Namespace
