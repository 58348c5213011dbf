Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the Bp_Bancoes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Bp_Banco
		Inherits ActiveRecord(Of Bp_Banco)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved bank row, building the shared schema before SetDefaults runs and
		''' marking the row new so that Save inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, no default is applied. With True, ForceDefaults fills them in.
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
		''' keyID is matched against PK_Banco, the only primary-key column in the schema below.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a single column. Columns.Codigo is the usual choice, though the table does not
		''' declare that column unique.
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
				' The schema is built on demand when no instance has created it yet.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' This guard makes the build and the provider registration happen once per type.
			If Not IsSchemaInitialized Then
				' The table name "Bp_Bancoes" differs from the class name, and it is registered on
				' the "SubSonicProviderPessoal" provider, not on the MISI one.
				Dim schema As New TableSchema.Table("Bp_Bancoes", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Codigo comes first in the column order and allows NULL. Nothing in the schema
				' stops two rows from sharing the same code.
				Dim colvarCodigo As New TableSchema.TableColumn(schema)
				colvarCodigo.ColumnName = "Codigo"
				colvarCodigo.DataType = DbType.String
				colvarCodigo.MaxLength = 0
				colvarCodigo.AutoIncrement = False
				colvarCodigo.IsNullable = True
				colvarCodigo.IsPrimaryKey = False
				colvarCodigo.IsForeignKey = False
				colvarCodigo.IsReadOnly = False
				schema.Columns.Add(colvarCodigo)

				Dim colvarDesignacao As New TableSchema.TableColumn(schema)
				colvarDesignacao.ColumnName = "Designacao"
				colvarDesignacao.DataType = DbType.String
				colvarDesignacao.MaxLength = 0
				colvarDesignacao.AutoIncrement = False
				colvarDesignacao.IsNullable = True
				colvarDesignacao.IsPrimaryKey = False
				colvarDesignacao.IsForeignKey = False
				colvarDesignacao.IsReadOnly = False
				schema.Columns.Add(colvarDesignacao)

				Dim colvarPk_Banco As New TableSchema.TableColumn(schema)
				colvarPk_Banco.ColumnName = "PK_Banco"
				colvarPk_Banco.DataType = DbType.Int32
				colvarPk_Banco.MaxLength = 0
				' The key is added last, so it sits at position 2 rather than 0, and the database
				' assigns its value on insert.
				colvarPk_Banco.AutoIncrement = True
				colvarPk_Banco.IsNullable = False
				colvarPk_Banco.IsPrimaryKey = True
				colvarPk_Banco.IsForeignKey = False
				colvarPk_Banco.IsReadOnly = False
				schema.Columns.Add(colvarPk_Banco)

				' BaseSchema is set here, so the check in Schema is satisfied from then on.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("Bp_Bancoes", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Codigo")> _
		Public Property Codigo() As String
			Get
				' Returns the stored code string.
				Return GetColumnValue(Of String)(Columns.Codigo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Codigo, value)
			End Set
		End Property

		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property

		<XmlAttribute("Pk_Banco")> _
		Public Property Pk_Banco() As Integer
			Get
				' The key is zero-based in position but auto-incremented in value, so a new row
				' has no meaningful Pk_Banco before Save.
				Return GetColumnValue(Of Integer)(Columns.Pk_Banco)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Banco, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positions follow the insertion order in GetTableSchema: Codigo 0, Designacao 1, Pk_Banco
		''' 2.
		''' </summary>
		Public Shared ReadOnly Property CodigoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 is correct here only because the key column was added after the two strings.
		''' Reordering the adds would silently point this accessor at another column.
		''' </summary>
		Public Shared ReadOnly Property Pk_BancoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' x satisfies the Visual Basic rule that a Structure declares an instance member.
			''' "PK_Banco" differs in case from the property name Pk_Banco.
			''' </summary>
			Dim x As Integer
			Public Shared Codigo As String = "Codigo"
			Public Shared Designacao As String = "Designacao"
			Public Shared Pk_Banco As String = "PK_Banco"
		End Structure
#End Region
	End Class
End Namespace
