Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the DiretorCicloDocentes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DiretorCicloDocente
		Inherits ActiveRecord(Of DiretorCicloDocente)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema first, then applies defaults, then calls MarkNew, so a save inserts a
		''' new DiretorCicloDocentes row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Defaults come only from ForceDefaults, and only when useDatabaseDefaults is True.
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
		''' keyID is matched against PK_DiretorCicloDocente, the only column marked as primary key,
		''' even though it is the third column.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' LoadByParam filters on the named column, e.g. New
		''' DiretorCicloDocente(DiretorCicloDocente.Columns.Fk_DiretorCiclo, 4).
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
		''' Builds the schema on first access, so shared callers such as CreateQuery need no
		''' instance.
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
		''' Builds the table definition once, guarded by IsSchemaInitialized. The key is added last,
		''' so it sits at index 2 while the two link columns take 0 and 1. The typed column
		''' accessors depend on this order.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("DiretorCicloDocentes", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Both link columns are nullable integers with no foreign-key flag in this schema.
				Dim colvarFk_PessoalDocente As New TableSchema.TableColumn(schema)
				colvarFk_PessoalDocente.ColumnName = "FK_PessoalDocente"
				colvarFk_PessoalDocente.DataType = DbType.Int32
				colvarFk_PessoalDocente.MaxLength = 0
				colvarFk_PessoalDocente.AutoIncrement = False
				colvarFk_PessoalDocente.IsNullable = True
				colvarFk_PessoalDocente.IsPrimaryKey = False
				colvarFk_PessoalDocente.IsForeignKey = False
				colvarFk_PessoalDocente.IsReadOnly = False
				schema.Columns.Add(colvarFk_PessoalDocente)

				Dim colvarFk_DiretorCiclo As New TableSchema.TableColumn(schema)
				colvarFk_DiretorCiclo.ColumnName = "FK_DiretorCiclo"
				colvarFk_DiretorCiclo.DataType = DbType.Int32
				colvarFk_DiretorCiclo.MaxLength = 0
				colvarFk_DiretorCiclo.AutoIncrement = False
				colvarFk_DiretorCiclo.IsNullable = True
				colvarFk_DiretorCiclo.IsPrimaryKey = False
				colvarFk_DiretorCiclo.IsForeignKey = False
				colvarFk_DiretorCiclo.IsReadOnly = False
				schema.Columns.Add(colvarFk_DiretorCiclo)

				' Auto-increment and not nullable, so the database supplies the value on insert.
				Dim colvarPk_DiretorCicloDocente As New TableSchema.TableColumn(schema)
				colvarPk_DiretorCicloDocente.ColumnName = "PK_DiretorCicloDocente"
				colvarPk_DiretorCicloDocente.DataType = DbType.Int32
				colvarPk_DiretorCicloDocente.MaxLength = 0
				colvarPk_DiretorCicloDocente.AutoIncrement = True
				colvarPk_DiretorCicloDocente.IsNullable = False
				colvarPk_DiretorCicloDocente.IsPrimaryKey = True
				colvarPk_DiretorCicloDocente.IsForeignKey = False
				colvarPk_DiretorCicloDocente.IsReadOnly = False
				schema.Columns.Add(colvarPk_DiretorCicloDocente)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("DiretorCicloDocentes", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Fk_PessoalDocente")> _
		Public Property Fk_PessoalDocente() As Integer
			Get
				' NULL is returned as 0. Fk_PessoalDocenteHasValue tells a NULL apart from a
				' stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalDocente)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_PessoalDocente, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_PessoalDocenteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalDocente) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False sets NULL. True writes 0 only when the column is NULL, so an existing
				' value such as 9 is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalDocente)
				If Not value Then
					SetColumnValue(Columns.Fk_PessoalDocente, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_PessoalDocente, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_DiretorCiclo")> _
		Public Property Fk_DiretorCiclo() As Integer
			Get
				' Same NULL-to-0 rule as Fk_PessoalDocente: a row with FK_DiretorCiclo NULL reads
				' as 0 while Fk_DiretorCicloHasValue is False.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DiretorCiclo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DiretorCiclo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DiretorCicloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DiretorCiclo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Mirrors Fk_PessoalDocenteHasValue: setting True changes the column to 0 only
				' when it is NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DiretorCiclo)
				If Not value Then
					SetColumnValue(Columns.Fk_DiretorCiclo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DiretorCiclo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_DiretorCicloDocente")> _
		Public Property Pk_DiretorCicloDocente() As Integer
			Get
				' Read as a plain Integer with no NULL handling. The schema declares this column
				' not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_DiretorCicloDocente)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DiretorCicloDocente, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is FK_PessoalDocente because it is the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Fk_PessoalDocenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DiretorCicloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 because the key was added last in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_DiretorCicloDocenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Names must match the ColumnName strings in GetTableSchema, including the uppercase PK_
		''' and FK_ prefixes.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present because a Visual Basic Structure needs an instance member; it is not read
			''' here.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_PessoalDocente As String = "FK_PessoalDocente"
			Public Shared Fk_DiretorCiclo As String = "FK_DiretorCiclo"
			Public Shared Pk_DiretorCicloDocente As String = "PK_DiretorCicloDocente"
		End Structure
#End Region
	End Class
End Namespace
