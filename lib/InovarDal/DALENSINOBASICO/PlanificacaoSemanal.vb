Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_PlanificacaoSemanal table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PlanificacaoSemanal
		Inherits ActiveRecord(Of PlanificacaoSemanal)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Wraps one row of the D_PlanificacaoSemanal table as a SubSonic ActiveRecord, with data
		''' going through the SubSonicProviderEnsinoBasico provider. The seven columns are a key, a
		''' DiaDoAno date, three integer references and two hour strings. Each constructor starts
		''' with SetSQLProps, so the schema is built and registered before defaults are applied or a
		''' row is loaded. Nullable integer and date columns are exposed as plain values that read 0
		''' or 1 January 1900 for NULL. Each has a HasValue partner that reports or controls the
		''' NULL state. The typed column accessors return schema columns by position in the order
		''' GetTableSchema adds them.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Bypasses InitSetDefaults. A True argument loads the database defaults through
		''' ForceDefaults, and a False one leaves the columns without defaults. Both paths end in
		''' MarkNew so the record is treated as an insert.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps SetDefaults so the parameterless, key and column constructors share the same
		''' default step; the Boolean constructor skips it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches the existing row by its PK_PlanificacaoSemanal value. It is not marked new, so
		''' the base class treats it as a row that is already stored.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column and value. Using a string from Columns keeps columnName in
		''' step with the registered schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared so that both the constructors and the Schema property can make sure the schema
		''' exists before any column access.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' If BaseSchema is still Nothing, it is built here first. A shared caller can therefore
		''' get the schema without constructing a record.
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
			' The guard builds and registers the schema only while it is not yet initialized, so
			' repeated constructor calls reuse it.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_PlanificacaoSemanal", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Add order sets the positions: 0 PK_PlanificacaoSemanal, 1 DiaDoAno, 2
				' FK_PlanificacaoMensal, 3 FK_TempoLectivo, 4 FK_Turma, 5 HoraInicio, 6 HoraTermo.
				' The typed column accessors depend on these indices.
				Dim colvarPk_PlanificacaoSemanal As New TableSchema.TableColumn(schema)
				colvarPk_PlanificacaoSemanal.ColumnName = "PK_PlanificacaoSemanal"
				colvarPk_PlanificacaoSemanal.DataType = DbType.Int32
				colvarPk_PlanificacaoSemanal.MaxLength = 0
				' The database fills this key on insert, so the value set through the property is
				' not the one that gets stored.
				colvarPk_PlanificacaoSemanal.AutoIncrement = True
				colvarPk_PlanificacaoSemanal.IsNullable = False
				colvarPk_PlanificacaoSemanal.IsPrimaryKey = True
				colvarPk_PlanificacaoSemanal.IsForeignKey = False
				colvarPk_PlanificacaoSemanal.IsReadOnly = False
				schema.Columns.Add(colvarPk_PlanificacaoSemanal)

				' DiaDoAno is the only DateTime column in this table; its property turns NULL into
				' 1 January 1900.
				Dim colvarDiaDoAno As New TableSchema.TableColumn(schema)
				colvarDiaDoAno.ColumnName = "DiaDoAno"
				colvarDiaDoAno.DataType = DbType.DateTime
				colvarDiaDoAno.MaxLength = 0
				colvarDiaDoAno.AutoIncrement = False
				colvarDiaDoAno.IsNullable = True
				colvarDiaDoAno.IsPrimaryKey = False
				colvarDiaDoAno.IsForeignKey = False
				colvarDiaDoAno.IsReadOnly = False
				schema.Columns.Add(colvarDiaDoAno)

				Dim colvarFk_PlanificacaoMensal As New TableSchema.TableColumn(schema)
				colvarFk_PlanificacaoMensal.ColumnName = "FK_PlanificacaoMensal"
				colvarFk_PlanificacaoMensal.DataType = DbType.Int32
				colvarFk_PlanificacaoMensal.MaxLength = 0
				colvarFk_PlanificacaoMensal.AutoIncrement = False
				colvarFk_PlanificacaoMensal.IsNullable = True
				colvarFk_PlanificacaoMensal.IsPrimaryKey = False
				colvarFk_PlanificacaoMensal.IsForeignKey = False
				colvarFk_PlanificacaoMensal.IsReadOnly = False
				schema.Columns.Add(colvarFk_PlanificacaoMensal)

				Dim colvarFk_TempoLectivo As New TableSchema.TableColumn(schema)
				colvarFk_TempoLectivo.ColumnName = "FK_TempoLectivo"
				colvarFk_TempoLectivo.DataType = DbType.Int32
				colvarFk_TempoLectivo.MaxLength = 0
				colvarFk_TempoLectivo.AutoIncrement = False
				colvarFk_TempoLectivo.IsNullable = True
				colvarFk_TempoLectivo.IsPrimaryKey = False
				colvarFk_TempoLectivo.IsForeignKey = False
				colvarFk_TempoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarFk_TempoLectivo)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = False
				colvarFk_Turma.IsReadOnly = False
				schema.Columns.Add(colvarFk_Turma)

				' HoraInicio and HoraTermo are held as strings. The code here checks neither their
				' format nor that the start comes before the end.
				Dim colvarHoraInicio As New TableSchema.TableColumn(schema)
				colvarHoraInicio.ColumnName = "HoraInicio"
				colvarHoraInicio.DataType = DbType.String
				colvarHoraInicio.MaxLength = 0
				colvarHoraInicio.AutoIncrement = False
				colvarHoraInicio.IsNullable = True
				colvarHoraInicio.IsPrimaryKey = False
				colvarHoraInicio.IsForeignKey = False
				colvarHoraInicio.IsReadOnly = False
				schema.Columns.Add(colvarHoraInicio)

				Dim colvarHoraTermo As New TableSchema.TableColumn(schema)
				colvarHoraTermo.ColumnName = "HoraTermo"
				colvarHoraTermo.DataType = DbType.String
				colvarHoraTermo.MaxLength = 0
				colvarHoraTermo.AutoIncrement = False
				colvarHoraTermo.IsNullable = True
				colvarHoraTermo.IsPrimaryKey = False
				colvarHoraTermo.IsForeignKey = False
				colvarHoraTermo.IsReadOnly = False
				schema.Columns.Add(colvarHoraTermo)

				' Publishes the schema to the base class and to the provider under the table name,
				' which lets queries through that provider find this table.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_PlanificacaoSemanal", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema triggers the one-time build if it has not yet happened.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_PlanificacaoSemanal")> _
		Public Property Pk_PlanificacaoSemanal() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PlanificacaoSemanal)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PlanificacaoSemanal, value)
			End Set
		End Property

		<XmlAttribute("DiaDoAno")> _
		Public Property DiaDoAno() As DateTime
			Get
				' NULL reads as New DateTime(1900, 1, 1), so a stored date of 1 January 1900 looks
				' the same. Use DiaDoAnoHasValue to tell them apart.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaDoAno)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DiaDoAno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiaDoAnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaDoAno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False always writes NULL. True on a NULL column writes 1 January 1900, while
				' True on a column that already holds a date such as 5 March keeps that date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaDoAno)
				If Not value Then
					SetColumnValue(Columns.DiaDoAno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DiaDoAno, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_PlanificacaoMensal")> _
		Public Property Fk_PlanificacaoMensal() As Integer
			Get
				' NULL reads as 0, and because Fk_PlanificacaoMensalHasValue is XmlIgnore, a NULL
				' is serialized as the attribute value 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PlanificacaoMensal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_PlanificacaoMensal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_PlanificacaoMensalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PlanificacaoMensal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Turning the flag on never overwrites an existing value. Only a NULL column is
				' set to 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PlanificacaoMensal)
				If Not value Then
					SetColumnValue(Columns.Fk_PlanificacaoMensal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_PlanificacaoMensal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TempoLectivo")> _
		Public Property Fk_TempoLectivo() As Integer
			Get
				' Same NULL-to-0 mapping as the other integer properties; Fk_TempoLectivoHasValue
				' shows whether 0 means NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TempoLectivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TempoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivo)
				If Not value Then
					SetColumnValue(Columns.Fk_TempoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TempoLectivo, 0)
				End If
			End Set
		End Property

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

		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears FK_Turma to NULL; True leaves a value such as 12 alone and gives a
				' NULL column 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
				' Unlike the integer and date properties, the string properties have no HasValue
				' partner, and no substitute value is applied here.
				Return GetColumnValue(Of String)(Columns.HoraInicio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraInicio, value)
			End Set
		End Property

		<XmlAttribute("HoraTermo")> _
		Public Property HoraTermo() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraTermo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraTermo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indices 0 to 6 in these accessors follow the Add order in GetTableSchema; reordering the
		''' columns there changes what each one returns.
		''' </summary>
		Public Shared ReadOnly Property Pk_PlanificacaoSemanalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DiaDoAnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PlanificacaoMensalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TempoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				' Index 6 is the last column added, HoraTermo.
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' This instance field exists because a Visual Basic structure must declare at least
			''' one instance member; the names themselves are Shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These strings are the keys for GetColumnValue and SetColumnValue and must match the
			''' ColumnName values in GetTableSchema exactly.
			''' </summary>
			Public Shared Pk_PlanificacaoSemanal As String = "PK_PlanificacaoSemanal"
			Public Shared DiaDoAno As String = "DiaDoAno"
			Public Shared Fk_PlanificacaoMensal As String = "FK_PlanificacaoMensal"
			Public Shared Fk_TempoLectivo As String = "FK_TempoLectivo"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
		End Structure
#End Region
	End Class
End Namespace
