Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_AnoEconomicoMes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AnoEconomicoMe
		Inherits ActiveRecord(Of AnoEconomicoMe)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Schema first, then SetDefaults, then MarkNew, so a later save inserts this month as a
		''' new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False applies no defaults, so Bloqueado, FK_AnoEconomico and Mes start unset; True
		''' forces defaults through ForceDefaults.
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
		''' Loads by primary key without calling MarkNew, so the loaded state comes from LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by comparing columnName with columnValue, for example Columns.Fk_AnoEconomico with
		''' a year key; use a Columns string so the name matches a column.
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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema on first use when no constructor has run, so the shared
				' members work without an instance.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Skips the build once the base class reports the schema initialized, so columns are
			' added and registered once.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_AnoEconomicoMes", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of these four Columns.Add calls fixes the indexes 0 to 3 read by the
				' typed column properties.
				Dim colvarPk_AnoEconomicoMes As New TableSchema.TableColumn(schema)
				colvarPk_AnoEconomicoMes.ColumnName = "PK_AnoEconomicoMes"
				colvarPk_AnoEconomicoMes.DataType = DbType.Int32
				colvarPk_AnoEconomicoMes.MaxLength = 0
				' Auto-increment primary key, assigned by the database on insert.
				colvarPk_AnoEconomicoMes.AutoIncrement = True
				colvarPk_AnoEconomicoMes.IsNullable = False
				colvarPk_AnoEconomicoMes.IsPrimaryKey = True
				colvarPk_AnoEconomicoMes.IsForeignKey = False
				colvarPk_AnoEconomicoMes.IsReadOnly = False
				schema.Columns.Add(colvarPk_AnoEconomicoMes)

				Dim colvarBloqueado As New TableSchema.TableColumn(schema)
				colvarBloqueado.ColumnName = "Bloqueado"
				' A nullable Boolean; the Bloqueado property reads null as False.
				colvarBloqueado.DataType = DbType.Boolean
				colvarBloqueado.MaxLength = 0
				colvarBloqueado.AutoIncrement = False
				colvarBloqueado.IsNullable = True
				colvarBloqueado.IsPrimaryKey = False
				colvarBloqueado.IsForeignKey = False
				colvarBloqueado.IsReadOnly = False
				schema.Columns.Add(colvarBloqueado)

				Dim colvarFk_AnoEconomico As New TableSchema.TableColumn(schema)
				colvarFk_AnoEconomico.ColumnName = "FK_AnoEconomico"
				colvarFk_AnoEconomico.DataType = DbType.Int32
				colvarFk_AnoEconomico.MaxLength = 0
				colvarFk_AnoEconomico.AutoIncrement = False
				colvarFk_AnoEconomico.IsNullable = True
				colvarFk_AnoEconomico.IsPrimaryKey = False
				colvarFk_AnoEconomico.IsForeignKey = True
				colvarFk_AnoEconomico.IsReadOnly = False
				' Foreign key to S_AnoEconomico, the table wrapped by the AnoEconomico class, and
				' nullable, so a month row may exist without a year.
				colvarFk_AnoEconomico.ForeignKeyTableName = "S_AnoEconomico"
				schema.Columns.Add(colvarFk_AnoEconomico)

				Dim colvarMes As New TableSchema.TableColumn(schema)
				colvarMes.ColumnName = "Mes"
				' A nullable Int32 with no range enforced by this class; any integer, or null, can
				' be stored.
				colvarMes.DataType = DbType.Int32
				colvarMes.MaxLength = 0
				colvarMes.AutoIncrement = False
				colvarMes.IsNullable = True
				colvarMes.IsPrimaryKey = False
				colvarMes.IsForeignKey = False
				colvarMes.IsReadOnly = False
				schema.Columns.Add(colvarMes)

				BaseSchema = schema
				' Registers the schema with the named provider under S_AnoEconomicoMes after
				' BaseSchema is set.
				DataService.Providers("SubSonicProviderSase").AddSchema("S_AnoEconomicoMes", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema so the schema is built before the query.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_AnoEconomicoMes")> _
		Public Property Pk_AnoEconomicoMes() As Integer
			Get
				' Read as a plain Integer because the key column is not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_AnoEconomicoMes)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AnoEconomicoMes, value)
			End Set
		End Property

		<XmlAttribute("Bloqueado")> _
		Public Property Bloqueado() As Boolean
			Get
				' Null reads as False, so an unset Bloqueado looks like an explicit False;
				' BloqueadoHasValue tells them apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Bloqueado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Bloqueado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property BloqueadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Bloqueado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null; True stores False only when the column is null, so an
				' existing True is kept.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Bloqueado)
				If Not value Then
					SetColumnValue(Columns.Bloqueado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Bloqueado, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_AnoEconomico")> _
		Public Property Fk_AnoEconomico() As Integer
			Get
				' Null reads as 0, so a month without a year looks like one linked to key 0; check
				' Fk_AnoEconomicoHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEconomico)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AnoEconomico, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AnoEconomicoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEconomico) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the link to null; True writes 0 only when it is null, so an
				' existing link to 4 stays 4.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEconomico)
				If Not value Then
					SetColumnValue(Columns.Fk_AnoEconomico, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AnoEconomico, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Mes")> _
		Public Property Mes() As Integer
			Get
				' Null reads as 0, which no assignment from this class prevents being stored as a
				' real value; MesHasValue distinguishes the two.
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
				' XmlIgnore keeps this flag out of XML, so a null Mes is serialized as 0 and reads
				' back as a stored 0.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Mes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null; True writes 0 only when Mes is null, so a stored 11 stays 11.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If Not value Then
					SetColumnValue(Columns.Mes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mes, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_AnoEconomicoMesColumn() As TableSchema.TableColumn
			Get
				' Index 0 is the primary key, matching the first Columns.Add in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property BloqueadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoEconomicoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property MesColumn() As TableSchema.TableColumn
			Get
				' Index 3 is Mes, the last of the four columns added.
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Required because a VB Structure needs at least one instance member; only the shared
			''' strings are used.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These strings must match the ColumnName values in GetTableSchema, since every
			''' property accessor looks its column up by them.
			''' </summary>
			Public Shared Pk_AnoEconomicoMes As String = "PK_AnoEconomicoMes"
			Public Shared Bloqueado As String = "Bloqueado"
			Public Shared Fk_AnoEconomico As String = "FK_AnoEconomico"
			Public Shared Mes As String = "Mes"
		End Structure
#End Region
	End Class
End Namespace
