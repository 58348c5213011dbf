Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_PlanificacaoMensal table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PlanificacaoMensal
		Inherits ActiveRecord(Of PlanificacaoMensal)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Wraps one row of the D_PlanificacaoMensal table as a SubSonic ActiveRecord, with data
		''' going through the SubSonicProviderEnsinoBasico provider. Each constructor first calls
		''' SetSQLProps, which builds the four-column schema and registers it with the provider. The
		''' base class can then read and write columns by name before defaults are set or a row is
		''' loaded. The properties read and write values through GetColumnValue and SetColumnValue,
		''' keyed by the strings in Columns. The typed column accessors pick schema columns by
		''' position, so both rely on the names and order set in GetTableSchema.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. When useDatabaseDefaults is True, ForceDefaults fills the columns
		''' from the database defaults instead. Either way MarkNew flags the record as new, so a
		''' save inserts it.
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
		''' Loads the stored row whose primary key equals keyID after the defaults are set, and does
		''' not call MarkNew, so the record stands for an existing row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row where columnName matches columnValue. Pass one of the Columns strings so the
		''' name matches the schema.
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
		''' Builds the schema on first use, so shared callers such as CreateQuery and the typed
		''' column accessors work before any instance exists.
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
			' The guard stops the schema from being built and registered a second time once it is
			' initialized.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_PlanificacaoMensal", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order: 0 PK_PlanificacaoMesal, 1 FK_AnoDescritivo,
				' 2 Mes, 3 MesActivo. The typed column accessors index by this order, so inserting
				' or moving a column here shifts them.
				Dim colvarPk_PlanificacaoMesal As New TableSchema.TableColumn(schema)
				colvarPk_PlanificacaoMesal.ColumnName = "PK_PlanificacaoMesal"
				colvarPk_PlanificacaoMesal.DataType = DbType.Int32
				colvarPk_PlanificacaoMesal.MaxLength = 0
				colvarPk_PlanificacaoMesal.AutoIncrement = True
				colvarPk_PlanificacaoMesal.IsNullable = False
				colvarPk_PlanificacaoMesal.IsPrimaryKey = True
				colvarPk_PlanificacaoMesal.IsForeignKey = False
				colvarPk_PlanificacaoMesal.IsReadOnly = False
				schema.Columns.Add(colvarPk_PlanificacaoMesal)

				Dim colvarFk_AnoDescritivo As New TableSchema.TableColumn(schema)
				colvarFk_AnoDescritivo.ColumnName = "FK_AnoDescritivo"
				colvarFk_AnoDescritivo.DataType = DbType.Int32
				colvarFk_AnoDescritivo.MaxLength = 0
				colvarFk_AnoDescritivo.AutoIncrement = False
				colvarFk_AnoDescritivo.IsNullable = True
				colvarFk_AnoDescritivo.IsPrimaryKey = False
				colvarFk_AnoDescritivo.IsForeignKey = False
				colvarFk_AnoDescritivo.IsReadOnly = False
				schema.Columns.Add(colvarFk_AnoDescritivo)

				Dim colvarMes As New TableSchema.TableColumn(schema)
				colvarMes.ColumnName = "Mes"
				colvarMes.DataType = DbType.Int32
				colvarMes.MaxLength = 0
				colvarMes.AutoIncrement = False
				colvarMes.IsNullable = True
				colvarMes.IsPrimaryKey = False
				colvarMes.IsForeignKey = False
				colvarMes.IsReadOnly = False
				schema.Columns.Add(colvarMes)

				Dim colvarMesActivo As New TableSchema.TableColumn(schema)
				colvarMesActivo.ColumnName = "MesActivo"
				colvarMesActivo.DataType = DbType.String
				colvarMesActivo.MaxLength = 0
				colvarMesActivo.AutoIncrement = False
				colvarMesActivo.IsNullable = True
				colvarMesActivo.IsPrimaryKey = False
				colvarMesActivo.IsForeignKey = False
				colvarMesActivo.IsReadOnly = False
				schema.Columns.Add(colvarMesActivo)

				' Stores the schema for the base class and registers it with the provider under
				' the table name, so that queries through that provider can find this table.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_PlanificacaoMensal", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_PlanificacaoMesal")> _
		Public Property Pk_PlanificacaoMesal() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PlanificacaoMesal)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PlanificacaoMesal, value)
			End Set
		End Property

		<XmlAttribute("Fk_AnoDescritivo")> _
		Public Property Fk_AnoDescritivo() As Integer
			Get
				' A NULL column reads as 0, so a stored 0 and a NULL look the same here;
				' Fk_AnoDescritivoHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoDescritivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AnoDescritivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AnoDescritivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoDescritivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True writes 0 only when the column is NULL,
				' so an existing value such as 7 stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoDescritivo)
				If Not value Then
					SetColumnValue(Columns.Fk_AnoDescritivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AnoDescritivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Mes")> _
		Public Property Mes() As Integer
			Get
				' Because MesHasValue is marked XmlIgnore, a NULL Mes is serialized as the
				' attribute value 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Mes, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Mes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If Not value Then
					SetColumnValue(Columns.Mes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mes, 0)
				End If
			End Set
		End Property

		<XmlAttribute("MesActivo")> _
		Public Property MesActivo() As String
			Get
				Return GetColumnValue(Of String)(Columns.MesActivo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MesActivo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_PlanificacaoMesalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoDescritivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property MesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property MesActivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member. This field meets
			''' that rule; the column names below are Shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Each string must equal the ColumnName given in GetTableSchema, because the
			''' properties use it as the key for reads and writes.
			''' </summary>
			Public Shared Pk_PlanificacaoMesal As String = "PK_PlanificacaoMesal"
			Public Shared Fk_AnoDescritivo As String = "FK_AnoDescritivo"
			Public Shared Mes As String = "Mes"
			Public Shared MesActivo As String = "MesActivo"
		End Structure
#End Region
	End Class
End Namespace
