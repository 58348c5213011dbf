Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_GrupoOpcaoDisciplinar table.
	''' </summary>
	<Serializable()> _
	Public Partial Class GrupoOpcaoDisciplinar
		Inherits ActiveRecord(Of GrupoOpcaoDisciplinar)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Prepares the schema, applies defaults and marks the record as new, so that Save performs
		''' an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With True, database defaults come from ForceDefaults. With False, the record gets no
		''' defaults, since this path skips InitSetDefaults.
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
		''' Applies defaults and then loads the row whose PK_GrupoOpcaoDisciplinar matches keyID.
		''' MarkNew is not called.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads through the named column, for example Columns.Abreviatura with an abbreviation
		''' value.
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
		''' Triggers schema construction the first time it is needed, so Shared members can be used
		''' with no instance created.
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
		''' Describes the C_GrupoOpcaoDisciplinar table once per type and registers it under
		''' SubSonicProviderMISI. The three columns are added in the order that the typed column
		''' properties index as 0, 1 and 2.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("C_GrupoOpcaoDisciplinar", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The non-null, auto-increment primary key used by LoadByKey.
				Dim colvarPk_GrupoOpcaoDisciplinar As New TableSchema.TableColumn(schema)
				colvarPk_GrupoOpcaoDisciplinar.ColumnName = "PK_GrupoOpcaoDisciplinar"
				colvarPk_GrupoOpcaoDisciplinar.DataType = DbType.Int32
				colvarPk_GrupoOpcaoDisciplinar.MaxLength = 0
				colvarPk_GrupoOpcaoDisciplinar.AutoIncrement = True
				colvarPk_GrupoOpcaoDisciplinar.IsNullable = False
				colvarPk_GrupoOpcaoDisciplinar.IsPrimaryKey = True
				colvarPk_GrupoOpcaoDisciplinar.IsForeignKey = False
				colvarPk_GrupoOpcaoDisciplinar.IsReadOnly = False
				schema.Columns.Add(colvarPk_GrupoOpcaoDisciplinar)

				Dim colvarAbreviatura As New TableSchema.TableColumn(schema)
				colvarAbreviatura.ColumnName = "Abreviatura"
				colvarAbreviatura.DataType = DbType.String
				colvarAbreviatura.MaxLength = 0
				colvarAbreviatura.AutoIncrement = False
				colvarAbreviatura.IsNullable = True
				colvarAbreviatura.IsPrimaryKey = False
				colvarAbreviatura.IsForeignKey = False
				colvarAbreviatura.IsReadOnly = False
				schema.Columns.Add(colvarAbreviatura)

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

				' BaseSchema is set first, so later reads of Schema return this instance.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("C_GrupoOpcaoDisciplinar", schema)
			End If
		End Sub

		''' <summary>
		''' Each call creates a separate Query over this table.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_GrupoOpcaoDisciplinar")> _
		Public Property Pk_GrupoOpcaoDisciplinar() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_GrupoOpcaoDisciplinar)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_GrupoOpcaoDisciplinar, value)
			End Set
		End Property

		''' <summary>
		''' String columns are nullable, so this getter can return Nothing.
		''' </summary>
		<XmlAttribute("Abreviatura")> _
		Public Property Abreviatura() As String
			Get
				Return GetColumnValue(Of String)(Columns.Abreviatura)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Abreviatura, value)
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
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Reads Schema.Columns by position, which ties it to the add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_GrupoOpcaoDisciplinarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AbreviaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 holds Designacao because it is the third column added.
		''' </summary>
		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Constants naming each column. They must match the ColumnName strings in GetTableSchema
		''' exactly.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Satisfies the VB rule that a Structure declares at least one instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_GrupoOpcaoDisciplinar As String = "PK_GrupoOpcaoDisciplinar"
			Public Shared Abreviatura As String = "Abreviatura"
			Public Shared Designacao As String = "Designacao"
		End Structure
#End Region
	End Class
End Namespace
