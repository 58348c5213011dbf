Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_Escolas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_Escola
		Inherits ActiveRecord(Of Me_Escola)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Parameterless constructor for a new row. The shared schema must exist before SetDefaults
		''' and MarkNew run, because both work on the column list that GetTableSchema defines. The
		''' record is then flagged as new, so a later save inserts it instead of updating.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, neither SetDefaults nor ForceDefaults runs, so no
		''' defaults are applied to the columns. With True, defaults come from ForceDefaults rather
		''' than the InitSetDefaults path the other constructors take.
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
		''' Loads an existing row by its primary key, PK_MEEscola. Unlike the two constructors
		''' above, it never calls MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose given column matches columnValue. columnName is expected to be one
		''' of the database names in the Columns structure, for example "Cod_Escola".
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
		''' Builds the schema lazily on first access. Because of this, the shared column accessors
		''' and CreateQuery work before any instance has been constructed.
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
			' This guard stops the table definition from being rebuilt and registered again each
			' time a constructor runs. Only a pass that finds no initialised schema builds it.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ME_Escolas", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 0
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				' PK_MEEscola is the only column marked as primary key, not nullable and
				' auto-increment. It is the key that the keyID constructor loads by.
				Dim colvarPk_MEEscola As New TableSchema.TableColumn(schema)
				colvarPk_MEEscola.ColumnName = "PK_MEEscola"
				colvarPk_MEEscola.DataType = DbType.Int32
				colvarPk_MEEscola.MaxLength = 0
				colvarPk_MEEscola.AutoIncrement = True
				colvarPk_MEEscola.IsNullable = False
				colvarPk_MEEscola.IsPrimaryKey = True
				colvarPk_MEEscola.IsForeignKey = False
				colvarPk_MEEscola.IsReadOnly = False
				schema.Columns.Add(colvarPk_MEEscola)

				Dim colvarCod_Escola As New TableSchema.TableColumn(schema)
				colvarCod_Escola.ColumnName = "Cod_Escola"
				colvarCod_Escola.DataType = DbType.String
				colvarCod_Escola.MaxLength = 0
				colvarCod_Escola.AutoIncrement = False
				colvarCod_Escola.IsNullable = True
				colvarCod_Escola.IsPrimaryKey = False
				colvarCod_Escola.IsForeignKey = False
				colvarCod_Escola.IsReadOnly = False
				schema.Columns.Add(colvarCod_Escola)

				' The same schema object is kept as BaseSchema for the inherited record code and
				' also registered with the named provider under the table name. Both lookups
				' therefore see one definition.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ME_Escolas", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property

		''' <summary>
		''' The XML attribute name follows the property spelling "Pk_MEEscola". Value lookups
		''' instead go through Columns.Pk_MEEscola, which holds the database spelling "PK_MEEscola".
		''' </summary>
		<XmlAttribute("Pk_MEEscola")> _
		Public Property Pk_MEEscola() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MEEscola)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MEEscola, value)
			End Set
		End Property

		<XmlAttribute("Cod_Escola")> _
		Public Property Cod_Escola() As String
			Get
				Return GetColumnValue(Of String)(Columns.Cod_Escola)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Cod_Escola, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 works only because Nome is the first column added in GetTableSchema. All three
		''' accessors depend on that add order, so reordering the adds would make them return the
		''' wrong columns.
		''' </summary>
		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_MEEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Cod_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names passed to GetColumnValue, SetColumnValue and
		''' LoadByParam. The instance field x is there because a Visual Basic structure must declare
		''' at least one instance member, and shared fields do not count.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Nome As String = "Nome"
			Public Shared Pk_MEEscola As String = "PK_MEEscola"
			Public Shared Cod_Escola As String = "Cod_Escola"
		End Structure
#End Region
	End Class
End Namespace
