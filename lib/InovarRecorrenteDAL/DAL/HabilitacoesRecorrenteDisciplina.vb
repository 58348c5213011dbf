Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_HabilitacoesRecorrenteDisciplina table.
	''' </summary>
	<Serializable()> _
	Public Partial Class HabilitacoesRecorrenteDisciplina
		Inherits ActiveRecord(Of HabilitacoesRecorrenteDisciplina)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Blank record. The schema is registered before SetDefaults so the defaults have columns
		''' to target. MarkNew then marks the record as not yet stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Blank record without SetDefaults. If useDatabaseDefaults is True, ForceDefaults is
		''' applied instead; if False, the record starts with no defaults before MarkNew.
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
		''' Loads an existing row by PK_HabilitacoesRecorrenteDisciplina. MarkNew is not called on
		''' this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column and value. Pass a name from the Columns structure, such as
		''' Columns.Fk_HabilitacoesRecorrente, to match the schema's ColumnName exactly.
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
		''' Lazy accessor. The first read triggers SetSQLProps, so CreateQuery and the typed column
		''' properties can be used from shared code without an instance.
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
		''' Builds the table definition once. The IsSchemaInitialized check makes the calls from
		''' each constructor and from Schema cheap after the first. The provider name here and in
		''' AddSchema must be the same string.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_HabilitacoesRecorrenteDisciplina", TableType.Table, DataService.GetInstance("SubSonicProviderInovarRecorrente"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and the typed column accessors depend on it.
				' The key is index 0, ClassificacaoFinal is 1, FK_Disciplina is 2,
				' FK_GrupoOpcaoDisciplina is 3 and FK_HabilitacoesRecorrente is 4. Reordering
				' these blocks silently changes what those accessors return.
				Dim colvarPk_HabilitacoesRecorrenteDisciplina As New TableSchema.TableColumn(schema)
				colvarPk_HabilitacoesRecorrenteDisciplina.ColumnName = "PK_HabilitacoesRecorrenteDisciplina"
				colvarPk_HabilitacoesRecorrenteDisciplina.DataType = DbType.Int32
				colvarPk_HabilitacoesRecorrenteDisciplina.MaxLength = 0
				colvarPk_HabilitacoesRecorrenteDisciplina.AutoIncrement = True
				colvarPk_HabilitacoesRecorrenteDisciplina.IsNullable = False
				colvarPk_HabilitacoesRecorrenteDisciplina.IsPrimaryKey = True
				colvarPk_HabilitacoesRecorrenteDisciplina.IsForeignKey = False
				colvarPk_HabilitacoesRecorrenteDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarPk_HabilitacoesRecorrenteDisciplina)

				Dim colvarClassificacaoFinal As New TableSchema.TableColumn(schema)
				colvarClassificacaoFinal.ColumnName = "ClassificacaoFinal"
				colvarClassificacaoFinal.DataType = DbType.String
				colvarClassificacaoFinal.MaxLength = 0
				colvarClassificacaoFinal.AutoIncrement = False
				colvarClassificacaoFinal.IsNullable = True
				colvarClassificacaoFinal.IsPrimaryKey = False
				colvarClassificacaoFinal.IsForeignKey = False
				colvarClassificacaoFinal.IsReadOnly = False
				schema.Columns.Add(colvarClassificacaoFinal)

				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = True
				colvarFk_Disciplina.IsReadOnly = False
				colvarFk_Disciplina.ForeignKeyTableName = "C_Disciplina"
				schema.Columns.Add(colvarFk_Disciplina)

				Dim colvarFk_GrupoOpcaoDisciplina As New TableSchema.TableColumn(schema)
				colvarFk_GrupoOpcaoDisciplina.ColumnName = "FK_GrupoOpcaoDisciplina"
				colvarFk_GrupoOpcaoDisciplina.DataType = DbType.Int32
				colvarFk_GrupoOpcaoDisciplina.MaxLength = 0
				colvarFk_GrupoOpcaoDisciplina.AutoIncrement = False
				colvarFk_GrupoOpcaoDisciplina.IsNullable = True
				colvarFk_GrupoOpcaoDisciplina.IsPrimaryKey = False
				colvarFk_GrupoOpcaoDisciplina.IsForeignKey = True
				colvarFk_GrupoOpcaoDisciplina.IsReadOnly = False
				colvarFk_GrupoOpcaoDisciplina.ForeignKeyTableName = "M_GrupoOpcaoDisciplina"
				schema.Columns.Add(colvarFk_GrupoOpcaoDisciplina)

				' This column holds a key value from M_HabilitacoesRecorrente, the table mapped by
				' the HabilitacoesRecorrente class, and so links each row here to one row there.
				Dim colvarFk_HabilitacoesRecorrente As New TableSchema.TableColumn(schema)
				colvarFk_HabilitacoesRecorrente.ColumnName = "FK_HabilitacoesRecorrente"
				colvarFk_HabilitacoesRecorrente.DataType = DbType.Int32
				colvarFk_HabilitacoesRecorrente.MaxLength = 0
				colvarFk_HabilitacoesRecorrente.AutoIncrement = False
				colvarFk_HabilitacoesRecorrente.IsNullable = True
				colvarFk_HabilitacoesRecorrente.IsPrimaryKey = False
				colvarFk_HabilitacoesRecorrente.IsForeignKey = True
				colvarFk_HabilitacoesRecorrente.IsReadOnly = False
				colvarFk_HabilitacoesRecorrente.ForeignKeyTableName = "M_HabilitacoesRecorrente"
				schema.Columns.Add(colvarFk_HabilitacoesRecorrente)

				' Assigning BaseSchema satisfies the Nothing check in Schema. The schema is then
				' registered with the provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderInovarRecorrente").AddSchema("M_HabilitacoesRecorrenteDisciplina", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer, not a Nullable, unlike the foreign keys.
		''' </summary>
		<XmlAttribute("Pk_HabilitacoesRecorrenteDisciplina")> _
		Public Property Pk_HabilitacoesRecorrenteDisciplina() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_HabilitacoesRecorrenteDisciplina)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_HabilitacoesRecorrenteDisciplina, value)
			End Set
		End Property

		''' <summary>
		''' This is the only String property in the class. It has no companion HasValue property,
		''' and the getter applies no 0-style substitute for NULL.
		''' </summary>
		<XmlAttribute("ClassificacaoFinal")> _
		Public Property ClassificacaoFinal() As String
			Get
				Return GetColumnValue(Of String)(Columns.ClassificacaoFinal)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ClassificacaoFinal, value)
			End Set
		End Property

		''' <summary>
		''' A NULL column is returned as 0, so 0 here may mean either a stored 0 or no value.
		''' Fk_DisciplinaHasValue distinguishes the two.
		''' </summary>
		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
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
		''' False writes NULL. True writes 0 only if the column is NULL at that moment, and a value
		''' already present is left untouched.
		''' </summary>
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

		''' <summary>
		''' Same NULL-to-0 mapping as Fk_Disciplina. Check Fk_GrupoOpcaoDisciplinaHasValue before
		''' treating 0 as a real key.
		''' </summary>
		<XmlAttribute("Fk_GrupoOpcaoDisciplina")> _
		Public Property Fk_GrupoOpcaoDisciplina() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_GrupoOpcaoDisciplina, value)
			End Set
		End Property

		''' <summary>
		''' Clearing sets the column to NULL. Setting True on an empty column stores 0, while on a
		''' column holding, for example, 12, it keeps 12.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_GrupoOpcaoDisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_GrupoOpcaoDisciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_GrupoOpcaoDisciplina, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The link to the parent row. A missing link reads as 0 rather than failing, so callers
		''' that need the difference should use Fk_HabilitacoesRecorrenteHasValue.
		''' </summary>
		<XmlAttribute("Fk_HabilitacoesRecorrente")> _
		Public Property Fk_HabilitacoesRecorrente() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesRecorrente)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_HabilitacoesRecorrente, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same rule as the other HasValue setters: False clears the column to NULL,
		''' and True only fills an empty column with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_HabilitacoesRecorrenteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesRecorrente) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesRecorrente)
				If Not value Then
					SetColumnValue(Columns.Fk_HabilitacoesRecorrente, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_HabilitacoesRecorrente, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0, matching the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_HabilitacoesRecorrenteDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ClassificacaoFinalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_GrupoOpcaoDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Position 4 is the last of the five columns added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Fk_HabilitacoesRecorrenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names used as keys for GetColumnValue, SetColumnValue and LoadByParam.
		''' They must stay identical to the ColumnName values in GetTableSchema, including the
		''' upper-case PK_/FK_ prefixes.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present because a Visual Basic structure needs at least one instance member. The
			''' column names are shared fields.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_HabilitacoesRecorrenteDisciplina As String = "PK_HabilitacoesRecorrenteDisciplina"
			Public Shared ClassificacaoFinal As String = "ClassificacaoFinal"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_GrupoOpcaoDisciplina As String = "FK_GrupoOpcaoDisciplina"
			Public Shared Fk_HabilitacoesRecorrente As String = "FK_HabilitacoesRecorrente"
		End Structure
#End Region
	End Class
End Namespace
