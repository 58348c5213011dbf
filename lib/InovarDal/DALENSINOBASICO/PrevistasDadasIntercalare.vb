Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_PrevistasDadasIntercalares table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PrevistasDadasIntercalare
		Inherits ActiveRecord(Of PrevistasDadasIntercalare)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. SetSQLProps comes first because SetDefaults and MarkNew work
		''' against the registered schema for P_PrevistasDadasIntercalares.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False the record starts without SetDefaults or ForceDefaults.
		''' With True only ForceDefaults is applied. Both paths end in MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps SetDefaults so the parameterless constructor and the two loading constructors
		''' share the same default step.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches by the PK_PrevistasDadasSegTerCicloIntercalares value. There is no MarkNew call,
		''' since the instance represents a row loaded from storage.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. Pass a name from the Columns structure so it matches the schema
		''' exactly.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point for schema setup, called by every constructor and by Schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' If BaseSchema has not been set yet, it is built here, so shared callers can use Schema
		''' without first creating an instance.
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
			' Guarded by IsSchemaInitialized, so repeated calls from constructors do not rebuild
			' or re-register the table.
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named "SubSonicProviderEnsinoBasico" in the
				' "dbo" schema. The same provider name is used below for registration, and the two
				' must agree.
				Dim schema As New TableSchema.Table("P_PrevistasDadasIntercalares", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key column is an auto-increment, non-nullable Int32. Apart from its name,
				' the five-column layout matches P_PrevistasDadas.
				Dim colvarPk_PrevistasDadasSegTerCicloIntercalares As New TableSchema.TableColumn(schema)
				colvarPk_PrevistasDadasSegTerCicloIntercalares.ColumnName = "PK_PrevistasDadasSegTerCicloIntercalares"
				colvarPk_PrevistasDadasSegTerCicloIntercalares.DataType = DbType.Int32
				colvarPk_PrevistasDadasSegTerCicloIntercalares.MaxLength = 0
				colvarPk_PrevistasDadasSegTerCicloIntercalares.AutoIncrement = True
				colvarPk_PrevistasDadasSegTerCicloIntercalares.IsNullable = False
				colvarPk_PrevistasDadasSegTerCicloIntercalares.IsPrimaryKey = True
				colvarPk_PrevistasDadasSegTerCicloIntercalares.IsForeignKey = False
				colvarPk_PrevistasDadasSegTerCicloIntercalares.IsReadOnly = False
				schema.Columns.Add(colvarPk_PrevistasDadasSegTerCicloIntercalares)

				' The four non-key columns are all nullable Int32 with no foreign-key flag. Their
				' add order fixes the indexes 1 to 4 used by the typed column properties.
				Dim colvarAulasDadas As New TableSchema.TableColumn(schema)
				colvarAulasDadas.ColumnName = "AulasDadas"
				colvarAulasDadas.DataType = DbType.Int32
				colvarAulasDadas.MaxLength = 0
				colvarAulasDadas.AutoIncrement = False
				colvarAulasDadas.IsNullable = True
				colvarAulasDadas.IsPrimaryKey = False
				colvarAulasDadas.IsForeignKey = False
				colvarAulasDadas.IsReadOnly = False
				schema.Columns.Add(colvarAulasDadas)

				Dim colvarAulasPrevistas As New TableSchema.TableColumn(schema)
				colvarAulasPrevistas.ColumnName = "AulasPrevistas"
				colvarAulasPrevistas.DataType = DbType.Int32
				colvarAulasPrevistas.MaxLength = 0
				colvarAulasPrevistas.AutoIncrement = False
				colvarAulasPrevistas.IsNullable = True
				colvarAulasPrevistas.IsPrimaryKey = False
				colvarAulasPrevistas.IsForeignKey = False
				colvarAulasPrevistas.IsReadOnly = False
				schema.Columns.Add(colvarAulasPrevistas)

				Dim colvarFk_LinhaMatricula As New TableSchema.TableColumn(schema)
				colvarFk_LinhaMatricula.ColumnName = "FK_LinhaMatricula"
				colvarFk_LinhaMatricula.DataType = DbType.Int32
				colvarFk_LinhaMatricula.MaxLength = 0
				colvarFk_LinhaMatricula.AutoIncrement = False
				colvarFk_LinhaMatricula.IsNullable = True
				colvarFk_LinhaMatricula.IsPrimaryKey = False
				colvarFk_LinhaMatricula.IsForeignKey = False
				colvarFk_LinhaMatricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_LinhaMatricula)

				Dim colvarPeriodo As New TableSchema.TableColumn(schema)
				colvarPeriodo.ColumnName = "Periodo"
				colvarPeriodo.DataType = DbType.Int32
				colvarPeriodo.MaxLength = 0
				colvarPeriodo.AutoIncrement = False
				colvarPeriodo.IsNullable = True
				colvarPeriodo.IsPrimaryKey = False
				colvarPeriodo.IsForeignKey = False
				colvarPeriodo.IsReadOnly = False
				schema.Columns.Add(colvarPeriodo)

				' Stores the built schema as the class's shared BaseSchema and registers it with
				' the provider under "P_PrevistasDadasIntercalares".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_PrevistasDadasIntercalares", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a query over this table from Schema, which initializes the schema on demand.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_PrevistasDadasSegTerCicloIntercalares")> _
		Public Property Pk_PrevistasDadasSegTerCicloIntercalares() As Integer
			Get
				' Read as a plain Integer rather than Nullable, since the key column is declared
				' non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_PrevistasDadasSegTerCicloIntercalares)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PrevistasDadasSegTerCicloIntercalares, value)
			End Set
		End Property

		<XmlAttribute("AulasDadas")> _
		Public Property AulasDadas() As Integer
			Get
				' Maps NULL to 0, so a stored NULL and a stored 0 both return 0. Callers that need
				' the difference read AulasDadasHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasDadas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AulasDadas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AulasDadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AulasDadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL. True stores 0 only if the column is NULL and leaves an
				' existing value such as 30 untouched, so True on a non-null column changes
				' nothing.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasDadas)
				If Not value Then
					SetColumnValue(Columns.AulasDadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AulasDadas, 0)
				End If
			End Set
		End Property

		<XmlAttribute("AulasPrevistas")> _
		Public Property AulasPrevistas() As Integer
			Get
				' Reads NULL as 0, the same way AulasDadas does. The setter always writes a
				' non-null value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasPrevistas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AulasPrevistas, value)
			End Set
		End Property

		''' <summary>
		''' Marked XmlIgnore, so serialization carries only the AulasPrevistas integer, and a NULL
		''' therefore serializes as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AulasPrevistasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AulasPrevistas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasPrevistas)
				If Not value Then
					SetColumnValue(Columns.AulasPrevistas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AulasPrevistas, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_LinhaMatricula")> _
		Public Property Fk_LinhaMatricula() As Integer
			Get
				' NULL here also reads as 0. Fk_LinhaMatriculaHasValue distinguishes an unset
				' value from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LinhaMatricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula)
				If Not value Then
					SetColumnValue(Columns.Fk_LinhaMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LinhaMatricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Periodo")> _
		Public Property Periodo() As Integer
			Get
				' Periodo is nullable in the database but a non-nullable Integer on the object.
				' PeriodoHasValue exposes the NULL state.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Periodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Periodo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read first so that setting True can leave a non-null
				' Periodo unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Periodo)
				If Not value Then
					SetColumnValue(Columns.Periodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Periodo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Returns column 0, the key. All five typed column accessors index Schema.Columns by
		''' position, so they depend on the add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_PrevistasDadasSegTerCicloIntercalaresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AulasDadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AulasPrevistasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column name strings used for every get, set and LoadByParam call. Each must
		''' equal a ColumnName in GetTableSchema, for example
		''' "PK_PrevistasDadasSegTerCicloIntercalares" with its upper-case "PK_".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_PrevistasDadasSegTerCicloIntercalares As String = "PK_PrevistasDadasSegTerCicloIntercalares"
			Public Shared AulasDadas As String = "AulasDadas"
			Public Shared AulasPrevistas As String = "AulasPrevistas"
			Public Shared Fk_LinhaMatricula As String = "FK_LinhaMatricula"
			Public Shared Periodo As String = "Periodo"
		End Structure
#End Region
	End Class
End Namespace
