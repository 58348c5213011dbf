Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaAlunoPAPJuriActa table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaAlunoPAPJuriActum
		Inherits ActiveRecord(Of MatriculaAlunoPAPJuriActum)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new row: the schema is loaded, defaults are applied, and MarkNew is called
		''' last.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' InitSetDefaults is never called here. False applies no defaults, and True uses
		''' ForceDefaults. MarkNew follows either way.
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
		''' Loads by key, for example a PK_MatriculaAlunoPAPJuriActa value; MarkNew is not called.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' The column name should come from Columns, e.g. Columns.Fk_MatriculaAlunoPAP.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema getter go through here; GetTableSchema builds only
		''' once.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds on first use when BaseSchema is Nothing, so shared members work without an
		''' instance.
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
		''' The table is named M_MatriculaAlunoPAPJuriActa, which differs from the class name; the
		''' provider registration below uses the same table string. The Columns.Add order fixes
		''' indexes 0 to 2 for the typed column properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_MatriculaAlunoPAPJuriActa", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-incremented, not-nullable identity key.
				Dim colvarPk_MatriculaAlunoPAPJuriActa As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaAlunoPAPJuriActa.ColumnName = "PK_MatriculaAlunoPAPJuriActa"
				colvarPk_MatriculaAlunoPAPJuriActa.DataType = DbType.Int32
				colvarPk_MatriculaAlunoPAPJuriActa.MaxLength = 0
				colvarPk_MatriculaAlunoPAPJuriActa.AutoIncrement = True
				colvarPk_MatriculaAlunoPAPJuriActa.IsNullable = False
				colvarPk_MatriculaAlunoPAPJuriActa.IsPrimaryKey = True
				colvarPk_MatriculaAlunoPAPJuriActa.IsForeignKey = False
				colvarPk_MatriculaAlunoPAPJuriActa.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatriculaAlunoPAPJuriActa)

				' Declared as a foreign key into M_MatriculaAlunoPAP, which links each record here
				' to a row of that table.
				Dim colvarFk_MatriculaAlunoPAP As New TableSchema.TableColumn(schema)
				colvarFk_MatriculaAlunoPAP.ColumnName = "FK_MatriculaAlunoPAP"
				colvarFk_MatriculaAlunoPAP.DataType = DbType.Int32
				colvarFk_MatriculaAlunoPAP.MaxLength = 0
				colvarFk_MatriculaAlunoPAP.AutoIncrement = False
				colvarFk_MatriculaAlunoPAP.IsNullable = True
				colvarFk_MatriculaAlunoPAP.IsPrimaryKey = False
				colvarFk_MatriculaAlunoPAP.IsForeignKey = True
				colvarFk_MatriculaAlunoPAP.IsReadOnly = False
				colvarFk_MatriculaAlunoPAP.ForeignKeyTableName = "M_MatriculaAlunoPAP"
				schema.Columns.Add(colvarFk_MatriculaAlunoPAP)

				' A nullable string column with MaxLength 0 and no HasValue companion.
				Dim colvarActa As New TableSchema.TableColumn(schema)
				colvarActa.ColumnName = "Acta"
				colvarActa.DataType = DbType.String
				colvarActa.MaxLength = 0
				colvarActa.AutoIncrement = False
				colvarActa.IsNullable = True
				colvarActa.IsPrimaryKey = False
				colvarActa.IsForeignKey = False
				colvarActa.IsReadOnly = False
				schema.Columns.Add(colvarActa)

				' Stores the schema for this type and registers it with the provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("M_MatriculaAlunoPAPJuriActa", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema so the description exists before the query uses it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatriculaAlunoPAPJuriActa")> _
		Public Property Pk_MatriculaAlunoPAPJuriActa() As Integer
			Get
				' Read as a plain Integer; the key column is not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaAlunoPAPJuriActa)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaAlunoPAPJuriActa, value)
			End Set
		End Property

		<XmlAttribute("Fk_MatriculaAlunoPAP")> _
		Public Property Fk_MatriculaAlunoPAP() As Integer
			Get
				' A null link reads as 0. Fk_MatriculaAlunoPAPHasValue is the only way to tell it
				' from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoPAP)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Always writes a concrete integer; clearing to null goes through the HasValue
				' property.
				SetColumnValue(Columns.Fk_MatriculaAlunoPAP, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so a null link serializes as 0 and becomes a stored 0 when read back.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatriculaAlunoPAPHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoPAP) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False always clears to null. True writes 0 only over a null, so a stored 7 stays
				' 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoPAP)
				If Not value Then
					SetColumnValue(Columns.Fk_MatriculaAlunoPAP, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatriculaAlunoPAP, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Acta")> _
		Public Property Acta() As String
			Get
				' No substitution here: whatever GetColumnValue gives for Acta is returned
				' unchanged.
				Return GetColumnValue(Of String)(Columns.Acta)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Acta, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These accessors read by position and stay correct only while the Add order in
		''' GetTableSchema is unchanged.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaAlunoPAPJuriActaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaAlunoPAPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ActaColumn() As TableSchema.TableColumn
			Get
				' Index 2 is Acta, the last column added.
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the name keys for GetColumnValue and SetColumnValue. Each must match its
		''' ColumnName in GetTableSchema, e.g. Pk_MatriculaAlunoPAPJuriActa holds
		''' "PK_MatriculaAlunoPAPJuriActa".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_MatriculaAlunoPAPJuriActa As String = "PK_MatriculaAlunoPAPJuriActa"
			Public Shared Fk_MatriculaAlunoPAP As String = "FK_MatriculaAlunoPAP"
			Public Shared Acta As String = "Acta"
		End Structure
#End Region
	End Class
End Namespace
