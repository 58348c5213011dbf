Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the CodigosSituacaoCGA table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CodigosSituacaoCGA
		Inherits ActiveRecord(Of CodigosSituacaoCGA)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The order is schema first, then defaults, then MarkNew, so SetDefaults runs against
		''' built columns before the record is flagged unsaved.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, this record gets neither SetDefaults nor ForceDefaults;
		''' only True calls ForceDefaults.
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
		''' Loading by key does not call MarkNew; the loaded state is set by LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' LoadByParam receives the raw column name, so pass a Columns field such as Columns.Codigo
		''' rather than a property name.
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
		''' Returns the shared schema, building it on first use if no constructor has run yet.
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
		''' Built once per type behind IsSchemaInitialized. The result is kept in BaseSchema and
		''' also registered with the SubSonicProviderPessoal provider as CodigosSituacaoCGA.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("CodigosSituacaoCGA", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Here the primary key is added first, so it is index 0, unlike CodigosGrupo,
				' where the key sits at index 1. The typed column properties depend on this order.
				Dim colvarPk_CodigoSituacaoCGA As New TableSchema.TableColumn(schema)
				colvarPk_CodigoSituacaoCGA.ColumnName = "PK_CodigoSituacaoCGA"
				colvarPk_CodigoSituacaoCGA.DataType = DbType.Int32
				colvarPk_CodigoSituacaoCGA.MaxLength = 0
				colvarPk_CodigoSituacaoCGA.AutoIncrement = True
				colvarPk_CodigoSituacaoCGA.IsNullable = False
				colvarPk_CodigoSituacaoCGA.IsPrimaryKey = True
				colvarPk_CodigoSituacaoCGA.IsForeignKey = False
				colvarPk_CodigoSituacaoCGA.IsReadOnly = False
				schema.Columns.Add(colvarPk_CodigoSituacaoCGA)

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

				' Tipo is a nullable Int32, which is why its property is paired with TipoHasValue.
				Dim colvarTipo As New TableSchema.TableColumn(schema)
				colvarTipo.ColumnName = "Tipo"
				colvarTipo.DataType = DbType.Int32
				colvarTipo.MaxLength = 0
				colvarTipo.AutoIncrement = False
				colvarTipo.IsNullable = True
				colvarTipo.IsPrimaryKey = False
				colvarTipo.IsForeignKey = False
				colvarTipo.IsReadOnly = False
				schema.Columns.Add(colvarTipo)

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

				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("CodigosSituacaoCGA", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a Query over Schema, initializing the schema first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_CodigoSituacaoCGA")> _
		Public Property Pk_CodigoSituacaoCGA() As Integer
			Get
				' The key is read as a plain Integer, not Nullable, because the column is declared
				' non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_CodigoSituacaoCGA)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CodigoSituacaoCGA, value)
			End Set
		End Property

		<XmlAttribute("Codigo")> _
		Public Property Codigo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Codigo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Codigo, value)
			End Set
		End Property

		<XmlAttribute("Tipo")> _
		Public Property Tipo() As Integer
			Get
				' NULL maps to 0. Check TipoHasValue when 0 and NULL must be told apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Tipo, value)
			End Set
		End Property

		''' <summary>
		''' Hidden from XML. False clears Tipo to NULL. True stores 0 only if Tipo is NULL, so a
		''' stored 3 is left as 3.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo)
				If Not value Then
					SetColumnValue(Columns.Tipo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Tipo, 0)
				End If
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
		''' Index 0 matches the first Add in GetTableSchema; these properties select columns by
		''' index, not by name.
		''' </summary>
		Public Shared ReadOnly Property Pk_CodigoSituacaoCGAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property TipoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Designacao is the last Add, so it is index 3.
		''' </summary>
		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These names must equal the ColumnName strings in GetTableSchema, because every property
		''' looks up its value by them. Note that PK_CodigoSituacaoCGA keeps the capital PK.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present because a Visual Basic structure must declare at least one instance member;
			''' the shared column names do not use it.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_CodigoSituacaoCGA As String = "PK_CodigoSituacaoCGA"
			Public Shared Codigo As String = "Codigo"
			Public Shared Tipo As String = "Tipo"
			Public Shared Designacao As String = "Designacao"
		End Structure
#End Region
	End Class
End Namespace
