Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALEducacaoFormacaoAdultos
	''' <summary>
	''' This is an ActiveRecord class which wraps the E_ModuloTurma table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ModuloTurma
		Inherits ActiveRecord(Of ModuloTurma)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved link record. The schema comes first, then SetDefaults, and MarkNew
		''' last so the record counts as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Replaces SetDefaults with ForceDefaults when useDatabaseDefaults is True. When it is
		''' False, no defaults are applied. The record is always marked new.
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
		''' Applies defaults, then LoadByKey reads the row with the matching PK_ModuloTurma. MarkNew
		''' is not called here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. For example, passing Columns.Fk_Turma with a turma key
		''' loads a row that has that FK_Turma.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' First step of each constructor, so the schema is in place before defaults or loads run.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily, so the shared typed column accessors work without an instance.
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
			' Builds the schema only while IsSchemaInitialized is False. Three columns are added
			' in the order key, FK_Modulo, FK_Turma, and the typed column accessors depend on that
			' order by index.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("E_ModuloTurma", TableType.Table, DataService.GetInstance("SubSonicProviderEFA"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ModuloTurma As New TableSchema.TableColumn(schema)
				colvarPk_ModuloTurma.ColumnName = "PK_ModuloTurma"
				colvarPk_ModuloTurma.DataType = DbType.Int32
				colvarPk_ModuloTurma.MaxLength = 0
				colvarPk_ModuloTurma.AutoIncrement = True
				colvarPk_ModuloTurma.IsNullable = False
				colvarPk_ModuloTurma.IsPrimaryKey = True
				colvarPk_ModuloTurma.IsForeignKey = False
				colvarPk_ModuloTurma.IsReadOnly = False
				schema.Columns.Add(colvarPk_ModuloTurma)

				' Each row pairs an E_Modulo row (through FK_Modulo) with an M_Turma row (through
				' FK_Turma). Both references are nullable.
				Dim colvarFk_Modulo As New TableSchema.TableColumn(schema)
				colvarFk_Modulo.ColumnName = "FK_Modulo"
				colvarFk_Modulo.DataType = DbType.Int32
				colvarFk_Modulo.MaxLength = 0
				colvarFk_Modulo.AutoIncrement = False
				colvarFk_Modulo.IsNullable = True
				colvarFk_Modulo.IsPrimaryKey = False
				colvarFk_Modulo.IsForeignKey = True
				colvarFk_Modulo.IsReadOnly = False
				colvarFk_Modulo.ForeignKeyTableName = "E_Modulo"
				schema.Columns.Add(colvarFk_Modulo)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = True
				colvarFk_Turma.IsReadOnly = False
				colvarFk_Turma.ForeignKeyTableName = "M_Turma"
				schema.Columns.Add(colvarFk_Turma)

				' Storing the schema in BaseSchema prevents a rebuild. The provider registration
				' uses the same table name as the constructor call above.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEFA").AddSchema("E_ModuloTurma", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema, so calling CreateQuery also ensures the schema is built.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ModuloTurma")> _
		Public Property Pk_ModuloTurma() As Integer
			Get
				' The auto-increment key is not nullable and is read directly as Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_ModuloTurma)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ModuloTurma, value)
			End Set
		End Property

		<XmlAttribute("Fk_Modulo")> _
		Public Property Fk_Modulo() As Integer
			Get
				' A null FK_Modulo reads as 0, which hides the difference between "no module" and
				' a stored 0. Fk_ModuloHasValue makes the distinction.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Modulo, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. False clears FK_Modulo to null. True writes 0 only if the column
		''' is null, so an existing reference such as 9 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo)
				If Not value Then
					SetColumnValue(Columns.Fk_Modulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Modulo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' Follows the same null-to-0 rule for FK_Turma. Use Fk_TurmaHasValue to detect a
				' null column.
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

		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True on a null column writes 0. True on a set column changes
				' nothing.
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
		''' Index 0 matches the key being the first column added. The accessors for index 1 and 2
		''' depend on FK_Modulo and FK_Turma keeping their places.
		''' </summary>
		Public Shared ReadOnly Property Pk_ModuloTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column names used by the property accessors. The field x is there because a
		''' Visual Basic structure must have an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ModuloTurma As String = "PK_ModuloTurma"
			Public Shared Fk_Modulo As String = "FK_Modulo"
			Public Shared Fk_Turma As String = "FK_Turma"
		End Structure
#End Region
	End Class
End Namespace
