Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the A_SumarioApoioIndividualMotivoNaoNumerado table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SumarioApoioIndividualMotivoNaoNumerado
		Inherits ActiveRecord(Of SumarioApoioIndividualMotivoNaoNumerado)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record in a fixed order: the schema comes first so the column list
		''' exists, then column defaults are applied, and last MarkNew flags the record as new so
		''' that a later save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, no defaults are applied at all, unlike the parameterless
		''' constructor. With True, ForceDefaults replaces SetDefaults. Either way the record ends
		''' up marked as new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps SetDefaults so the parameterless and loading constructors share one defaults step.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key value. MarkNew is not called, so the record keeps
		''' the state LoadByKey leaves it in.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column, named by a string such as Columns.Fk_Sumario, against the
		''' given value.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the shared schema exists before any default or
		''' load touches a column.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first use, so CreateQuery and the typed column properties
		''' work before any instance has been constructed.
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
			' The guard makes the build run once per type; later calls reuse the stored schema.
			If Not IsSchemaInitialized Then
				' Binds the table to the provider named "SubSonicProvider". Registration below
				' uses the same provider name, so the two must stay equal.
				Dim schema As New TableSchema.Table("A_SumarioApoioIndividualMotivoNaoNumerado", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_SumarioApoioIndividualMotivoNaoNumerado As New TableSchema.TableColumn(schema)
				colvarPk_SumarioApoioIndividualMotivoNaoNumerado.ColumnName = "PK_SumarioApoioIndividualMotivoNaoNumerado"
				colvarPk_SumarioApoioIndividualMotivoNaoNumerado.DataType = DbType.Int32
				colvarPk_SumarioApoioIndividualMotivoNaoNumerado.MaxLength = 0
				colvarPk_SumarioApoioIndividualMotivoNaoNumerado.AutoIncrement = True
				colvarPk_SumarioApoioIndividualMotivoNaoNumerado.IsNullable = False
				colvarPk_SumarioApoioIndividualMotivoNaoNumerado.IsPrimaryKey = True
				colvarPk_SumarioApoioIndividualMotivoNaoNumerado.IsForeignKey = False
				colvarPk_SumarioApoioIndividualMotivoNaoNumerado.IsReadOnly = False
				' The order of the Add calls fixes column positions: key at index 0, FK_Sumario at
				' 1, FK_Motivo at 2. Positional lookups further down depend on this order.
				schema.Columns.Add(colvarPk_SumarioApoioIndividualMotivoNaoNumerado)

				Dim colvarFk_Sumario As New TableSchema.TableColumn(schema)
				colvarFk_Sumario.ColumnName = "FK_Sumario"
				colvarFk_Sumario.DataType = DbType.Int32
				colvarFk_Sumario.MaxLength = 0
				colvarFk_Sumario.AutoIncrement = False
				colvarFk_Sumario.IsNullable = True
				colvarFk_Sumario.IsPrimaryKey = False
				colvarFk_Sumario.IsForeignKey = False
				colvarFk_Sumario.IsReadOnly = False
				schema.Columns.Add(colvarFk_Sumario)

				Dim colvarFk_Motivo As New TableSchema.TableColumn(schema)
				colvarFk_Motivo.ColumnName = "FK_Motivo"
				colvarFk_Motivo.DataType = DbType.Int32
				colvarFk_Motivo.MaxLength = 0
				colvarFk_Motivo.AutoIncrement = False
				colvarFk_Motivo.IsNullable = True
				colvarFk_Motivo.IsPrimaryKey = False
				colvarFk_Motivo.IsForeignKey = False
				colvarFk_Motivo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Motivo)

				' The schema is assigned here, so after this point Schema returns it without
				' rebuilding.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("A_SumarioApoioIndividualMotivoNaoNumerado", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_SumarioApoioIndividualMotivoNaoNumerado")> _
		Public Property Pk_SumarioApoioIndividualMotivoNaoNumerado() As Integer
			Get
				' Read as a plain Integer. The column is auto-increment, so the database supplies
				' the value when the row is inserted.
				Return GetColumnValue(Of Integer)(Columns.Pk_SumarioApoioIndividualMotivoNaoNumerado)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SumarioApoioIndividualMotivoNaoNumerado, value)
			End Set
		End Property

		<XmlAttribute("Fk_Sumario")> _
		Public Property Fk_Sumario() As Integer
			Get
				' A null column reads as 0, so a stored 0 and a missing value look the same here.
				' Use Fk_SumarioHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Assigning any Integer, 0 included, makes the column non-null.
				SetColumnValue(Columns.Fk_Sumario, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML output, so serialization only sees Fk_Sumario, where null appears as
		''' 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null. True on a null column stores 0. True on a column already
				' holding, say, 7 leaves the 7 as it is.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario)
				If Not value Then
					SetColumnValue(Columns.Fk_Sumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Sumario, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Looks the column up by position, so it relies on the key being added first in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_SumarioApoioIndividualMotivoNaoNumeradoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings are the keys the property accessors use. They must equal the ColumnName
		''' values set in GetTableSchema, e.g. "FK_Sumario", not the member spelling.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB structure needs at least one instance member; this field exists only to meet
			''' that rule.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_SumarioApoioIndividualMotivoNaoNumerado As String = "PK_SumarioApoioIndividualMotivoNaoNumerado"
			Public Shared Fk_Sumario As String = "FK_Sumario"
			Public Shared Fk_Motivo As String = "FK_Motivo"
		End Structure
#End Region
	End Class
End Namespace
