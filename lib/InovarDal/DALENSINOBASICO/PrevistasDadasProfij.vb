Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the A_PrevistasDadasProfij table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PrevistasDadasProfij
		Inherits ActiveRecord(Of PrevistasDadasProfij)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a new, unsaved record. The schema is registered first, then defaults are applied,
		''' and MarkNew makes the next Save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False skips defaulting entirely and leaves the columns unset, while True uses
		''' ForceDefaults. The record is marked new in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Common defaulting step used by the parameterless, keyed and parameter constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row by primary key without MarkNew, so the record's state comes from the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Expects a database column name, for example Columns.FK_LinhaMatricula.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Runs first in every constructor so that BaseSchema is ready before defaults or loading
		''' read it.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use so that CreateQuery and the typed column properties work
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

		Private Shared Sub GetTableSchema()
			' Guarded by IsSchemaInitialized, so the table description is created only once for
			' this type.
			If Not IsSchemaInitialized Then
				' The table name and provider name must agree with the AddSchema call at the end.
				Dim schema As New TableSchema.Table("A_PrevistasDadasProfij", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' This table has four columns in a set order: key 0, FK_LinhaMatricula 1,
				' AulasPrevistas 2 and AulasDadas 3. The typed column properties depend on these
				' positions; AulasPrevistas comes before AulasDadas here.
				Dim colvarPk_PrevistasDadasProfij As New TableSchema.TableColumn(schema)
				colvarPk_PrevistasDadasProfij.ColumnName = "PK_PrevistasDadasProfij"
				colvarPk_PrevistasDadasProfij.DataType = DbType.Int32
				colvarPk_PrevistasDadasProfij.MaxLength = 0
				' Auto-incremented and not nullable, so the database assigns the key when the row
				' is inserted.
				colvarPk_PrevistasDadasProfij.AutoIncrement = True
				colvarPk_PrevistasDadasProfij.IsNullable = False
				colvarPk_PrevistasDadasProfij.IsPrimaryKey = True
				colvarPk_PrevistasDadasProfij.IsForeignKey = False
				colvarPk_PrevistasDadasProfij.IsReadOnly = False
				schema.Columns.Add(colvarPk_PrevistasDadasProfij)

				' FK_LinhaMatricula and the two counts after it are nullable Int32. Their getters
				' map NULL to 0.
				Dim colvarFK_LinhaMatricula As New TableSchema.TableColumn(schema)
				colvarFK_LinhaMatricula.ColumnName = "FK_LinhaMatricula"
				colvarFK_LinhaMatricula.DataType = DbType.Int32
				colvarFK_LinhaMatricula.MaxLength = 0
				colvarFK_LinhaMatricula.AutoIncrement = False
				colvarFK_LinhaMatricula.IsNullable = True
				colvarFK_LinhaMatricula.IsPrimaryKey = False
				colvarFK_LinhaMatricula.IsForeignKey = False
				colvarFK_LinhaMatricula.IsReadOnly = False
				schema.Columns.Add(colvarFK_LinhaMatricula)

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

				' Once BaseSchema is set, the Schema property returns it directly and does not
				' rebuild it.
				BaseSchema = schema
				' Makes the schema available from the provider by this table name.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("A_PrevistasDadasProfij", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table each time it is called.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_PrevistasDadasProfij")> _
		Public Property Pk_PrevistasDadasProfij() As Integer
			Get
				' The key is read as a plain Integer because its column cannot be NULL.
				Return GetColumnValue(Of Integer)(Columns.Pk_PrevistasDadasProfij)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PrevistasDadasProfij, value)
			End Set
		End Property

		<XmlAttribute("FK_LinhaMatricula")> _
		Public Property FK_LinhaMatricula() As Integer
			Get
				' A NULL FK_LinhaMatricula reads as 0, which cannot be told apart from a stored 0
				' without FK_LinhaMatriculaHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_LinhaMatricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Any assignment writes a non-null number, so FK_LinhaMatriculaHasValue becomes
				' True.
				SetColumnValue(Columns.FK_LinhaMatricula, value)
			End Set
		End Property

		''' <summary>
		''' Left out of XML, so NULL is serialized as FK_LinhaMatricula="0" and read back as a
		''' stored zero.
		''' </summary>
		<XmlIgnore()> _
		Public Property FK_LinhaMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FK_LinhaMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL. True stores 0 only when the column is currently NULL; an
				' existing value such as 5 is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_LinhaMatricula)
				If Not value Then
					SetColumnValue(Columns.FK_LinhaMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FK_LinhaMatricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("AulasPrevistas")> _
		Public Property AulasPrevistas() As Integer
			Get
				' A NULL AulasPrevistas is reported as 0.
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
				' False clears AulasPrevistas to NULL. True fills in 0 only for a NULL column, so
				' 40 stays 40.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasPrevistas)
				If Not value Then
					SetColumnValue(Columns.AulasPrevistas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AulasPrevistas, 0)
				End If
			End Set
		End Property

		<XmlAttribute("AulasDadas")> _
		Public Property AulasDadas() As Integer
			Get
				' A NULL AulasDadas is reported as 0. AulasDadasHasValue gives the real null
				' state.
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
				' False makes AulasDadas NULL. True sets it to 0 only if it has no value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasDadas)
				If Not value Then
					SetColumnValue(Columns.AulasDadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AulasDadas, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookups that must follow the add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_PrevistasDadasProfijColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property FK_LinhaMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AulasPrevistasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is AulasDadas, which in this table comes after AulasPrevistas, unlike in the
		''' other record types.
		''' </summary>
		Public Shared ReadOnly Property AulasDadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Shared column-name keys for GetColumnValue and SetColumnValue. They must equal the
		''' ColumnName values in GetTableSchema; the key string uses PK_ while its property is Pk_.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_PrevistasDadasProfij As String = "PK_PrevistasDadasProfij"
			Public Shared FK_LinhaMatricula As String = "FK_LinhaMatricula"
			Public Shared AulasPrevistas As String = "AulasPrevistas"
			Public Shared AulasDadas As String = "AulasDadas"
		End Structure
#End Region
	End Class
End Namespace
