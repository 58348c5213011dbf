Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_PrevistasDadasPrePriCicloIntercalares table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PrevistasDadasPrePriCicloIntercalare
		Inherits ActiveRecord(Of PrevistasDadasPrePriCicloIntercalare)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a record meant for insertion. The schema is set up before SetDefaults, and
		''' MarkNew comes last so that Save performs an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, the columns are left unset. With True, ForceDefaults
		''' supplies them instead of SetDefaults. The record is marked new either way.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the blank, keyed and parameter constructors one shared defaulting step that runs
		''' before any load.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches the row with this primary key. No MarkNew call is made, so the loaded record
		''' does not count as new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must be the database column name, for example Columns.Fk_Matricula, which
		''' holds "FK_Matricula".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first in each constructor so that the table layout is registered before defaults
		''' or loading use it.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy access that builds the schema on demand. This lets shared helpers run without
		''' constructing a record.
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
			' The IsSchemaInitialized check keeps the column list from being built more than once
			' for this type.
			If Not IsSchemaInitialized Then
				' The table name here and the name used with AddSchema below must match, and so
				' must the provider name.
				Dim schema As New TableSchema.Table("P_PrevistasDadasPrePriCicloIntercalares", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Add order sets the indexes used by the typed column properties: key 0,
				' AulasDadas 1, AulasPrevistas 2, FK_Matricula 3, Periodo 4.
				Dim colvarPk_PrevistasDadasPrePriCicloIntercalares As New TableSchema.TableColumn(schema)
				colvarPk_PrevistasDadasPrePriCicloIntercalares.ColumnName = "PK_PrevistasDadasPrePriCicloIntercalares"
				colvarPk_PrevistasDadasPrePriCicloIntercalares.DataType = DbType.Int32
				colvarPk_PrevistasDadasPrePriCicloIntercalares.MaxLength = 0
				' The database generates this key on insert, and the column never holds NULL.
				colvarPk_PrevistasDadasPrePriCicloIntercalares.AutoIncrement = True
				colvarPk_PrevistasDadasPrePriCicloIntercalares.IsNullable = False
				colvarPk_PrevistasDadasPrePriCicloIntercalares.IsPrimaryKey = True
				colvarPk_PrevistasDadasPrePriCicloIntercalares.IsForeignKey = False
				colvarPk_PrevistasDadasPrePriCicloIntercalares.IsReadOnly = False
				schema.Columns.Add(colvarPk_PrevistasDadasPrePriCicloIntercalares)

				' The remaining four columns are nullable Int32. Their getters report NULL as 0.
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

				Dim colvarFk_Matricula As New TableSchema.TableColumn(schema)
				colvarFk_Matricula.ColumnName = "FK_Matricula"
				colvarFk_Matricula.DataType = DbType.Int32
				colvarFk_Matricula.MaxLength = 0
				colvarFk_Matricula.AutoIncrement = False
				colvarFk_Matricula.IsNullable = True
				colvarFk_Matricula.IsPrimaryKey = False
				colvarFk_Matricula.IsForeignKey = False
				colvarFk_Matricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_Matricula)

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

				' Storing the table in BaseSchema means the Schema property will not call
				' SetSQLProps again.
				BaseSchema = schema
				' Makes the layout available from the provider under the table name.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_PrevistasDadasPrePriCicloIntercalares", schema)
			End If
		End Sub

		''' <summary>
		''' Each call gives an independent Query. Touching Schema guarantees the schema exists
		''' first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_PrevistasDadasPrePriCicloIntercalares")> _
		Public Property Pk_PrevistasDadasPrePriCicloIntercalares() As Integer
			Get
				' Read directly as Integer, since the key column cannot be NULL.
				Return GetColumnValue(Of Integer)(Columns.Pk_PrevistasDadasPrePriCicloIntercalares)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PrevistasDadasPrePriCicloIntercalares, value)
			End Set
		End Property

		<XmlAttribute("AulasDadas")> _
		Public Property AulasDadas() As Integer
			Get
				' NULL is returned as 0. Use AulasDadasHasValue to tell a missing value from a
				' real zero.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasDadas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' The setter always writes a number, so assigning any value, 0 included, makes
				' AulasDadasHasValue True.
				SetColumnValue(Columns.AulasDadas, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. A NULL column therefore travels as "0" and returns as a stored
		''' zero.
		''' </summary>
		<XmlIgnore()> _
		Public Property AulasDadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AulasDadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False sets the column to NULL. True changes it only when it is NULL, setting it
				' to 0; a value such as 8 remains 8.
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
				' A NULL AulasPrevistas comes back as 0.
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

		<XmlIgnore()> _
		Public Property AulasPrevistasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AulasPrevistas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True turns NULL into 0 and leaves a present
				' value untouched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasPrevistas)
				If Not value Then
					SetColumnValue(Columns.AulasPrevistas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AulasPrevistas, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				' A stored 0 and NULL both read as 0 here.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Turning this on for a NULL FK_Matricula writes 0, a placeholder number and not a
				' loaded reference.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Periodo")> _
		Public Property Periodo() As Integer
			Get
				' Periodo shares the NULL-to-0 read rule of the other nullable columns.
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
				' False clears Periodo to NULL. True writes 0 only if it was NULL, so an existing
				' 1 is preserved.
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
		''' Indexes here follow the add order in GetTableSchema; changing that order without
		''' updating these would return the wrong column.
		''' </summary>
		Public Shared ReadOnly Property Pk_PrevistasDadasPrePriCicloIntercalaresColumn() As TableSchema.TableColumn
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

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property PeriodoColumn() As TableSchema.TableColumn
			Get
				' Index 4 points to Periodo, the fifth column added.
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Shared strings that name the database columns for GetColumnValue and SetColumnValue. The
		''' key string keeps the PK_ spelling of the schema, not the Pk_ spelling of the property.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_PrevistasDadasPrePriCicloIntercalares As String = "PK_PrevistasDadasPrePriCicloIntercalares"
			Public Shared AulasDadas As String = "AulasDadas"
			Public Shared AulasPrevistas As String = "AulasPrevistas"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Periodo As String = "Periodo"
		End Structure
#End Region
	End Class
End Namespace
