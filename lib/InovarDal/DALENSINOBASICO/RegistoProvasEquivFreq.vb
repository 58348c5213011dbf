Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_RegistoProvasEquivFreq table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RegistoProvasEquivFreq
		Inherits ActiveRecord(Of RegistoProvasEquivFreq)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record for insertion. The schema is ensured first, then InitSetDefaults
		''' applies defaults, and MarkNew flags the instance so that saving it inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor skips InitSetDefaults; ForceDefaults runs only when useDatabaseDefaults
		''' is True. The record is marked new in both cases.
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
		''' Loads an existing row by key instead of marking the instance new. Defaults are applied
		''' first, so the loaded values take precedence for any column the load fills.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column against a value. The Columns strings give names that match
		''' the registered schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Delegates to GetTableSchema, which returns at once after the first build.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access, so CreateQuery and the typed column properties work
		''' without an instance.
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
		''' Builds the four-column description once, stores it in BaseSchema and registers it with
		''' the provider under the table name. The Add order sets the indices 0 to 3 that the typed
		''' column properties rely on.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_RegistoProvasEquivFreq", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_RegistoProvasEquivFreq As New TableSchema.TableColumn(schema)
				colvarPk_RegistoProvasEquivFreq.ColumnName = "PK_RegistoProvasEquivFreq"
				colvarPk_RegistoProvasEquivFreq.DataType = DbType.Int32
				colvarPk_RegistoProvasEquivFreq.MaxLength = 0
				colvarPk_RegistoProvasEquivFreq.AutoIncrement = True
				colvarPk_RegistoProvasEquivFreq.IsNullable = False
				colvarPk_RegistoProvasEquivFreq.IsPrimaryKey = True
				colvarPk_RegistoProvasEquivFreq.IsForeignKey = False
				colvarPk_RegistoProvasEquivFreq.IsReadOnly = False
				schema.Columns.Add(colvarPk_RegistoProvasEquivFreq)

				' Fase, Inscrito and FK_InscricaoProvasEquivFreq are nullable. Their properties
				' read null as 0 or False.
				Dim colvarFase As New TableSchema.TableColumn(schema)
				colvarFase.ColumnName = "Fase"
				colvarFase.DataType = DbType.Int32
				colvarFase.MaxLength = 0
				colvarFase.AutoIncrement = False
				colvarFase.IsNullable = True
				colvarFase.IsPrimaryKey = False
				colvarFase.IsForeignKey = False
				colvarFase.IsReadOnly = False
				schema.Columns.Add(colvarFase)

				Dim colvarInscrito As New TableSchema.TableColumn(schema)
				colvarInscrito.ColumnName = "Inscrito"
				colvarInscrito.DataType = DbType.Boolean
				colvarInscrito.MaxLength = 0
				colvarInscrito.AutoIncrement = False
				colvarInscrito.IsNullable = True
				colvarInscrito.IsPrimaryKey = False
				colvarInscrito.IsForeignKey = False
				colvarInscrito.IsReadOnly = False
				schema.Columns.Add(colvarInscrito)

				' This column is declared with IsForeignKey False, so the schema records no link
				' to another table.
				Dim colvarFk_InscricaoProvasEquivFreq As New TableSchema.TableColumn(schema)
				colvarFk_InscricaoProvasEquivFreq.ColumnName = "FK_InscricaoProvasEquivFreq"
				colvarFk_InscricaoProvasEquivFreq.DataType = DbType.Int32
				colvarFk_InscricaoProvasEquivFreq.MaxLength = 0
				colvarFk_InscricaoProvasEquivFreq.AutoIncrement = False
				colvarFk_InscricaoProvasEquivFreq.IsNullable = True
				colvarFk_InscricaoProvasEquivFreq.IsPrimaryKey = False
				colvarFk_InscricaoProvasEquivFreq.IsForeignKey = False
				colvarFk_InscricaoProvasEquivFreq.IsReadOnly = False
				schema.Columns.Add(colvarFk_InscricaoProvasEquivFreq)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_RegistoProvasEquivFreq", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_RegistoProvasEquivFreq")> _
		Public Property Pk_RegistoProvasEquivFreq() As Integer
			Get
				' Read as a plain Integer because the key is not nullable and is auto-incremented
				' by the database.
				Return GetColumnValue(Of Integer)(Columns.Pk_RegistoProvasEquivFreq)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RegistoProvasEquivFreq, value)
			End Set
		End Property

		<XmlAttribute("Fase")> _
		Public Property Fase() As Integer
			Get
				' A null Fase reads as 0, the same as a stored 0. FaseHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fase)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fase, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FaseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fase) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null Fase stores 0, while a Fase holding 2 keeps 2. Setting
				' False clears the column to null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fase)
				If Not value Then
					SetColumnValue(Columns.Fase, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fase, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Inscrito")> _
		Public Property Inscrito() As Boolean
			Get
				' A null column reads as False, so False here cannot tell an unset Inscrito from
				' one stored as False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Inscrito)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Inscrito, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property InscritoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Inscrito) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True writes False only when the column is null; a stored True is kept.
				' Setting False clears the column to null.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Inscrito)
				If Not value Then
					SetColumnValue(Columns.Inscrito, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Inscrito, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_InscricaoProvasEquivFreq")> _
		Public Property Fk_InscricaoProvasEquivFreq() As Integer
			Get
				' Null reads as 0. Fk_InscricaoProvasEquivFreqHasValue shows whether a reference
				' is actually stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_InscricaoProvasEquivFreq)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_InscricaoProvasEquivFreq, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_InscricaoProvasEquivFreqHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_InscricaoProvasEquivFreq) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_InscricaoProvasEquivFreq)
				If Not value Then
					SetColumnValue(Columns.Fk_InscricaoProvasEquivFreq, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_InscricaoProvasEquivFreq, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' This is a positional lookup into Schema.Columns. Index 0 must remain the key's position
		''' in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_RegistoProvasEquivFreqColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property FaseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property InscritoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is the last of the four columns added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Fk_InscricaoProvasEquivFreqColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column-name strings the properties pass to the base class. The x field
		''' satisfies the Visual Basic rule that a Structure needs an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_RegistoProvasEquivFreq As String = "PK_RegistoProvasEquivFreq"
			Public Shared Fase As String = "Fase"
			Public Shared Inscrito As String = "Inscrito"
			Public Shared Fk_InscricaoProvasEquivFreq As String = "FK_InscricaoProvasEquivFreq"
		End Structure
#End Region
	End Class
End Namespace
