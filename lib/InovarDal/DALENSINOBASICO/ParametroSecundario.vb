Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_ParametroSecundario table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ParametroSecundario
		Inherits ActiveRecord(Of ParametroSecundario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record in three steps. The shared schema is built first so that the
		''' column collection exists. SetDefaults then fills in column defaults. Last, MarkNew flags
		''' the instance as new, so a later save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor also makes a new record, but it skips InitSetDefaults. With True it
		''' calls ForceDefaults instead. With False no default step runs at all before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wrapper that lets the parameterless constructor and both loading constructors share one
		''' defaults call.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value. Defaults are applied first, and then
		''' LoadByKey fills the record from the row. MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the record from a row matched on one column and value. columnName is expected to
		''' be one of the strings in the Columns structure, for example Columns.Codigo.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the schema exists before any column value is read
		''' or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor. When no schema has been stored yet it builds one, so shared members such
		''' as CreateQuery and the typed column properties work without an instance ever being
		''' constructed.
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
			' Guard that keeps the column setup from running again once it has been done; later
			' constructor calls pass straight through.
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named SubSonicProviderEnsinoBasico. The same
				' name is used again when the schema is registered at the end, so the two strings
				' must change together.
				Dim schema As New TableSchema.Table("C_ParametroSecundario", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Order matters here. Each Add appends a column, and the typed column properties
				' below fetch columns by position. This key must therefore stay first, at index 0.
				Dim colvarPk_ParametroSecundario As New TableSchema.TableColumn(schema)
				colvarPk_ParametroSecundario.ColumnName = "PK_ParametroSecundario"
				colvarPk_ParametroSecundario.DataType = DbType.Int32
				colvarPk_ParametroSecundario.MaxLength = 0
				' The key is auto-increment and non-nullable, which is why its property below
				' reads a plain Integer and has no HasValue companion.
				colvarPk_ParametroSecundario.AutoIncrement = True
				colvarPk_ParametroSecundario.IsNullable = False
				colvarPk_ParametroSecundario.IsPrimaryKey = True
				colvarPk_ParametroSecundario.IsForeignKey = False
				colvarPk_ParametroSecundario.IsReadOnly = False
				schema.Columns.Add(colvarPk_ParametroSecundario)

				' Index 1. Every column from this one onward is nullable, so each gets a
				' null-aware property, and the integer and Boolean ones also get a HasValue flag.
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

				Dim colvarFk_AreaParametro As New TableSchema.TableColumn(schema)
				colvarFk_AreaParametro.ColumnName = "FK_AreaParametro"
				colvarFk_AreaParametro.DataType = DbType.Int32
				colvarFk_AreaParametro.MaxLength = 0
				colvarFk_AreaParametro.AutoIncrement = False
				colvarFk_AreaParametro.IsNullable = True
				colvarFk_AreaParametro.IsPrimaryKey = False
				' Foreign-key-named columns are still declared with IsForeignKey = False, so this
				' schema carries no relation to another table.
				colvarFk_AreaParametro.IsForeignKey = False
				colvarFk_AreaParametro.IsReadOnly = False
				schema.Columns.Add(colvarFk_AreaParametro)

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

				Dim colvarOrdem As New TableSchema.TableColumn(schema)
				colvarOrdem.ColumnName = "Ordem"
				colvarOrdem.DataType = DbType.Int32
				colvarOrdem.MaxLength = 0
				colvarOrdem.AutoIncrement = False
				colvarOrdem.IsNullable = True
				colvarOrdem.IsPrimaryKey = False
				colvarOrdem.IsForeignKey = False
				colvarOrdem.IsReadOnly = False
				schema.Columns.Add(colvarOrdem)

				' Parametro, at index 7, and Codigo, at index 8, are the only string columns.
				' Their MaxLength is left at 0, as it is for the integer columns.
				Dim colvarParametro As New TableSchema.TableColumn(schema)
				colvarParametro.ColumnName = "Parametro"
				colvarParametro.DataType = DbType.String
				colvarParametro.MaxLength = 0
				colvarParametro.AutoIncrement = False
				colvarParametro.IsNullable = True
				colvarParametro.IsPrimaryKey = False
				colvarParametro.IsForeignKey = False
				colvarParametro.IsReadOnly = False
				schema.Columns.Add(colvarParametro)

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

				' Storing BaseSchema is what stops the Schema property from rebuilding. The schema
				' is also added to the provider under the table name, so lookups by that name find
				' it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("C_ParametroSecundario", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table. Because it goes through Schema, the schema is built
		''' first if that has not happened yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute name uses Pk_ while the database column is PK_, so serialized names
		''' and column names differ in case.
		''' </summary>
		<XmlAttribute("Pk_ParametroSecundario")> _
		Public Property Pk_ParametroSecundario() As Integer
			Get
				' Read as a non-nullable Integer, which matches the key column's IsNullable =
				' False.
				Return GetColumnValue(Of Integer)(Columns.Pk_ParametroSecundario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ParametroSecundario, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A database null comes back as 0, so this getter cannot tell a null from a stored
				' 0. AnoLectivoHasValue exists to make that distinction.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' The value is written as given. There is no range check, so any Integer is
				' stored, including 0.
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML because it only mirrors the null state of AnoLectivo and holds no data
		''' of its own.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes a null. Setting True writes 0 only when the column is
				' currently null, so an existing value survives. Example: AnoLectivo is null and
				' True is set, so it then reads 0 and HasValue reads True. AnoLectivo is 7 and
				' True is set, so it stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_AreaParametro")> _
		Public Property Fk_AreaParametro() As Integer
			Get
				' Same null-to-0 mapping as AnoLectivo. Check Fk_AreaParametroHasValue before
				' treating 0 as a real key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AreaParametro)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AreaParametro, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AreaParametroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AreaParametro) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the AnoLectivoHasValue rule: False clears the column to null, and True
				' fills in 0 only if the column is empty.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AreaParametro)
				If Not value Then
					SetColumnValue(Columns.Fk_AreaParametro, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AreaParametro, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' A null Fk_Disciplina reads as 0, the same as a stored 0.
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
				' False nulls the column, and True leaves any stored value in place.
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
				' A null is returned as 0; use Fk_GrupoOpcaoDisciplinarHasValue to detect it.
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
				' Setting True on a column that already holds a value changes nothing.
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
				' Null maps to 0 here as well.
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
				' Same clear-or-fill rule as the other HasValue setters.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDisciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoDisciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoDisciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Ordem")> _
		Public Property Ordem() As Integer
			Get
				' Ordem reads 0 both when it is null and when 0 is stored. Sorting on this
				' property therefore places null rows together with rows holding 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ordem, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property OrdemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: Ordem is 3 and False is set, so the column becomes null and Ordem then
				' reads 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If Not value Then
					SetColumnValue(Columns.Ordem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ordem, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Parametro")> _
		Public Property Parametro() As String
			Get
				' String columns need no HasValue pair, because Nothing can be returned directly.
				Return GetColumnValue(Of String)(Columns.Parametro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Parametro, value)
			End Set
		End Property

		<XmlAttribute("Codigo")> _
		Public Property Codigo() As String
			Get
				' Returns the stored string unchanged, or Nothing for a database null.
				Return GetColumnValue(Of String)(Columns.Codigo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Codigo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Fetches the column by position, not by name. Index 0 is tied to the Add order in
		''' GetTableSchema, and reordering those Adds would point these properties at the wrong
		''' columns.
		''' </summary>
		Public Shared ReadOnly Property Pk_ParametroSecundarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AreaParametroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_GrupoOpcaoDisciplinarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 refers to Parametro only while Parametro is the eighth column added.
		''' </summary>
		Public Shared ReadOnly Property ParametroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoColumn() As TableSchema.TableColumn
			Get
				' Codigo is the last column, at index 8. A new column must be appended after it to
				' keep these indexes valid.
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name strings passed to GetColumnValue, SetColumnValue and LoadByParam. Each one
		''' must match exactly the ColumnName set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to declare at least one instance member, and every
			''' other member here is Shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These are Shared fields, not constants, so any code could reassign them at run time.
			''' </summary>
			Public Shared Pk_ParametroSecundario As String = "PK_ParametroSecundario"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_AreaParametro As String = "FK_AreaParametro"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_GrupoOpcaoDisciplinar As String = "FK_GrupoOpcaoDisciplinar"
			Public Shared Fk_TipoDisciplina As String = "FK_TipoDisciplina"
			Public Shared Ordem As String = "Ordem"
			Public Shared Parametro As String = "Parametro"
			Public Shared Codigo As String = "Codigo"
		End Structure
#End Region
	End Class
End Namespace
