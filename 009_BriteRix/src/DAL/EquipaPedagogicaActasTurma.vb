Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_EquipaPedagogicaActasTurma table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EquipaPedagogicaActasTurma
		Inherits ActiveRecord(Of EquipaPedagogicaActasTurma)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Runs schema setup first so that the column definitions exist, then applies the base
		''' defaults, then marks the record new for insertion.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely; passing True runs ForceDefaults in its place.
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
		''' Fills the record from the row whose primary key equals keyID, without marking it new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column; use a name from the Columns structure so that it matches
		''' the schema.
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
		''' Can be called from static code before any instance exists, and it triggers the schema
		''' build when BaseSchema is still Nothing.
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
		''' Runs its body only while IsSchemaInitialized is False, then stores the definition in
		''' BaseSchema and registers it with the SubSonicProvider provider under
		''' M_EquipaPedagogicaActasTurma.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_EquipaPedagogicaActasTurma", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is database-generated (AutoIncrement) and not nullable, so new records
				' leave it unset until insert.
				Dim colvarPk_EquipaPedagogicaActasTurma As New TableSchema.TableColumn(schema)
				colvarPk_EquipaPedagogicaActasTurma.ColumnName = "PK_EquipaPedagogicaActasTurma"
				colvarPk_EquipaPedagogicaActasTurma.DataType = DbType.Int32
				colvarPk_EquipaPedagogicaActasTurma.MaxLength = 0
				colvarPk_EquipaPedagogicaActasTurma.AutoIncrement = True
				colvarPk_EquipaPedagogicaActasTurma.IsNullable = False
				colvarPk_EquipaPedagogicaActasTurma.IsPrimaryKey = True
				colvarPk_EquipaPedagogicaActasTurma.IsForeignKey = False
				colvarPk_EquipaPedagogicaActasTurma.IsReadOnly = False
				schema.Columns.Add(colvarPk_EquipaPedagogicaActasTurma)

				' The acta link is a nullable integer that is not declared as a foreign key,
				' whereas FK_Turma below records M_Turma as its related table.
				Dim colvarFk_EquipaPedagogicaActas As New TableSchema.TableColumn(schema)
				colvarFk_EquipaPedagogicaActas.ColumnName = "FK_EquipaPedagogicaActas"
				colvarFk_EquipaPedagogicaActas.DataType = DbType.Int32
				colvarFk_EquipaPedagogicaActas.MaxLength = 0
				colvarFk_EquipaPedagogicaActas.AutoIncrement = False
				colvarFk_EquipaPedagogicaActas.IsNullable = True
				colvarFk_EquipaPedagogicaActas.IsPrimaryKey = False
				colvarFk_EquipaPedagogicaActas.IsForeignKey = False
				colvarFk_EquipaPedagogicaActas.IsReadOnly = False
				schema.Columns.Add(colvarFk_EquipaPedagogicaActas)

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

				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("M_EquipaPedagogicaActasTurma", schema)
			End If
		End Sub

		''' <summary>
		''' Going through Schema means a query can be built even when no record was ever
		''' constructed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EquipaPedagogicaActasTurma")> _
		Public Property Pk_EquipaPedagogicaActasTurma() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EquipaPedagogicaActasTurma)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EquipaPedagogicaActasTurma, value)
			End Set
		End Property

		<XmlAttribute("Fk_EquipaPedagogicaActas")> _
		Public Property Fk_EquipaPedagogicaActas() As Integer
			Get
				' Null maps to 0; for example, a row with no acta gives Fk_EquipaPedagogicaActas =
				' 0 and Fk_EquipaPedagogicaActasHasValue False.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaActas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EquipaPedagogicaActas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EquipaPedagogicaActasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaActas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to null; setting True only fills a null with 0
				' and never overwrites an existing id.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaActas)
				If Not value Then
					SetColumnValue(Columns.Fk_EquipaPedagogicaActas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EquipaPedagogicaActas, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' A null turma link reads as 0, and only Fk_TurmaHasValue distinguishes it from a
				' stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Storing any integer makes Fk_TurmaHasValue True afterwards.
				SetColumnValue(Columns.Fk_Turma, value)
			End Set
		End Property

		''' <summary>
		''' Ignored by XML serialization because it is derived from whether Fk_Turma is null rather
		''' than stored separately.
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
		''' Index 0 relies on the primary key being added first in GetTableSchema, and indexes 1 and
		''' 2 below likewise follow the Add order.
		''' </summary>
		Public Shared ReadOnly Property Pk_EquipaPedagogicaActasTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EquipaPedagogicaActasColumn() As TableSchema.TableColumn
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
		''' Column names used as keys into the record's values; they must match the ColumnName
		''' strings in GetTableSchema exactly.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present only to meet the Visual Basic rule that a structure declare at least one
			''' instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_EquipaPedagogicaActasTurma As String = "PK_EquipaPedagogicaActasTurma"
			Public Shared Fk_EquipaPedagogicaActas As String = "FK_EquipaPedagogicaActas"
			Public Shared Fk_Turma As String = "FK_Turma"
		End Structure
#End Region
	End Class
End Namespace
