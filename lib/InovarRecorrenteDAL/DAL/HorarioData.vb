Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the H_HorarioDatas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class HorarioData
		Inherits ActiveRecord(Of HorarioData)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Blank record. SetSQLProps registers the schema before SetDefaults so defaults can be
		''' applied per column, and MarkNew then marks the record as not yet stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Blank record that bypasses SetDefaults. ForceDefaults runs only when useDatabaseDefaults
		''' is True, and MarkNew runs either way.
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
		''' Loads an existing row by its PK_HorarioDatas value. This path does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a single column. Use a name from the Columns structure, such as
		''' Columns.Fk_Turma, so it matches the ColumnName registered in GetTableSchema.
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
		''' Builds the schema on first access, so shared code can call CreateQuery or read a typed
		''' column without creating a record first.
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
		''' Guarded by IsSchemaInitialized so that the calls from every constructor and from Schema
		''' build the definition only once. The provider name used with GetInstance must equal the
		''' one used with AddSchema.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("H_HorarioDatas", TableType.Table, DataService.GetInstance("SubSonicProviderInovarRecorrente"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The add order fixes the indexes the typed column accessors use. The key is 0,
				' Data is 1, FK_OfertaCurricular is 2, FK_OfertaTurno is 3, FK_Sala is 4, FK_Turma
				' is 5 and TempoLectivo is 6. Moving a block shifts every later index.
				Dim colvarPk_HorarioDatas As New TableSchema.TableColumn(schema)
				colvarPk_HorarioDatas.ColumnName = "PK_HorarioDatas"
				colvarPk_HorarioDatas.DataType = DbType.Int32
				colvarPk_HorarioDatas.MaxLength = 0
				colvarPk_HorarioDatas.AutoIncrement = True
				colvarPk_HorarioDatas.IsNullable = False
				colvarPk_HorarioDatas.IsPrimaryKey = True
				colvarPk_HorarioDatas.IsForeignKey = False
				colvarPk_HorarioDatas.IsReadOnly = False
				schema.Columns.Add(colvarPk_HorarioDatas)

				Dim colvarData As New TableSchema.TableColumn(schema)
				colvarData.ColumnName = "Data"
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = False
				colvarData.IsNullable = True
				colvarData.IsPrimaryKey = False
				colvarData.IsForeignKey = False
				colvarData.IsReadOnly = False
				schema.Columns.Add(colvarData)

				Dim colvarFk_OfertaCurricular As New TableSchema.TableColumn(schema)
				colvarFk_OfertaCurricular.ColumnName = "FK_OfertaCurricular"
				colvarFk_OfertaCurricular.DataType = DbType.Int32
				colvarFk_OfertaCurricular.MaxLength = 0
				colvarFk_OfertaCurricular.AutoIncrement = False
				colvarFk_OfertaCurricular.IsNullable = True
				colvarFk_OfertaCurricular.IsPrimaryKey = False
				colvarFk_OfertaCurricular.IsForeignKey = True
				colvarFk_OfertaCurricular.IsReadOnly = False
				colvarFk_OfertaCurricular.ForeignKeyTableName = "M_OfertaCurricular"
				schema.Columns.Add(colvarFk_OfertaCurricular)

				Dim colvarFk_OfertaTurno As New TableSchema.TableColumn(schema)
				colvarFk_OfertaTurno.ColumnName = "FK_OfertaTurno"
				colvarFk_OfertaTurno.DataType = DbType.Int32
				colvarFk_OfertaTurno.MaxLength = 0
				colvarFk_OfertaTurno.AutoIncrement = False
				colvarFk_OfertaTurno.IsNullable = True
				colvarFk_OfertaTurno.IsPrimaryKey = False
				colvarFk_OfertaTurno.IsForeignKey = True
				colvarFk_OfertaTurno.IsReadOnly = False
				colvarFk_OfertaTurno.ForeignKeyTableName = "M_OfertaTurno"
				schema.Columns.Add(colvarFk_OfertaTurno)

				Dim colvarFk_Sala As New TableSchema.TableColumn(schema)
				colvarFk_Sala.ColumnName = "FK_Sala"
				colvarFk_Sala.DataType = DbType.Int32
				colvarFk_Sala.MaxLength = 0
				colvarFk_Sala.AutoIncrement = False
				colvarFk_Sala.IsNullable = True
				colvarFk_Sala.IsPrimaryKey = False
				colvarFk_Sala.IsForeignKey = True
				colvarFk_Sala.IsReadOnly = False
				colvarFk_Sala.ForeignKeyTableName = "H_Sala"
				schema.Columns.Add(colvarFk_Sala)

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

				' TempoLectivo is an ordinary nullable Int32 with no foreign key, so no referenced
				' table is recorded for it.
				Dim colvarTempoLectivo As New TableSchema.TableColumn(schema)
				colvarTempoLectivo.ColumnName = "TempoLectivo"
				colvarTempoLectivo.DataType = DbType.Int32
				colvarTempoLectivo.MaxLength = 0
				colvarTempoLectivo.AutoIncrement = False
				colvarTempoLectivo.IsNullable = True
				colvarTempoLectivo.IsPrimaryKey = False
				colvarTempoLectivo.IsForeignKey = False
				colvarTempoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarTempoLectivo)

				' Setting BaseSchema is what stops Schema from calling SetSQLProps again. The
				' schema is also registered with the provider under "H_HorarioDatas".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderInovarRecorrente").AddSchema("H_HorarioDatas", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer, without the Nullable handling used by the other columns.
		''' </summary>
		<XmlAttribute("Pk_HorarioDatas")> _
		Public Property Pk_HorarioDatas() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_HorarioDatas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_HorarioDatas, value)
			End Set
		End Property

		''' <summary>
		''' A NULL date is returned as 1 January 1900 instead of failing, so that value cannot be
		''' told from a genuinely stored 1900-01-01. DataHasValue makes the distinction.
		''' </summary>
		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL. True writes 1900-01-01 only if the column is currently NULL, the same
		''' value the Data getter returns for NULL, so reading Data afterwards gives the same date
		''' either way.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL foreign key is returned as 0. Use Fk_OfertaCurricularHasValue when 0 must not be
		''' mistaken for a missing link.
		''' </summary>
		<XmlAttribute("Fk_OfertaCurricular")> _
		Public Property Fk_OfertaCurricular() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaCurricular, value)
			End Set
		End Property

		''' <summary>
		''' Clearing writes NULL. Setting True on an empty column stores 0, and an existing key such
		''' as 5 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_OfertaCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaCurricular, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 mapping as the other foreign keys. Fk_OfertaTurnoHasValue reports whether
		''' a value is really stored.
		''' </summary>
		<XmlAttribute("Fk_OfertaTurno")> _
		Public Property Fk_OfertaTurno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaTurno, value)
			End Set
		End Property

		''' <summary>
		''' False sets NULL. True only fills a NULL column with 0 and otherwise leaves the current
		''' key in place.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_OfertaTurnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaTurno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaTurno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A missing FK_Sala reads as 0. Check Fk_SalaHasValue before using the result as a key.
		''' </summary>
		<XmlAttribute("Fk_Sala")> _
		Public Property Fk_Sala() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sala)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Sala, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL. True writes 0 only when the column is currently NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SalaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sala) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sala)
				If Not value Then
					SetColumnValue(Columns.Fk_Sala, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Sala, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A missing FK_Turma reads as 0 rather than raising an error. Fk_TurmaHasValue tells
		''' whether it was set.
		''' </summary>
		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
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

		''' <summary>
		''' Same rule as the other HasValue setters: False clears the column, and True fills 0 only
		''' into an empty column.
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

		''' <summary>
		''' A NULL TempoLectivo is returned as 0, so 0 is ambiguous here. TempoLectivoHasValue
		''' resolves it.
		''' </summary>
		<XmlAttribute("TempoLectivo")> _
		Public Property TempoLectivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TempoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TempoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes NULL. Setting True on a NULL column stores 0, while an existing
		''' value such as 3 is kept as 3.
		''' </summary>
		<XmlIgnore()> _
		Public Property TempoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TempoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TempoLectivo)
				If Not value Then
					SetColumnValue(Columns.TempoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TempoLectivo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0, the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_HorarioDatasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1. This depends on Data being added second in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaTurnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SalaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6, the last of the seven columns added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property TempoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names passed to GetColumnValue, SetColumnValue and LoadByParam. Each
		''' must match the ColumnName set in GetTableSchema exactly, including the upper-case
		''' PK_/FK_ prefixes that differ from the property names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Satisfies the Visual Basic rule that a structure declares at least one instance
			''' member. The names themselves are shared fields.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_HorarioDatas As String = "PK_HorarioDatas"
			Public Shared Data As String = "Data"
			Public Shared Fk_OfertaCurricular As String = "FK_OfertaCurricular"
			Public Shared Fk_OfertaTurno As String = "FK_OfertaTurno"
			Public Shared Fk_Sala As String = "FK_Sala"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared TempoLectivo As String = "TempoLectivo"
		End Structure
#End Region
	End Class
End Namespace
