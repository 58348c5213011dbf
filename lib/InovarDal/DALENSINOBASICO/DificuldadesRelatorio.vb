Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the A_DificuldadesRelatorio table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DificuldadesRelatorio
		Inherits ActiveRecord(Of DificuldadesRelatorio)

#Region ".ctors and Default Settings"
		''' <summary>
		''' SetSQLProps must precede InitSetDefaults so the defaults are applied against a built
		''' schema; MarkNew then makes a later save insert a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Defaults come only from ForceDefaults and only when the argument is True;
		''' InitSetDefaults is never called on this path.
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
		''' Loads the A_DificuldadesRelatorio row whose PK_DificuldadeRelatorio equals keyID. The
		''' object is not marked new, so it is handled as existing data.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Looks the record up by an arbitrary column; the Columns strings give names that agree
		''' with the schema.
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
		''' Returns the shared table definition and builds it first if nothing has been built yet,
		''' which lets static helpers run before any instance exists.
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
			' Building once per type keeps every instance and query sharing one schema object.
			If Not IsSchemaInitialized Then
				' The provider name is repeated in AddSchema below; both must name the same
				' configured provider.
				Dim schema As New TableSchema.Table("A_DificuldadesRelatorio", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_DificuldadeRelatorio As New TableSchema.TableColumn(schema)
				colvarPk_DificuldadeRelatorio.ColumnName = "PK_DificuldadeRelatorio"
				colvarPk_DificuldadeRelatorio.DataType = DbType.Int32
				colvarPk_DificuldadeRelatorio.MaxLength = 0
				' Auto-increment key: the database assigns it on insert, so new objects carry no
				' real key before saving.
				colvarPk_DificuldadeRelatorio.AutoIncrement = True
				colvarPk_DificuldadeRelatorio.IsNullable = False
				colvarPk_DificuldadeRelatorio.IsPrimaryKey = True
				colvarPk_DificuldadeRelatorio.IsForeignKey = False
				colvarPk_DificuldadeRelatorio.IsReadOnly = False
				schema.Columns.Add(colvarPk_DificuldadeRelatorio)

				Dim colvarFk_Dificuldade As New TableSchema.TableColumn(schema)
				colvarFk_Dificuldade.ColumnName = "FK_Dificuldade"
				colvarFk_Dificuldade.DataType = DbType.Int32
				colvarFk_Dificuldade.MaxLength = 0
				colvarFk_Dificuldade.AutoIncrement = False
				colvarFk_Dificuldade.IsNullable = True
				colvarFk_Dificuldade.IsPrimaryKey = False
				colvarFk_Dificuldade.IsForeignKey = False
				colvarFk_Dificuldade.IsReadOnly = False
				schema.Columns.Add(colvarFk_Dificuldade)

				Dim colvarFk_RelatorioApoio As New TableSchema.TableColumn(schema)
				colvarFk_RelatorioApoio.ColumnName = "FK_RelatorioApoio"
				colvarFk_RelatorioApoio.DataType = DbType.Int32
				colvarFk_RelatorioApoio.MaxLength = 0
				colvarFk_RelatorioApoio.AutoIncrement = False
				colvarFk_RelatorioApoio.IsNullable = True
				colvarFk_RelatorioApoio.IsPrimaryKey = False
				colvarFk_RelatorioApoio.IsForeignKey = False
				colvarFk_RelatorioApoio.IsReadOnly = False
				' Both foreign key columns are nullable Int32, which is why each gets a HasValue
				' companion property below.
				schema.Columns.Add(colvarFk_RelatorioApoio)

				Dim colvarTexto As New TableSchema.TableColumn(schema)
				colvarTexto.ColumnName = "Texto"
				colvarTexto.DataType = DbType.String
				colvarTexto.MaxLength = 0
				colvarTexto.AutoIncrement = False
				colvarTexto.IsNullable = True
				colvarTexto.IsPrimaryKey = False
				colvarTexto.IsForeignKey = False
				colvarTexto.IsReadOnly = False
				' Column Add order fixes the indexes used later: PK_DificuldadeRelatorio 0,
				' FK_Dificuldade 1, FK_RelatorioApoio 2, Texto 3.
				schema.Columns.Add(colvarTexto)

				BaseSchema = schema
				' BaseSchema is set before registration, so the Schema property stops rebuilding
				' once this block has run.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("A_DificuldadesRelatorio", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DificuldadeRelatorio")> _
		Public Property Pk_DificuldadeRelatorio() As Integer
			Get
				' Read without NULL handling because the key column is declared non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_DificuldadeRelatorio)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DificuldadeRelatorio, value)
			End Set
		End Property

		<XmlAttribute("Fk_Dificuldade")> _
		Public Property Fk_Dificuldade() As Integer
			Get
				' A NULL FK_Dificuldade reads as 0. For example, a report row with no linked
				' difficulty returns 0 here and False from Fk_DificuldadeHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dificuldade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' The setter always writes a non-NULL value, so assigning 0 stores 0 rather than
				' clearing the column; clear it through Fk_DificuldadeHasValue instead.
				SetColumnValue(Columns.Fk_Dificuldade, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DificuldadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dificuldade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL regardless of the current value; True writes 0 only if the
				' column is NULL, so an existing id such as 7 is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dificuldade)
				If Not value Then
					SetColumnValue(Columns.Fk_Dificuldade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Dificuldade, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_RelatorioApoio")> _
		Public Property Fk_RelatorioApoio() As Integer
			Get
				' Same mapping as FK_Dificuldade: NULL becomes 0, so use Fk_RelatorioApoioHasValue
				' to know whether a report link is really set.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelatorioApoio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_RelatorioApoio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_RelatorioApoioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelatorioApoio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clearing with False sets NULL; True on a NULL column stores 0, and on a non-NULL
				' column does nothing.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelatorioApoio)
				If Not value Then
					SetColumnValue(Columns.Fk_RelatorioApoio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_RelatorioApoio, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Texto")> _
		Public Property Texto() As String
			Get
				' Texto is returned as stored, with no substitute for NULL.
				Return GetColumnValue(Of String)(Columns.Texto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Texto, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_DificuldadeRelatorioColumn() As TableSchema.TableColumn
			Get
				' Index 0 holds only while the key is the first column added in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DificuldadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RelatorioApoioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property TextoColumn() As TableSchema.TableColumn
			Get
				' Texto is the fourth column added, index 3; changing the Add order in
				' GetTableSchema changes which column each typed property returns.
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must have at least one instance member. The shared strings
			''' are the column names that GetColumnValue and SetColumnValue use, matching the
			''' ColumnName values in the schema.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_DificuldadeRelatorio As String = "PK_DificuldadeRelatorio"
			Public Shared Fk_Dificuldade As String = "FK_Dificuldade"
			Public Shared Fk_RelatorioApoio As String = "FK_RelatorioApoio"
			Public Shared Texto As String = "Texto"
		End Structure
#End Region
	End Class
End Namespace
