Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_AlunosBlocosReuniaoEncarregadoEducacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AlunosBlocosReuniaoEncarregadoEducacao
		Inherits ActiveRecord(Of AlunosBlocosReuniaoEncarregadoEducacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a fresh, unsaved row. The schema comes first because SetDefaults and MarkNew work
		''' against the registered column list. Defaults come next, and the new-record flag is set
		''' last so that a later save inserts rather than updates.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. Passing True
		''' applies the database defaults instead; passing False leaves the columns unset before the
		''' row is marked new.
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
		''' Loads an existing row by its primary key value. MarkNew is not called here, so the
		''' record keeps the state the load gives it.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row whose named column equals the given value. The column name is expected to be
		''' one of the strings in the Columns structure.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor that builds and registers the schema if none has been stored yet. Because
		''' of this, CreateQuery and the typed column properties get a populated table even when no
		''' instance was constructed first.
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
		''' Builds the table description only once; the IsSchemaInitialized guard turns the calls
		''' from every constructor into no-ops after the first. The order of the Add calls fixes
		''' each column's index, which the Typed Columns accessors read by position: 0 is the key, 1
		''' is FK_BlocoReuniaoEncarregadoEducacao and 2 is FK_Aluno.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_AlunosBlocosReuniaoEncarregadoEducacao", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_AlunosBlocosReuniaoEncarregadoEducacao As New TableSchema.TableColumn(schema)
				colvarPk_AlunosBlocosReuniaoEncarregadoEducacao.ColumnName = "PK_AlunosBlocosReuniaoEncarregadoEducacao"
				colvarPk_AlunosBlocosReuniaoEncarregadoEducacao.DataType = DbType.Int32
				colvarPk_AlunosBlocosReuniaoEncarregadoEducacao.MaxLength = 0
				' The key is generated by the database on insert, and it is the only column
				' declared non-nullable.
				colvarPk_AlunosBlocosReuniaoEncarregadoEducacao.AutoIncrement = True
				colvarPk_AlunosBlocosReuniaoEncarregadoEducacao.IsNullable = False
				colvarPk_AlunosBlocosReuniaoEncarregadoEducacao.IsPrimaryKey = True
				colvarPk_AlunosBlocosReuniaoEncarregadoEducacao.IsForeignKey = False
				colvarPk_AlunosBlocosReuniaoEncarregadoEducacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_AlunosBlocosReuniaoEncarregadoEducacao)

				Dim colvarFk_BlocoReuniaoEncarregadoEducacao As New TableSchema.TableColumn(schema)
				colvarFk_BlocoReuniaoEncarregadoEducacao.ColumnName = "FK_BlocoReuniaoEncarregadoEducacao"
				colvarFk_BlocoReuniaoEncarregadoEducacao.DataType = DbType.Int32
				colvarFk_BlocoReuniaoEncarregadoEducacao.MaxLength = 0
				colvarFk_BlocoReuniaoEncarregadoEducacao.AutoIncrement = False
				colvarFk_BlocoReuniaoEncarregadoEducacao.IsNullable = True
				colvarFk_BlocoReuniaoEncarregadoEducacao.IsPrimaryKey = False
				colvarFk_BlocoReuniaoEncarregadoEducacao.IsForeignKey = False
				colvarFk_BlocoReuniaoEncarregadoEducacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_BlocoReuniaoEncarregadoEducacao)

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

				' The schema is kept in the shared base schema and also registered with the named
				' provider under the table name. That registration lets queries built from this
				' table resolve it through the provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_AlunosBlocosReuniaoEncarregadoEducacao", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema rather than BaseSchema, so the table is built first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_AlunosBlocosReuniaoEncarregadoEducacao")> _
		Public Property Pk_AlunosBlocosReuniaoEncarregadoEducacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_AlunosBlocosReuniaoEncarregadoEducacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AlunosBlocosReuniaoEncarregadoEducacao, value)
			End Set
		End Property

		<XmlAttribute("Fk_BlocoReuniaoEncarregadoEducacao")> _
		Public Property Fk_BlocoReuniaoEncarregadoEducacao() As Integer
			Get
				' A null column comes back as 0, so a 0 here cannot tell null from a stored zero;
				' Fk_BlocoReuniaoEncarregadoEducacaoHasValue makes that distinction. The XML
				' attribute receives this getter's result, so a null is written as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_BlocoReuniaoEncarregadoEducacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_BlocoReuniaoEncarregadoEducacao, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. Setting False clears the column to null. Setting True turns a null
		''' into 0 and leaves an existing value alone, so 7 stays 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_BlocoReuniaoEncarregadoEducacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_BlocoReuniaoEncarregadoEducacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_BlocoReuniaoEncarregadoEducacao)
				If Not value Then
					SetColumnValue(Columns.Fk_BlocoReuniaoEncarregadoEducacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_BlocoReuniaoEncarregadoEducacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' Same null-to-0 mapping as the block column: an unset FK_Aluno reads as 0, and
				' Fk_AlunoHasValue tells the two cases apart.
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

		''' <summary>
		''' False writes null. True only acts when the column is null, replacing it with 0, so
		''' calling it on a row holding 42 changes nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes by position, so it must stay in step with the Add order in GetTableSchema.
		''' Inserting a column earlier in that method would shift what every accessor here returns.
		''' </summary>
		Public Shared ReadOnly Property Pk_AlunosBlocosReuniaoEncarregadoEducacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_BlocoReuniaoEncarregadoEducacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' VB requires a structure to declare at least one instance member, and x provides it. The
		''' shared strings are the database column names, upper-case PK_/FK_ prefixes included, and
		''' must match the ColumnName values in GetTableSchema exactly.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_AlunosBlocosReuniaoEncarregadoEducacao As String = "PK_AlunosBlocosReuniaoEncarregadoEducacao"
			Public Shared Fk_BlocoReuniaoEncarregadoEducacao As String = "FK_BlocoReuniaoEncarregadoEducacao"
			Public Shared Fk_Aluno As String = "FK_Aluno"
		End Structure
#End Region
	End Class
End Namespace
