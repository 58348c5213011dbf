Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the Imagens_Pessoal table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Imagens_Pessoal
		Inherits ActiveRecord(Of Imagens_Pessoal)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Registers the schema before applying defaults, then calls MarkNew so that saving this
		''' instance inserts a new Imagens_Pessoal row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False skips both SetDefaults and ForceDefaults, leaving every column unset until
		''' assigned. Passing True applies ForceDefaults in their place.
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
		''' Loads the row whose primary key PK_Imagens_Pessoal equals keyID. No MarkNew call is
		''' made, so the object stands for that stored row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' The lookup column is given by its database name. Use a Columns constant so that the two
		''' similarly named key columns are not confused.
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
		''' Falls back to SetSQLProps when BaseSchema is still unset, so static callers always
		''' receive a built table.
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
			' The table is built only while IsSchemaInitialized is false. It is then registered
			' with the "SubSonicProviderImagens" provider as "Imagens_Pessoal", so a second call
			' does no work.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("Imagens_Pessoal", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Imagens_Pessoal As New TableSchema.TableColumn(schema)
				colvarPk_Imagens_Pessoal.ColumnName = "PK_Imagens_Pessoal"
				colvarPk_Imagens_Pessoal.DataType = DbType.Int32
				colvarPk_Imagens_Pessoal.MaxLength = 0
				colvarPk_Imagens_Pessoal.AutoIncrement = True
				colvarPk_Imagens_Pessoal.IsNullable = False
				colvarPk_Imagens_Pessoal.IsPrimaryKey = True
				colvarPk_Imagens_Pessoal.IsForeignKey = False
				colvarPk_Imagens_Pessoal.IsReadOnly = False
				' Columns are added in the order 0 PK_Imagens_Pessoal, 1 FK_Pessoal, 2 Imagem, 3
				' PK_ImagensPessoal. Reordering these Add calls would shift what the typed column
				' properties return.
				schema.Columns.Add(colvarPk_Imagens_Pessoal)

				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				colvarFk_Pessoal.IsForeignKey = True
				colvarFk_Pessoal.IsReadOnly = False
				colvarFk_Pessoal.ForeignKeyTableName = "I_Pessoal"
				schema.Columns.Add(colvarFk_Pessoal)

				Dim colvarImagem As New TableSchema.TableColumn(schema)
				colvarImagem.ColumnName = "Imagem"
				colvarImagem.DataType = DbType.Binary
				colvarImagem.MaxLength = 0
				colvarImagem.AutoIncrement = False
				colvarImagem.IsNullable = True
				colvarImagem.IsPrimaryKey = False
				colvarImagem.IsForeignKey = False
				colvarImagem.IsReadOnly = False
				schema.Columns.Add(colvarImagem)

				' PK_ImagensPessoal is declared nullable, not a key, and not auto-incremented, so
				' it is an ordinary nullable integer distinct from the primary key
				' PK_Imagens_Pessoal. The two names differ only by an underscore.
				Dim colvarPk_ImagensPessoal As New TableSchema.TableColumn(schema)
				colvarPk_ImagensPessoal.ColumnName = "PK_ImagensPessoal"
				colvarPk_ImagensPessoal.DataType = DbType.Int32
				colvarPk_ImagensPessoal.MaxLength = 0
				colvarPk_ImagensPessoal.AutoIncrement = False
				colvarPk_ImagensPessoal.IsNullable = True
				colvarPk_ImagensPessoal.IsPrimaryKey = False
				colvarPk_ImagensPessoal.IsForeignKey = False
				colvarPk_ImagensPessoal.IsReadOnly = False
				schema.Columns.Add(colvarPk_ImagensPessoal)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("Imagens_Pessoal", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Imagens_Pessoal")> _
		Public Property Pk_Imagens_Pessoal() As Integer
			Get
				' Read as a plain Integer because the schema makes this column non-nullable,
				' auto-incremented and the primary key.
				Return GetColumnValue(Of Integer)(Columns.Pk_Imagens_Pessoal)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Imagens_Pessoal, value)
			End Set
		End Property

		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				' Null maps to 0. Callers that need to distinguish a missing FK_Pessoal from 0
				' must read Fk_PessoalHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Pessoal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears FK_Pessoal to null. True writes 0 only if the column is currently
				' null, so an assigned value such as 7 survives.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Imagem")> _
		Public Property Imagem() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.Imagem)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.Imagem, value)
			End Set
		End Property

		<XmlAttribute("Pk_ImagensPessoal")> _
		Public Property Pk_ImagensPessoal() As Integer
			Get
				' Follows the same null-to-0 rule as Fk_Pessoal, because the schema declares this
				' column nullable despite its key-like name.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_ImagensPessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ImagensPessoal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Pk_ImagensPessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_ImagensPessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a null PK_ImagensPessoal stores 0. True on an existing value leaves it
				' alone, and False stores null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_ImagensPessoal)
				If Not value Then
					SetColumnValue(Columns.Pk_ImagensPessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_ImagensPessoal, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_Imagens_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ImagemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_ImagensPessoalColumn() As TableSchema.TableColumn
			Get
				' Index 3 is valid only because PK_ImagensPessoal is the fourth column added in
				' GetTableSchema.
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' The instance field satisfies the Visual Basic rule that a structure must have at
			''' least one instance member. Only the shared name strings are meant to be used.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Imagens_Pessoal As String = "PK_Imagens_Pessoal"
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared Imagem As String = "Imagem"
			Public Shared Pk_ImagensPessoal As String = "PK_ImagensPessoal"
		End Structure
#End Region
	End Class
End Namespace
