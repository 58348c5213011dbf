Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_RecursosDiasTempos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RecursosDiasTempo
		Inherits ActiveRecord(Of RecursosDiasTempo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema is built before SetDefaults so defaults can be applied to known columns.
		''' MarkNew then flags the record as unsaved.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True calls ForceDefaults. False leaves the columns without defaults. The record is
		''' marked new in both cases.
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
		''' Reads the row matching the primary key and leaves the record not new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Reads by a named column and value instead of the key.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Must precede any column access, since the accessors rely on the schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Shared members such as CreateQuery may get here before any instance, so the
				' schema is created on demand.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' This guard confines the three Add calls and the registration to a single run per
			' class.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_RecursosDiasTempos", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_RecursosDiasTempos As New TableSchema.TableColumn(schema)
				colvarPk_RecursosDiasTempos.ColumnName = "PK_RecursosDiasTempos"
				colvarPk_RecursosDiasTempos.DataType = DbType.Int32
				colvarPk_RecursosDiasTempos.MaxLength = 0
				' Identity, non-nullable key assigned by the database on insert.
				colvarPk_RecursosDiasTempos.AutoIncrement = True
				colvarPk_RecursosDiasTempos.IsNullable = False
				colvarPk_RecursosDiasTempos.IsPrimaryKey = True
				colvarPk_RecursosDiasTempos.IsForeignKey = False
				colvarPk_RecursosDiasTempos.IsReadOnly = False
				schema.Columns.Add(colvarPk_RecursosDiasTempos)

				' Both link columns here are nullable Int32 with IsForeignKey False, so the schema
				' declares no relation to the tables they refer to by name.
				Dim colvarFk_DiasTemposLectivos As New TableSchema.TableColumn(schema)
				colvarFk_DiasTemposLectivos.ColumnName = "FK_DiasTemposLectivos"
				colvarFk_DiasTemposLectivos.DataType = DbType.Int32
				colvarFk_DiasTemposLectivos.MaxLength = 0
				colvarFk_DiasTemposLectivos.AutoIncrement = False
				colvarFk_DiasTemposLectivos.IsNullable = True
				colvarFk_DiasTemposLectivos.IsPrimaryKey = False
				colvarFk_DiasTemposLectivos.IsForeignKey = False
				colvarFk_DiasTemposLectivos.IsReadOnly = False
				schema.Columns.Add(colvarFk_DiasTemposLectivos)

				Dim colvarFk_Recurso As New TableSchema.TableColumn(schema)
				colvarFk_Recurso.ColumnName = "FK_Recurso"
				colvarFk_Recurso.DataType = DbType.Int32
				colvarFk_Recurso.MaxLength = 0
				colvarFk_Recurso.AutoIncrement = False
				colvarFk_Recurso.IsNullable = True
				colvarFk_Recurso.IsPrimaryKey = False
				colvarFk_Recurso.IsForeignKey = False
				colvarFk_Recurso.IsReadOnly = False
				schema.Columns.Add(colvarFk_Recurso)

				BaseSchema = schema
				' Registration lets the provider find the schema under the table name.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_RecursosDiasTempos", schema)
			End If
		End Sub

		''' <summary>
		''' Creating the query through Schema makes it work without an instance.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_RecursosDiasTempos")> _
		Public Property Pk_RecursosDiasTempos() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_RecursosDiasTempos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RecursosDiasTempos, value)
			End Set
		End Property

		<XmlAttribute("Fk_DiasTemposLectivos")> _
		Public Property Fk_DiasTemposLectivos() As Integer
			Get
				' NULL reads as 0, so for a row with no linked entry this returns 0, the same as a
				' stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DiasTemposLectivos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DiasTemposLectivos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DiasTemposLectivosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DiasTemposLectivos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL. True stores 0 only when the column is currently NULL, so a
				' stored 3 is kept as 3.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DiasTemposLectivos)
				If Not value Then
					SetColumnValue(Columns.Fk_DiasTemposLectivos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DiasTemposLectivos, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Recurso")> _
		Public Property Fk_Recurso() As Integer
			Get
				' Same rule as Fk_DiasTemposLectivos: NULL reads as 0, and Fk_RecursoHasValue
				' tells the two apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Recurso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Recurso, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML output. Fk_Recurso is serialized instead, showing 0 when the column is
		''' NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_RecursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Recurso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read first so that setting True never overwrites a present
				' number. Only a NULL becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Recurso)
				If Not value Then
					SetColumnValue(Columns.Fk_Recurso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Recurso, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes 0 to 2 mirror the Add order in GetTableSchema, so reordering the columns there
		''' changes these results.
		''' </summary>
		Public Shared ReadOnly Property Pk_RecursosDiasTemposColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DiasTemposLectivosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RecursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' The field satisfies VB's requirement that a structure have an instance member. The
			''' shared strings are the three column names, matching the schema.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_RecursosDiasTempos As String = "PK_RecursosDiasTempos"
			Public Shared Fk_DiasTemposLectivos As String = "FK_DiasTemposLectivos"
			Public Shared Fk_Recurso As String = "FK_Recurso"
		End Structure
#End Region
	End Class
End Namespace
