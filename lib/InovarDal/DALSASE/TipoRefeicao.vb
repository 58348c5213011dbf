Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_TipoRefeicao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TipoRefeicao
		Inherits ActiveRecord(Of TipoRefeicao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new record. It ensures the schema, applies SetDefaults, then calls MarkNew so
		''' that saving inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This overload skips SetDefaults. ForceDefaults runs only when useDatabaseDefaults is
		''' True, and MarkNew runs in both cases.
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
		''' Loads the row matching keyID on PK_TipoRefeicao. The record is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column, for example Columns.Fk_Escola with a school key. The name must
		''' match a ColumnName defined in GetTableSchema.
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
		''' Builds the schema lazily when BaseSchema is Nothing, so shared members such as
		''' CreateQuery and the typed accessors work on their own.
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
		''' Defines five columns once, guarded by IsSchemaInitialized. Their order (key, FK_Escola,
		''' FK_ProgramaExterno, NomeTipoRefeicao, RefeicaoActiva) fixes the indexes 0 to 4 used by
		''' the Typed Columns accessors.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_TipoRefeicao", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-increment, non-nullable primary key that the database assigns on insert.
				Dim colvarPk_TipoRefeicao As New TableSchema.TableColumn(schema)
				colvarPk_TipoRefeicao.ColumnName = "PK_TipoRefeicao"
				colvarPk_TipoRefeicao.DataType = DbType.Int32
				colvarPk_TipoRefeicao.MaxLength = 0
				colvarPk_TipoRefeicao.AutoIncrement = True
				colvarPk_TipoRefeicao.IsNullable = False
				colvarPk_TipoRefeicao.IsPrimaryKey = True
				colvarPk_TipoRefeicao.IsForeignKey = False
				colvarPk_TipoRefeicao.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipoRefeicao)

				' Nullable foreign key. ForeignKeyTableName records S_Escola as the referenced
				' table in the schema metadata; because the column is nullable, a row may have no
				' school set.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "S_Escola"
				schema.Columns.Add(colvarFk_Escola)

				' A second nullable foreign key, referencing S_ProgramaExterno. It is independent
				' of FK_Escola, so either, both or neither may be set.
				Dim colvarFk_ProgramaExterno As New TableSchema.TableColumn(schema)
				colvarFk_ProgramaExterno.ColumnName = "FK_ProgramaExterno"
				colvarFk_ProgramaExterno.DataType = DbType.Int32
				colvarFk_ProgramaExterno.MaxLength = 0
				colvarFk_ProgramaExterno.AutoIncrement = False
				colvarFk_ProgramaExterno.IsNullable = True
				colvarFk_ProgramaExterno.IsPrimaryKey = False
				colvarFk_ProgramaExterno.IsForeignKey = True
				colvarFk_ProgramaExterno.IsReadOnly = False
				colvarFk_ProgramaExterno.ForeignKeyTableName = "S_ProgramaExterno"
				schema.Columns.Add(colvarFk_ProgramaExterno)

				Dim colvarNomeTipoRefeicao As New TableSchema.TableColumn(schema)
				colvarNomeTipoRefeicao.ColumnName = "NomeTipoRefeicao"
				colvarNomeTipoRefeicao.DataType = DbType.String
				colvarNomeTipoRefeicao.MaxLength = 0
				colvarNomeTipoRefeicao.AutoIncrement = False
				colvarNomeTipoRefeicao.IsNullable = True
				colvarNomeTipoRefeicao.IsPrimaryKey = False
				colvarNomeTipoRefeicao.IsForeignKey = False
				colvarNomeTipoRefeicao.IsReadOnly = False
				schema.Columns.Add(colvarNomeTipoRefeicao)

				' Nullable Boolean column, so it has three states: true, false or null.
				Dim colvarRefeicaoActiva As New TableSchema.TableColumn(schema)
				colvarRefeicaoActiva.ColumnName = "RefeicaoActiva"
				colvarRefeicaoActiva.DataType = DbType.Boolean
				colvarRefeicaoActiva.MaxLength = 0
				colvarRefeicaoActiva.AutoIncrement = False
				colvarRefeicaoActiva.IsNullable = True
				colvarRefeicaoActiva.IsPrimaryKey = False
				colvarRefeicaoActiva.IsForeignKey = False
				colvarRefeicaoActiva.IsReadOnly = False
				schema.Columns.Add(colvarRefeicaoActiva)

				' Publishes the schema and registers it with the SubSonicProviderSase provider
				' under S_TipoRefeicao.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_TipoRefeicao", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over S_TipoRefeicao. Accessing Schema creates the definitions first if
		''' necessary.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_TipoRefeicao")> _
		Public Property Pk_TipoRefeicao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TipoRefeicao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipoRefeicao, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A null FK_Escola is returned as 0, so 0 cannot be told apart from a missing
				' reference here. Check Fk_EscolaHasValue instead.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. The getter reports whether FK_Escola is non-null. Setting False
		''' clears it to null. Setting True writes 0 only when the column is null, so an existing
		''' key such as 12 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProgramaExterno")> _
		Public Property Fk_ProgramaExterno() As Integer
			Get
				' Same null-to-0 mapping as Fk_Escola. Use Fk_ProgramaExternoHasValue to detect a
				' null reference.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProgramaExterno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProgramaExterno, value)
			End Set
		End Property

		''' <summary>
		''' Setting False stores null. Setting True on a null column stores 0, while a column that
		''' already holds a value is left unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProgramaExternoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProgramaExterno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProgramaExterno)
				If Not value Then
					SetColumnValue(Columns.Fk_ProgramaExterno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProgramaExterno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeTipoRefeicao")> _
		Public Property NomeTipoRefeicao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeTipoRefeicao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeTipoRefeicao, value)
			End Set
		End Property

		<XmlAttribute("RefeicaoActiva")> _
		Public Property RefeicaoActiva() As Boolean
			Get
				' A null column reads as False, so a stored False and a null look the same.
				' RefeicaoActivaHasValue tells them apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RefeicaoActiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RefeicaoActiva, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores False, not True. It only makes the value non-null,
		''' and an existing True or False is left as it is.
		''' </summary>
		<XmlIgnore()> _
		Public Property RefeicaoActivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RefeicaoActiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RefeicaoActiva)
				If Not value Then
					SetColumnValue(Columns.RefeicaoActiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RefeicaoActiva, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookup into Schema.Columns. It must match the Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_TipoRefeicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProgramaExternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NomeTipoRefeicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is RefeicaoActiva, the fifth and last column added.
		''' </summary>
		Public Shared ReadOnly Property RefeicaoActivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each value must equal a ColumnName in GetTableSchema, including the uppercase PK_ and
		''' FK_ prefixes. The field x is the single instance member a VB structure requires.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_TipoRefeicao As String = "PK_TipoRefeicao"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_ProgramaExterno As String = "FK_ProgramaExterno"
			Public Shared NomeTipoRefeicao As String = "NomeTipoRefeicao"
			Public Shared RefeicaoActiva As String = "RefeicaoActiva"
		End Structure
#End Region
	End Class
End Namespace
