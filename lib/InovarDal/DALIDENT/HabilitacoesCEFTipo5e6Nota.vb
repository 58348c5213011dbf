Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_HabilitacoesCEFTipo5e6Nota table.
	''' </summary>
	<Serializable()> _
	Public Partial Class HabilitacoesCEFTipo5e6Nota
		Inherits ActiveRecord(Of HabilitacoesCEFTipo5e6Nota)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds or reuses the shared schema, applies defaults, then calls MarkNew. The order
		''' matters: the schema must exist before anything refers to a column.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With True, ForceDefaults replaces InitSetDefaults. With False the record starts with no
		''' defaults applied, and in both cases MarkNew is called.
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
		''' Loads one row by its key value. This constructor and the column/value one are the only
		''' paths that load data instead of calling MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must use the database spelling kept in Columns, for example
		''' "FK_HabilitacoesCEFTipo5e6", not the property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor and by the Schema property, so the column definitions
		''' are in place before they are read.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access when BaseSchema is Nothing. Shared accessors such as
		''' NotaExameColumn therefore work without an instance.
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
			' The build runs once per process. Each later constructor call finds the schema
			' initialized and does nothing here.
			If Not IsSchemaInitialized Then
				' The table is bound to the "SubSonicProviderIdentificacao" provider, the same
				' provider used by HabilitacoesCEFTipo5e6, and is registered under it again at the
				' end.
				Dim schema As New TableSchema.Table("D_HabilitacoesCEFTipo5e6Nota", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The add order fixes each column's index for the typed column properties: key 0,
				' Codigo_Disciplina 1, FK_Disciplina 2, FK_HabilitacoesCEFTipo5e6 3, ModifiedBy 4,
				' ModifiedOn 5, NomeDisciplina 6, Nota11Ano 7, Nota12Ano 8 and NotaExame 9.
				' Reordering these additions silently changes what those properties return.
				Dim colvarPk_HabilitacoesCEFTipo5e6Nota As New TableSchema.TableColumn(schema)
				colvarPk_HabilitacoesCEFTipo5e6Nota.ColumnName = "PK_HabilitacoesCEFTipo5e6Nota"
				colvarPk_HabilitacoesCEFTipo5e6Nota.DataType = DbType.Int32
				colvarPk_HabilitacoesCEFTipo5e6Nota.MaxLength = 0
				' The key is auto-increment and non-nullable; it is the only column here that
				' rejects null.
				colvarPk_HabilitacoesCEFTipo5e6Nota.AutoIncrement = True
				colvarPk_HabilitacoesCEFTipo5e6Nota.IsNullable = False
				colvarPk_HabilitacoesCEFTipo5e6Nota.IsPrimaryKey = True
				colvarPk_HabilitacoesCEFTipo5e6Nota.IsForeignKey = False
				colvarPk_HabilitacoesCEFTipo5e6Nota.IsReadOnly = False
				schema.Columns.Add(colvarPk_HabilitacoesCEFTipo5e6Nota)

				' Codigo_Disciplina is a plain string column with no foreign-key link, unlike
				' FK_Disciplina added next to it.
				Dim colvarCodigo_Disciplina As New TableSchema.TableColumn(schema)
				colvarCodigo_Disciplina.ColumnName = "Codigo_Disciplina"
				colvarCodigo_Disciplina.DataType = DbType.String
				colvarCodigo_Disciplina.MaxLength = 0
				colvarCodigo_Disciplina.AutoIncrement = False
				colvarCodigo_Disciplina.IsNullable = True
				colvarCodigo_Disciplina.IsPrimaryKey = False
				colvarCodigo_Disciplina.IsForeignKey = False
				colvarCodigo_Disciplina.IsReadOnly = False
				schema.Columns.Add(colvarCodigo_Disciplina)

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

				' Links each row to a row of D_HabilitacoesCEFTipo5e6, the table that class
				' HabilitacoesCEFTipo5e6 defines. It is nullable, so a row may have no parent.
				Dim colvarFk_HabilitacoesCEFTipo5e6 As New TableSchema.TableColumn(schema)
				colvarFk_HabilitacoesCEFTipo5e6.ColumnName = "FK_HabilitacoesCEFTipo5e6"
				colvarFk_HabilitacoesCEFTipo5e6.DataType = DbType.Int32
				colvarFk_HabilitacoesCEFTipo5e6.MaxLength = 0
				colvarFk_HabilitacoesCEFTipo5e6.AutoIncrement = False
				colvarFk_HabilitacoesCEFTipo5e6.IsNullable = True
				colvarFk_HabilitacoesCEFTipo5e6.IsPrimaryKey = False
				colvarFk_HabilitacoesCEFTipo5e6.IsForeignKey = True
				colvarFk_HabilitacoesCEFTipo5e6.IsReadOnly = False
				colvarFk_HabilitacoesCEFTipo5e6.ForeignKeyTableName = "D_HabilitacoesCEFTipo5e6"
				schema.Columns.Add(colvarFk_HabilitacoesCEFTipo5e6)

				' ModifiedBy and ModifiedOn are ordinary nullable columns here; nothing in this
				' class fills them, so callers must set them explicitly.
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

				' Nota11Ano, Nota12Ano and NotaExame are declared as String, not numeric, so any
				' arithmetic on them needs parsing by the caller.
				Dim colvarNota11Ano As New TableSchema.TableColumn(schema)
				colvarNota11Ano.ColumnName = "Nota11Ano"
				colvarNota11Ano.DataType = DbType.String
				colvarNota11Ano.MaxLength = 0
				colvarNota11Ano.AutoIncrement = False
				colvarNota11Ano.IsNullable = True
				colvarNota11Ano.IsPrimaryKey = False
				colvarNota11Ano.IsForeignKey = False
				colvarNota11Ano.IsReadOnly = False
				schema.Columns.Add(colvarNota11Ano)

				Dim colvarNota12Ano As New TableSchema.TableColumn(schema)
				colvarNota12Ano.ColumnName = "Nota12Ano"
				colvarNota12Ano.DataType = DbType.String
				colvarNota12Ano.MaxLength = 0
				colvarNota12Ano.AutoIncrement = False
				colvarNota12Ano.IsNullable = True
				colvarNota12Ano.IsPrimaryKey = False
				colvarNota12Ano.IsForeignKey = False
				colvarNota12Ano.IsReadOnly = False
				schema.Columns.Add(colvarNota12Ano)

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

				' BaseSchema is set before the table is registered with the provider, so the
				' Schema property returns this object from then on.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_HabilitacoesCEFTipo5e6Nota", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema rather than BaseSchema so the definition is built before the query is
		''' created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_HabilitacoesCEFTipo5e6Nota")> _
		Public Property Pk_HabilitacoesCEFTipo5e6Nota() As Integer
			Get
				' The key is read as a plain Integer with no null handling, because the column is
				' declared non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_HabilitacoesCEFTipo5e6Nota)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_HabilitacoesCEFTipo5e6Nota, value)
			End Set
		End Property

		<XmlAttribute("Codigo_Disciplina")> _
		Public Property Codigo_Disciplina() As String
			Get
				' String columns are returned as stored, with no substitution for null, unlike the
				' Integer and DateTime properties. A null Codigo_Disciplina therefore comes back
				' as Nothing.
				Return GetColumnValue(Of String)(Columns.Codigo_Disciplina)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Codigo_Disciplina, value)
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' A null FK_Disciplina reads as 0, which cannot be told apart from a stored 0.
				' Fk_DisciplinaHasValue reports whether the column is actually null.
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
				' Setting False writes null. Setting True stores 0 only if the column is null, and
				' leaves an existing value such as 7 as 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_HabilitacoesCEFTipo5e6")> _
		Public Property Fk_HabilitacoesCEFTipo5e6() As Integer
			Get
				' A missing parent link reads as 0. Code that walks from a grade row to its
				' HabilitacoesCEFTipo5e6 row should check Fk_HabilitacoesCEFTipo5e6HasValue first.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesCEFTipo5e6)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_HabilitacoesCEFTipo5e6, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_HabilitacoesCEFTipo5e6HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesCEFTipo5e6) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a null column stores 0 as a real value, so afterwards the HasValue
				' getter returns True even though no parent with key 0 is implied.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesCEFTipo5e6)
				If Not value Then
					SetColumnValue(Columns.Fk_HabilitacoesCEFTipo5e6, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_HabilitacoesCEFTipo5e6, 0)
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

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' A null ModifiedOn reads as 1900-01-01, so the same value appears for a stored
				' 1900-01-01 and for null; use ModifiedOnHasValue to distinguish them.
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
				' Setting True on a null ModifiedOn stores 1900-01-01; an existing date is left
				' unchanged, and False clears the column to null.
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

		<XmlAttribute("Nota11Ano")> _
		Public Property Nota11Ano() As String
			Get
				' Returned as stored and may be Nothing; no conversion or validation of the grade
				' text happens here.
				Return GetColumnValue(Of String)(Columns.Nota11Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota11Ano, value)
			End Set
		End Property

		<XmlAttribute("Nota12Ano")> _
		Public Property Nota12Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota12Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota12Ano, value)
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
		''' Index 0 relies on the add order in GetTableSchema; the other typed column properties
		''' rely on it in the same way.
		''' </summary>
		Public Shared ReadOnly Property Pk_HabilitacoesCEFTipo5e6NotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Codigo_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_HabilitacoesCEFTipo5e6Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NomeDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Nota11AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Nota12AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property NotaExameColumn() As TableSchema.TableColumn
			Get
				' NotaExame is the last column added. A column appended in GetTableSchema would
				' take index 10.
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These shared strings are the keys passed to GetColumnValue and SetColumnValue and must
		''' match the database column names. They use the "PK_" and "FK_" spelling, while the
		''' properties use "Pk_" and "Fk_".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_HabilitacoesCEFTipo5e6Nota As String = "PK_HabilitacoesCEFTipo5e6Nota"
			Public Shared Codigo_Disciplina As String = "Codigo_Disciplina"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_HabilitacoesCEFTipo5e6 As String = "FK_HabilitacoesCEFTipo5e6"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared NomeDisciplina As String = "NomeDisciplina"
			Public Shared Nota11Ano As String = "Nota11Ano"
			Public Shared Nota12Ano As String = "Nota12Ano"
			Public Shared NotaExame As String = "NotaExame"
		End Structure
#End Region
	End Class
End Namespace
