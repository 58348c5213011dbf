Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the EscolasPrivado_MISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EscolasPrivado_Misi
		Inherits ActiveRecord(Of EscolasPrivado_Misi)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Schema setup comes before SetDefaults and MarkNew so both can resolve columns; the new
		''' instance has no key until it is saved.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False skips every default, so Codigo and Designacao start unset; passing True
		''' uses ForceDefaults rather than SetDefaults.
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
		''' Loads a private-school row by its PK_EscolasPrivado_Misi value; the record is not marked
		''' new, so it stands for an existing row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Looks up a row by an arbitrary column, for example Columns.Codigo with a school code;
		''' columnName is expected to be one of the strings in Columns.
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
		''' Reads BaseSchema and, if it is still Nothing, builds it first, so static members never
		''' see a missing schema.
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
		''' Builds the table description once per type and hands the same object to both BaseSchema
		''' and the SubSonicProviderMISI provider under the name EscolasPrivado_MISI; later calls
		''' find IsSchemaInitialized set and do nothing.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("EscolasPrivado_MISI", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is an auto-incremented, non-nullable Int32 at position 0, so it is
				' filled in by the database when a row is inserted.
				Dim colvarPk_EscolasPrivado_Misi As New TableSchema.TableColumn(schema)
				colvarPk_EscolasPrivado_Misi.ColumnName = "PK_EscolasPrivado_Misi"
				colvarPk_EscolasPrivado_Misi.DataType = DbType.Int32
				colvarPk_EscolasPrivado_Misi.MaxLength = 0
				colvarPk_EscolasPrivado_Misi.AutoIncrement = True
				colvarPk_EscolasPrivado_Misi.IsNullable = False
				colvarPk_EscolasPrivado_Misi.IsPrimaryKey = True
				colvarPk_EscolasPrivado_Misi.IsForeignKey = False
				colvarPk_EscolasPrivado_Misi.IsReadOnly = False
				schema.Columns.Add(colvarPk_EscolasPrivado_Misi)

				' Codigo is stored as a nullable string at position 1 rather than as a number, so
				' codes keep any leading zeros or letters; MaxLength 0 sets no length in this
				' schema.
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

				' Registration comes last, so the provider only ever receives a schema with all
				' three columns already added.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("EscolasPrivado_MISI", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Reads through Columns.Pk_EscolasPrivado_Misi, whose value is the database spelling
		''' PK_EscolasPrivado_Misi, while the XML attribute keeps the property spelling.
		''' </summary>
		<XmlAttribute("Pk_EscolasPrivado_Misi")> _
		Public Property Pk_EscolasPrivado_Misi() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EscolasPrivado_Misi)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EscolasPrivado_Misi, value)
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
		''' These positions, 0 to 2, mirror the order of the additions in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_EscolasPrivado_MisiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The unused instance field x exists only because a Visual Basic Structure needs at least
		''' one instance member; the shared strings hold the exact column names that the property
		''' accessors pass to GetColumnValue and SetColumnValue.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_EscolasPrivado_Misi As String = "PK_EscolasPrivado_Misi"
			Public Shared Codigo As String = "Codigo"
			Public Shared Designacao As String = "Designacao"
		End Structure
#End Region
	End Class
End Namespace
