Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_DisciplinaENE table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DisciplinaENE
		Inherits ActiveRecord(Of DisciplinaENE)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank C_DisciplinaENE record. The order matters: the schema is built first,
		''' then SetDefaults fills the defaults, and MarkNew makes a later save insert the row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' The Boolean argument selects database defaults through ForceDefaults. With False,
		''' neither ForceDefaults nor SetDefaults runs before MarkNew.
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
		''' keyID is matched against PK_DisciplinaEnes, the primary key of this table. It is not
		''' matched against the PK_Disciplina column, which is a plain field here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be one of the Columns strings. For example, Columns.Fk_Disciplina with
		''' an integer value loads a row by that column.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before touching column values, so the schema is registered
		''' before SetDefaults, LoadByKey or LoadByParam runs.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' If BaseSchema has not been set yet, this builds it on demand, so static callers such as
		''' the typed column properties never see Nothing.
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
		''' Defines eight columns once, guarded by IsSchemaInitialized. The order in which they are
		''' appended here fixes the indexes 0 to 7 used by the typed column properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("C_DisciplinaENE", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' PK_DisciplinaEnes is the auto-increment, non-nullable key. Every other column in
				' this table is nullable.
				Dim colvarPk_DisciplinaEnes As New TableSchema.TableColumn(schema)
				colvarPk_DisciplinaEnes.ColumnName = "PK_DisciplinaEnes"
				colvarPk_DisciplinaEnes.DataType = DbType.Int32
				colvarPk_DisciplinaEnes.MaxLength = 0
				colvarPk_DisciplinaEnes.AutoIncrement = True
				colvarPk_DisciplinaEnes.IsNullable = False
				colvarPk_DisciplinaEnes.IsPrimaryKey = True
				colvarPk_DisciplinaEnes.IsForeignKey = False
				colvarPk_DisciplinaEnes.IsReadOnly = False
				schema.Columns.Add(colvarPk_DisciplinaEnes)

				' The schema flags none of the FK_ columns as foreign keys, so to this class they
				' are plain nullable integers that expose a HasValue companion.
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

				' Codigo, CodDisciplinaStr and CodDisciplina are all nullable strings. Their
				' properties pass Nothing straight through instead of substituting a default.
				Dim colvarCodigo As New TableSchema.TableColumn(schema)
				colvarCodigo.ColumnName = "Codigo"
				colvarCodigo.DataType = DbType.String
				colvarCodigo.MaxLength = 0
				colvarCodigo.AutoIncrement = False
				colvarCodigo.IsNullable = True
				colvarCodigo.IsPrimaryKey = False
				colvarCodigo.IsForeignKey = False
				colvarCodigo.IsReadOnly = False
				schema.Columns.Add(colvarCodigo)

				Dim colvarCodDisciplinaStr As New TableSchema.TableColumn(schema)
				colvarCodDisciplinaStr.ColumnName = "CodDisciplinaStr"
				colvarCodDisciplinaStr.DataType = DbType.String
				colvarCodDisciplinaStr.MaxLength = 0
				colvarCodDisciplinaStr.AutoIncrement = False
				colvarCodDisciplinaStr.IsNullable = True
				colvarCodDisciplinaStr.IsPrimaryKey = False
				colvarCodDisciplinaStr.IsForeignKey = False
				colvarCodDisciplinaStr.IsReadOnly = False
				schema.Columns.Add(colvarCodDisciplinaStr)

				Dim colvarCodDisciplina As New TableSchema.TableColumn(schema)
				colvarCodDisciplina.ColumnName = "CodDisciplina"
				colvarCodDisciplina.DataType = DbType.String
				colvarCodDisciplina.MaxLength = 0
				colvarCodDisciplina.AutoIncrement = False
				colvarCodDisciplina.IsNullable = True
				colvarCodDisciplina.IsPrimaryKey = False
				colvarCodDisciplina.IsForeignKey = False
				colvarCodDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarCodDisciplina)

				' This PK_Disciplina column is an ordinary nullable integer in this table, not
				' part of the primary key. Its property returns 0 when the column is null.
				Dim colvarPk_Disciplina As New TableSchema.TableColumn(schema)
				colvarPk_Disciplina.ColumnName = "PK_Disciplina"
				colvarPk_Disciplina.DataType = DbType.Int32
				colvarPk_Disciplina.MaxLength = 0
				colvarPk_Disciplina.AutoIncrement = False
				colvarPk_Disciplina.IsNullable = True
				colvarPk_Disciplina.IsPrimaryKey = False
				colvarPk_Disciplina.IsForeignKey = False
				colvarPk_Disciplina.IsReadOnly = False
				schema.Columns.Add(colvarPk_Disciplina)

				' Publishes the finished schema to BaseSchema and registers it with the
				' SubSonicProviderEnsinoBasico provider as C_DisciplinaENE.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("C_DisciplinaENE", schema)
			End If
		End Sub

		''' <summary>
		''' Going through the Schema property ensures the column definitions exist before the Query
		''' is built on them.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DisciplinaEnes")> _
		Public Property Pk_DisciplinaEnes() As Integer
			Get
				' The key is read directly as Integer, with no null handling, because
				' GetTableSchema declares the column non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_DisciplinaEnes)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DisciplinaEnes, value)
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' A null FK_Disciplina reads as 0, so a row with no value looks the same as one
				' that stores 0 unless Fk_DisciplinaHasValue is checked.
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

		''' <summary>
		''' XmlIgnore keeps this flag out of XML, so serialized output carries only Fk_Disciplina,
		''' which is 0 when the column is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to null. True writes 0 only if the column is currently
				' null. For example, a stored 7 stays 7, while null becomes 0.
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
				' Uses the same null-as-0 mapping as Fk_Disciplina. Check
				' Fk_GrupoOpcaoDisciplinarHasValue before treating 0 as a real value.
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
				' Turning the flag on never overwrites an existing value. It only replaces null
				' with 0, and turning it off always stores null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplinar)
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
				' FK_TipoDisciplina returns 0 for null, which is indistinguishable from a stored 0
				' without the HasValue property below.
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
				' The flag has the same two cases as the other HasValue setters: False sets null,
				' and True fills 0 only when the column is empty.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDisciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoDisciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoDisciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Codigo")> _
		Public Property Codigo() As String
			Get
				' String columns need no HasValue companion, because Nothing already represents a
				' null Codigo.
				Return GetColumnValue(Of String)(Columns.Codigo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Codigo, value)
			End Set
		End Property

		<XmlAttribute("CodDisciplinaStr")> _
		Public Property CodDisciplinaStr() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodDisciplinaStr)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodDisciplinaStr, value)
			End Set
		End Property

		<XmlAttribute("CodDisciplina")> _
		Public Property CodDisciplina() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodDisciplina)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodDisciplina, value)
			End Set
		End Property

		''' <summary>
		''' The getter reads the PK_Disciplina column through Columns.Pk_Disciplina and maps null to
		''' 0.
		''' </summary>
		<XmlAttribute("Pk_Disciplina")> _
		Public Property Pk_Disciplina() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Disciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Disciplina, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Pk_DisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Disciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' For example, if the column holds 12, setting the flag to True leaves 12, while
				' setting it to False clears it to null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Pk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_Disciplina, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column is fetched by position, so these indexes must stay in step with the
		''' Columns.Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_DisciplinaEnesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_GrupoOpcaoDisciplinarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property CodDisciplinaStrColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property CodDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				' Index 7 is the PK_Disciplina column, the last one appended in GetTableSchema.
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x exists only because a Visual Basic Structure needs an instance field. The shared
		''' strings must match the ColumnName values set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_DisciplinaEnes As String = "PK_DisciplinaEnes"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_GrupoOpcaoDisciplinar As String = "FK_GrupoOpcaoDisciplinar"
			Public Shared Fk_TipoDisciplina As String = "FK_TipoDisciplina"
			Public Shared Codigo As String = "Codigo"
			Public Shared CodDisciplinaStr As String = "CodDisciplinaStr"
			Public Shared CodDisciplina As String = "CodDisciplina"
			Public Shared Pk_Disciplina As String = "PK_Disciplina"
		End Structure
#End Region
	End Class
End Namespace
