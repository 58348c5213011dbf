Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Habilitacoes1CicloNota table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Habilitacoes1CicloNota
		Inherits ActiveRecord(Of Habilitacoes1CicloNota)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new D_Habilitacoes1CicloNota record: schema first, then defaults, then MarkNew
		''' so that saving inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True selects ForceDefaults. False skips the defaults step entirely before MarkNew.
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
		''' Loads the row whose PK_Habilitacoes1CicloNota equals keyID. The defaults set just before
		''' are replaced by the columns the load fills.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Passing Columns.Fk_Habilitacoes1Ciclo with a parent key loads a row holding that value.
		''' The name must match a ColumnName in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called by each constructor and by Schema. The column list is built only while the schema
		''' is not yet initialised.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema if BaseSchema is Nothing, so shared members work before any record
		''' exists.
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
		''' Eight columns, in this order: the key, two foreign keys, ModifiedBy and ModifiedOn, then
		''' three string columns. The typed column properties depend on this order.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_Habilitacoes1CicloNota", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Habilitacoes1CicloNota As New TableSchema.TableColumn(schema)
				colvarPk_Habilitacoes1CicloNota.ColumnName = "PK_Habilitacoes1CicloNota"
				colvarPk_Habilitacoes1CicloNota.DataType = DbType.Int32
				colvarPk_Habilitacoes1CicloNota.MaxLength = 0
				colvarPk_Habilitacoes1CicloNota.AutoIncrement = True
				colvarPk_Habilitacoes1CicloNota.IsNullable = False
				colvarPk_Habilitacoes1CicloNota.IsPrimaryKey = True
				colvarPk_Habilitacoes1CicloNota.IsForeignKey = False
				colvarPk_Habilitacoes1CicloNota.IsReadOnly = False
				schema.Columns.Add(colvarPk_Habilitacoes1CicloNota)

				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = True
				colvarFk_Disciplina.IsReadOnly = False
				colvarFk_Disciplina.ForeignKeyTableName = "D_Disciplina"
				schema.Columns.Add(colvarFk_Disciplina)

				' Flagged as a foreign key, with the referenced table given by
				' ForeignKeyTableName. Its property below maps NULL to 0.
				Dim colvarFk_Habilitacoes1Ciclo As New TableSchema.TableColumn(schema)
				colvarFk_Habilitacoes1Ciclo.ColumnName = "FK_Habilitacoes1Ciclo"
				colvarFk_Habilitacoes1Ciclo.DataType = DbType.Int32
				colvarFk_Habilitacoes1Ciclo.MaxLength = 0
				colvarFk_Habilitacoes1Ciclo.AutoIncrement = False
				colvarFk_Habilitacoes1Ciclo.IsNullable = True
				colvarFk_Habilitacoes1Ciclo.IsPrimaryKey = False
				colvarFk_Habilitacoes1Ciclo.IsForeignKey = True
				colvarFk_Habilitacoes1Ciclo.IsReadOnly = False
				colvarFk_Habilitacoes1Ciclo.ForeignKeyTableName = "D_Habilitacoes1Cicloes"
				schema.Columns.Add(colvarFk_Habilitacoes1Ciclo)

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

				' Nota4Ano and NotaExame are String columns, so values pass through as text and
				' NULL comes back as Nothing.
				Dim colvarNota4Ano As New TableSchema.TableColumn(schema)
				colvarNota4Ano.ColumnName = "Nota4Ano"
				colvarNota4Ano.DataType = DbType.String
				colvarNota4Ano.MaxLength = 0
				colvarNota4Ano.AutoIncrement = False
				colvarNota4Ano.IsNullable = True
				colvarNota4Ano.IsPrimaryKey = False
				colvarNota4Ano.IsForeignKey = False
				colvarNota4Ano.IsReadOnly = False
				schema.Columns.Add(colvarNota4Ano)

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

				' Set after all eight columns are added. The table is then registered on the same
				' provider under its table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_Habilitacoes1CicloNota", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, so the table metadata is built first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer because the key column is declared non-nullable.
		''' </summary>
		<XmlAttribute("Pk_Habilitacoes1CicloNota")> _
		Public Property Pk_Habilitacoes1CicloNota() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Habilitacoes1CicloNota)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Habilitacoes1CicloNota, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, so 0 can mean there is no linked D_Disciplina row.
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
		''' Setting False writes NULL. Setting True writes 0 only when the column is NULL, and
		''' leaves an existing key unchanged.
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
		''' NULL reads as 0. Check Fk_Habilitacoes1CicloHasValue before treating the value as a real
		''' parent key.
		''' </summary>
		<XmlAttribute("Fk_Habilitacoes1Ciclo")> _
		Public Property Fk_Habilitacoes1Ciclo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Habilitacoes1Ciclo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Habilitacoes1Ciclo, value)
			End Set
		End Property

		''' <summary>
		''' Turning the flag on for a NULL column stores 0, which is then saved as a key value
		''' instead of NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Habilitacoes1CicloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Habilitacoes1Ciclo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Habilitacoes1Ciclo)
				If Not value Then
					SetColumnValue(Columns.Fk_Habilitacoes1Ciclo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Habilitacoes1Ciclo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as 1 January 1900, so that date can also mean no value was stored.
		''' </summary>
		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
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

		''' <summary>
		''' Setting True on a NULL column stores 1 January 1900, which a save then writes as a real
		''' date.
		''' </summary>
		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Plain string column. Neither its getter nor its setter refers to Fk_Disciplina.
		''' </summary>
		<XmlAttribute("NomeDisciplina")> _
		Public Property NomeDisciplina() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeDisciplina)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeDisciplina, value)
			End Set
		End Property

		<XmlAttribute("Nota4Ano")> _
		Public Property Nota4Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota4Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota4Ano, value)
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
		''' Index 0 is the first column added in GetTableSchema. Each index in this region follows
		''' that Add order.
		''' </summary>
		Public Shared ReadOnly Property Pk_Habilitacoes1CicloNotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Habilitacoes1CicloColumn() As TableSchema.TableColumn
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

		Public Shared ReadOnly Property Nota4AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7, the last of the eight columns added.
		''' </summary>
		Public Shared ReadOnly Property NotaExameColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings used by every property above. Each must equal a ColumnName in
		''' GetTableSchema, for example Fk_Disciplina holds "FK_Disciplina".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Habilitacoes1CicloNota As String = "PK_Habilitacoes1CicloNota"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_Habilitacoes1Ciclo As String = "FK_Habilitacoes1Ciclo"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared NomeDisciplina As String = "NomeDisciplina"
			Public Shared Nota4Ano As String = "Nota4Ano"
			Public Shared NotaExame As String = "NotaExame"
		End Structure
#End Region
	End Class
End Namespace
