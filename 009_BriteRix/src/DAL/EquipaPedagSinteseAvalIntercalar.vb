Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_EquipaPedagSinteseAvalIntercalar table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EquipaPedagSinteseAvalIntercalar
		Inherits ActiveRecord(Of EquipaPedagSinteseAvalIntercalar)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record. The schema is ensured first, defaults are set second, and marking
		''' the record new last makes Save perform an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' No SetDefaults call here. Database defaults are forced only when useDatabaseDefaults is
		''' True, and the record is marked new regardless.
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
		''' Loads the row whose PK_EquipaPedagSinteseAvalIntercalar equals keyID, after the defaults
		''' have been set.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a named column, for example Columns.Fk_EquipaPedagSinteseIntercalar, which is
		''' "FK_EquipaPedagSinteseIntercalar", compared with columnValue.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Runs at the start of every constructor so that the schema is in place before defaults or
		''' a load touch the columns.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema when BaseSchema is still unset. This lets the typed column properties
		''' and CreateQuery work before any record exists.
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
			' The guard keeps the ten columns from being built and registered with the provider
			' more than once.
			If Not IsSchemaInitialized Then
				' The table is tied to the provider named "SubSonicProvider". AddSchema at the end
				' of this method must use the same name.
				Dim schema As New TableSchema.Table("M_EquipaPedagSinteseAvalIntercalar", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is an auto-increment, non-nullable Int32, so the database assigns it on
				' insert.
				Dim colvarPk_EquipaPedagSinteseAvalIntercalar As New TableSchema.TableColumn(schema)
				colvarPk_EquipaPedagSinteseAvalIntercalar.ColumnName = "PK_EquipaPedagSinteseAvalIntercalar"
				colvarPk_EquipaPedagSinteseAvalIntercalar.DataType = DbType.Int32
				colvarPk_EquipaPedagSinteseAvalIntercalar.MaxLength = 0
				colvarPk_EquipaPedagSinteseAvalIntercalar.AutoIncrement = True
				colvarPk_EquipaPedagSinteseAvalIntercalar.IsNullable = False
				colvarPk_EquipaPedagSinteseAvalIntercalar.IsPrimaryKey = True
				colvarPk_EquipaPedagSinteseAvalIntercalar.IsForeignKey = False
				colvarPk_EquipaPedagSinteseAvalIntercalar.IsReadOnly = False
				schema.Columns.Add(colvarPk_EquipaPedagSinteseAvalIntercalar)

				' No column in this table is flagged as a foreign key, the FK_ columns included,
				' so the schema names no referenced table for any of them.
				Dim colvarFk_EquipaPedagSinteseIntercalar As New TableSchema.TableColumn(schema)
				colvarFk_EquipaPedagSinteseIntercalar.ColumnName = "FK_EquipaPedagSinteseIntercalar"
				colvarFk_EquipaPedagSinteseIntercalar.DataType = DbType.Int32
				colvarFk_EquipaPedagSinteseIntercalar.MaxLength = 0
				colvarFk_EquipaPedagSinteseIntercalar.AutoIncrement = False
				colvarFk_EquipaPedagSinteseIntercalar.IsNullable = True
				colvarFk_EquipaPedagSinteseIntercalar.IsPrimaryKey = False
				colvarFk_EquipaPedagSinteseIntercalar.IsForeignKey = False
				colvarFk_EquipaPedagSinteseIntercalar.IsReadOnly = False
				schema.Columns.Add(colvarFk_EquipaPedagSinteseIntercalar)

				Dim colvarFk_AvaliacaoQualitativa As New TableSchema.TableColumn(schema)
				colvarFk_AvaliacaoQualitativa.ColumnName = "FK_AvaliacaoQualitativa"
				colvarFk_AvaliacaoQualitativa.DataType = DbType.Int32
				colvarFk_AvaliacaoQualitativa.MaxLength = 0
				colvarFk_AvaliacaoQualitativa.AutoIncrement = False
				colvarFk_AvaliacaoQualitativa.IsNullable = True
				colvarFk_AvaliacaoQualitativa.IsPrimaryKey = False
				colvarFk_AvaliacaoQualitativa.IsForeignKey = False
				colvarFk_AvaliacaoQualitativa.IsReadOnly = False
				schema.Columns.Add(colvarFk_AvaliacaoQualitativa)

				' The two Descr columns are nullable strings declared with MaxLength 0, while
				' CreatedBy and ModifiedBy declare 250.
				Dim colvarDescrAvaliacaoQualitativa As New TableSchema.TableColumn(schema)
				colvarDescrAvaliacaoQualitativa.ColumnName = "DescrAvaliacaoQualitativa"
				colvarDescrAvaliacaoQualitativa.DataType = DbType.String
				colvarDescrAvaliacaoQualitativa.MaxLength = 0
				colvarDescrAvaliacaoQualitativa.AutoIncrement = False
				colvarDescrAvaliacaoQualitativa.IsNullable = True
				colvarDescrAvaliacaoQualitativa.IsPrimaryKey = False
				colvarDescrAvaliacaoQualitativa.IsForeignKey = False
				colvarDescrAvaliacaoQualitativa.IsReadOnly = False
				schema.Columns.Add(colvarDescrAvaliacaoQualitativa)

				Dim colvarFk_TipoAvaliacaoQualitativa As New TableSchema.TableColumn(schema)
				colvarFk_TipoAvaliacaoQualitativa.ColumnName = "FK_TipoAvaliacaoQualitativa"
				colvarFk_TipoAvaliacaoQualitativa.DataType = DbType.Int32
				colvarFk_TipoAvaliacaoQualitativa.MaxLength = 0
				colvarFk_TipoAvaliacaoQualitativa.AutoIncrement = False
				colvarFk_TipoAvaliacaoQualitativa.IsNullable = True
				colvarFk_TipoAvaliacaoQualitativa.IsPrimaryKey = False
				colvarFk_TipoAvaliacaoQualitativa.IsForeignKey = False
				colvarFk_TipoAvaliacaoQualitativa.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoAvaliacaoQualitativa)

				Dim colvarDescrTipoAvaliacaoQualitativa As New TableSchema.TableColumn(schema)
				colvarDescrTipoAvaliacaoQualitativa.ColumnName = "DescrTipoAvaliacaoQualitativa"
				colvarDescrTipoAvaliacaoQualitativa.DataType = DbType.String
				colvarDescrTipoAvaliacaoQualitativa.MaxLength = 0
				colvarDescrTipoAvaliacaoQualitativa.AutoIncrement = False
				colvarDescrTipoAvaliacaoQualitativa.IsNullable = True
				colvarDescrTipoAvaliacaoQualitativa.IsPrimaryKey = False
				colvarDescrTipoAvaliacaoQualitativa.IsForeignKey = False
				colvarDescrTipoAvaliacaoQualitativa.IsReadOnly = False
				schema.Columns.Add(colvarDescrTipoAvaliacaoQualitativa)

				' The four columns from here on hold creation and modification times and users.
				' All of them are nullable.
				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				colvarCreatedBy.MaxLength = 250
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 250
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

				' The columns are added in this order: PK 0, FK_EquipaPedagSinteseIntercalar 1,
				' FK_AvaliacaoQualitativa 2, DescrAvaliacaoQualitativa 3,
				' FK_TipoAvaliacaoQualitativa 4, DescrTipoAvaliacaoQualitativa 5, CreatedOn 6,
				' CreatedBy 7, ModifiedOn 8, ModifiedBy 9. The typed column properties read these
				' positions by number.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("M_EquipaPedagSinteseAvalIntercalar", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema here builds the schema if needed, so a query can be created before any
		''' record.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EquipaPedagSinteseAvalIntercalar")> _
		Public Property Pk_EquipaPedagSinteseAvalIntercalar() As Integer
			Get
				' Read as a plain Integer, consistent with the key column being non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_EquipaPedagSinteseAvalIntercalar)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EquipaPedagSinteseAvalIntercalar, value)
			End Set
		End Property

		<XmlAttribute("Fk_EquipaPedagSinteseIntercalar")> _
		Public Property Fk_EquipaPedagSinteseIntercalar() As Integer
			Get
				' A NULL key reads as 0, indistinguishable from a stored 0 here.
				' Fk_EquipaPedagSinteseIntercalarHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagSinteseIntercalar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EquipaPedagSinteseIntercalar, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EquipaPedagSinteseIntercalarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagSinteseIntercalar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only when the column is NULL, so a stored 12
				' stays 12, while NULL becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagSinteseIntercalar)
				If Not value Then
					SetColumnValue(Columns.Fk_EquipaPedagSinteseIntercalar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EquipaPedagSinteseIntercalar, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_AvaliacaoQualitativa")> _
		Public Property Fk_AvaliacaoQualitativa() As Integer
			Get
				' NULL reads as 0. Check Fk_AvaliacaoQualitativaHasValue before treating 0 as a
				' stored key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoQualitativa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AvaliacaoQualitativa, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AvaliacaoQualitativaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoQualitativa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoQualitativa)
				If Not value Then
					SetColumnValue(Columns.Fk_AvaliacaoQualitativa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AvaliacaoQualitativa, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DescrAvaliacaoQualitativa")> _
		Public Property DescrAvaliacaoQualitativa() As String
			Get
				' Returned as the column value with no substitute for NULL, unlike the integer and
				' date properties.
				Return GetColumnValue(Of String)(Columns.DescrAvaliacaoQualitativa)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescrAvaliacaoQualitativa, value)
			End Set
		End Property

		<XmlAttribute("Fk_TipoAvaliacaoQualitativa")> _
		Public Property Fk_TipoAvaliacaoQualitativa() As Integer
			Get
				' Same reading as the other nullable keys: a NULL comes back as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacaoQualitativa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoAvaliacaoQualitativa, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoAvaliacaoQualitativaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacaoQualitativa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacaoQualitativa)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoAvaliacaoQualitativa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoAvaliacaoQualitativa, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DescrTipoAvaliacaoQualitativa")> _
		Public Property DescrTipoAvaliacaoQualitativa() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescrTipoAvaliacaoQualitativa)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescrTipoAvaliacaoQualitativa, value)
			End Set
		End Property

		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				' A NULL CreatedOn reads as 1 January 1900 rather than failing. A caller can use
				' CreatedOnHasValue to tell an unset date from a real one.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 1 January 1900 only when the column is NULL and
				' keeps any stored date. For example, a NULL CreatedOn set to HasValue True then
				' reads as 1900-01-01.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				' Declared with MaxLength 250 in the schema. Nothing in this setter shortens or
				' checks the value.
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as CreatedOnHasValue: False clears to NULL, and True fills in
				' 1900-01-01 only if the date is NULL.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 assumes the key is the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_EquipaPedagSinteseAvalIntercalarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EquipaPedagSinteseIntercalarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AvaliacaoQualitativaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DescrAvaliacaoQualitativaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoAvaliacaoQualitativaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DescrTipoAvaliacaoQualitativaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' The audit columns take positions 6 to 9 because they are added last in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used by the properties and by LoadByParam. Key names
		''' begin with upper-case "PK_" or "FK_", while the properties use "Pk_" and "Fk_".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' This field satisfies the Visual Basic rule that a structure needs an instance
			''' member. It stores nothing.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_EquipaPedagSinteseAvalIntercalar As String = "PK_EquipaPedagSinteseAvalIntercalar"
			Public Shared Fk_EquipaPedagSinteseIntercalar As String = "FK_EquipaPedagSinteseIntercalar"
			Public Shared Fk_AvaliacaoQualitativa As String = "FK_AvaliacaoQualitativa"
			Public Shared DescrAvaliacaoQualitativa As String = "DescrAvaliacaoQualitativa"
			Public Shared Fk_TipoAvaliacaoQualitativa As String = "FK_TipoAvaliacaoQualitativa"
			Public Shared DescrTipoAvaliacaoQualitativa As String = "DescrTipoAvaliacaoQualitativa"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared ModifiedBy As String = "ModifiedBy"
		End Structure
#End Region
	End Class
End Namespace
