Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALEducacaoFormacaoAdultos
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_Sumario table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Sumario
		Inherits ActiveRecord(Of Sumario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built, then SetDefaults runs, and MarkNew marks
		''' the instance as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. ForceDefaults is applied only when useDatabaseDefaults is True. The
		''' record is marked new in both cases.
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
		''' Defaults are set, then LoadByKey reads the row whose PK_Sumario matches keyID. MarkNew
		''' is not called here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. Columns.Fk_Modulo, for example, selects by the module column.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Runs first in every constructor so the two-column schema exists before any value is read
		''' or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema lazily, so the shared accessors work without an instance.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Builds the schema only while IsSchemaInitialized is False. It adds PK_Sumario, then
			' FK_Modulo, the order the typed column accessors read by index.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_Sumario", TableType.Table, DataService.GetInstance("SubSonicProviderEFA"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Sumario As New TableSchema.TableColumn(schema)
				colvarPk_Sumario.ColumnName = "PK_Sumario"
				colvarPk_Sumario.DataType = DbType.Int32
				colvarPk_Sumario.MaxLength = 0
				colvarPk_Sumario.AutoIncrement = True
				colvarPk_Sumario.IsNullable = False
				colvarPk_Sumario.IsPrimaryKey = True
				colvarPk_Sumario.IsForeignKey = False
				colvarPk_Sumario.IsReadOnly = False
				schema.Columns.Add(colvarPk_Sumario)

				' FK_Modulo is a nullable integer, but here IsForeignKey is False and no
				' referenced table is recorded.
				Dim colvarFk_Modulo As New TableSchema.TableColumn(schema)
				colvarFk_Modulo.ColumnName = "FK_Modulo"
				colvarFk_Modulo.DataType = DbType.Int32
				colvarFk_Modulo.MaxLength = 0
				colvarFk_Modulo.AutoIncrement = False
				colvarFk_Modulo.IsNullable = True
				colvarFk_Modulo.IsPrimaryKey = False
				colvarFk_Modulo.IsForeignKey = False
				colvarFk_Modulo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Modulo)

				' BaseSchema stops further rebuilds, and the provider registration reuses the
				' table name "S_Sumario".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEFA").AddSchema("S_Sumario", schema)
			End If
		End Sub

		''' <summary>
		''' Reads Schema, so the first query also builds the schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Sumario")> _
		Public Property Pk_Sumario() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Sumario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Sumario, value)
			End Set
		End Property

		<XmlAttribute("Fk_Modulo")> _
		Public Property Fk_Modulo() As Integer
			Get
				' A null FK_Modulo reads as 0. Fk_ModuloHasValue is the way to tell an empty
				' column from a stored 0.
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
		''' Not serialized to XML. False writes null. True writes 0 only when the column is null, so
		''' an existing value such as 12 stays unchanged.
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
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is PK_Sumario and index 1 is FK_Modulo, matching the order of the Add calls in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_SumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names used by the accessors. The field x is required because a Visual Basic
		''' structure must declare an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Sumario As String = "PK_Sumario"
			Public Shared Fk_Modulo As String = "FK_Modulo"
		End Structure
#End Region
	End Class
End Namespace
