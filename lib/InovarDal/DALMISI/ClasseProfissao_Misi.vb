Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the ClasseProfissao_MISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ClasseProfissao_Misi
		Inherits ActiveRecord(Of ClasseProfissao_Misi)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps the ClasseProfissao_MISI table in the SubSonicProviderMISI data provider onto a
		''' SubSonic active record with an auto-numbered key and two nullable text columns,
		''' Classe_Profissao and CodClasseProf. Each constructor calls SetSQLProps first, which
		''' builds and registers the schema once for the type. It then applies defaults and marks a
		''' new row, or loads an existing one by key or by column and value. Properties read and
		''' write values through GetColumnValue and SetColumnValue using the Columns names, and the
		''' typed column accessors return schema columns by the position given to them in
		''' GetTableSchema.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is skipped on this path: True applies ForceDefaults, False applies no
		''' defaults, and MarkNew runs in both cases.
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

		''' <summary>
		''' columnName is compared with stored column names, so use a Columns value such as
		''' Columns.CodClasseProf.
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
		''' Builds the schema on demand while BaseSchema is Nothing, so static callers such as
		''' CreateQuery do not depend on an instance having been created first.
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
		''' Skips the build once IsSchemaInitialized is true. Columns are added as key,
		''' Classe_Profissao, CodClasseProf, giving positions 0, 1 and 2 for the typed column
		''' accessors; a new column added between them would shift CodClasseProfColumn.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ClasseProfissao_MISI", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ClasseProfissaoMISI As New TableSchema.TableColumn(schema)
				colvarPk_ClasseProfissaoMISI.ColumnName = "PK_ClasseProfissaoMISI"
				colvarPk_ClasseProfissaoMISI.DataType = DbType.Int32
				colvarPk_ClasseProfissaoMISI.MaxLength = 0
				colvarPk_ClasseProfissaoMISI.AutoIncrement = True
				colvarPk_ClasseProfissaoMISI.IsNullable = False
				colvarPk_ClasseProfissaoMISI.IsPrimaryKey = True
				colvarPk_ClasseProfissaoMISI.IsForeignKey = False
				colvarPk_ClasseProfissaoMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_ClasseProfissaoMISI)

				Dim colvarClasse_Profissao As New TableSchema.TableColumn(schema)
				colvarClasse_Profissao.ColumnName = "Classe_Profissao"
				colvarClasse_Profissao.DataType = DbType.String
				colvarClasse_Profissao.MaxLength = 0
				colvarClasse_Profissao.AutoIncrement = False
				colvarClasse_Profissao.IsNullable = True
				colvarClasse_Profissao.IsPrimaryKey = False
				colvarClasse_Profissao.IsForeignKey = False
				colvarClasse_Profissao.IsReadOnly = False
				schema.Columns.Add(colvarClasse_Profissao)

				Dim colvarCodClasseProf As New TableSchema.TableColumn(schema)
				colvarCodClasseProf.ColumnName = "CodClasseProf"
				colvarCodClasseProf.DataType = DbType.String
				colvarCodClasseProf.MaxLength = 0
				colvarCodClasseProf.AutoIncrement = False
				colvarCodClasseProf.IsNullable = True
				colvarCodClasseProf.IsPrimaryKey = False
				colvarCodClasseProf.IsForeignKey = False
				colvarCodClasseProf.IsReadOnly = False
				schema.Columns.Add(colvarCodClasseProf)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("ClasseProfissao_MISI", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ClasseProfissaoMISI")> _
		Public Property Pk_ClasseProfissaoMISI() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ClasseProfissaoMISI)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ClasseProfissaoMISI, value)
			End Set
		End Property

		<XmlAttribute("Classe_Profissao")> _
		Public Property Classe_Profissao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Classe_Profissao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Classe_Profissao, value)
			End Set
		End Property

		<XmlAttribute("CodClasseProf")> _
		Public Property CodClasseProf() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodClasseProf)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodClasseProf, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ClasseProfissaoMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Classe_ProfissaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CodClasseProfColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Strings must equal the ColumnName values in GetTableSchema, including the PK_ capitals
		''' that the property spells Pk_. Dim x supplies the instance member a Visual Basic
		''' structure requires.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ClasseProfissaoMISI As String = "PK_ClasseProfissaoMISI"
			Public Shared Classe_Profissao As String = "Classe_Profissao"
			Public Shared CodClasseProf As String = "CodClasseProf"
		End Structure
#End Region
	End Class
End Namespace
