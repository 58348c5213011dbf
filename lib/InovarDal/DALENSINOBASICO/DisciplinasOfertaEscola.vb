Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_DisciplinasOfertaEscolas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DisciplinasOfertaEscola
		Inherits ActiveRecord(Of DisciplinasOfertaEscola)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds or reuses the shared schema before anything else, since SetDefaults and MarkNew
		''' depend on the column list. It then applies defaults and flags the record as new, so a
		''' save inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is never called here. True applies the database defaults through
		''' ForceDefaults; False leaves the columns without defaults before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Called by the three constructors that apply defaults, always after SetSQLProps, so the
		''' schema exists when defaults are read from it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value after defaults are applied; no MarkNew
		''' call follows, unlike the first two constructors.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by column name and value. Pass a Columns constant such as Columns.AnoLectivo so
		''' the name matches a column registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor runs this first; the work happens in GetTableSchema and is skipped
		''' once the schema is initialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds the schema if it is read before any instance exists, e.g. through
		''' CreateQuery or a typed column property.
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
		''' Runs its body only until the schema is initialized, then keeps reusing it. The finished
		''' table goes into BaseSchema and is registered with the provider under
		''' "D_DisciplinasOfertaEscolas".
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name must be the same here and in the AddSchema call at the end, so
				' the table and its registration use the same provider.
				Dim schema As New TableSchema.Table("D_DisciplinasOfertaEscolas", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in the order that the typed column properties index:
				' PK_DisciplinaOferta 0, AnoLectivo 1, FK_Disciplina 2, then the six Uso flags
				' from Uso7Ano at 3 to Uso9AnoComp at 8.
				Dim colvarPk_DisciplinaOferta As New TableSchema.TableColumn(schema)
				colvarPk_DisciplinaOferta.ColumnName = "PK_DisciplinaOferta"
				colvarPk_DisciplinaOferta.DataType = DbType.Int32
				colvarPk_DisciplinaOferta.MaxLength = 0
				' This is the only key column; it is auto-incremented and not nullable, so the
				' database assigns its value on insert.
				colvarPk_DisciplinaOferta.AutoIncrement = True
				colvarPk_DisciplinaOferta.IsNullable = False
				colvarPk_DisciplinaOferta.IsPrimaryKey = True
				colvarPk_DisciplinaOferta.IsForeignKey = False
				colvarPk_DisciplinaOferta.IsReadOnly = False
				schema.Columns.Add(colvarPk_DisciplinaOferta)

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

				' The six Uso columns that follow are all nullable Booleans, so each one has both
				' a value property and a HasValue property below.
				Dim colvarUso7Ano As New TableSchema.TableColumn(schema)
				colvarUso7Ano.ColumnName = "Uso7Ano"
				colvarUso7Ano.DataType = DbType.Boolean
				colvarUso7Ano.MaxLength = 0
				colvarUso7Ano.AutoIncrement = False
				colvarUso7Ano.IsNullable = True
				colvarUso7Ano.IsPrimaryKey = False
				colvarUso7Ano.IsForeignKey = False
				colvarUso7Ano.IsReadOnly = False
				schema.Columns.Add(colvarUso7Ano)

				Dim colvarUso7AnoComp As New TableSchema.TableColumn(schema)
				colvarUso7AnoComp.ColumnName = "Uso7AnoComp"
				colvarUso7AnoComp.DataType = DbType.Boolean
				colvarUso7AnoComp.MaxLength = 0
				colvarUso7AnoComp.AutoIncrement = False
				colvarUso7AnoComp.IsNullable = True
				colvarUso7AnoComp.IsPrimaryKey = False
				colvarUso7AnoComp.IsForeignKey = False
				colvarUso7AnoComp.IsReadOnly = False
				schema.Columns.Add(colvarUso7AnoComp)

				Dim colvarUso8Ano As New TableSchema.TableColumn(schema)
				colvarUso8Ano.ColumnName = "Uso8Ano"
				colvarUso8Ano.DataType = DbType.Boolean
				colvarUso8Ano.MaxLength = 0
				colvarUso8Ano.AutoIncrement = False
				colvarUso8Ano.IsNullable = True
				colvarUso8Ano.IsPrimaryKey = False
				colvarUso8Ano.IsForeignKey = False
				colvarUso8Ano.IsReadOnly = False
				schema.Columns.Add(colvarUso8Ano)

				Dim colvarUso8AnoComp As New TableSchema.TableColumn(schema)
				colvarUso8AnoComp.ColumnName = "Uso8AnoComp"
				colvarUso8AnoComp.DataType = DbType.Boolean
				colvarUso8AnoComp.MaxLength = 0
				colvarUso8AnoComp.AutoIncrement = False
				colvarUso8AnoComp.IsNullable = True
				colvarUso8AnoComp.IsPrimaryKey = False
				colvarUso8AnoComp.IsForeignKey = False
				colvarUso8AnoComp.IsReadOnly = False
				schema.Columns.Add(colvarUso8AnoComp)

				Dim colvarUso9Ano As New TableSchema.TableColumn(schema)
				colvarUso9Ano.ColumnName = "Uso9Ano"
				colvarUso9Ano.DataType = DbType.Boolean
				colvarUso9Ano.MaxLength = 0
				colvarUso9Ano.AutoIncrement = False
				colvarUso9Ano.IsNullable = True
				colvarUso9Ano.IsPrimaryKey = False
				colvarUso9Ano.IsForeignKey = False
				colvarUso9Ano.IsReadOnly = False
				schema.Columns.Add(colvarUso9Ano)

				Dim colvarUso9AnoComp As New TableSchema.TableColumn(schema)
				colvarUso9AnoComp.ColumnName = "Uso9AnoComp"
				colvarUso9AnoComp.DataType = DbType.Boolean
				colvarUso9AnoComp.MaxLength = 0
				colvarUso9AnoComp.AutoIncrement = False
				colvarUso9AnoComp.IsNullable = True
				colvarUso9AnoComp.IsPrimaryKey = False
				colvarUso9AnoComp.IsForeignKey = False
				colvarUso9AnoComp.IsReadOnly = False
				schema.Columns.Add(colvarUso9AnoComp)

				' BaseSchema is assigned only after all nine columns have been added.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_DisciplinasOfertaEscolas", schema)
			End If
		End Sub

		''' <summary>
		''' Reads through Schema, which builds the table on demand, so a query can be created
		''' without first constructing an instance.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DisciplinaOferta")> _
		Public Property Pk_DisciplinaOferta() As Integer
			Get
				' The key column is non-nullable, so it is read directly as Integer with no null
				' handling.
				Return GetColumnValue(Of Integer)(Columns.Pk_DisciplinaOferta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DisciplinaOferta, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A null AnoLectivo reads as 0. A row with a null year and a row storing 0 both
				' return 0 here; only AnoLectivoHasValue tells them apart (False versus True).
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
		''' Excluded from XML serialization; the value property is serialized instead, with a null
		''' written as its substitute 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes a database null. True writes 0 only when the column is currently
				' null; an existing year, e.g. 2015, is left as it is.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' A null FK_Disciplina reads as 0, the same as a stored 0; check
				' Fk_DisciplinaHasValue before treating 0 as a real reference.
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
				' Follows the same rule as AnoLectivoHasValue: False stores null, and True puts 0
				' only into a null column.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Uso7Ano")> _
		Public Property Uso7Ano() As Boolean
			Get
				' A null flag reads as False, so a null and a stored False look identical here.
				' For example, a null column gives Uso7Ano False with Uso7AnoHasValue False, while
				' a stored False gives False with True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso7Ano)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Uso7Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Uso7AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso7Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores a null. Setting True stores False only if the column is
				' null, so an existing True stays True; switching HasValue on never turns the flag
				' itself on.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso7Ano)
				If Not value Then
					SetColumnValue(Columns.Uso7Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Uso7Ano, False)
				End If
			End Set
		End Property

		<XmlAttribute("Uso7AnoComp")> _
		Public Property Uso7AnoComp() As Boolean
			Get
				' Applies the same null-to-False substitution as Uso7Ano; Uso7AnoCompHasValue
				' distinguishes a missing value.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso7AnoComp)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Uso7AnoComp, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Uso7AnoCompHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso7AnoComp) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso7AnoComp)
				If Not value Then
					SetColumnValue(Columns.Uso7AnoComp, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Uso7AnoComp, False)
				End If
			End Set
		End Property

		<XmlAttribute("Uso8Ano")> _
		Public Property Uso8Ano() As Boolean
			Get
				' A null flag reads as False; use Uso8AnoHasValue to see whether the column
				' actually holds a value.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso8Ano)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Uso8Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Uso8AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso8Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null; True writes False only into a null column and leaves a stored
				' value untouched.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso8Ano)
				If Not value Then
					SetColumnValue(Columns.Uso8Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Uso8Ano, False)
				End If
			End Set
		End Property

		<XmlAttribute("Uso8AnoComp")> _
		Public Property Uso8AnoComp() As Boolean
			Get
				' A null reads as False, the same as a stored False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso8AnoComp)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Uso8AnoComp, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Uso8AnoCompHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso8AnoComp) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso8AnoComp)
				If Not value Then
					SetColumnValue(Columns.Uso8AnoComp, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Uso8AnoComp, False)
				End If
			End Set
		End Property

		<XmlAttribute("Uso9Ano")> _
		Public Property Uso9Ano() As Boolean
			Get
				' A null reads as False; Uso9AnoHasValue separates missing from stored False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso9Ano)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Uso9Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Uso9AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso9Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso9Ano)
				If Not value Then
					SetColumnValue(Columns.Uso9Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Uso9Ano, False)
				End If
			End Set
		End Property

		<XmlAttribute("Uso9AnoComp")> _
		Public Property Uso9AnoComp() As Boolean
			Get
				' Applies the same null-to-False substitution as the other Uso flags.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso9AnoComp)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Uso9AnoComp, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Uso9AnoCompHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso9AnoComp) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the same rule as every HasValue setter here: False stores null, and True
				' fills False only when the column is null.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Uso9AnoComp)
				If Not value Then
					SetColumnValue(Columns.Uso9AnoComp, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Uso9AnoComp, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These accessors look columns up by position, so each index must match the Columns.Add
		''' order in GetTableSchema. Inserting or reordering a column there shifts every later
		''' index.
		''' </summary>
		Public Shared ReadOnly Property Pk_DisciplinaOfertaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is the first of the six Uso columns; together they occupy 3 through 8.
		''' </summary>
		Public Shared ReadOnly Property Uso7AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Uso7AnoCompColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Uso8AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Uso8AnoCompColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Uso9AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Uso9AnoCompColumn() As TableSchema.TableColumn
			Get
				' Index 8 is the last column added, so it is valid only while the schema holds
				' exactly nine columns in this order.
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column name strings used by every property accessor; each must equal the
		''' ColumnName set in GetTableSchema. Several member names differ in case from their
		''' strings, e.g. Fk_Disciplina against "FK_Disciplina".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to declare at least one instance member, and this
			''' field fulfils that; every other member is Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_DisciplinaOferta As String = "PK_DisciplinaOferta"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Uso7Ano As String = "Uso7Ano"
			Public Shared Uso7AnoComp As String = "Uso7AnoComp"
			Public Shared Uso8Ano As String = "Uso8Ano"
			Public Shared Uso8AnoComp As String = "Uso8AnoComp"
			Public Shared Uso9Ano As String = "Uso9Ano"
			Public Shared Uso9AnoComp As String = "Uso9AnoComp"
		End Structure
#End Region
	End Class
End Namespace
