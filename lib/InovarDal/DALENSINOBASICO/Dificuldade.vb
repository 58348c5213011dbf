Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the A_Dificuldades table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Dificuldade
		Inherits ActiveRecord(Of Dificuldade)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built first because the defaults and the
		''' new-record marking both work against the table definition.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips InitSetDefaults entirely; True applies ForceDefaults, False leaves the record
		''' without any default values.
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
		''' Reads the A_Dificuldades row keyed by keyID into this object; since MarkNew is not
		''' called, it is not treated as a pending insert.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the record by one column and value. The Columns structure supplies names that
		''' match the schema.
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
		''' Shared entry point for the table definition; it triggers the one-time build if needed,
		''' so CreateQuery and the typed columns never see Nothing.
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
			' The guard means the column list is assembled only once per type, no matter how many
			' instances are created.
			If Not IsSchemaInitialized Then
				' The provider name must match the AddSchema lookup below and the configured
				' provider, or the table is tied to the wrong data service.
				Dim schema As New TableSchema.Table("A_Dificuldades", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Dificuldade As New TableSchema.TableColumn(schema)
				colvarPk_Dificuldade.ColumnName = "PK_Dificuldade"
				colvarPk_Dificuldade.DataType = DbType.Int32
				colvarPk_Dificuldade.MaxLength = 0
				' The database supplies PK_Dificuldade on insert because the column is
				' auto-increment and not nullable.
				colvarPk_Dificuldade.AutoIncrement = True
				colvarPk_Dificuldade.IsNullable = False
				colvarPk_Dificuldade.IsPrimaryKey = True
				colvarPk_Dificuldade.IsForeignKey = False
				colvarPk_Dificuldade.IsReadOnly = False
				schema.Columns.Add(colvarPk_Dificuldade)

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

				Dim colvarFk_CategoriaDificuldade As New TableSchema.TableColumn(schema)
				colvarFk_CategoriaDificuldade.ColumnName = "FK_CategoriaDificuldade"
				colvarFk_CategoriaDificuldade.DataType = DbType.Int32
				colvarFk_CategoriaDificuldade.MaxLength = 0
				colvarFk_CategoriaDificuldade.AutoIncrement = False
				colvarFk_CategoriaDificuldade.IsNullable = True
				colvarFk_CategoriaDificuldade.IsPrimaryKey = False
				colvarFk_CategoriaDificuldade.IsForeignKey = False
				colvarFk_CategoriaDificuldade.IsReadOnly = False
				schema.Columns.Add(colvarFk_CategoriaDificuldade)

				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 0
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				' The Add sequence sets the typed column indexes: PK_Dificuldade 0, Descricao 1,
				' FK_CategoriaDificuldade 2, ModifiedBy 3.
				schema.Columns.Add(colvarModifiedBy)

				BaseSchema = schema
				' Registering under the table name makes the provider hold the same schema object
				' that BaseSchema now references.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("A_Dificuldades", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Dificuldade")> _
		Public Property Pk_Dificuldade() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Dificuldade)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Dificuldade, value)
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

		<XmlAttribute("Fk_CategoriaDificuldade")> _
		Public Property Fk_CategoriaDificuldade() As Integer
			Get
				' NULL maps to 0, so 0 from this getter can mean either no category or a stored 0;
				' Fk_CategoriaDificuldadeHasValue separates the two.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CategoriaDificuldade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_CategoriaDificuldade, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_CategoriaDificuldadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CategoriaDificuldade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL. True stores 0 only when the column is NULL, so an existing
				' category number stays as it was.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CategoriaDificuldade)
				If Not value Then
					SetColumnValue(Columns.Fk_CategoriaDificuldade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_CategoriaDificuldade, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				' Returned as stored, with no fallback for NULL, unlike the Integer foreign key
				' above.
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_DificuldadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CategoriaDificuldadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				' Index 3 depends on ModifiedBy being the fourth column added in GetTableSchema.
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires at least one instance member in a structure; the shared
			''' strings are the column names used by the properties.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Dificuldade As String = "PK_Dificuldade"
			Public Shared Descricao As String = "Descricao"
			Public Shared Fk_CategoriaDificuldade As String = "FK_CategoriaDificuldade"
			Public Shared ModifiedBy As String = "ModifiedBy"
		End Structure
#End Region
	End Class
End Namespace
