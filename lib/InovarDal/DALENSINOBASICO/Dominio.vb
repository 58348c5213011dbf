Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_Dominio table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Dominio
		Inherits ActiveRecord(Of Dominio)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps rows of the dbo.M_Dominio table, reached through the SubSonicProviderEnsinoBasico
		''' provider, to a SubSonic ActiveRecord with one typed property per column. Every
		''' constructor first builds or reuses the shared table schema through SetSQLProps. Only
		''' then does it apply defaults, load a row or mark the record new, because those steps read
		''' the column definitions. GetTableSchema builds the column list once, keeps it in
		''' BaseSchema and registers it with the provider, and the Schema property and CreateQuery
		''' trigger that build lazily when it is still missing. Nullable integer and boolean columns
		''' surface NULL as 0 or False, and paired HasValue properties expose and control the NULL
		''' state.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is skipped entirely here. With useDatabaseDefaults False the record starts
		''' with no defaults applied, and with True ForceDefaults supplies them instead. Either way
		''' MarkNew follows, so the record is treated as unsaved.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps the base SetDefaults so the parameterless, key and column/value constructors share
		''' one defaults step; the Boolean constructor is the only one that bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_Dominio equals keyID, applying defaults before the load. Unlike
		''' the parameterless constructor it never calls MarkNew, so the record's state comes from
		''' LoadByKey rather than being forced to new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. columnName should be a database name held in Columns, such
		''' as Columns.IdadeMinima, because that is how the schema names its columns; columnValue is
		''' the value to match. Defaults are applied before the load.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared so that both the constructors and the shared Schema property can trigger schema
		''' construction; the guard against building twice lives in GetTableSchema, not here.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Gives callers the table definition without an instance. The Nothing check builds it on
		''' first access, so CreateQuery and the typed column accessors work even before any Dominio
		''' has been constructed.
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
		''' Columns are added in the order PK_Dominio, AnoLectivo, Descricao, FK_Disciplina,
		''' FK_NivelDeEnsino, IdadeMaxima, IdadeMinima, Migrado. That order is a contract, because
		''' the typed column accessors below read Schema.Columns by index. Inserting or reordering a
		''' column here shifts every later index, so that IdadeMinimaColumn, for example, would
		''' return a different column.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider is looked up by the name SubSonicProviderEnsinoBasico here and
				' again when the schema is registered at the end; the two names must stay
				' identical so the schema lands on the provider the table uses.
				Dim schema As New TableSchema.Table("M_Dominio", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Dominio As New TableSchema.TableColumn(schema)
				colvarPk_Dominio.ColumnName = "PK_Dominio"
				colvarPk_Dominio.DataType = DbType.Int32
				colvarPk_Dominio.MaxLength = 0
				' The key is auto-increment and non-nullable, so a new record does not need a key
				' value set before it is inserted.
				colvarPk_Dominio.AutoIncrement = True
				colvarPk_Dominio.IsNullable = False
				colvarPk_Dominio.IsPrimaryKey = True
				colvarPk_Dominio.IsForeignKey = False
				colvarPk_Dominio.IsReadOnly = False
				schema.Columns.Add(colvarPk_Dominio)

				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				' MaxLength is 0 for every column in this table, the string Descricao included, so
				' the schema carries no length limit for it.
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				' FK_Disciplina, like FK_NivelDeEnsino below, is flagged IsForeignKey False
				' despite its name, so this schema records no link to another table.
				colvarFk_Disciplina.IsForeignKey = False
				colvarFk_Disciplina.IsReadOnly = False
				schema.Columns.Add(colvarFk_Disciplina)

				Dim colvarFk_NivelDeEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelDeEnsino.ColumnName = "FK_NivelDeEnsino"
				colvarFk_NivelDeEnsino.DataType = DbType.Int32
				colvarFk_NivelDeEnsino.MaxLength = 0
				colvarFk_NivelDeEnsino.AutoIncrement = False
				colvarFk_NivelDeEnsino.IsNullable = True
				colvarFk_NivelDeEnsino.IsPrimaryKey = False
				colvarFk_NivelDeEnsino.IsForeignKey = False
				colvarFk_NivelDeEnsino.IsReadOnly = False
				schema.Columns.Add(colvarFk_NivelDeEnsino)

				Dim colvarIdadeMaxima As New TableSchema.TableColumn(schema)
				colvarIdadeMaxima.ColumnName = "IdadeMaxima"
				colvarIdadeMaxima.DataType = DbType.Int32
				colvarIdadeMaxima.MaxLength = 0
				colvarIdadeMaxima.AutoIncrement = False
				colvarIdadeMaxima.IsNullable = True
				colvarIdadeMaxima.IsPrimaryKey = False
				colvarIdadeMaxima.IsForeignKey = False
				colvarIdadeMaxima.IsReadOnly = False
				schema.Columns.Add(colvarIdadeMaxima)

				Dim colvarIdadeMinima As New TableSchema.TableColumn(schema)
				colvarIdadeMinima.ColumnName = "IdadeMinima"
				colvarIdadeMinima.DataType = DbType.Int32
				colvarIdadeMinima.MaxLength = 0
				colvarIdadeMinima.AutoIncrement = False
				colvarIdadeMinima.IsNullable = True
				colvarIdadeMinima.IsPrimaryKey = False
				colvarIdadeMinima.IsForeignKey = False
				colvarIdadeMinima.IsReadOnly = False
				schema.Columns.Add(colvarIdadeMinima)

				Dim colvarMigrado As New TableSchema.TableColumn(schema)
				colvarMigrado.ColumnName = "Migrado"
				colvarMigrado.DataType = DbType.Boolean
				colvarMigrado.MaxLength = 0
				colvarMigrado.AutoIncrement = False
				colvarMigrado.IsNullable = True
				colvarMigrado.IsPrimaryKey = False
				colvarMigrado.IsForeignKey = False
				colvarMigrado.IsReadOnly = False
				schema.Columns.Add(colvarMigrado)

				' BaseSchema is assigned before the provider registration, and from then on the
				' Schema property returns this stored table instead of building it again.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_Dominio", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a query for M_Dominio. Reading Schema rather than BaseSchema guarantees the table
		''' definition exists before the query uses it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Dominio")> _
		Public Property Pk_Dominio() As Integer
			Get
				' Read as a plain Integer rather than Nullable because the key column is declared
				' non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_Dominio)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Dominio, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A NULL AnoLectivo is returned as 0, so a stored 0 and NULL look the same through
				' this property; AnoLectivoHasValue tells them apart. The XML attribute is written
				' from this getter, so a NULL serializes as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Marked XmlIgnore, so XML output does not carry whether AnoLectivo is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False always writes NULL. Setting True acts only when the column is
				' NULL, replacing it with 0, and leaves an existing value alone. For example, NULL
				' set True becomes 0, 7 set True stays 7, and 7 set False becomes NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' Same NULL-to-0 mapping as AnoLectivo. A missing discipline therefore reads as 0,
				' and Fk_DisciplinaHasValue is the only way to tell that apart from a stored 0.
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

		<XmlAttribute("Fk_NivelDeEnsino")> _
		Public Property Fk_NivelDeEnsino() As Integer
			Get
				' NULL reads as 0 here too; check Fk_NivelDeEnsinoHasValue before treating 0 as a
				' real level.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelDeEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NivelDeEnsino, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_NivelDeEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelDeEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelDeEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelDeEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelDeEnsino, 0)
				End If
			End Set
		End Property

		<XmlAttribute("IdadeMaxima")> _
		Public Property IdadeMaxima() As Integer
			Get
				' With IdadeMaxima NULL this returns 0, so comparing against IdadeMinima without
				' checking both HasValue properties treats missing limits as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdadeMaxima)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IdadeMaxima, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IdadeMaximaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IdadeMaxima) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdadeMaxima)
				If Not value Then
					SetColumnValue(Columns.IdadeMaxima, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IdadeMaxima, 0)
				End If
			End Set
		End Property

		<XmlAttribute("IdadeMinima")> _
		Public Property IdadeMinima() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdadeMinima)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IdadeMinima, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IdadeMinimaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IdadeMinima) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdadeMinima)
				If Not value Then
					SetColumnValue(Columns.IdadeMinima, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IdadeMinima, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Migrado")> _
		Public Property Migrado() As Boolean
			Get
				' NULL Migrado reads as False and cannot be told apart from a stored False through
				' this property; MigradoHasValue distinguishes them.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Migrado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Migrado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MigradoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Migrado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a NULL Migrado stores False, not True; it only makes the column
				' non-NULL. Use Migrado itself to set the flag's value.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Migrado)
				If Not value Then
					SetColumnValue(Columns.Migrado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Migrado, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_DominioColumn() As TableSchema.TableColumn
			Get
				' Index 0 is PK_Dominio because it is the first column added in GetTableSchema;
				' every accessor in this region depends on that add order.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelDeEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property IdadeMaximaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property IdadeMinimaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property MigradoColumn() As TableSchema.TableColumn
			Get
				' Index 7 is the eighth and last column added, Migrado.
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used by every property getter and setter and suitable
		''' for LoadByParam. The database names can differ from the property names in case:
		''' Pk_Dominio maps to PK_Dominio.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member, so this field
			''' lets Columns compile; the useful members are the shared name strings.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Dominio As String = "PK_Dominio"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Descricao As String = "Descricao"
			''' <summary>
			''' Fk_Disciplina and Fk_NivelDeEnsino map to FK_ names, differing from the property
			''' names only in case.
			''' </summary>
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_NivelDeEnsino As String = "FK_NivelDeEnsino"
			Public Shared IdadeMaxima As String = "IdadeMaxima"
			Public Shared IdadeMinima As String = "IdadeMinima"
			Public Shared Migrado As String = "Migrado"
		End Structure
#End Region
	End Class
End Namespace
