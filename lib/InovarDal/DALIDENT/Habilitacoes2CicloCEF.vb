Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Habilitacoes2CicloCEF table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Habilitacoes2CicloCEF
		Inherits ActiveRecord(Of Habilitacoes2CicloCEF)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema before anything else, because SetDefaults and MarkNew need the
		''' column definitions. It then applies code-side defaults and marks the instance new, so
		''' saving it inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor never calls InitSetDefaults. True applies database defaults via
		''' ForceDefaults; False leaves the record without any defaults. In both cases the record is
		''' marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Single route to SetDefaults for the constructors that want code-side defaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose primary key equals keyID. No MarkNew here: the instance describes an
		''' existing row, not a new one.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one named column against a value. Use the Columns strings, such as
		''' Columns.Fk_Curso, so the name matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' All constructors and the Schema accessor funnel through here; building happens only once
		''' because of the IsSchemaInitialized check.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor. The first read builds the schema, so the shared members CreateQuery and
		''' the …Column properties work without any instance existing.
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
			' After the first successful build this condition is false, and later calls return
			' without doing any work.
			If Not IsSchemaInitialized Then
				' Table D_Habilitacoes2CicloCEF in schema dbo, on provider
				' SubSonicProviderIdentificacao. Registration at the end uses the same provider
				' name.
				Dim schema As New TableSchema.Table("D_Habilitacoes2CicloCEF", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The add order below fixes the indexes 0 to 11 used by the typed column
				' properties, so a reorder or insertion here must be mirrored there.
				Dim colvarPk_Habilitacoes2CicloCEF As New TableSchema.TableColumn(schema)
				colvarPk_Habilitacoes2CicloCEF.ColumnName = "PK_Habilitacoes2CicloCEF"
				colvarPk_Habilitacoes2CicloCEF.DataType = DbType.Int32
				colvarPk_Habilitacoes2CicloCEF.MaxLength = 0
				' Database-generated key and the only non-nullable column; every other column of
				' this table accepts null.
				colvarPk_Habilitacoes2CicloCEF.AutoIncrement = True
				colvarPk_Habilitacoes2CicloCEF.IsNullable = False
				colvarPk_Habilitacoes2CicloCEF.IsPrimaryKey = True
				colvarPk_Habilitacoes2CicloCEF.IsForeignKey = False
				colvarPk_Habilitacoes2CicloCEF.IsReadOnly = False
				schema.Columns.Add(colvarPk_Habilitacoes2CicloCEF)

				' DataConclusao and DataDiploma are nullable DateTime columns. Their properties
				' substitute 1 January 1900 for null.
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

				' Ect is a string column; MaxLength 0 on all columns means no length limit is
				' declared here.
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

				' Two foreign keys: FK_Aluno to D_Aluno, and FK_Curso to D_Curso.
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

				' The three Media columns are declared DbType.String, so their properties expose
				' text and perform no numeric conversion.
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

				' The only Boolean column. It is nullable, and its property maps null to False.
				Dim colvarRegistoManual As New TableSchema.TableColumn(schema)
				colvarRegistoManual.ColumnName = "RegistoManual"
				colvarRegistoManual.DataType = DbType.Boolean
				colvarRegistoManual.MaxLength = 0
				colvarRegistoManual.AutoIncrement = False
				colvarRegistoManual.IsNullable = True
				colvarRegistoManual.IsPrimaryKey = False
				colvarRegistoManual.IsForeignKey = False
				colvarRegistoManual.IsReadOnly = False
				schema.Columns.Add(colvarRegistoManual)

				' Keeps the schema for the Schema accessor and registers it with the provider
				' under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_Habilitacoes2CicloCEF", schema)
			End If
		End Sub

		''' <summary>
		''' New query over this table. Reading Schema here builds the schema on first use.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Key property; for a record created with MarkNew, the database is what generates its
		''' value, because the column is AutoIncrement.
		''' </summary>
		<XmlAttribute("Pk_Habilitacoes2CicloCEF")> _
		Public Property Pk_Habilitacoes2CicloCEF() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Habilitacoes2CicloCEF)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Habilitacoes2CicloCEF, value)
			End Set
		End Property

		<XmlAttribute("DataConclusao")> _
		Public Property DataConclusao() As DateTime
			Get
				' A null date reads as 1 January 1900, so that date cannot be told apart from null
				' here; use DataConclusaoHasValue. Example: a NULL DataConclusao returns
				' 1900-01-01 and HasValue False.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Any DateTime assigned is stored as given; assigning 1900-01-01 stores that date,
				' not null.
				SetColumnValue(Columns.DataConclusao, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML; serialized output shows a null DataConclusao as 1900-01-01 in the
		''' DataConclusao attribute.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataConclusaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes 1900-01-01 only if the column is null and
				' otherwise keeps the existing date. Example: a stored 2010-06-30 survives True
				' unchanged.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao)
				If Not value Then
					SetColumnValue(Columns.DataConclusao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataConclusao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataDiploma")> _
		Public Property DataDiploma() As DateTime
			Get
				' Same 1900-01-01 substitution for a null DataDiploma; check DataDiplomaHasValue
				' to detect null.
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
				' Same rules as DataConclusaoHasValue: False clears the column to null, and True
				' fills a null with 1900-01-01.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDiploma)
				If Not value Then
					SetColumnValue(Columns.DataDiploma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataDiploma, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Ect")> _
		Public Property Ect() As String
			Get
				' String column read straight through, with no placeholder substitution and no
				' HasValue companion.
				Return GetColumnValue(Of String)(Columns.Ect)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Ect, value)
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' A null FK_Aluno reads as 0, which is indistinguishable from a stored 0 without
				' Fk_AlunoHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Assigning 0 stores 0 rather than null; clear the column through Fk_AlunoHasValue
				' = False.
				SetColumnValue(Columns.Fk_Aluno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null; True writes 0 only when the column is null. Example: a stored
				' 17 stays 17 after True.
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
				' Null FK_Curso reads as 0; use Fk_CursoHasValue to tell them apart.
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
				' False clears to null, and True fills a null with 0 while keeping an existing id.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
				If Not value Then
					SetColumnValue(Columns.Fk_Curso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Curso, 0)
				End If
			End Set
		End Property

		<XmlAttribute("MediaCientifica")> _
		Public Property MediaCientifica() As String
			Get
				' Text is stored and returned as is; any averaging or formatting is not done in
				' this class.
				Return GetColumnValue(Of String)(Columns.MediaCientifica)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MediaCientifica, value)
			End Set
		End Property

		<XmlAttribute("MediaSociocultural")> _
		Public Property MediaSociocultural() As String
			Get
				Return GetColumnValue(Of String)(Columns.MediaSociocultural)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MediaSociocultural, value)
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

		<XmlAttribute("NomeCurso")> _
		Public Property NomeCurso() As String
			Get
				' Plain string column, stored independently of Fk_Curso in this class.
				Return GetColumnValue(Of String)(Columns.NomeCurso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeCurso, value)
			End Set
		End Property

		<XmlAttribute("Paf")> _
		Public Property Paf() As String
			Get
				' Plain string pass-through, like the other text columns.
				Return GetColumnValue(Of String)(Columns.Paf)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Paf, value)
			End Set
		End Property

		<XmlAttribute("RegistoManual")> _
		Public Property RegistoManual() As Boolean
			Get
				' A null RegistoManual reads as False, so False is ambiguous;
				' RegistoManualHasValue distinguishes a stored False from null.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RegistoManual, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RegistoManualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null, and True writes False only when the column is null. Because
				' of that, setting HasValue True never turns the flag itself on.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If Not value Then
					SetColumnValue(Columns.RegistoManual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RegistoManual, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the key column, the first one added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_Habilitacoes2CicloCEFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Indexes 1 and 2 are the two date columns, in the order they were added.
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

		Public Shared ReadOnly Property EctColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property MediaCientificaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property MediaSocioculturalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property MediaTecnologicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property NomeCursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property PafColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Index 11 is the last column; the table has twelve columns, indexed 0 to 11.
		''' </summary>
		Public Shared ReadOnly Property RegistoManualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings used by every property accessor and by LoadByParam. Each must equal
		''' the ColumnName in GetTableSchema, including the upper-case PK_ and FK_ prefixes that the
		''' property names do not use.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Habilitacoes2CicloCEF As String = "PK_Habilitacoes2CicloCEF"
			Public Shared DataConclusao As String = "DataConclusao"
			Public Shared DataDiploma As String = "DataDiploma"
			Public Shared Ect As String = "Ect"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Curso As String = "FK_Curso"
			Public Shared MediaCientifica As String = "MediaCientifica"
			Public Shared MediaSociocultural As String = "MediaSociocultural"
			Public Shared MediaTecnologica As String = "MediaTecnologica"
			Public Shared NomeCurso As String = "NomeCurso"
			Public Shared Paf As String = "Paf"
			Public Shared RegistoManual As String = "RegistoManual"
		End Structure
#End Region
	End Class
End Namespace
