Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_HabilitacoesRecorrente table.
	''' </summary>
	<Serializable()> _
	Public Partial Class HabilitacoesRecorrente
		Inherits ActiveRecord(Of HabilitacoesRecorrente)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record. The table schema is registered first, so SetDefaults has columns
		''' to act on. MarkNew then flags the record as not yet stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Blank-record constructor that skips SetDefaults. When useDatabaseDefaults is True,
		''' ForceDefaults runs instead; otherwise no defaults are applied before MarkNew.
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
		''' Loads an existing row by its primary key value (PK_HabilitacoesRecorrente). Unlike the
		''' two blank constructors, it never calls MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by any single column. columnName should be one of the database names held in
		''' the Columns structure, such as Columns.Fk_Aluno, which is "FK_Aluno".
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
		''' Builds the schema lazily on first access. This lets shared members such as CreateQuery
		''' and the typed column accessors work before any instance has been constructed.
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
		''' The body runs only while IsSchemaInitialized is False, so calls from every constructor
		''' and from Schema do not rebuild the definition. The provider name given to GetInstance
		''' must match the one used with AddSchema at the end.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_HabilitacoesRecorrente", TableType.Table, DataService.GetInstance("SubSonicProviderInovarRecorrente"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order in which columns are added is a contract. The typed column accessors
				' read Columns(0) to Columns(2) by position, so inserting or reordering a column
				' here changes what they return.
				Dim colvarPk_HabilitacoesRecorrente As New TableSchema.TableColumn(schema)
				colvarPk_HabilitacoesRecorrente.ColumnName = "PK_HabilitacoesRecorrente"
				colvarPk_HabilitacoesRecorrente.DataType = DbType.Int32
				colvarPk_HabilitacoesRecorrente.MaxLength = 0
				colvarPk_HabilitacoesRecorrente.AutoIncrement = True
				colvarPk_HabilitacoesRecorrente.IsNullable = False
				colvarPk_HabilitacoesRecorrente.IsPrimaryKey = True
				colvarPk_HabilitacoesRecorrente.IsForeignKey = False
				colvarPk_HabilitacoesRecorrente.IsReadOnly = False
				schema.Columns.Add(colvarPk_HabilitacoesRecorrente)

				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = True
				colvarFk_Aluno.IsReadOnly = False
				colvarFk_Aluno.ForeignKeyTableName = "M_Aluno"
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarMediaCurso As New TableSchema.TableColumn(schema)
				colvarMediaCurso.ColumnName = "MediaCurso"
				colvarMediaCurso.DataType = DbType.Decimal
				colvarMediaCurso.MaxLength = 0
				colvarMediaCurso.AutoIncrement = False
				colvarMediaCurso.IsNullable = True
				colvarMediaCurso.IsPrimaryKey = False
				colvarMediaCurso.IsForeignKey = False
				colvarMediaCurso.IsReadOnly = False
				schema.Columns.Add(colvarMediaCurso)

				' Storing the schema in BaseSchema is what Schema tests for Nothing. The same
				' table name is then used to register the schema with the provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderInovarRecorrente").AddSchema("M_HabilitacoesRecorrente", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer rather than a Nullable, unlike the foreign-key and MediaCurso
		''' properties below.
		''' </summary>
		<XmlAttribute("Pk_HabilitacoesRecorrente")> _
		Public Property Pk_HabilitacoesRecorrente() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_HabilitacoesRecorrente)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_HabilitacoesRecorrente, value)
			End Set
		End Property

		''' <summary>
		''' A database NULL comes back as 0, so a stored 0 and a NULL look the same here. Use
		''' Fk_AlunoHasValue to tell them apart.
		''' </summary>
		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Aluno, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes NULL. Setting True writes 0 only when the column is currently NULL
		''' and otherwise keeps the stored value: a NULL becomes 0, but 7 stays 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL is returned as 0 here too. MediaCursoHasValue tells a real 0 from a missing
		''' value.
		''' </summary>
		<XmlAttribute("MediaCurso")> _
		Public Property MediaCurso() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.MediaCurso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.MediaCurso, value)
			End Set
		End Property

		''' <summary>
		''' Same rule as Fk_AlunoHasValue: False clears the column to NULL, and True fills in 0 only
		''' when the column is empty.
		''' </summary>
		<XmlIgnore()> _
		Public Property MediaCursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.MediaCurso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.MediaCurso)
				If Not value Then
					SetColumnValue(Columns.MediaCurso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MediaCurso, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the primary key column because it is added first in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_HabilitacoesRecorrenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property MediaCursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that the properties pass to GetColumnValue and
		''' SetColumnValue. Each string must equal the ColumnName set in GetTableSchema. Note the
		''' upper-case PK_/FK_ prefixes, which differ from the property names and XML attribute
		''' names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and this field
			''' supplies it. The name fields are shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_HabilitacoesRecorrente As String = "PK_HabilitacoesRecorrente"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared MediaCurso As String = "MediaCurso"
		End Structure
#End Region
	End Class
End Namespace
