Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_TipoIdentificacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_TipoIdentificacao
		Inherits ActiveRecord(Of Me_TipoIdentificacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Schema first so SetDefaults can see the columns; MarkNew last so the first save inserts.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False applies no defaults at all; True uses ForceDefaults in place of SetDefaults.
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
		''' Loads the existing row whose PK_Me_TipoIdentificacao equals keyID; the instance is not
		''' marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column, for example Columns.Cod with a code value; use the Columns names so
		''' the spelling matches the database.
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
		''' Builds the schema on first access, so CreateQuery and the typed columns work before any
		''' constructor runs.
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
		''' Does its work only while IsSchemaInitialized is false. The add order is Cod,
		''' PK_Me_TipoIdentificacao, Descricao, and the typed column properties rely on those
		''' indexes 0, 1 and 2.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ME_TipoIdentificacao", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarCod As New TableSchema.TableColumn(schema)
				colvarCod.ColumnName = "Cod"
				colvarCod.DataType = DbType.String
				colvarCod.MaxLength = 0
				colvarCod.AutoIncrement = False
				colvarCod.IsNullable = True
				colvarCod.IsPrimaryKey = False
				colvarCod.IsForeignKey = False
				colvarCod.IsReadOnly = False
				schema.Columns.Add(colvarCod)

				Dim colvarPk_Me_TipoIdentificacao As New TableSchema.TableColumn(schema)
				colvarPk_Me_TipoIdentificacao.ColumnName = "PK_Me_TipoIdentificacao"
				colvarPk_Me_TipoIdentificacao.DataType = DbType.Int32
				colvarPk_Me_TipoIdentificacao.MaxLength = 0
				' The database assigns the key during insert, so an unsaved record holds only the
				' Integer default.
				colvarPk_Me_TipoIdentificacao.AutoIncrement = True
				colvarPk_Me_TipoIdentificacao.IsNullable = False
				colvarPk_Me_TipoIdentificacao.IsPrimaryKey = True
				colvarPk_Me_TipoIdentificacao.IsForeignKey = False
				colvarPk_Me_TipoIdentificacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_Me_TipoIdentificacao)

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				' The schema is kept on the class and registered with the
				' "SubSonicProviderPessoal" provider under "ME_TipoIdentificacao", so name-based
				' lookups reach it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ME_TipoIdentificacao", schema)
			End If
		End Sub

		''' <summary>
		''' Each call builds a separate query over this table's schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Cod")> _
		Public Property Cod() As String
			Get
				' Cod is declared nullable, so a loaded row may have no value here.
				Return GetColumnValue(Of String)(Columns.Cod)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Cod, value)
			End Set
		End Property

		<XmlAttribute("Pk_Me_TipoIdentificacao")> _
		Public Property Pk_Me_TipoIdentificacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Me_TipoIdentificacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Me_TipoIdentificacao, value)
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				' Descricao is also nullable and carries no length limit in this schema.
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property CodColumn() As TableSchema.TableColumn
			Get
				' Index 0 is Cod because it is added first.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_Me_TipoIdentificacaoColumn() As TableSchema.TableColumn
			Get
				' Index 1 is the key; reordering GetTableSchema would break this.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				' Index 2 is Descricao, the last column added.
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names; the key is spelled "PK_Me_TipoIdentificacao", unlike the
		''' property.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Cod As String = "Cod"
			Public Shared Pk_Me_TipoIdentificacao As String = "PK_Me_TipoIdentificacao"
			Public Shared Descricao As String = "Descricao"
		End Structure
#End Region
	End Class
End Namespace
