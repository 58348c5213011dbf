Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_Conteudo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Conteudo
		Inherits ActiveRecord(Of Conteudo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Sets up the schema, then the defaults, then flags the record as new so a later save
		''' inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True forces database defaults. False leaves the record with no defaults at all, because
		''' InitSetDefaults is skipped in both branches.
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
		''' Loads an existing row by key and, unlike the parameterless constructor, does not mark it
		''' as new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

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
		''' Its body runs only while IsSchemaInitialized is false. It adds PK_Conteudo, FK_Dominio
		''' and Descricao in that order, and the typed column properties rely on that order through
		''' indexes 0, 1 and 2.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_Conteudo", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Conteudo As New TableSchema.TableColumn(schema)
				colvarPk_Conteudo.ColumnName = "PK_Conteudo"
				colvarPk_Conteudo.DataType = DbType.Int32
				colvarPk_Conteudo.MaxLength = 0
				' The key is auto-incremented, so the database assigns it on insert.
				colvarPk_Conteudo.AutoIncrement = True
				colvarPk_Conteudo.IsNullable = False
				colvarPk_Conteudo.IsPrimaryKey = True
				colvarPk_Conteudo.IsForeignKey = False
				colvarPk_Conteudo.IsReadOnly = False
				schema.Columns.Add(colvarPk_Conteudo)

				Dim colvarFk_Dominio As New TableSchema.TableColumn(schema)
				colvarFk_Dominio.ColumnName = "FK_Dominio"
				colvarFk_Dominio.DataType = DbType.Int32
				colvarFk_Dominio.MaxLength = 0
				colvarFk_Dominio.AutoIncrement = False
				colvarFk_Dominio.IsNullable = True
				colvarFk_Dominio.IsPrimaryKey = False
				colvarFk_Dominio.IsForeignKey = False
				colvarFk_Dominio.IsReadOnly = False
				schema.Columns.Add(colvarFk_Dominio)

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

				' Registering under "M_Conteudo" with the same provider lets that provider resolve
				' this table by name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_Conteudo", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema so the query also works before any instance exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Conteudo")> _
		Public Property Pk_Conteudo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Conteudo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Conteudo, value)
			End Set
		End Property

		<XmlAttribute("Fk_Dominio")> _
		Public Property Fk_Dominio() As Integer
			Get
				' A null FK_Dominio reads as 0, which this getter cannot tell apart from a stored
				' 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dominio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Dominio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DominioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dominio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to Nothing. Setting True stores 0 only when the
				' column is null, so a value of 7 survives being set to True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dominio)
				If Not value Then
					SetColumnValue(Columns.Fk_Dominio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Dominio, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				' Has no null substitute, so a null Descricao comes back as Nothing.
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is tied to the first column added in GetTableSchema; reordering the columns
		''' there changes what these accessors return.
		''' </summary>
		Public Shared ReadOnly Property Pk_ConteudoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DominioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column names used by every GetColumnValue and SetColumnValue call; they must
		''' match the ColumnName values in GetTableSchema exactly.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Conteudo As String = "PK_Conteudo"
			Public Shared Fk_Dominio As String = "FK_Dominio"
			Public Shared Descricao As String = "Descricao"
		End Structure
#End Region
	End Class
End Namespace
