Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the DocumentosAlunos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DocumentosAluno
		Inherits ActiveRecord(Of DocumentosAluno)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds or reuses the shared schema, applies the column defaults, and marks the record
		''' new, so saving it inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Uses ForceDefaults in place of SetDefaults, and only when useDatabaseDefaults is True.
		''' Otherwise the record starts without defaults, but it is still marked new.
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
		''' Loads the document whose primary key equals keyID. The schema must exist first so the
		''' key column can be found, and no MarkNew call is made here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column and value rather than by key. Pass a name from the Columns
		''' structure, such as Columns.Fk_Aluno.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called at the start of each constructor and by Schema, so the table description exists
		''' before any column access.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Creates the schema lazily when BaseSchema is still Nothing, so shared members can be
		''' used without constructing a record.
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
		''' Builds the column list only while IsSchemaInitialized is false, then stores it in
		''' BaseSchema and registers it with the SubSonicProviderImagens provider. Columns are added
		''' in the order the typed column properties index them: 0 through 6.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("DocumentosAlunos", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_DocumentoAluno As New TableSchema.TableColumn(schema)
				colvarPk_DocumentoAluno.ColumnName = "PK_DocumentoAluno"
				colvarPk_DocumentoAluno.DataType = DbType.Int32
				colvarPk_DocumentoAluno.MaxLength = 0
				' The key is auto-increment and non-nullable, so new documents get their key from
				' the database when inserted.
				colvarPk_DocumentoAluno.AutoIncrement = True
				colvarPk_DocumentoAluno.IsNullable = False
				colvarPk_DocumentoAluno.IsPrimaryKey = True
				colvarPk_DocumentoAluno.IsForeignKey = False
				colvarPk_DocumentoAluno.IsReadOnly = False
				schema.Columns.Add(colvarPk_DocumentoAluno)

				Dim colvarDataDocumento As New TableSchema.TableColumn(schema)
				colvarDataDocumento.ColumnName = "DataDocumento"
				colvarDataDocumento.DataType = DbType.DateTime
				colvarDataDocumento.MaxLength = 0
				colvarDataDocumento.AutoIncrement = False
				' The date is nullable in the schema. The DataDocumento property maps null to a
				' fixed placeholder date and exposes DataDocumentoHasValue.
				colvarDataDocumento.IsNullable = True
				colvarDataDocumento.IsPrimaryKey = False
				colvarDataDocumento.IsForeignKey = False
				colvarDataDocumento.IsReadOnly = False
				schema.Columns.Add(colvarDataDocumento)

				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = False
				colvarFk_Aluno.IsReadOnly = False
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarAssunto As New TableSchema.TableColumn(schema)
				colvarAssunto.ColumnName = "Assunto"
				colvarAssunto.DataType = DbType.String
				' Assunto allows up to 500 characters, while the two text columns below allow 255.
				colvarAssunto.MaxLength = 500
				colvarAssunto.AutoIncrement = False
				colvarAssunto.IsNullable = True
				colvarAssunto.IsPrimaryKey = False
				colvarAssunto.IsForeignKey = False
				colvarAssunto.IsReadOnly = False
				schema.Columns.Add(colvarAssunto)

				Dim colvarDocumento As New TableSchema.TableColumn(schema)
				colvarDocumento.ColumnName = "Documento"
				colvarDocumento.DataType = DbType.Binary
				colvarDocumento.MaxLength = 0
				colvarDocumento.AutoIncrement = False
				colvarDocumento.IsNullable = True
				colvarDocumento.IsPrimaryKey = False
				colvarDocumento.IsForeignKey = False
				colvarDocumento.IsReadOnly = False
				schema.Columns.Add(colvarDocumento)

				Dim colvarEntidade As New TableSchema.TableColumn(schema)
				colvarEntidade.ColumnName = "Entidade"
				colvarEntidade.DataType = DbType.String
				colvarEntidade.MaxLength = 255
				colvarEntidade.AutoIncrement = False
				colvarEntidade.IsNullable = True
				colvarEntidade.IsPrimaryKey = False
				colvarEntidade.IsForeignKey = False
				colvarEntidade.IsReadOnly = False
				schema.Columns.Add(colvarEntidade)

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

				BaseSchema = schema
				' Registers the description under the table name with the same provider that
				' DB.Provider returns.
				DataService.Providers("SubSonicProviderImagens").AddSchema("DocumentosAlunos", schema)
			End If
		End Sub

		''' <summary>
		''' Reads Schema, so it works even when no record has been created yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DocumentoAluno")> _
		Public Property Pk_DocumentoAluno() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_DocumentoAluno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DocumentoAluno, value)
			End Set
		End Property

		<XmlAttribute("DataDocumento")> _
		Public Property DataDocumento() As DateTime
			Get
				' A null date reads as 1 January 1900 rather than Nothing. A caller that compares
				' against that date cannot tell a real 1900-01-01 from a missing one, so check
				' DataDocumentoHasValue instead.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDocumento)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataDocumento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataDocumentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDocumento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the date to Nothing. Setting True on a null date writes
				' 1900-01-01, the same value the getter reports for null. Setting True on an
				' existing date leaves it unchanged.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDocumento)
				If Not value Then
					SetColumnValue(Columns.DataDocumento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataDocumento, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' A null student link reads as 0. Fk_AlunoHasValue distinguishes a null from a
				' stored 0.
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
				' False writes Nothing. True fills in 0 only when the column is null, so an
				' existing value such as 42 stays 42.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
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
		''' No HasValue flags exist for the Byte() and String properties, because those types can
		''' already hold Nothing.
		''' </summary>
		<XmlAttribute("Documento")> _
		Public Property Documento() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.Documento)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.Documento, value)
			End Set
		End Property

		<XmlAttribute("Entidade")> _
		Public Property Entidade() As String
			Get
				Return GetColumnValue(Of String)(Columns.Entidade)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Entidade, value)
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
		''' Each typed column property returns Schema.Columns at a fixed index. That index must stay
		''' aligned with the Add order in GetTableSchema; if the order changes, a property returns
		''' the wrong column.
		''' </summary>
		Public Shared ReadOnly Property Pk_DocumentoAlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataDocumentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AssuntoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DocumentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property EntidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The Columns structure holds the column names used by the property accessors and by the
		''' column-name constructor. The field x exists because a Visual Basic structure must
		''' declare at least one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_DocumentoAluno As String = "PK_DocumentoAluno"
			Public Shared DataDocumento As String = "DataDocumento"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Assunto As String = "Assunto"
			Public Shared Documento As String = "Documento"
			Public Shared Entidade As String = "Entidade"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
		End Structure
#End Region
	End Class
End Namespace
