Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_ProfessorGrupo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorGrupo
		Inherits ActiveRecord(Of ProfessorGrupo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema is built before defaults are applied and the record is marked new. Defaults
		''' look up the columns the schema defines.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, no defaults are applied at all. When it is True,
		''' ForceDefaults replaces the SetDefaults call the other constructors make.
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
		''' Builds D_ProfessorGrupo in schema dbo with three columns added in order
		''' PK_ProfessorGrupo, FK_Professor, IdEnumGrupo. The typed column properties read positions
		''' 0 to 2 in that order, so changes here must keep them aligned.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_ProfessorGrupo", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ProfessorGrupo As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorGrupo.ColumnName = "PK_ProfessorGrupo"
				colvarPk_ProfessorGrupo.DataType = DbType.Int32
				colvarPk_ProfessorGrupo.MaxLength = 0
				colvarPk_ProfessorGrupo.AutoIncrement = True
				colvarPk_ProfessorGrupo.IsNullable = False
				colvarPk_ProfessorGrupo.IsPrimaryKey = True
				colvarPk_ProfessorGrupo.IsForeignKey = False
				colvarPk_ProfessorGrupo.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorGrupo)

				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = True
				colvarFk_Professor.IsReadOnly = False
				colvarFk_Professor.ForeignKeyTableName = "D_Professor"
				schema.Columns.Add(colvarFk_Professor)

				' IdEnumGrupo is the only column in these tables that declares a MaxLength, 50.
				' Its property does not check length before storing a value.
				Dim colvarIdEnumGrupo As New TableSchema.TableColumn(schema)
				colvarIdEnumGrupo.ColumnName = "IdEnumGrupo"
				colvarIdEnumGrupo.DataType = DbType.String
				colvarIdEnumGrupo.MaxLength = 50
				colvarIdEnumGrupo.AutoIncrement = False
				colvarIdEnumGrupo.IsNullable = True
				colvarIdEnumGrupo.IsPrimaryKey = False
				colvarIdEnumGrupo.IsForeignKey = False
				colvarIdEnumGrupo.IsReadOnly = False
				schema.Columns.Add(colvarIdEnumGrupo)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_ProfessorGrupo", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ProfessorGrupo")> _
		Public Property Pk_ProfessorGrupo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorGrupo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorGrupo, value)
			End Set
		End Property

		''' <summary>
		''' A null FK_Professor reads as 0. Assigning 0 stores 0 rather than null.
		''' </summary>
		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Professor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Not value Then
					SetColumnValue(Columns.Fk_Professor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Professor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable string with no placeholder; Nothing is returned when the column is null.
		''' </summary>
		<XmlAttribute("IdEnumGrupo")> _
		Public Property IdEnumGrupo() As String
			Get
				Return GetColumnValue(Of String)(Columns.IdEnumGrupo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.IdEnumGrupo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 depends on the primary key being the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorGrupoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property IdEnumGrupoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Names used as keys for GetColumnValue and SetColumnValue. They must match the ColumnName
		''' values above, for example "PK_ProfessorGrupo" for Pk_ProfessorGrupo.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure needs at least one instance member. This one exists only
			''' for that and holds nothing used.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ProfessorGrupo As String = "PK_ProfessorGrupo"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared IdEnumGrupo As String = "IdEnumGrupo"
		End Structure
#End Region
	End Class
End Namespace
