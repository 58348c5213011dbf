Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_DisciplinasSalaDeEstudos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DisciplinasSalaDeEstudo
		Inherits ActiveRecord(Of DisciplinasSalaDeEstudo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record for insertion. SetSQLProps runs first because the defaults step
		''' works from the column definitions it creates. MarkNew runs last so a later Save treats
		''' the row as an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor never calls InitSetDefaults. True applies the database-side defaults
		''' through ForceDefaults. False assigns no defaults at all, so every column starts unset
		''' before MarkNew.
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
		''' Loads the row whose PK_DisciplinasSalaDeEstudo equals keyID. The defaults set just
		''' before are overwritten by whatever LoadByKey reads. MarkNew is not called here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose named column equals columnValue. The name should be one of the
		''' Columns strings so it matches a column registered in GetTableSchema.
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
		''' Builds the shared schema on first access, so CreateQuery and the typed column properties
		''' work before any record exists.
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
			' The guard makes the table definition get built and registered once; later calls
			' reuse BaseSchema.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_DisciplinasSalaDeEstudos", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Add calls fixes the indexes: the key is 0, FK_SalaDeEstudo is 1
				' and FK_Disciplina is 2. The typed column properties read these indexes, so
				' reordering the calls changes what they return.
				Dim colvarPk_DisciplinasSalaDeEstudo As New TableSchema.TableColumn(schema)
				colvarPk_DisciplinasSalaDeEstudo.ColumnName = "PK_DisciplinasSalaDeEstudo"
				colvarPk_DisciplinasSalaDeEstudo.DataType = DbType.Int32
				colvarPk_DisciplinasSalaDeEstudo.MaxLength = 0
				' The key is an auto-increment, non-nullable Int32, so the database assigns its
				' value on insert.
				colvarPk_DisciplinasSalaDeEstudo.AutoIncrement = True
				colvarPk_DisciplinasSalaDeEstudo.IsNullable = False
				colvarPk_DisciplinasSalaDeEstudo.IsPrimaryKey = True
				colvarPk_DisciplinasSalaDeEstudo.IsForeignKey = False
				colvarPk_DisciplinasSalaDeEstudo.IsReadOnly = False
				schema.Columns.Add(colvarPk_DisciplinasSalaDeEstudo)

				Dim colvarFk_SalaDeEstudo As New TableSchema.TableColumn(schema)
				colvarFk_SalaDeEstudo.ColumnName = "FK_SalaDeEstudo"
				colvarFk_SalaDeEstudo.DataType = DbType.Int32
				colvarFk_SalaDeEstudo.MaxLength = 0
				colvarFk_SalaDeEstudo.AutoIncrement = False
				' Both link columns are nullable and flagged IsForeignKey False, so this schema
				' declares no relation to another table.
				colvarFk_SalaDeEstudo.IsNullable = True
				colvarFk_SalaDeEstudo.IsPrimaryKey = False
				colvarFk_SalaDeEstudo.IsForeignKey = False
				colvarFk_SalaDeEstudo.IsReadOnly = False
				schema.Columns.Add(colvarFk_SalaDeEstudo)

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

				' Stores the definition for the shared Schema getter. It is also registered with
				' the provider under the table name, so lookups by that name find this definition.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_DisciplinasSalaDeEstudos", schema)
			End If
		End Sub

		''' <summary>
		''' Going through Schema makes sure the table definition exists before the query is built.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DisciplinasSalaDeEstudo")> _
		Public Property Pk_DisciplinasSalaDeEstudo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_DisciplinasSalaDeEstudo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DisciplinasSalaDeEstudo, value)
			End Set
		End Property

		<XmlAttribute("Fk_SalaDeEstudo")> _
		Public Property Fk_SalaDeEstudo() As Integer
			Get
				' A database NULL is reported as 0, so 0 alone cannot tell a missing link from a
				' stored 0. Fk_SalaDeEstudoHasValue makes that distinction.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SalaDeEstudo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_SalaDeEstudo, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML output; only the XmlAttribute-marked values are
		''' written.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SalaDeEstudoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SalaDeEstudo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SalaDeEstudo)
				' False writes NULL. True only replaces a NULL with 0, so a stored value survives.
				' Example: with 7 stored, True keeps 7; False clears the column, after which
				' Fk_SalaDeEstudo reads 0 and this flag reads False.
				If Not value Then
					SetColumnValue(Columns.Fk_SalaDeEstudo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_SalaDeEstudo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' Same NULL-to-0 rule as Fk_SalaDeEstudo; use Fk_DisciplinaHasValue to see whether
				' a value is really stored.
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
				' Same rule as Fk_SalaDeEstudoHasValue: False clears the column, and True fills in
				' 0 only when it is NULL.
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the key column, the first one added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_DisciplinasSalaDeEstudoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SalaDeEstudoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' A VB Structure must declare at least one instance member, which x provides. The shared
		''' strings are the column names passed to GetColumnValue and SetColumnValue, and they must
		''' match the ColumnName values set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_DisciplinasSalaDeEstudo As String = "PK_DisciplinasSalaDeEstudo"
			Public Shared Fk_SalaDeEstudo As String = "FK_SalaDeEstudo"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
		End Structure
#End Region
	End Class
End Namespace
