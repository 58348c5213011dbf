Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the DossierPAP_AlunoProfissional table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DossierPAP_AlunoProfissional
		Inherits ActiveRecord(Of DossierPAP_AlunoProfissional)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Prepares an unsaved record. SetSQLProps comes first so that SetDefaults has the column
		''' list to work on, and MarkNew then flags the instance for insertion rather than update.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False skips defaults completely. Passing True uses ForceDefaults rather than the
		''' SetDefaults call the other constructors make.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The single place where the parameterless, key and column constructors apply SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches one row by PK_DossierPAPAlunoProfissional. Values read by the load replace the
		''' defaults set just before it.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Looks a row up by a column name and value. For example, Columns.Fk_MatriculaAlunoPAP
		''' with 7 selects by FK_MatriculaAlunoPAP equal to 7.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Must run before any column access. Repeated calls are cheap because GetTableSchema
		''' checks IsSchemaInitialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor. When BaseSchema is still Nothing, it builds the schema before returning,
		''' so static callers never see an empty schema.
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
		''' Builds the column list only once per type. Positions 0 to 5 follow the Add order below,
		''' and the typed column properties depend on that order, so any insertion or reordering
		''' must be mirrored there.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table is bound to the "SubSonicProviderImagens" provider and the dbo schema.
				' These names must match the real database for generated queries to resolve.
				Dim schema As New TableSchema.Table("DossierPAP_AlunoProfissional", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-increment, non-null primary key. A new record gets its value from the
				' database when it is saved.
				Dim colvarPk_DossierPAPAlunoProfissional As New TableSchema.TableColumn(schema)
				colvarPk_DossierPAPAlunoProfissional.ColumnName = "PK_DossierPAPAlunoProfissional"
				colvarPk_DossierPAPAlunoProfissional.DataType = DbType.Int32
				colvarPk_DossierPAPAlunoProfissional.MaxLength = 0
				colvarPk_DossierPAPAlunoProfissional.AutoIncrement = True
				colvarPk_DossierPAPAlunoProfissional.IsNullable = False
				colvarPk_DossierPAPAlunoProfissional.IsPrimaryKey = True
				colvarPk_DossierPAPAlunoProfissional.IsForeignKey = False
				colvarPk_DossierPAPAlunoProfissional.IsReadOnly = False
				schema.Columns.Add(colvarPk_DossierPAPAlunoProfissional)

				' Nullable date. The Data property turns null into 1 January 1900 when read.
				Dim colvarData As New TableSchema.TableColumn(schema)
				colvarData.ColumnName = "Data"
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = False
				colvarData.IsNullable = True
				colvarData.IsPrimaryKey = False
				colvarData.IsForeignKey = False
				colvarData.IsReadOnly = False
				schema.Columns.Add(colvarData)

				' Nullable integer, exposed as 0 when null. Fk_MatriculaAlunoPAPHasValue reports
				' whether a value is really present.
				Dim colvarFk_MatriculaAlunoPAP As New TableSchema.TableColumn(schema)
				colvarFk_MatriculaAlunoPAP.ColumnName = "FK_MatriculaAlunoPAP"
				colvarFk_MatriculaAlunoPAP.DataType = DbType.Int32
				colvarFk_MatriculaAlunoPAP.MaxLength = 0
				colvarFk_MatriculaAlunoPAP.AutoIncrement = False
				colvarFk_MatriculaAlunoPAP.IsNullable = True
				colvarFk_MatriculaAlunoPAP.IsPrimaryKey = False
				colvarFk_MatriculaAlunoPAP.IsForeignKey = False
				colvarFk_MatriculaAlunoPAP.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatriculaAlunoPAP)

				Dim colvarAssunto As New TableSchema.TableColumn(schema)
				colvarAssunto.ColumnName = "Assunto"
				colvarAssunto.DataType = DbType.String
				colvarAssunto.MaxLength = 255
				colvarAssunto.AutoIncrement = False
				colvarAssunto.IsNullable = True
				colvarAssunto.IsPrimaryKey = False
				colvarAssunto.IsForeignKey = False
				colvarAssunto.IsReadOnly = False
				schema.Columns.Add(colvarAssunto)

				' Binary attachment column whose MaxLength is 0, the value also given to the
				' integer and date columns.
				Dim colvarFicheiroAnexo As New TableSchema.TableColumn(schema)
				colvarFicheiroAnexo.ColumnName = "FicheiroAnexo"
				colvarFicheiroAnexo.DataType = DbType.Binary
				colvarFicheiroAnexo.MaxLength = 0
				colvarFicheiroAnexo.AutoIncrement = False
				colvarFicheiroAnexo.IsNullable = True
				colvarFicheiroAnexo.IsPrimaryKey = False
				colvarFicheiroAnexo.IsForeignKey = False
				colvarFicheiroAnexo.IsReadOnly = False
				schema.Columns.Add(colvarFicheiroAnexo)

				Dim colvarNomeFicheiro As New TableSchema.TableColumn(schema)
				colvarNomeFicheiro.ColumnName = "NomeFicheiro"
				colvarNomeFicheiro.DataType = DbType.String
				colvarNomeFicheiro.MaxLength = 255
				colvarNomeFicheiro.AutoIncrement = False
				colvarNomeFicheiro.IsNullable = True
				colvarNomeFicheiro.IsPrimaryKey = False
				colvarNomeFicheiro.IsForeignKey = False
				colvarNomeFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarNomeFicheiro)

				' Stores the finished table in BaseSchema, which satisfies later checks, and
				' registers it with the provider under the same table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("DossierPAP_AlunoProfissional", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a fresh Query on this table. Using Schema means the query works even if no
		''' instance was created before.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' XmlAttribute names control how each property appears as an attribute in XmlSerializer
		''' output.
		''' </summary>
		<XmlAttribute("Pk_DossierPAPAlunoProfissional")> _
		Public Property Pk_DossierPAPAlunoProfissional() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_DossierPAPAlunoProfissional)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DossierPAPAlunoProfissional, value)
			End Set
		End Property

		''' <summary>
		''' Null comes back as 1 January 1900, so callers cannot tell a missing date from a stored
		''' 1900-01-01 without DataHasValue.
		''' </summary>
		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized. False clears the column to null. True fills a null column with 1 January
		''' 1900 and keeps any existing date. For example, a stored 2010-05-03 stays unchanged when
		''' True is assigned.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Returns 0 for a null column. A genuine 0 needs Fk_MatriculaAlunoPAPHasValue to be told
		''' apart.
		''' </summary>
		<XmlAttribute("Fk_MatriculaAlunoPAP")> _
		Public Property Fk_MatriculaAlunoPAP() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoPAP)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatriculaAlunoPAP, value)
			End Set
		End Property

		''' <summary>
		''' False stores null. True stores 0 only if the column is currently null, so existing
		''' values survive.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatriculaAlunoPAPHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoPAP) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoPAP)
				If Not value Then
					SetColumnValue(Columns.Fk_MatriculaAlunoPAP, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatriculaAlunoPAP, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Assunto")> _
		Public Property Assunto() As String
			Get
				Return GetColumnValue(Of String)(Columns.Assunto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Assunto, value)
			End Set
		End Property

		''' <summary>
		''' Under XmlSerializer, this Byte() is emitted as a base64 attribute containing the whole
		''' file content.
		''' </summary>
		<XmlAttribute("FicheiroAnexo")> _
		Public Property FicheiroAnexo() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.FicheiroAnexo)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.FicheiroAnexo, value)
			End Set
		End Property

		<XmlAttribute("NomeFicheiro")> _
		Public Property NomeFicheiro() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeFicheiro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeFicheiro, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 matches the first Add in GetTableSchema. Reading through Schema builds the
		''' schema if needed.
		''' </summary>
		Public Shared ReadOnly Property Pk_DossierPAPAlunoProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaAlunoPAPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AssuntoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property FicheiroAnexoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These names feed GetColumnValue and SetColumnValue and must match the ColumnName strings
		''' in GetTableSchema. For example, Fk_MatriculaAlunoPAP stands for "FK_MatriculaAlunoPAP".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present because a Visual Basic structure must have at least one instance member. The
			''' column names are all Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_DossierPAPAlunoProfissional As String = "PK_DossierPAPAlunoProfissional"
			Public Shared Data As String = "Data"
			Public Shared Fk_MatriculaAlunoPAP As String = "FK_MatriculaAlunoPAP"
			Public Shared Assunto As String = "Assunto"
			Public Shared FicheiroAnexo As String = "FicheiroAnexo"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
		End Structure
#End Region
	End Class
End Namespace
