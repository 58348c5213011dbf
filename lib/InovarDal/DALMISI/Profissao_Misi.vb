Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the Profissao_MISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Profissao_Misi
		Inherits ActiveRecord(Of Profissao_Misi)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema, applies defaults, then marks the record new, so it is not treated as
		''' a loaded row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is skipped here. ForceDefaults runs only for True, so False leaves the
		''' columns without any default step before MarkNew.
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
		''' Loads by primary key; without MarkNew the record reflects whatever LoadByKey found.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is matched as a database column name, so the Columns constants are the
		''' expected input.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first in every constructor so the schema exists before defaults or loading run.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds the schema if no constructor or query has done so yet.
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
			' Runs once per class; after initialization, calls return without touching the
			' provider.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("Profissao_MISI", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Position in this Add sequence is the index used by the Typed Columns properties
				' (0 to 4), so order matters. Only PK_ProfissaoMISI is the auto-increment,
				' non-nullable primary key.
				Dim colvarPk_ProfissaoMISI As New TableSchema.TableColumn(schema)
				colvarPk_ProfissaoMISI.ColumnName = "PK_ProfissaoMISI"
				colvarPk_ProfissaoMISI.DataType = DbType.Int32
				colvarPk_ProfissaoMISI.MaxLength = 0
				colvarPk_ProfissaoMISI.AutoIncrement = True
				colvarPk_ProfissaoMISI.IsNullable = False
				colvarPk_ProfissaoMISI.IsPrimaryKey = True
				colvarPk_ProfissaoMISI.IsForeignKey = False
				colvarPk_ProfissaoMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfissaoMISI)

				' Classe_Id is typed String, not Int32, despite its suffix.
				Dim colvarClasse_Id As New TableSchema.TableColumn(schema)
				colvarClasse_Id.ColumnName = "Classe_Id"
				colvarClasse_Id.DataType = DbType.String
				colvarClasse_Id.MaxLength = 0
				colvarClasse_Id.AutoIncrement = False
				colvarClasse_Id.IsNullable = True
				colvarClasse_Id.IsPrimaryKey = False
				colvarClasse_Id.IsForeignKey = False
				colvarClasse_Id.IsReadOnly = False
				schema.Columns.Add(colvarClasse_Id)

				Dim colvarCodProf As New TableSchema.TableColumn(schema)
				colvarCodProf.ColumnName = "CodProf"
				colvarCodProf.DataType = DbType.String
				colvarCodProf.MaxLength = 0
				colvarCodProf.AutoIncrement = False
				colvarCodProf.IsNullable = True
				colvarCodProf.IsPrimaryKey = False
				colvarCodProf.IsForeignKey = False
				colvarCodProf.IsReadOnly = False
				schema.Columns.Add(colvarCodProf)

				' Despite its name, PK_Profissao_Misi is a nullable, non-key Int32 column,
				' separate from the real key PK_ProfissaoMISI above.
				Dim colvarPk_Profissao_Misi As New TableSchema.TableColumn(schema)
				colvarPk_Profissao_Misi.ColumnName = "PK_Profissao_Misi"
				colvarPk_Profissao_Misi.DataType = DbType.Int32
				colvarPk_Profissao_Misi.MaxLength = 0
				colvarPk_Profissao_Misi.AutoIncrement = False
				colvarPk_Profissao_Misi.IsNullable = True
				colvarPk_Profissao_Misi.IsPrimaryKey = False
				colvarPk_Profissao_Misi.IsForeignKey = False
				colvarPk_Profissao_Misi.IsReadOnly = False
				schema.Columns.Add(colvarPk_Profissao_Misi)

				Dim colvarProfissao As New TableSchema.TableColumn(schema)
				colvarProfissao.ColumnName = "Profissao"
				colvarProfissao.DataType = DbType.String
				colvarProfissao.MaxLength = 0
				colvarProfissao.AutoIncrement = False
				colvarProfissao.IsNullable = True
				colvarProfissao.IsPrimaryKey = False
				colvarProfissao.IsForeignKey = False
				colvarProfissao.IsReadOnly = False
				schema.Columns.Add(colvarProfissao)

				' Setting BaseSchema satisfies the Schema property's check, so later reads skip
				' the rebuild.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("Profissao_MISI", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a non-nullable Integer, unlike Pk_Profissao_Misi below.
		''' </summary>
		<XmlAttribute("Pk_ProfissaoMISI")> _
		Public Property Pk_ProfissaoMISI() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfissaoMISI)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfissaoMISI, value)
			End Set
		End Property

		<XmlAttribute("Classe_Id")> _
		Public Property Classe_Id() As String
			Get
				Return GetColumnValue(Of String)(Columns.Classe_Id)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Classe_Id, value)
			End Set
		End Property

		<XmlAttribute("CodProf")> _
		Public Property CodProf() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodProf)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodProf, value)
			End Set
		End Property

		<XmlAttribute("Pk_Profissao_Misi")> _
		Public Property Pk_Profissao_Misi() As Integer
			Get
				' Null is reported as 0, so 0 is ambiguous; Pk_Profissao_MisiHasValue tells them
				' apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Profissao_Misi)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Profissao_Misi, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. False stores null; True writes 0 only when the column is null, so
		''' an existing value such as 12 stays 12.
		''' </summary>
		<XmlIgnore()> _
		Public Property Pk_Profissao_MisiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Profissao_Misi) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Profissao_Misi)
				If Not value Then
					SetColumnValue(Columns.Pk_Profissao_Misi, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_Profissao_Misi, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Profissao")> _
		Public Property Profissao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Profissao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Profissao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 lines up with the first Add in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfissaoMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Classe_IdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CodProfColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is the nullable PK_Profissao_Misi column, not the primary key at index 0.
		''' </summary>
		Public Shared ReadOnly Property Pk_Profissao_MisiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ProfissaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Constant names map property names to database column names; the case differs for the two
		''' PK entries. The field x only satisfies the rule that a structure needs an instance
		''' member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ProfissaoMISI As String = "PK_ProfissaoMISI"
			Public Shared Classe_Id As String = "Classe_Id"
			Public Shared CodProf As String = "CodProf"
			Public Shared Pk_Profissao_Misi As String = "PK_Profissao_Misi"
			Public Shared Profissao As String = "Profissao"
		End Structure
#End Region
	End Class
End Namespace
