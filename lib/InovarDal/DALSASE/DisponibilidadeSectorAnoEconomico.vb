Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_DisponibilidadeSectorAnoEconomico table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DisponibilidadeSectorAnoEconomico
		Inherits ActiveRecord(Of DisponibilidadeSectorAnoEconomico)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds or reuses the shared table definition first, then applies defaults through
		''' InitSetDefaults, then calls MarkNew so the instance counts as a row not yet stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False no default step runs at all; with True ForceDefaults runs
		''' instead of SetDefaults. Either way SetSQLProps comes before MarkNew, as in the
		''' parameterless constructor.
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
		''' Applies defaults and then loads the row whose primary key equals keyID. Unlike the two
		''' constructors above, it does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. Pass one of the Columns strings, such as Columns.Fk_Sector, so that
		''' the name is exactly "FK_Sector" as registered in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before touching column values, so the table definition is
		''' registered before defaults are set or a row is loaded.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the definition lazily on first static use, so CreateQuery and the typed column
		''' properties work before any instance exists.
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
		''' The build runs only while IsSchemaInitialized is false, so every later constructor call
		''' reuses one definition for this class.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_DisponibilidadeSectorAnoEconomico", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and the typed column properties read them
				' back by positions 0 to 3. Inserting or reordering an Add call changes which
				' column each of those properties returns.
				Dim colvarPk_DisponibilidadeSectorAnoEconomicoes As New TableSchema.TableColumn(schema)
				colvarPk_DisponibilidadeSectorAnoEconomicoes.ColumnName = "PK_DisponibilidadeSectorAnoEconomicoes"
				colvarPk_DisponibilidadeSectorAnoEconomicoes.DataType = DbType.Int32
				colvarPk_DisponibilidadeSectorAnoEconomicoes.MaxLength = 0
				colvarPk_DisponibilidadeSectorAnoEconomicoes.AutoIncrement = True
				colvarPk_DisponibilidadeSectorAnoEconomicoes.IsNullable = False
				colvarPk_DisponibilidadeSectorAnoEconomicoes.IsPrimaryKey = True
				colvarPk_DisponibilidadeSectorAnoEconomicoes.IsForeignKey = False
				colvarPk_DisponibilidadeSectorAnoEconomicoes.IsReadOnly = False
				schema.Columns.Add(colvarPk_DisponibilidadeSectorAnoEconomicoes)

				Dim colvarAnoEconomico As New TableSchema.TableColumn(schema)
				colvarAnoEconomico.ColumnName = "AnoEconomico"
				colvarAnoEconomico.DataType = DbType.Int32
				colvarAnoEconomico.MaxLength = 0
				colvarAnoEconomico.AutoIncrement = False
				colvarAnoEconomico.IsNullable = True
				colvarAnoEconomico.IsPrimaryKey = False
				colvarAnoEconomico.IsForeignKey = False
				colvarAnoEconomico.IsReadOnly = False
				schema.Columns.Add(colvarAnoEconomico)

				Dim colvarDisponivel As New TableSchema.TableColumn(schema)
				colvarDisponivel.ColumnName = "Disponivel"
				colvarDisponivel.DataType = DbType.Boolean
				colvarDisponivel.MaxLength = 0
				colvarDisponivel.AutoIncrement = False
				colvarDisponivel.IsNullable = True
				colvarDisponivel.IsPrimaryKey = False
				colvarDisponivel.IsForeignKey = False
				colvarDisponivel.IsReadOnly = False
				schema.Columns.Add(colvarDisponivel)

				' FK_Sector is the only column here with IsForeignKey set, and it names E_Sector
				' as its related table. It is nullable, so its property pairs with
				' Fk_SectorHasValue.
				Dim colvarFk_Sector As New TableSchema.TableColumn(schema)
				colvarFk_Sector.ColumnName = "FK_Sector"
				colvarFk_Sector.DataType = DbType.Int32
				colvarFk_Sector.MaxLength = 0
				colvarFk_Sector.AutoIncrement = False
				colvarFk_Sector.IsNullable = True
				colvarFk_Sector.IsPrimaryKey = False
				colvarFk_Sector.IsForeignKey = True
				colvarFk_Sector.IsReadOnly = False
				colvarFk_Sector.ForeignKeyTableName = "E_Sector"
				schema.Columns.Add(colvarFk_Sector)

				' BaseSchema is assigned before the provider registration, and from then on Schema
				' returns this same object instead of building another.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_DisponibilidadeSectorAnoEconomico", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute is spelled Pk_, while the database name in Columns is PK_, so the
		''' serialized name and the stored name differ in case.
		''' </summary>
		<XmlAttribute("Pk_DisponibilidadeSectorAnoEconomicoes")> _
		Public Property Pk_DisponibilidadeSectorAnoEconomicoes() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_DisponibilidadeSectorAnoEconomicoes)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DisponibilidadeSectorAnoEconomicoes, value)
			End Set
		End Property

		<XmlAttribute("AnoEconomico")> _
		Public Property AnoEconomico() As Integer
			Get
				' A NULL year reads as 0, so a stored 0 and a missing value look the same here.
				' AnoEconomicoHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEconomico)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoEconomico, value)
			End Set
		End Property

		''' <summary>
		''' HasValue flags are kept out of XML. A serialized record therefore shows AnoEconomico as
		''' 0 whether the column held 0 or NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoEconomicoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEconomico) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False always writes NULL. True writes 0 only if the column is NULL at that
				' moment, so an existing year such as 2015 stays 2015.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEconomico)
				If Not value Then
					SetColumnValue(Columns.AnoEconomico, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoEconomico, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Disponivel")> _
		Public Property Disponivel() As Boolean
			Get
				' NULL reads as False, the same as a stored False. Only DisponivelHasValue tells
				' them apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Disponivel)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Disponivel, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DisponivelHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Disponivel) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a NULL column stores False. The getter keeps returning False, but
				' DisponivelHasValue becomes True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Disponivel)
				If Not value Then
					SetColumnValue(Columns.Disponivel, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Disponivel, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Sector")> _
		Public Property Fk_Sector() As Integer
			Get
				' A NULL sector link reads as 0. Check Fk_SectorHasValue before treating 0 as a
				' stored reference.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sector)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Sector, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_SectorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sector) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a NULL link stores 0 in FK_Sector as a real value. Setting False
				' clears it back to NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sector)
				If Not value Then
					SetColumnValue(Columns.Fk_Sector, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Sector, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 holds the key column. The indices in this region must stay in step with the
		''' Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_DisponibilidadeSectorAnoEconomicoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoEconomicoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DisponivelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SectorColumn() As TableSchema.TableColumn
			Get
				' Position 3 is the last of the four columns registered for this table.
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the exact database column names that serve as keys for GetColumnValue and
		''' SetColumnValue. Each string must match a ColumnName set in GetTableSchema, including the
		''' upper-case PK_ and FK_ prefixes.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_DisponibilidadeSectorAnoEconomicoes As String = "PK_DisponibilidadeSectorAnoEconomicoes"
			Public Shared AnoEconomico As String = "AnoEconomico"
			Public Shared Disponivel As String = "Disponivel"
			Public Shared Fk_Sector As String = "FK_Sector"
		End Structure
#End Region
	End Class
End Namespace
