Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Habilitacoes3CicloNotas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Habilitacoes3CicloNota
		Inherits ActiveRecord(Of Habilitacoes3CicloNota)

#Region ".ctors and Default Settings"
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Variant of the new-record constructor that skips SetDefaults. When useDatabaseDefaults
		''' is True, ForceDefaults fills the columns from the defaults held in the schema. When it
		''' is False, the columns are left unset before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps the base SetDefaults so that each constructor that uses it applies defaults at the
		''' same point, always after SetSQLProps has built the schema.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_Habilitacoes3CicloNotas matches keyID. The schema and defaults
		''' are set up before the load runs.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. columnName should be one of the Columns strings, because
		''' those are the exact ColumnName values registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, and Schema calls it too. It only delegates to
		''' GetTableSchema, whose IsSchemaInitialized guard turns repeat calls into a cheap check.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the shared schema lazily, so shared members such as CreateQuery and the typed
		''' column properties work even before any instance has been constructed.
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
		''' Builds the table description once, because the IsSchemaInitialized guard skips all of it
		''' after the first run. The order of the Columns.Add calls is also the index the typed
		''' column properties read, so adding or moving a column here means renumbering those
		''' properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named SubSonicProviderIdentificacao. The
				' schema is registered under that same name at the end, so the two names must
				' change together.
				Dim schema As New TableSchema.Table("D_Habilitacoes3CicloNotas", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Position 0. This is the only column flagged as primary key, and it is
				' non-nullable and auto-increment.
				Dim colvarPk_Habilitacoes3CicloNotas As New TableSchema.TableColumn(schema)
				colvarPk_Habilitacoes3CicloNotas.ColumnName = "PK_Habilitacoes3CicloNotas"
				colvarPk_Habilitacoes3CicloNotas.DataType = DbType.Int32
				colvarPk_Habilitacoes3CicloNotas.MaxLength = 0
				colvarPk_Habilitacoes3CicloNotas.AutoIncrement = True
				colvarPk_Habilitacoes3CicloNotas.IsNullable = False
				colvarPk_Habilitacoes3CicloNotas.IsPrimaryKey = True
				colvarPk_Habilitacoes3CicloNotas.IsForeignKey = False
				colvarPk_Habilitacoes3CicloNotas.IsReadOnly = False
				schema.Columns.Add(colvarPk_Habilitacoes3CicloNotas)

				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = True
				colvarFk_Disciplina.IsReadOnly = False
				' ForeignKeyTableName records the referenced table. Both foreign keys in this
				' table are nullable, which is why their properties read them as Nullable(Of
				' Integer).
				colvarFk_Disciplina.ForeignKeyTableName = "D_Disciplina"
				schema.Columns.Add(colvarFk_Disciplina)

				Dim colvarFk_Habilitacoes3Ciclo As New TableSchema.TableColumn(schema)
				colvarFk_Habilitacoes3Ciclo.ColumnName = "FK_Habilitacoes3Ciclo"
				colvarFk_Habilitacoes3Ciclo.DataType = DbType.Int32
				colvarFk_Habilitacoes3Ciclo.MaxLength = 0
				colvarFk_Habilitacoes3Ciclo.AutoIncrement = False
				colvarFk_Habilitacoes3Ciclo.IsNullable = True
				colvarFk_Habilitacoes3Ciclo.IsPrimaryKey = False
				colvarFk_Habilitacoes3Ciclo.IsForeignKey = True
				colvarFk_Habilitacoes3Ciclo.IsReadOnly = False
				colvarFk_Habilitacoes3Ciclo.ForeignKeyTableName = "D_Habilitacoes3Cicloes"
				schema.Columns.Add(colvarFk_Habilitacoes3Ciclo)

				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 0
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				Dim colvarNomeDisciplina As New TableSchema.TableColumn(schema)
				colvarNomeDisciplina.ColumnName = "NomeDisciplina"
				colvarNomeDisciplina.DataType = DbType.String
				colvarNomeDisciplina.MaxLength = 0
				colvarNomeDisciplina.AutoIncrement = False
				colvarNomeDisciplina.IsNullable = True
				colvarNomeDisciplina.IsPrimaryKey = False
				colvarNomeDisciplina.IsForeignKey = False
				colvarNomeDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarNomeDisciplina)

				' The three yearly marks and the exam mark are stored as strings, so nothing in
				' this class parses or range-checks them.
				Dim colvarNota7Ano As New TableSchema.TableColumn(schema)
				colvarNota7Ano.ColumnName = "Nota7Ano"
				colvarNota7Ano.DataType = DbType.String
				colvarNota7Ano.MaxLength = 0
				colvarNota7Ano.AutoIncrement = False
				colvarNota7Ano.IsNullable = True
				colvarNota7Ano.IsPrimaryKey = False
				colvarNota7Ano.IsForeignKey = False
				colvarNota7Ano.IsReadOnly = False
				schema.Columns.Add(colvarNota7Ano)

				Dim colvarNota8Ano As New TableSchema.TableColumn(schema)
				colvarNota8Ano.ColumnName = "Nota8Ano"
				colvarNota8Ano.DataType = DbType.String
				colvarNota8Ano.MaxLength = 0
				colvarNota8Ano.AutoIncrement = False
				colvarNota8Ano.IsNullable = True
				colvarNota8Ano.IsPrimaryKey = False
				colvarNota8Ano.IsForeignKey = False
				colvarNota8Ano.IsReadOnly = False
				schema.Columns.Add(colvarNota8Ano)

				Dim colvarNota9Ano As New TableSchema.TableColumn(schema)
				colvarNota9Ano.ColumnName = "Nota9Ano"
				colvarNota9Ano.DataType = DbType.String
				colvarNota9Ano.MaxLength = 0
				colvarNota9Ano.AutoIncrement = False
				colvarNota9Ano.IsNullable = True
				colvarNota9Ano.IsPrimaryKey = False
				colvarNota9Ano.IsForeignKey = False
				colvarNota9Ano.IsReadOnly = False
				schema.Columns.Add(colvarNota9Ano)

				Dim colvarNotaExame As New TableSchema.TableColumn(schema)
				colvarNotaExame.ColumnName = "NotaExame"
				colvarNotaExame.DataType = DbType.String
				colvarNotaExame.MaxLength = 0
				colvarNotaExame.AutoIncrement = False
				colvarNotaExame.IsNullable = True
				colvarNotaExame.IsPrimaryKey = False
				colvarNotaExame.IsForeignKey = False
				colvarNotaExame.IsReadOnly = False
				schema.Columns.Add(colvarNotaExame)

				' BaseSchema is assigned before the schema is registered with the provider, so
				' from here on Schema returns this instance without rebuilding it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_Habilitacoes3CicloNotas", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a query on this table. Going through Schema forces the schema to be built if it
		''' does not exist yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Habilitacoes3CicloNotas")> _
		Public Property Pk_Habilitacoes3CicloNotas() As Integer
			Get
				' The key is read as a plain Integer with no null handling, which matches its
				' non-nullable declaration in the schema.
				Return GetColumnValue(Of Integer)(Columns.Pk_Habilitacoes3CicloNotas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Habilitacoes3CicloNotas, value)
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' A null column reads as 0, so a stored 0 and a missing value look the same here;
				' use Fk_DisciplinaHasValue to tell them apart. Example: a row with FK_Disciplina
				' NULL returns 0 from this property and False from Fk_DisciplinaHasValue.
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
				' Setting False writes Nothing to the column. Setting True writes 0 only if the
				' column is currently null and otherwise keeps the existing value, so True on a
				' row holding 12 leaves 12 in place.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Habilitacoes3Ciclo")> _
		Public Property Fk_Habilitacoes3Ciclo() As Integer
			Get
				' Uses the same null-to-0 mapping as Fk_Disciplina. Check
				' Fk_Habilitacoes3CicloHasValue to detect a null reference.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Habilitacoes3Ciclo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Habilitacoes3Ciclo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_Habilitacoes3CicloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Habilitacoes3Ciclo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Works like Fk_DisciplinaHasValue: False clears the column, and True fills it
				' with 0 only when it is null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Habilitacoes3Ciclo)
				If Not value Then
					SetColumnValue(Columns.Fk_Habilitacoes3Ciclo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Habilitacoes3Ciclo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				' The string columns return Nothing when the value is null and have no HasValue
				' companion.
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' A null ModifiedOn reads as 1 January 1900, so that date doubles as the no-value
				' marker. ModifiedOnHasValue reports whether the column is actually set.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column. True stores 1 January 1900 only when the column is
				' null, matching what the getter returns for null, and leaves an existing
				' timestamp unchanged.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("NomeDisciplina")> _
		Public Property NomeDisciplina() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeDisciplina)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeDisciplina, value)
			End Set
		End Property

		<XmlAttribute("Nota7Ano")> _
		Public Property Nota7Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota7Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota7Ano, value)
			End Set
		End Property

		<XmlAttribute("Nota8Ano")> _
		Public Property Nota8Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota8Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota8Ano, value)
			End Set
		End Property

		<XmlAttribute("Nota9Ano")> _
		Public Property Nota9Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota9Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota9Ano, value)
			End Set
		End Property

		<XmlAttribute("NotaExame")> _
		Public Property NotaExame() As String
			Get
				Return GetColumnValue(Of String)(Columns.NotaExame)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaExame, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column accessor reads Schema.Columns by position, so every index must match
		''' the Add order in GetTableSchema. Here 0 is the key and 9 is NotaExame.
		''' </summary>
		Public Shared ReadOnly Property Pk_Habilitacoes3CicloNotasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Habilitacoes3CicloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NomeDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Nota7AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Nota8AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Nota9AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property NotaExameColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names as shared strings. The property accessors use them, and
		''' LoadByParam can take them. Each string must match a ColumnName set in GetTableSchema
		''' exactly.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and this field
			''' meets that requirement; all the useful members are shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Casing differs between some property names and column names, for example the
			''' property Pk_ maps to the column PK_. Always go through these strings rather than the
			''' property names when naming a column.
			''' </summary>
			Public Shared Pk_Habilitacoes3CicloNotas As String = "PK_Habilitacoes3CicloNotas"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_Habilitacoes3Ciclo As String = "FK_Habilitacoes3Ciclo"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared NomeDisciplina As String = "NomeDisciplina"
			Public Shared Nota7Ano As String = "Nota7Ano"
			Public Shared Nota8Ano As String = "Nota8Ano"
			Public Shared Nota9Ano As String = "Nota9Ano"
			Public Shared NotaExame As String = "NotaExame"
		End Structure
#End Region
	End Class
End Namespace
