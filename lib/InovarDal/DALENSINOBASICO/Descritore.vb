Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_Descritores table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Descritore
		Inherits ActiveRecord(Of Descritore)

#Region ".ctors and Default Settings"
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. With True it
		''' applies ForceDefaults; with False the columns start with no defaults at all before
		''' MarkNew flags the object as new.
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
		''' Fills the object from the row whose PK_Descritor equals keyID. MarkNew is not called, so
		''' the object stands for an existing row rather than one waiting to be inserted.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the record by matching columnName against columnValue. Passing one of the Columns
		''' strings keeps the name in step with the schema built in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the shared table definition exists before any
		''' defaults are applied or any row is loaded against it.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access. This lets shared members such as CreateQuery
		''' and the typed column properties work before any instance has been constructed.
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
			' The IsSchemaInitialized guard limits the build to one per type. Later constructor
			' calls reuse the schema already stored in BaseSchema.
			If Not IsSchemaInitialized Then
				' The provider name must be the same as the one passed to AddSchema further down.
				' Otherwise the table is built against one data service and registered with
				' another.
				Dim schema As New TableSchema.Table("M_Descritores", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Descritor As New TableSchema.TableColumn(schema)
				colvarPk_Descritor.ColumnName = "PK_Descritor"
				colvarPk_Descritor.DataType = DbType.Int32
				colvarPk_Descritor.MaxLength = 0
				' Auto-increment with IsNullable False: the database assigns PK_Descritor when the
				' row is inserted, so a new object has no meaningful key until it is saved.
				colvarPk_Descritor.AutoIncrement = True
				colvarPk_Descritor.IsNullable = False
				colvarPk_Descritor.IsPrimaryKey = True
				colvarPk_Descritor.IsForeignKey = False
				colvarPk_Descritor.IsReadOnly = False
				' The order of the Add calls fixes the indexes used under Typed Columns:
				' PK_Descritor is 0, Descricao is 1 and FK_Conteudo is 2.
				schema.Columns.Add(colvarPk_Descritor)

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

				Dim colvarFk_Conteudo As New TableSchema.TableColumn(schema)
				colvarFk_Conteudo.ColumnName = "FK_Conteudo"
				colvarFk_Conteudo.DataType = DbType.Int32
				colvarFk_Conteudo.MaxLength = 0
				colvarFk_Conteudo.AutoIncrement = False
				colvarFk_Conteudo.IsNullable = True
				colvarFk_Conteudo.IsPrimaryKey = False
				colvarFk_Conteudo.IsForeignKey = False
				colvarFk_Conteudo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Conteudo)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_Descritores", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Descritor")> _
		Public Property Pk_Descritor() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Descritor)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Descritor, value)
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("Fk_Conteudo")> _
		Public Property Fk_Conteudo() As Integer
			Get
				' A NULL FK_Conteudo reads back as 0, so a stored 0 and a missing value look the
				' same through this property. Use Fk_ConteudoHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Conteudo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Conteudo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ConteudoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Conteudo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to NULL. Setting True turns a NULL into 0 and
				' leaves any existing value alone, so a stored 5 stays 5.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Conteudo)
				If Not value Then
					SetColumnValue(Columns.Fk_Conteudo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Conteudo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_DescritorColumn() As TableSchema.TableColumn
			Get
				' The index is only correct while GetTableSchema adds PK_Descritor first;
				' reordering the Add calls shifts every typed column property.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ConteudoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to declare at least one instance member. The
			''' shared strings are the column names handed to GetColumnValue and SetColumnValue, and
			''' they match ColumnName in the schema.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Descritor As String = "PK_Descritor"
			Public Shared Descricao As String = "Descricao"
			Public Shared Fk_Conteudo As String = "FK_Conteudo"
		End Structure
#End Region
	End Class
End Namespace
