Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_Tab_Completa_Disciplinas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_Tab_Completa_Disciplina
		Inherits ActiveRecord(Of Me_Tab_Completa_Disciplina)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema is built before InitSetDefaults because the defaults work from the column
		''' list. MarkNew comes last, so a save inserts this as a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Never calls InitSetDefaults. When useDatabaseDefaults is True the database column
		''' defaults are forced instead, and in both cases the record is flagged as new.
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
		''' keyID is compared with Id, the only primary key in this schema. No MarkNew follows, so
		''' the state after loading is whatever LoadByKey sets.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be a database column name, that is one of the strings in the Columns
		''' structure such as "CodDisc".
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
		''' Builds the schema on demand when BaseSchema is Nothing, so shared members such as
		''' CreateQuery and DisciplinaColumn work without constructing an instance first.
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
		''' Runs only until the schema is initialized. It declares three columns in a fixed order,
		''' CodDisc (0), Id (1) and Disciplina (2), and registers the table with the Vencimentos
		''' provider under its name.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ME_Tab_Completa_Disciplinas", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarCodDisc As New TableSchema.TableColumn(schema)
				colvarCodDisc.ColumnName = "CodDisc"
				colvarCodDisc.DataType = DbType.String
				colvarCodDisc.MaxLength = 0
				colvarCodDisc.AutoIncrement = False
				colvarCodDisc.IsNullable = True
				colvarCodDisc.IsPrimaryKey = False
				colvarCodDisc.IsForeignKey = False
				colvarCodDisc.IsReadOnly = False
				schema.Columns.Add(colvarCodDisc)

				Dim colvarId As New TableSchema.TableColumn(schema)
				colvarId.ColumnName = "Id"
				colvarId.DataType = DbType.Int32
				colvarId.MaxLength = 0
				colvarId.AutoIncrement = True
				colvarId.IsNullable = False
				colvarId.IsPrimaryKey = True
				colvarId.IsForeignKey = False
				colvarId.IsReadOnly = False
				schema.Columns.Add(colvarId)

				' Disciplina is added after Id, so it sits at index 2. Moving this block above Id
				' would make IdColumn and DisciplinaColumn return each other's column.
				Dim colvarDisciplina As New TableSchema.TableColumn(schema)
				colvarDisciplina.ColumnName = "Disciplina"
				colvarDisciplina.DataType = DbType.String
				colvarDisciplina.MaxLength = 0
				colvarDisciplina.AutoIncrement = False
				colvarDisciplina.IsNullable = True
				colvarDisciplina.IsPrimaryKey = False
				colvarDisciplina.IsForeignKey = False
				colvarDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarDisciplina)

				' BaseSchema is set only after all three columns are added, so Schema cannot hand
				' out a partly built table.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("ME_Tab_Completa_Disciplinas", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("CodDisc")> _
		Public Property CodDisc() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodDisc)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodDisc, value)
			End Set
		End Property

		<XmlAttribute("Id")> _
		Public Property Id() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Id)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id, value)
			End Set
		End Property

		<XmlAttribute("Disciplina")> _
		Public Property Disciplina() As String
			Get
				Return GetColumnValue(Of String)(Columns.Disciplina)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Disciplina, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property CodDiscColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property IdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Position 2 holds Disciplina only because its Columns.Add call is the third one in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each string is the database name that the properties pass to GetColumnValue and
		''' SetColumnValue; a mismatch with a ColumnName above would break that property's lookup. x
		''' is present because a VB Structure needs at least one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared CodDisc As String = "CodDisc"
			Public Shared Id As String = "Id"
			Public Shared Disciplina As String = "Disciplina"
		End Structure
#End Region
	End Class
End Namespace
