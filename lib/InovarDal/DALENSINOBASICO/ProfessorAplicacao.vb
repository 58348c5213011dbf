Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_ProfessorAplicacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorAplicacao
		Inherits ActiveRecord(Of ProfessorAplicacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' SetSQLProps runs before SetDefaults so the column definitions exist. MarkNew then flags
		''' the record as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, the record gets neither SetDefaults nor
		''' ForceDefaults.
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
		''' Loads the row whose PK_ProfessorAplicacao equals keyID, over the defaults set just
		''' before. MarkNew is not called.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be a Columns string such as Columns.CodigoAplicacao, so it matches a
		''' ColumnName defined in GetTableSchema.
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
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Builds the three-column definition once per type. The add order sets the indexes 0 to 2
		''' read by the typed column properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("P_ProfessorAplicacao", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ProfessorAplicacao As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorAplicacao.ColumnName = "PK_ProfessorAplicacao"
				colvarPk_ProfessorAplicacao.DataType = DbType.Int32
				colvarPk_ProfessorAplicacao.MaxLength = 0
				colvarPk_ProfessorAplicacao.AutoIncrement = True
				colvarPk_ProfessorAplicacao.IsNullable = False
				colvarPk_ProfessorAplicacao.IsPrimaryKey = True
				colvarPk_ProfessorAplicacao.IsForeignKey = False
				colvarPk_ProfessorAplicacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorAplicacao)

				Dim colvarCodigoAplicacao As New TableSchema.TableColumn(schema)
				colvarCodigoAplicacao.ColumnName = "CodigoAplicacao"
				colvarCodigoAplicacao.DataType = DbType.String
				colvarCodigoAplicacao.MaxLength = 0
				colvarCodigoAplicacao.AutoIncrement = False
				colvarCodigoAplicacao.IsNullable = True
				colvarCodigoAplicacao.IsPrimaryKey = False
				colvarCodigoAplicacao.IsForeignKey = False
				colvarCodigoAplicacao.IsReadOnly = False
				schema.Columns.Add(colvarCodigoAplicacao)

				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = False
				colvarFk_Professor.IsReadOnly = False
				schema.Columns.Add(colvarFk_Professor)

				' BaseSchema is assigned after all columns are added. The schema is then
				' registered with the SubSonicProviderEnsinoBasico provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_ProfessorAplicacao", schema)
			End If
		End Sub

		''' <summary>
		''' Uses the lazy Schema accessor, so no instance is needed before querying.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ProfessorAplicacao")> _
		Public Property Pk_ProfessorAplicacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorAplicacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorAplicacao, value)
			End Set
		End Property

		<XmlAttribute("CodigoAplicacao")> _
		Public Property CodigoAplicacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoAplicacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoAplicacao, value)
			End Set
		End Property

		''' <summary>
		''' A null FK_Professor reads as 0. Use Fk_ProfessorHasValue to tell null apart from a
		''' stored 0.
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

		''' <summary>
		''' Not serialized to XML. Setting False writes null. Setting True stores 0 only when the
		''' column is null: a null column becomes 0, while a stored 5 stays 5.
		''' </summary>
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
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position-based access: index 0 is valid only while the key remains the first column
		''' added.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorAplicacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoAplicacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name strings for GetColumnValue, SetColumnValue and LoadByParam. The values, for
		''' example "PK_ProfessorAplicacao", must equal the ColumnName strings in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Meets the Visual Basic rule that a structure declares at least one instance member,
			''' since the name fields are all Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ProfessorAplicacao As String = "PK_ProfessorAplicacao"
			Public Shared CodigoAplicacao As String = "CodigoAplicacao"
			Public Shared Fk_Professor As String = "FK_Professor"
		End Structure
#End Region
	End Class
End Namespace
