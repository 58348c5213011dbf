Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the LogotiposRelatoriosPessoal table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LogotiposRelatoriosPessoal
		Inherits ActiveRecord(Of LogotiposRelatoriosPessoal)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record. SetSQLProps runs first so that SetDefaults and any later column
		''' setter find the column list already built. MarkNew flags the row as not yet stored, so a
		''' later save treats it as an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Like the parameterless constructor, but defaults are applied through ForceDefaults and
		''' only when useDatabaseDefaults is True. With False, neither SetDefaults nor ForceDefaults
		''' runs before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the parameterless, keyed and column constructors so that all three apply
		''' defaults the same way. The useDatabaseDefaults constructor does not call it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose primary key PK_LogotiposRelatoriosPessoal equals keyID. Defaults are
		''' set first and then overwritten by what LoadByKey reads. Unlike the new-record
		''' constructors, this one does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. columnName should be one of the Columns strings; for example,
		''' Columns.Fk_Escola with 12 selects a row whose FK_Escola is 12.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor starts here. It only delegates to GetTableSchema, whose
		''' IsSchemaInitialized guard turns repeat calls into no-ops.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first static access, so CreateQuery and the typed column
		''' accessors work before any instance has been constructed.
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
		''' Describes dbo.LogotiposRelatoriosPessoal on the SubSonicProviderImagens provider, once
		''' per initialization. The order of the Columns.Add calls fixes the indexes 0 to 4 that the
		''' typed column accessors read, so inserting or reordering a column here shifts them.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("LogotiposRelatoriosPessoal", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity primary key: auto-incremented and not nullable.
				Dim colvarPk_LogotiposRelatoriosPessoal As New TableSchema.TableColumn(schema)
				colvarPk_LogotiposRelatoriosPessoal.ColumnName = "PK_LogotiposRelatoriosPessoal"
				colvarPk_LogotiposRelatoriosPessoal.DataType = DbType.Int32
				colvarPk_LogotiposRelatoriosPessoal.MaxLength = 0
				colvarPk_LogotiposRelatoriosPessoal.AutoIncrement = True
				colvarPk_LogotiposRelatoriosPessoal.IsNullable = False
				colvarPk_LogotiposRelatoriosPessoal.IsPrimaryKey = True
				colvarPk_LogotiposRelatoriosPessoal.IsForeignKey = False
				colvarPk_LogotiposRelatoriosPessoal.IsReadOnly = False
				schema.Columns.Add(colvarPk_LogotiposRelatoriosPessoal)

				' Nullable link to I_Escola. Its NULL is surfaced through the Fk_Escola and
				' Fk_EscolaHasValue pair below.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "I_Escola"
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarLogotipoEscola As New TableSchema.TableColumn(schema)
				colvarLogotipoEscola.ColumnName = "LogotipoEscola"
				' Stored as binary and read back as a Byte array by the LogotipoEscola property.
				colvarLogotipoEscola.DataType = DbType.Binary
				colvarLogotipoEscola.MaxLength = 0
				colvarLogotipoEscola.AutoIncrement = False
				colvarLogotipoEscola.IsNullable = True
				colvarLogotipoEscola.IsPrimaryKey = False
				colvarLogotipoEscola.IsForeignKey = False
				colvarLogotipoEscola.IsReadOnly = False
				schema.Columns.Add(colvarLogotipoEscola)

				Dim colvarLogotipoEscolaDireita As New TableSchema.TableColumn(schema)
				colvarLogotipoEscolaDireita.ColumnName = "LogotipoEscolaDireita"
				' Nullable Boolean. The property below folds NULL into False, and
				' LogotipoEscolaDireitaHasValue tells the two apart.
				colvarLogotipoEscolaDireita.DataType = DbType.Boolean
				colvarLogotipoEscolaDireita.MaxLength = 0
				colvarLogotipoEscolaDireita.AutoIncrement = False
				colvarLogotipoEscolaDireita.IsNullable = True
				colvarLogotipoEscolaDireita.IsPrimaryKey = False
				colvarLogotipoEscolaDireita.IsForeignKey = False
				colvarLogotipoEscolaDireita.IsReadOnly = False
				schema.Columns.Add(colvarLogotipoEscolaDireita)

				Dim colvarLogotipoMinisterio As New TableSchema.TableColumn(schema)
				colvarLogotipoMinisterio.ColumnName = "LogotipoMinisterio"
				colvarLogotipoMinisterio.DataType = DbType.Binary
				colvarLogotipoMinisterio.MaxLength = 0
				colvarLogotipoMinisterio.AutoIncrement = False
				colvarLogotipoMinisterio.IsNullable = True
				colvarLogotipoMinisterio.IsPrimaryKey = False
				colvarLogotipoMinisterio.IsForeignKey = False
				colvarLogotipoMinisterio.IsReadOnly = False
				schema.Columns.Add(colvarLogotipoMinisterio)

				' Assigned only after all five columns are added, so readers of BaseSchema get the
				' full list. The same object is then registered on the provider under the table
				' name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("LogotiposRelatoriosPessoal", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' Uses Schema rather than BaseSchema so that building a query also builds the schema
			' if it is still missing.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_LogotiposRelatoriosPessoal")> _
		Public Property Pk_LogotiposRelatoriosPessoal() As Integer
			Get
				' Read directly as Integer because the schema marks this column as not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_LogotiposRelatoriosPessoal)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LogotiposRelatoriosPessoal, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A NULL column reads as 0, so 0 cannot be told apart from a missing school. Check
				' Fk_EscolaHasValue when that matters.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				' True only when the column holds a number, including 0.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False always writes NULL. True writes 0 only when the column is NULL and leaves
				' an existing value alone. Example: with NULL, setting True stores 0; with 7,
				' setting True keeps 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("LogotipoEscola")> _
		Public Property LogotipoEscola() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.LogotipoEscola)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.LogotipoEscola, value)
			End Set
		End Property

		<XmlAttribute("LogotipoEscolaDireita")> _
		Public Property LogotipoEscolaDireita() As Boolean
			Get
				' NULL reads as False, the same as a stored False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.LogotipoEscolaDireita)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.LogotipoEscolaDireita, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property LogotipoEscolaDireitaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.LogotipoEscolaDireita) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rules as Fk_EscolaHasValue: False clears to NULL, and True fills a NULL
				' with False but keeps an existing True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.LogotipoEscolaDireita)
				If Not value Then
					SetColumnValue(Columns.LogotipoEscolaDireita, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LogotipoEscolaDireita, False)
				End If
			End Set
		End Property

		<XmlAttribute("LogotipoMinisterio")> _
		Public Property LogotipoMinisterio() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.LogotipoMinisterio)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.LogotipoMinisterio, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes follow the Add order in GetTableSchema: 0 is the key, 1 is FK_Escola, 2 is
		''' LogotipoEscola, 3 is LogotipoEscolaDireita and 4 is LogotipoMinisterio.
		''' </summary>
		Public Shared ReadOnly Property Pk_LogotiposRelatoriosPessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property LogotipoEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property LogotipoEscolaDireitaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property LogotipoMinisterioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names passed to GetColumnValue and SetColumnValue. Each string must equal the
		''' ColumnName given in GetTableSchema, including its casing, for example PK_ and FK_.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member, which is the
			''' only role of this field.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_LogotiposRelatoriosPessoal As String = "PK_LogotiposRelatoriosPessoal"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared LogotipoEscola As String = "LogotipoEscola"
			Public Shared LogotipoEscolaDireita As String = "LogotipoEscolaDireita"
			Public Shared LogotipoMinisterio As String = "LogotipoMinisterio"
		End Structure
#End Region
	End Class
End Namespace
