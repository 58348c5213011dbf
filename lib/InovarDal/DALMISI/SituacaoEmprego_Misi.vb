Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the SituacaoEmprego_MISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SituacaoEmprego_Misi
		Inherits ActiveRecord(Of SituacaoEmprego_Misi)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema, sets defaults and marks the record new, in that order.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is skipped. ForceDefaults runs only when the flag is True, so False gives a
		''' new record with no default step.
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
		''' Loads by primary key. MarkNew is omitted, so the state is left as LoadByKey set it.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must name a database column, for example the value of Columns.CodSitEmp.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first so the schema is in place before base-class work.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily constructs the schema so shared members work without an instance.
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
			' Built and registered only once; repeated calls skip straight past.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("SituacaoEmprego_MISI", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are indexed in Add order (key 0, CodSitEmp 1, SituacaoEmp 2), which the
				' Typed Columns properties rely on. Only the key is auto-increment and
				' non-nullable.
				Dim colvarPk_SituacaoEmprego_Misi As New TableSchema.TableColumn(schema)
				colvarPk_SituacaoEmprego_Misi.ColumnName = "PK_SituacaoEmprego_Misi"
				colvarPk_SituacaoEmprego_Misi.DataType = DbType.Int32
				colvarPk_SituacaoEmprego_Misi.MaxLength = 0
				colvarPk_SituacaoEmprego_Misi.AutoIncrement = True
				colvarPk_SituacaoEmprego_Misi.IsNullable = False
				colvarPk_SituacaoEmprego_Misi.IsPrimaryKey = True
				colvarPk_SituacaoEmprego_Misi.IsForeignKey = False
				colvarPk_SituacaoEmprego_Misi.IsReadOnly = False
				schema.Columns.Add(colvarPk_SituacaoEmprego_Misi)

				Dim colvarCodSitEmp As New TableSchema.TableColumn(schema)
				colvarCodSitEmp.ColumnName = "CodSitEmp"
				colvarCodSitEmp.DataType = DbType.String
				colvarCodSitEmp.MaxLength = 0
				colvarCodSitEmp.AutoIncrement = False
				colvarCodSitEmp.IsNullable = True
				colvarCodSitEmp.IsPrimaryKey = False
				colvarCodSitEmp.IsForeignKey = False
				colvarCodSitEmp.IsReadOnly = False
				schema.Columns.Add(colvarCodSitEmp)

				Dim colvarSituacaoEmp As New TableSchema.TableColumn(schema)
				colvarSituacaoEmp.ColumnName = "SituacaoEmp"
				colvarSituacaoEmp.DataType = DbType.String
				colvarSituacaoEmp.MaxLength = 0
				colvarSituacaoEmp.AutoIncrement = False
				colvarSituacaoEmp.IsNullable = True
				colvarSituacaoEmp.IsPrimaryKey = False
				colvarSituacaoEmp.IsForeignKey = False
				colvarSituacaoEmp.IsReadOnly = False
				schema.Columns.Add(colvarSituacaoEmp)

				' Assigning BaseSchema is what makes the Schema property stop rebuilding.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("SituacaoEmprego_MISI", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema here builds the schema if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_SituacaoEmprego_Misi")> _
		Public Property Pk_SituacaoEmprego_Misi() As Integer
			Get
				' Read as a non-nullable Integer to match the key column.
				Return GetColumnValue(Of Integer)(Columns.Pk_SituacaoEmprego_Misi)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SituacaoEmprego_Misi, value)
			End Set
		End Property

		<XmlAttribute("CodSitEmp")> _
		Public Property CodSitEmp() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodSitEmp)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodSitEmp, value)
			End Set
		End Property

		<XmlAttribute("SituacaoEmp")> _
		Public Property SituacaoEmp() As String
			Get
				Return GetColumnValue(Of String)(Columns.SituacaoEmp)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SituacaoEmp, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is valid only while the key stays the first Add in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_SituacaoEmprego_MisiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodSitEmpColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property SituacaoEmpColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The Shared fields hold the database column names; x satisfies the instance-member rule
		''' for structures.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_SituacaoEmprego_Misi As String = "PK_SituacaoEmprego_Misi"
			Public Shared CodSitEmp As String = "CodSitEmp"
			Public Shared SituacaoEmp As String = "SituacaoEmp"
		End Structure
#End Region
	End Class
End Namespace
