Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Habilitacoes2Ciclo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Habilitacoes2Ciclo
		Inherits ActiveRecord(Of Habilitacoes2Ciclo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Parameterless constructor. It builds or reuses the shared schema first, because
		''' SetDefaults and MarkNew work against the column definitions. It then applies the
		''' code-side defaults and flags the instance as a new record, so a later save inserts a row
		''' instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. With True it
		''' applies the database defaults through ForceDefaults; with False no defaults are applied
		''' at all. In both cases the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Single path to SetDefaults, shared by the constructors that want code-side defaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value. MarkNew is not called here, because the
		''' record comes from LoadByKey rather than being created.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column against a value. Pass a name from the Columns structure,
		''' for example Columns.Fk_Aluno, so it matches the schema's ColumnName.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema accessor go through here. The table definition is built
		''' only once, because GetTableSchema checks IsSchemaInitialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first read. This lets shared members such as CreateQuery and
		''' the typed column properties work before any instance has been constructed.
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
			' When the schema is already initialized, nothing is rebuilt and BaseSchema is reused
			' as is.
			If Not IsSchemaInitialized Then
				' Table D_Habilitacoes2Ciclo in schema dbo, bound to the provider
				' SubSonicProviderIdentificacao. The same provider name is used for registration
				' at the end of this method.
				Dim schema As New TableSchema.Table("D_Habilitacoes2Ciclo", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and that order gives the indexes 0 to 7 read
				' by the typed column properties below. Inserting or reordering a column here
				' shifts every later index.
				Dim colvarPk_Habilitacoes2Ciclo As New TableSchema.TableColumn(schema)
				colvarPk_Habilitacoes2Ciclo.ColumnName = "PK_Habilitacoes2Ciclo"
				colvarPk_Habilitacoes2Ciclo.DataType = DbType.Int32
				colvarPk_Habilitacoes2Ciclo.MaxLength = 0
				' The key is generated by the database and is the only non-nullable column; every
				' other column in this table accepts null.
				colvarPk_Habilitacoes2Ciclo.AutoIncrement = True
				colvarPk_Habilitacoes2Ciclo.IsNullable = False
				colvarPk_Habilitacoes2Ciclo.IsPrimaryKey = True
				colvarPk_Habilitacoes2Ciclo.IsForeignKey = False
				colvarPk_Habilitacoes2Ciclo.IsReadOnly = False
				schema.Columns.Add(colvarPk_Habilitacoes2Ciclo)

				Dim colvarAnoLect5Ano As New TableSchema.TableColumn(schema)
				colvarAnoLect5Ano.ColumnName = "AnoLect5Ano"
				colvarAnoLect5Ano.DataType = DbType.String
				' MaxLength is 0 on every column here, strings included, so this schema declares
				' no length limit for any of them.
				colvarAnoLect5Ano.MaxLength = 0
				colvarAnoLect5Ano.AutoIncrement = False
				colvarAnoLect5Ano.IsNullable = True
				colvarAnoLect5Ano.IsPrimaryKey = False
				colvarAnoLect5Ano.IsForeignKey = False
				colvarAnoLect5Ano.IsReadOnly = False
				schema.Columns.Add(colvarAnoLect5Ano)

				Dim colvarAnoLect5AnoTexto As New TableSchema.TableColumn(schema)
				colvarAnoLect5AnoTexto.ColumnName = "AnoLect5AnoTexto"
				colvarAnoLect5AnoTexto.DataType = DbType.String
				colvarAnoLect5AnoTexto.MaxLength = 0
				colvarAnoLect5AnoTexto.AutoIncrement = False
				colvarAnoLect5AnoTexto.IsNullable = True
				colvarAnoLect5AnoTexto.IsPrimaryKey = False
				colvarAnoLect5AnoTexto.IsForeignKey = False
				colvarAnoLect5AnoTexto.IsReadOnly = False
				schema.Columns.Add(colvarAnoLect5AnoTexto)

				Dim colvarAnoLect6Ano As New TableSchema.TableColumn(schema)
				colvarAnoLect6Ano.ColumnName = "AnoLect6Ano"
				colvarAnoLect6Ano.DataType = DbType.String
				colvarAnoLect6Ano.MaxLength = 0
				colvarAnoLect6Ano.AutoIncrement = False
				colvarAnoLect6Ano.IsNullable = True
				colvarAnoLect6Ano.IsPrimaryKey = False
				colvarAnoLect6Ano.IsForeignKey = False
				colvarAnoLect6Ano.IsReadOnly = False
				schema.Columns.Add(colvarAnoLect6Ano)

				Dim colvarAnoLect6AnoTexto As New TableSchema.TableColumn(schema)
				colvarAnoLect6AnoTexto.ColumnName = "AnoLect6AnoTexto"
				colvarAnoLect6AnoTexto.DataType = DbType.String
				colvarAnoLect6AnoTexto.MaxLength = 0
				colvarAnoLect6AnoTexto.AutoIncrement = False
				colvarAnoLect6AnoTexto.IsNullable = True
				colvarAnoLect6AnoTexto.IsPrimaryKey = False
				colvarAnoLect6AnoTexto.IsForeignKey = False
				colvarAnoLect6AnoTexto.IsReadOnly = False
				schema.Columns.Add(colvarAnoLect6AnoTexto)

				' FK_Aluno and FK_Curriculo are the table's two foreign keys, pointing at D_Aluno
				' and D_Curriculoes respectively.
				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = True
				colvarFk_Aluno.IsReadOnly = False
				colvarFk_Aluno.ForeignKeyTableName = "D_Aluno"
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarFk_Curriculo As New TableSchema.TableColumn(schema)
				colvarFk_Curriculo.ColumnName = "FK_Curriculo"
				colvarFk_Curriculo.DataType = DbType.Int32
				colvarFk_Curriculo.MaxLength = 0
				colvarFk_Curriculo.AutoIncrement = False
				colvarFk_Curriculo.IsNullable = True
				colvarFk_Curriculo.IsPrimaryKey = False
				colvarFk_Curriculo.IsForeignKey = True
				colvarFk_Curriculo.IsReadOnly = False
				colvarFk_Curriculo.ForeignKeyTableName = "D_Curriculoes"
				schema.Columns.Add(colvarFk_Curriculo)

				Dim colvarNomeCurriculo As New TableSchema.TableColumn(schema)
				colvarNomeCurriculo.ColumnName = "NomeCurriculo"
				colvarNomeCurriculo.DataType = DbType.String
				colvarNomeCurriculo.MaxLength = 0
				colvarNomeCurriculo.AutoIncrement = False
				colvarNomeCurriculo.IsNullable = True
				colvarNomeCurriculo.IsPrimaryKey = False
				colvarNomeCurriculo.IsForeignKey = False
				colvarNomeCurriculo.IsReadOnly = False
				schema.Columns.Add(colvarNomeCurriculo)

				' Stores the finished schema for the Schema accessor and registers it with the
				' provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_Habilitacoes2Ciclo", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a query over this table. Reading Schema builds the schema first if it has not
		''' been built yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' XML attribute names follow the property names, while database access uses the Columns
		''' strings, such as PK_Habilitacoes2Ciclo.
		''' </summary>
		<XmlAttribute("Pk_Habilitacoes2Ciclo")> _
		Public Property Pk_Habilitacoes2Ciclo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Habilitacoes2Ciclo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Habilitacoes2Ciclo, value)
			End Set
		End Property

		<XmlAttribute("AnoLect5Ano")> _
		Public Property AnoLect5Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLect5Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLect5Ano, value)
			End Set
		End Property

		<XmlAttribute("AnoLect5AnoTexto")> _
		Public Property AnoLect5AnoTexto() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLect5AnoTexto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLect5AnoTexto, value)
			End Set
		End Property

		<XmlAttribute("AnoLect6Ano")> _
		Public Property AnoLect6Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLect6Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLect6Ano, value)
			End Set
		End Property

		<XmlAttribute("AnoLect6AnoTexto")> _
		Public Property AnoLect6AnoTexto() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLect6AnoTexto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLect6AnoTexto, value)
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' A null column reads as 0, so a 0 from this getter is ambiguous; check
				' Fk_AlunoHasValue to tell a stored 0 from null. Example: a row with FK_Aluno NULL
				' gives Fk_Aluno = 0 and Fk_AlunoHasValue = False.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Assigning 0 stores 0, not null. To clear the column, set Fk_AlunoHasValue =
				' False.
				SetColumnValue(Columns.Fk_Aluno, value)
			End Set
		End Property

		''' <summary>
		''' Marked XmlIgnore, so serialized output carries only the Fk_Aluno attribute, where a null
		''' column appears as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes null. Setting True writes 0 only when the column is null
				' and otherwise keeps the current value. Example: with 42 stored, True keeps 42;
				' with null stored, True gives 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Curriculo")> _
		Public Property Fk_Curriculo() As Integer
			Get
				' Same null-to-0 mapping as Fk_Aluno; use Fk_CurriculoHasValue to detect a null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curriculo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Curriculo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_CurriculoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curriculo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rules as Fk_AlunoHasValue: False clears the column to null, and True fills
				' a null with 0 while keeping an existing id.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curriculo)
				If Not value Then
					SetColumnValue(Columns.Fk_Curriculo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Curriculo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeCurriculo")> _
		Public Property NomeCurriculo() As String
			Get
				' String properties pass the value straight through, so no HasValue companion
				' exists for them.
				Return GetColumnValue(Of String)(Columns.NomeCurriculo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeCurriculo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the key column because it was added first in GetTableSchema. Every index
		''' lookup in this region depends on that add order.
		''' </summary>
		Public Shared ReadOnly Property Pk_Habilitacoes2CicloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLect5AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLect5AnoTextoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLect6AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLect6AnoTextoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CurriculoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 is the last column added; the table has eight columns, indexed 0 to 7.
		''' </summary>
		Public Shared ReadOnly Property NomeCurriculoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Shared column-name strings passed to GetColumnValue, SetColumnValue and LoadByParam.
		''' Each must match the ColumnName set in GetTableSchema, so PK_Habilitacoes2Ciclo and
		''' FK_Aluno keep their upper-case prefixes even though the properties use Pk_ and Fk_.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Habilitacoes2Ciclo As String = "PK_Habilitacoes2Ciclo"
			Public Shared AnoLect5Ano As String = "AnoLect5Ano"
			Public Shared AnoLect5AnoTexto As String = "AnoLect5AnoTexto"
			Public Shared AnoLect6Ano As String = "AnoLect6Ano"
			Public Shared AnoLect6AnoTexto As String = "AnoLect6AnoTexto"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Curriculo As String = "FK_Curriculo"
			Public Shared NomeCurriculo As String = "NomeCurriculo"
		End Structure
#End Region
	End Class
End Namespace
