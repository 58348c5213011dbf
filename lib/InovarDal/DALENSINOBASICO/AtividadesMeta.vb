Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_AtividadesMetas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AtividadesMeta
		Inherits ActiveRecord(Of AtividadesMeta)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved row. The shared schema is built first so that SetDefaults has the
		''' column list to work from, and MarkNew flags the instance so a later save inserts rather
		''' than updates.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, neither SetDefaults nor ForceDefaults runs, so the
		''' columns start unset. With True, ForceDefaults takes the place of the InitSetDefaults
		''' step used by the parameterless constructor. Either way the row is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' A single wrapper through which each defaults-applying constructor runs SetDefaults
		''' before it loads or calls MarkNew.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its PK_AtividadesMetas value. Unlike the two constructors
		''' above, it does not call MarkNew, so the row's new or loaded state is left to LoadByKey.
		''' Defaults are applied before the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. columnName is expected to be a database name from the Columns
		''' structure, for example Columns.Fk_Turma, which holds "FK_Turma".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property route through this shared method, so the table
		''' description exists before any instance reads or writes a column.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor: when BaseSchema is still Nothing it builds the schema on demand. This
		''' lets static callers such as CreateQuery and the typed column properties work before any
		''' instance has been constructed.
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
		''' Builds the table description only when IsSchemaInitialized is false, then stores it and
		''' registers it with the SubSonicProviderEnsinoBasico provider. The order of the
		''' Columns.Add calls fixes the indexes the typed column properties use, from 0 for
		''' PK_AtividadesMetas to 7 for TempoLetivo. Inserting or reordering a column here means
		''' renumbering those accessors.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_AtividadesMetas", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The primary key is auto-incremented and not nullable. It is the only column in
				' this table that disallows NULL.
				Dim colvarPk_AtividadesMetas As New TableSchema.TableColumn(schema)
				colvarPk_AtividadesMetas.ColumnName = "PK_AtividadesMetas"
				colvarPk_AtividadesMetas.DataType = DbType.Int32
				colvarPk_AtividadesMetas.MaxLength = 0
				colvarPk_AtividadesMetas.AutoIncrement = True
				colvarPk_AtividadesMetas.IsNullable = False
				colvarPk_AtividadesMetas.IsPrimaryKey = True
				colvarPk_AtividadesMetas.IsForeignKey = False
				colvarPk_AtividadesMetas.IsReadOnly = False
				schema.Columns.Add(colvarPk_AtividadesMetas)

				Dim colvarActividades As New TableSchema.TableColumn(schema)
				colvarActividades.ColumnName = "Actividades"
				colvarActividades.DataType = DbType.Boolean
				colvarActividades.MaxLength = 0
				colvarActividades.AutoIncrement = False
				colvarActividades.IsNullable = True
				colvarActividades.IsPrimaryKey = False
				colvarActividades.IsForeignKey = False
				colvarActividades.IsReadOnly = False
				schema.Columns.Add(colvarActividades)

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

				' HoraInicio and HoraTermo are described as strings rather than times, so the
				' record holds them as text. MaxLength is 0 on every column of this table.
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

				Dim colvarTempoLetivo As New TableSchema.TableColumn(schema)
				colvarTempoLetivo.ColumnName = "TempoLetivo"
				colvarTempoLetivo.DataType = DbType.Boolean
				colvarTempoLetivo.MaxLength = 0
				colvarTempoLetivo.AutoIncrement = False
				colvarTempoLetivo.IsNullable = True
				colvarTempoLetivo.IsPrimaryKey = False
				colvarTempoLetivo.IsForeignKey = False
				colvarTempoLetivo.IsReadOnly = False
				schema.Columns.Add(colvarTempoLetivo)

				' The same schema object is kept in BaseSchema and handed to the provider under
				' the table name, so both refer to one column list.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_AtividadesMetas", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over this table. It goes through Schema, so it builds the column list if
		''' nothing else has yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer rather than a nullable one, matching the non-nullable key
		''' column.
		''' </summary>
		<XmlAttribute("Pk_AtividadesMetas")> _
		Public Property Pk_AtividadesMetas() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_AtividadesMetas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AtividadesMetas, value)
			End Set
		End Property

		''' <summary>
		''' A NULL Actividades reads as False, so False alone cannot distinguish a stored false from
		''' a missing value; ActividadesHasValue does that. The setter always writes a concrete
		''' value, never NULL.
		''' </summary>
		<XmlAttribute("Actividades")> _
		Public Property Actividades() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Actividades)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Actividades, value)
			End Set
		End Property

		''' <summary>
		''' The getter reports whether the column is non-NULL. Setting False writes NULL. Setting
		''' True writes False only when the column is currently NULL and otherwise keeps the stored
		''' value, so a stored True stays True. The property is XmlIgnore, so XML output carries
		''' only Actividades, where a NULL appears as False.
		''' </summary>
		<XmlIgnore()> _
		Public Property ActividadesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Actividades) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Actividades)
				If Not value Then
					SetColumnValue(Columns.Actividades, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Actividades, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL date reads as 1 January 1900, the same value DiaDoAnoHasValue writes when
		''' switched on. A stored date equal to that cannot be told apart from NULL without the
		''' HasValue flag.
		''' </summary>
		<XmlAttribute("DiaDoAno")> _
		Public Property DiaDoAno() As DateTime
			Get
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

		''' <summary>
		''' Example: with DiaDoAno NULL, setting this True stores 1900-01-01 and the getter then
		''' returns True. Setting it False clears the column back to NULL, whatever date it held.
		''' </summary>
		<XmlIgnore()> _
		Public Property DiaDoAnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaDoAno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaDoAno)
				If Not value Then
					SetColumnValue(Columns.DiaDoAno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DiaDoAno, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, so 0 means either no FK_Sumario or a stored zero; Fk_SumarioHasValue
		''' separates the two cases.
		''' </summary>
		<XmlAttribute("Fk_Sumario")> _
		Public Property Fk_Sumario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Sumario, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores 0; on a column already holding, say, 42, it leaves
		''' 42 unchanged. Setting False writes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario)
				If Not value Then
					SetColumnValue(Columns.Fk_Sumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Sumario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same NULL-to-0 mapping as Fk_Sumario, applied to FK_Turma.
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
		''' Follows the same rule as Fk_SumarioHasValue: False clears the column to NULL, and True
		''' fills in 0 only when the column is NULL.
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
		''' String columns get no substitute value and no HasValue companion. The getter passes on
		''' GetColumnValue's result unchanged.
		''' </summary>
		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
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

		''' <summary>
		''' NULL reads as False. Pair this with TempoLetivoHasValue to tell a missing value from a
		''' stored false.
		''' </summary>
		<XmlAttribute("TempoLetivo")> _
		Public Property TempoLetivo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TempoLetivo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TempoLetivo, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL. True stores False only if the column is NULL, leaving a stored True
		''' as it is.
		''' </summary>
		<XmlIgnore()> _
		Public Property TempoLetivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TempoLetivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TempoLetivo)
				If Not value Then
					SetColumnValue(Columns.TempoLetivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TempoLetivo, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first column added in GetTableSchema, and each accessor below relies
		''' on that add order. Each one reads through Schema, so any of them can trigger the lazy
		''' build.
		''' </summary>
		Public Shared ReadOnly Property Pk_AtividadesMetasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ActividadesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DiaDoAnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 because FK_Turma is the fifth column added, after PK_AtividadesMetas,
		''' Actividades, DiaDoAno and FK_Sumario.
		''' </summary>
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
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7, the last of the eight columns added.
		''' </summary>
		Public Shared ReadOnly Property TempoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used as keys for GetColumnValue, SetColumnValue and the
		''' column/value constructor. The values keep the table's casing, for example
		''' Pk_AtividadesMetas holds "PK_AtividadesMetas".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and this field
			''' meets that rule.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_AtividadesMetas As String = "PK_AtividadesMetas"
			Public Shared Actividades As String = "Actividades"
			Public Shared DiaDoAno As String = "DiaDoAno"
			Public Shared Fk_Sumario As String = "FK_Sumario"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
			Public Shared TempoLetivo As String = "TempoLetivo"
		End Structure
#End Region
	End Class
End Namespace
