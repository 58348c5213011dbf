Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_AnoLectivoGrelha table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AnoLectivoGrelha
		Inherits ActiveRecord(Of AnoLectivoGrelha)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record for insertion. The schema is made ready first so the column list
		''' exists before defaults are applied. MarkNew then flags the record so a later Save
		''' inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults True, the base ForceDefaults runs instead of InitSetDefaults.
		''' With False, neither defaults step runs before the record is flagged new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Forwards to the base SetDefaults. The parameterless, key and column-value constructors
		''' all use it, so the three start from the same defaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key after defaults are applied. MarkNew is not called
		''' here, so whether the record counts as new is left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching columnName, one of the Columns names such as Columns.Grelha, against
		''' columnValue, after defaults are set.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before touching any column. It only forwards to
		''' GetTableSchema, whose guard keeps the build to a single pass.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access, so shared members such as CreateQuery and the typed
		''' column properties work before any instance exists.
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
		''' Describes the D_AnoLectivoGrelha table in code rather than reading it from the database.
		''' The order of the Add calls fixes the indexes the typed column properties read:
		''' PK_AnoLectivoGrelha is 0 and Tempo is 7.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' Without this guard, each constructor call would rebuild the column list and register
			' it with the provider again.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_AnoLectivoGrelha", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_AnoLectivoGrelha As New TableSchema.TableColumn(schema)
				colvarPk_AnoLectivoGrelha.ColumnName = "PK_AnoLectivoGrelha"
				colvarPk_AnoLectivoGrelha.DataType = DbType.Int32
				colvarPk_AnoLectivoGrelha.MaxLength = 0
				' Auto-increment and non-nullable: the key value comes from the database when the
				' row is inserted.
				colvarPk_AnoLectivoGrelha.AutoIncrement = True
				colvarPk_AnoLectivoGrelha.IsNullable = False
				colvarPk_AnoLectivoGrelha.IsPrimaryKey = True
				colvarPk_AnoLectivoGrelha.IsForeignKey = False
				colvarPk_AnoLectivoGrelha.IsReadOnly = False
				schema.Columns.Add(colvarPk_AnoLectivoGrelha)

				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				' Nullable, which is why AnoLectivo has an AnoLectivoHasValue companion.
				' AutomatismoActivado and Tempo, also nullable value types, get the same pair.
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				Dim colvarAutomatismoActivado As New TableSchema.TableColumn(schema)
				colvarAutomatismoActivado.ColumnName = "AutomatismoActivado"
				colvarAutomatismoActivado.DataType = DbType.Boolean
				colvarAutomatismoActivado.MaxLength = 0
				colvarAutomatismoActivado.AutoIncrement = False
				colvarAutomatismoActivado.IsNullable = True
				colvarAutomatismoActivado.IsPrimaryKey = False
				colvarAutomatismoActivado.IsForeignKey = False
				colvarAutomatismoActivado.IsReadOnly = False
				schema.Columns.Add(colvarAutomatismoActivado)

				Dim colvarGrelha As New TableSchema.TableColumn(schema)
				colvarGrelha.ColumnName = "Grelha"
				' Grelha, HoraInicio, HoraTermo and MinutosPorTempo are all plain strings here.
				' Their properties below pass values through without conversion or a HasValue
				' companion.
				colvarGrelha.DataType = DbType.String
				colvarGrelha.MaxLength = 0
				colvarGrelha.AutoIncrement = False
				colvarGrelha.IsNullable = True
				colvarGrelha.IsPrimaryKey = False
				colvarGrelha.IsForeignKey = False
				colvarGrelha.IsReadOnly = False
				schema.Columns.Add(colvarGrelha)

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

				Dim colvarMinutosPorTempo As New TableSchema.TableColumn(schema)
				colvarMinutosPorTempo.ColumnName = "MinutosPorTempo"
				colvarMinutosPorTempo.DataType = DbType.String
				colvarMinutosPorTempo.MaxLength = 0
				colvarMinutosPorTempo.AutoIncrement = False
				colvarMinutosPorTempo.IsNullable = True
				colvarMinutosPorTempo.IsPrimaryKey = False
				colvarMinutosPorTempo.IsForeignKey = False
				colvarMinutosPorTempo.IsReadOnly = False
				schema.Columns.Add(colvarMinutosPorTempo)

				Dim colvarTempo As New TableSchema.TableColumn(schema)
				colvarTempo.ColumnName = "Tempo"
				colvarTempo.DataType = DbType.Int32
				colvarTempo.MaxLength = 0
				colvarTempo.AutoIncrement = False
				colvarTempo.IsNullable = True
				colvarTempo.IsPrimaryKey = False
				colvarTempo.IsForeignKey = False
				colvarTempo.IsReadOnly = False
				schema.Columns.Add(colvarTempo)

				' The schema is stored on the base class before it is registered, so the Schema
				' property returns it from here on.
				BaseSchema = schema
				' Registers the table under its name with the same named provider used to build
				' it, so provider lookups of D_AnoLectivoGrelha see these columns.
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_AnoLectivoGrelha", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new Query bound to this table. Going through Schema ensures the
		''' column list exists first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_AnoLectivoGrelha")> _
		Public Property Pk_AnoLectivoGrelha() As Integer
			Get
				' Read as a non-nullable Integer, matching the key column's IsNullable = False.
				Return GetColumnValue(Of Integer)(Columns.Pk_AnoLectivoGrelha)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AnoLectivoGrelha, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A NULL column reads as 0, so 0 alone cannot tell a missing year from a stored 0.
				' AnoLectivoHasValue makes that distinction.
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

		''' <summary>
		''' Excluded from XML, so only AnoLectivo is written. A NULL column is serialized as 0 and,
		''' set back through AnoLectivo, becomes a stored 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Three cases. False clears the column to NULL. True on a NULL column writes 0.
				' True on a column that already holds a value, for example 2, leaves it at 2.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("AutomatismoActivado")> _
		Public Property AutomatismoActivado() As Boolean
			Get
				' NULL reads as False, the same as a stored False. AutomatismoActivadoHasValue
				' tells the two apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AutomatismoActivado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AutomatismoActivado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AutomatismoActivadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AutomatismoActivado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same three cases as AnoLectivoHasValue, with False as the value written when
				' True is set on a NULL column.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AutomatismoActivado)
				If Not value Then
					SetColumnValue(Columns.AutomatismoActivado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AutomatismoActivado, False)
				End If
			End Set
		End Property

		<XmlAttribute("Grelha")> _
		Public Property Grelha() As String
			Get
				' String columns need no HasValue companion because the String itself can be
				' Nothing.
				Return GetColumnValue(Of String)(Columns.Grelha)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Grelha, value)
			End Set
		End Property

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

		<XmlAttribute("MinutosPorTempo")> _
		Public Property MinutosPorTempo() As String
			Get
				Return GetColumnValue(Of String)(Columns.MinutosPorTempo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MinutosPorTempo, value)
			End Set
		End Property

		<XmlAttribute("Tempo")> _
		Public Property Tempo() As Integer
			Get
				' NULL reads as 0, as with AnoLectivo. TempoHasValue separates a missing value
				' from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tempo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Tempo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TempoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Tempo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only when the column is NULL, so an existing
				' Tempo such as 3 is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tempo)
				If Not value Then
					SetColumnValue(Columns.Tempo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Tempo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each index must follow the Add order in GetTableSchema. Adding a column before Grelha
		''' there would make index 3 return that new column instead.
		''' </summary>
		Public Shared ReadOnly Property Pk_AnoLectivoGrelhaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AutomatismoActivadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property GrelhaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property MinutosPorTempoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property TempoColumn() As TableSchema.TableColumn
			Get
				' Index 7 is the eighth and last column added in GetTableSchema.
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name constants used by every property accessor. Each must equal the ColumnName
		''' string given in GetTableSchema for the lookup to hit that column.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure must declare at least one instance member; this field meets that
			''' rule, while the names below are Shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Keeps the upper-case PK prefix of the database column, unlike the property and XML
			''' attribute name Pk_AnoLectivoGrelha.
			''' </summary>
			Public Shared Pk_AnoLectivoGrelha As String = "PK_AnoLectivoGrelha"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared AutomatismoActivado As String = "AutomatismoActivado"
			Public Shared Grelha As String = "Grelha"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
			Public Shared MinutosPorTempo As String = "MinutosPorTempo"
			Public Shared Tempo As String = "Tempo"
		End Structure
#End Region
	End Class
End Namespace
