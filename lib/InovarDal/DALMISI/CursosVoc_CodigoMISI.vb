Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the CursosVoc_CodigoMISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CursosVoc_CodigoMISI
		Inherits ActiveRecord(Of CursosVoc_CodigoMISI)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built before SetDefaults and MarkNew so that
		''' both have the column list, and MarkNew makes the next Save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With True, ForceDefaults runs. With False, no default step runs, since InitSetDefaults
		''' is not called here.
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
		''' Loads the row whose PK_CursosVoc_CodigoMISI equals keyID, after the schema and defaults
		''' are in place.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. Pass Columns.Fk_NivelEnsino or Columns.Fk_Turma to get the
		''' database spelling "FK_NivelEnsino" or "FK_Turma".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared so that static members and constructors share one schema build.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema when BaseSchema is still Nothing, so CreateQuery and the typed column
		''' properties need no instance.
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
		''' Built once per type, guarded by IsSchemaInitialized. The table has three Int32 columns:
		''' the key and two nullable foreign keys, added in the order the typed column properties
		''' index them. The table is stored in BaseSchema and registered with the
		''' "SubSonicProviderMISI" provider.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("CursosVoc_CodigoMISI", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-increment and non-nullable, so the database supplies the key value on
				' insert.
				Dim colvarPk_CursosVoc_CodigoMISI As New TableSchema.TableColumn(schema)
				colvarPk_CursosVoc_CodigoMISI.ColumnName = "PK_CursosVoc_CodigoMISI"
				colvarPk_CursosVoc_CodigoMISI.DataType = DbType.Int32
				colvarPk_CursosVoc_CodigoMISI.MaxLength = 0
				colvarPk_CursosVoc_CodigoMISI.AutoIncrement = True
				colvarPk_CursosVoc_CodigoMISI.IsNullable = False
				colvarPk_CursosVoc_CodigoMISI.IsPrimaryKey = True
				colvarPk_CursosVoc_CodigoMISI.IsForeignKey = False
				colvarPk_CursosVoc_CodigoMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_CursosVoc_CodigoMISI)

				' A nullable foreign key whose referenced table, "C_NivelEnsino", is recorded in
				' the schema metadata.
				Dim colvarFk_NivelEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelEnsino.ColumnName = "FK_NivelEnsino"
				colvarFk_NivelEnsino.DataType = DbType.Int32
				colvarFk_NivelEnsino.MaxLength = 0
				colvarFk_NivelEnsino.AutoIncrement = False
				colvarFk_NivelEnsino.IsNullable = True
				colvarFk_NivelEnsino.IsPrimaryKey = False
				colvarFk_NivelEnsino.IsForeignKey = True
				colvarFk_NivelEnsino.IsReadOnly = False
				colvarFk_NivelEnsino.ForeignKeyTableName = "C_NivelEnsino"
				schema.Columns.Add(colvarFk_NivelEnsino)

				' A second nullable foreign key, referencing "T_Turma". Because both foreign keys
				' allow null, each has a matching HasValue property.
				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = True
				colvarFk_Turma.IsReadOnly = False
				colvarFk_Turma.ForeignKeyTableName = "T_Turma"
				schema.Columns.Add(colvarFk_Turma)

				' Assigning BaseSchema ends the lazy build that the Schema property performs.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("CursosVoc_CodigoMISI", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over this table's schema, building the schema first if necessary.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_CursosVoc_CodigoMISI")> _
		Public Property Pk_CursosVoc_CodigoMISI() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_CursosVoc_CodigoMISI)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CursosVoc_CodigoMISI, value)
			End Set
		End Property

		''' <summary>
		''' A null FK_NivelEnsino reads as 0, indistinguishable here from a stored 0.
		''' Fk_NivelEnsinoHasValue tells the two apart.
		''' </summary>
		<XmlAttribute("Fk_NivelEnsino")> _
		Public Property Fk_NivelEnsino() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NivelEnsino, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so serialization carries only the 0 from Fk_NivelEnsino for a null
		''' column.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_NivelEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				' False stores null. True writes 0 only if the column is null, so an existing
				' value such as 3 is kept.
				If Not value Then
					SetColumnValue(Columns.Fk_NivelEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelEnsino, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 mapping as Fk_NivelEnsino, applied to FK_Turma.
		''' </summary>
		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma, value)
			End Set
		End Property

		''' <summary>
		''' Example: with FK_Turma null, Fk_Turma is 0 and this is False. Setting True stores 0, so
		''' this becomes True. Setting False restores null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_CursosVoc_CodigoMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' FK_Turma is the third column added, hence index 2. Changing the Add order would silently
		''' point this at another column.
		''' </summary>
		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds column names in their database casing, for example "FK_Turma" rather than
		''' "Fk_Turma". x exists only to satisfy the Visual Basic rule that a structure has an
		''' instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_CursosVoc_CodigoMISI As String = "PK_CursosVoc_CodigoMISI"
			Public Shared Fk_NivelEnsino As String = "FK_NivelEnsino"
			Public Shared Fk_Turma As String = "FK_Turma"
		End Structure
#End Region
	End Class
End Namespace
