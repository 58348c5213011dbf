Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_SumarioDTurmaDCurso table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SumarioDTurmaDCurso
		Inherits ActiveRecord(Of SumarioDTurmaDCurso)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a new, unsaved record. The schema must exist before SetDefaults runs, and MarkNew
		''' comes last so that a save becomes an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False skips defaults entirely, so every column starts unset. Passing True
		''' applies ForceDefaults instead of SetDefaults. The record is marked new in both cases.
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
		''' Fetches an existing row by key value. Because MarkNew is skipped, the record keeps the
		''' loaded state LoadByKey gives it.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fetches by one column name and value, e.g. Columns.Fk_Turma with 12.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point that every constructor calls before touching columns, so column
		''' metadata is always in place first.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access. This lets static callers such as CreateQuery and the
		''' typed column properties work without creating an instance.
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
			' Runs the build at most once per type; after that the stored schema is reused.
			If Not IsSchemaInitialized Then
				' The provider name "SubSonicProvider" is repeated at registration below, and both
				' must refer to the same configured provider.
				Dim schema As New TableSchema.Table("P_SumarioDTurmaDCurso", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_SumarioDTurmaDCurso As New TableSchema.TableColumn(schema)
				colvarPk_SumarioDTurmaDCurso.ColumnName = "PK_SumarioDTurmaDCurso"
				colvarPk_SumarioDTurmaDCurso.DataType = DbType.Int32
				colvarPk_SumarioDTurmaDCurso.MaxLength = 0
				colvarPk_SumarioDTurmaDCurso.AutoIncrement = True
				colvarPk_SumarioDTurmaDCurso.IsNullable = False
				colvarPk_SumarioDTurmaDCurso.IsPrimaryKey = True
				colvarPk_SumarioDTurmaDCurso.IsForeignKey = False
				colvarPk_SumarioDTurmaDCurso.IsReadOnly = False
				' Columns are appended in order, giving index 0 key, 1 AnoLectivo, 2 DataSumario,
				' 3 FK_Professor, 4 FK_Turma, 5 TipoSumario, 6 Sumario. The typed column
				' properties read these indices.
				schema.Columns.Add(colvarPk_SumarioDTurmaDCurso)

				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				Dim colvarDataSumario As New TableSchema.TableColumn(schema)
				colvarDataSumario.ColumnName = "DataSumario"
				colvarDataSumario.DataType = DbType.DateTime
				colvarDataSumario.MaxLength = 0
				colvarDataSumario.AutoIncrement = False
				colvarDataSumario.IsNullable = True
				colvarDataSumario.IsPrimaryKey = False
				colvarDataSumario.IsForeignKey = False
				colvarDataSumario.IsReadOnly = False
				schema.Columns.Add(colvarDataSumario)

				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = True
				colvarFk_Professor.IsReadOnly = False
				' Marked as a foreign key pointing at table P_Professor; the column itself still
				' allows null.
				colvarFk_Professor.ForeignKeyTableName = "P_Professor"
				schema.Columns.Add(colvarFk_Professor)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = True
				colvarFk_Turma.IsReadOnly = False
				' Foreign key to M_Turma, also nullable, so a record can exist with no class set.
				colvarFk_Turma.ForeignKeyTableName = "M_Turma"
				schema.Columns.Add(colvarFk_Turma)

				Dim colvarTipoSumario As New TableSchema.TableColumn(schema)
				colvarTipoSumario.ColumnName = "TipoSumario"
				colvarTipoSumario.DataType = DbType.String
				' String column capped at 50 in the schema metadata, unlike Sumario below.
				colvarTipoSumario.MaxLength = 50
				colvarTipoSumario.AutoIncrement = False
				colvarTipoSumario.IsNullable = True
				colvarTipoSumario.IsPrimaryKey = False
				colvarTipoSumario.IsForeignKey = False
				colvarTipoSumario.IsReadOnly = False
				schema.Columns.Add(colvarTipoSumario)

				Dim colvarSumario As New TableSchema.TableColumn(schema)
				colvarSumario.ColumnName = "Sumario"
				colvarSumario.DataType = DbType.String
				colvarSumario.MaxLength = 0
				colvarSumario.AutoIncrement = False
				colvarSumario.IsNullable = True
				colvarSumario.IsPrimaryKey = False
				colvarSumario.IsForeignKey = False
				colvarSumario.IsReadOnly = False
				schema.Columns.Add(colvarSumario)

				' Stored before provider registration; once set, the Schema getter stops
				' rebuilding.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("P_SumarioDTurmaDCurso", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' Goes through Schema, so calling this first still triggers the schema build.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_SumarioDTurmaDCurso")> _
		Public Property Pk_SumarioDTurmaDCurso() As Integer
			Get
				' Plain Integer key, auto-incremented by the database when the row is inserted.
				Return GetColumnValue(Of Integer)(Columns.Pk_SumarioDTurmaDCurso)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SumarioDTurmaDCurso, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A null year reads as 0, e.g. an unset AnoLectivo returns 0. Check
				' AnoLectivoHasValue before treating 0 as a real year.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				' True only when the column holds a value, which is the one way to tell null apart
				' from a stored 0.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True on a null column writes 0. True on an existing value
				' such as 5 keeps the 5.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataSumario")> _
		Public Property DataSumario() As DateTime
			Get
				' A null date reads as 1 January 1900 rather than failing, so that date also
				' stands for "no date".
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Any assigned date, 1 January 1900 included, makes the column non-null. The
				' getter then cannot tell it from null, but DataSumarioHasValue can.
				SetColumnValue(Columns.DataSumario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True on a null column writes 1 January 1900, the same
				' fallback the getter shows. True on a set date leaves it as it is.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If Not value Then
					SetColumnValue(Columns.DataSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSumario, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				' An unset teacher link reads as 0, so check Fk_ProfessorHasValue before looking
				' up P_Professor with it.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Professor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the link to null. True on a null link stores 0. True on an existing
				' link keeps it.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Not value Then
					SetColumnValue(Columns.Fk_Professor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Professor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' A null class link reads as 0. Fk_TurmaHasValue separates that from a stored 0.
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
				' Same three cases as the other nullable flags: clear to null, fill a null with 0,
				' or leave an existing value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TipoSumario")> _
		Public Property TipoSumario() As String
			Get
				' Returns the stored string as it is, with no replacement for null, so callers may
				' get Nothing.
				Return GetColumnValue(Of String)(Columns.TipoSumario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoSumario, value)
			End Set
		End Property

		<XmlAttribute("Sumario")> _
		Public Property Sumario() As String
			Get
				' Returns the stored text unchanged, including Nothing when the column is null.
				Return GetColumnValue(Of String)(Columns.Sumario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sumario, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_SumarioDTurmaDCursoColumn() As TableSchema.TableColumn
			Get
				' Index-based lookup; reordering the Add calls in GetTableSchema would make this
				' and the properties below return the wrong column.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property TipoSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property SumarioColumn() As TableSchema.TableColumn
			Get
				' Index 6 is the last column added, Sumario.
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings are the names passed to GetColumnValue and SetColumnValue. They must match
		''' the ColumnName set in GetTableSchema exactly, e.g. "FK_Professor".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present only because a VB structure must declare an instance member; nothing reads
			''' it.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_SumarioDTurmaDCurso As String = "PK_SumarioDTurmaDCurso"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared DataSumario As String = "DataSumario"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared TipoSumario As String = "TipoSumario"
			Public Shared Sumario As String = "Sumario"
		End Structure
#End Region
	End Class
End Namespace
