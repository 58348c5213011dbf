Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the F_FolhaCofrePrincipal table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FolhaCofrePrincipal
		Inherits ActiveRecord(Of FolhaCofrePrincipal)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Same sequence as the other record class: schema first, then defaults, then MarkNew to
		''' flag the instance as not yet stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False no defaults are applied at all; with True, ForceDefaults
		''' replaces SetDefaults.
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
		''' Loads by primary key; this is the key that FolhaCofreMovimento.Fk_FolhaCofrePrincipal
		''' holds.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor so the columns exist before defaults or loading.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Adds three columns in the order that fixes the typed column indexes 0 to 2, and
		''' registers them with the same provider name used by FolhaCofreMovimento.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("F_FolhaCofrePrincipal", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_FolhaCofrePrincipal As New TableSchema.TableColumn(schema)
				colvarPk_FolhaCofrePrincipal.ColumnName = "PK_FolhaCofrePrincipal"
				colvarPk_FolhaCofrePrincipal.DataType = DbType.Int32
				colvarPk_FolhaCofrePrincipal.MaxLength = 0
				colvarPk_FolhaCofrePrincipal.AutoIncrement = True
				colvarPk_FolhaCofrePrincipal.IsNullable = False
				colvarPk_FolhaCofrePrincipal.IsPrimaryKey = True
				colvarPk_FolhaCofrePrincipal.IsForeignKey = False
				colvarPk_FolhaCofrePrincipal.IsReadOnly = False
				schema.Columns.Add(colvarPk_FolhaCofrePrincipal)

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

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				' FK_Escola is nullable, so Fk_Escola reads it as 0 when NULL.
				colvarFk_Escola.ForeignKeyTableName = "S_Escola"
				schema.Columns.Add(colvarFk_Escola)

				' Assigned only after all columns exist; Schema checks BaseSchema for Nothing to
				' decide whether to build.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("F_FolhaCofrePrincipal", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' Going through Schema ensures the table is described before the query is created.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_FolhaCofrePrincipal")> _
		Public Property Pk_FolhaCofrePrincipal() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FolhaCofrePrincipal)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FolhaCofrePrincipal, value)
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' NULL reads as 1 January 1900; DataHasValue separates that placeholder from a
				' stored date.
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

		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				' False clears to NULL; True stores 1900-01-01 only when currently NULL, so a
				' stored date is kept.
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' NULL reads as 0, so check Fk_EscolaHasValue before treating 0 as a key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				' True on a NULL column stores 0, after which Fk_Escola reads 0 and
				' Fk_EscolaHasValue reads True.
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_FolhaCofrePrincipalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 is FK_Escola, the third column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name keys for the property accessors; each must match a ColumnName registered in
		''' GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Needed because a Visual Basic Structure must have at least one instance member and
			''' the others are Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_FolhaCofrePrincipal As String = "PK_FolhaCofrePrincipal"
			Public Shared Data As String = "Data"
			Public Shared Fk_Escola As String = "FK_Escola"
		End Structure
#End Region
	End Class
End Namespace
