Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_Disciplina table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Disciplina
		Inherits ActiveRecord(Of Disciplina)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a record for a new C_Disciplina row: the schema is built if needed, schema
		''' defaults are applied, and MarkNew makes a later save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, neither SetDefaults nor ForceDefaults runs, so
		''' columns start without defaults; when True, ForceDefaults runs before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Used by the parameterless and both loading constructors; the Boolean constructor
		''' bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_Disciplina equals keyID; defaults are applied before the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column and value, for example (Columns.Fk_Escola, 3); columnName must be a
		''' database column name like those in Columns.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Runs at the start of every constructor and from Schema, so GetTableSchema always runs
		''' before any column access.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lets CreateQuery and the typed-column accessors work before any Disciplina has been
		''' constructed.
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
			' Builds the column list once; later calls find the schema initialized and do nothing.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("C_Disciplina", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Disciplina As New TableSchema.TableColumn(schema)
				colvarPk_Disciplina.ColumnName = "PK_Disciplina"
				colvarPk_Disciplina.DataType = DbType.Int32
				colvarPk_Disciplina.MaxLength = 0
				colvarPk_Disciplina.AutoIncrement = True
				colvarPk_Disciplina.IsNullable = False
				colvarPk_Disciplina.IsPrimaryKey = True
				colvarPk_Disciplina.IsForeignKey = False
				colvarPk_Disciplina.IsReadOnly = False
				schema.Columns.Add(colvarPk_Disciplina)

				' Cod_MISI is nullable, which is why its property has a HasValue companion.
				Dim colvarCod_Misi As New TableSchema.TableColumn(schema)
				colvarCod_Misi.ColumnName = "Cod_MISI"
				colvarCod_Misi.DataType = DbType.Int32
				colvarCod_Misi.MaxLength = 0
				colvarCod_Misi.AutoIncrement = False
				colvarCod_Misi.IsNullable = True
				colvarCod_Misi.IsPrimaryKey = False
				colvarCod_Misi.IsForeignKey = False
				colvarCod_Misi.IsReadOnly = False
				schema.Columns.Add(colvarCod_Misi)

				Dim colvarNomeExtenso As New TableSchema.TableColumn(schema)
				colvarNomeExtenso.ColumnName = "NomeExtenso"
				colvarNomeExtenso.DataType = DbType.String
				colvarNomeExtenso.MaxLength = 0
				colvarNomeExtenso.AutoIncrement = False
				colvarNomeExtenso.IsNullable = True
				colvarNomeExtenso.IsPrimaryKey = False
				colvarNomeExtenso.IsForeignKey = False
				colvarNomeExtenso.IsReadOnly = False
				schema.Columns.Add(colvarNomeExtenso)

				Dim colvarNomeReduzido As New TableSchema.TableColumn(schema)
				colvarNomeReduzido.ColumnName = "NomeReduzido"
				colvarNomeReduzido.DataType = DbType.String
				colvarNomeReduzido.MaxLength = 0
				colvarNomeReduzido.AutoIncrement = False
				colvarNomeReduzido.IsNullable = True
				colvarNomeReduzido.IsPrimaryKey = False
				colvarNomeReduzido.IsForeignKey = False
				colvarNomeReduzido.IsReadOnly = False
				schema.Columns.Add(colvarNomeReduzido)

				Dim colvarParametroDisciplinaMISI As New TableSchema.TableColumn(schema)
				colvarParametroDisciplinaMISI.ColumnName = "ParametroDisciplinaMISI"
				colvarParametroDisciplinaMISI.DataType = DbType.String
				colvarParametroDisciplinaMISI.MaxLength = 255
				colvarParametroDisciplinaMISI.AutoIncrement = False
				colvarParametroDisciplinaMISI.IsNullable = True
				colvarParametroDisciplinaMISI.IsPrimaryKey = False
				colvarParametroDisciplinaMISI.IsForeignKey = False
				colvarParametroDisciplinaMISI.IsReadOnly = False
				schema.Columns.Add(colvarParametroDisciplinaMISI)

				Dim colvarSigla As New TableSchema.TableColumn(schema)
				colvarSigla.ColumnName = "Sigla"
				colvarSigla.DataType = DbType.String
				colvarSigla.MaxLength = 0
				colvarSigla.AutoIncrement = False
				colvarSigla.IsNullable = True
				colvarSigla.IsPrimaryKey = False
				colvarSigla.IsForeignKey = False
				colvarSigla.IsReadOnly = False
				schema.Columns.Add(colvarSigla)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				' FK_Escola references D_Escola and is nullable, so a subject can exist without a
				' school.
				colvarFk_Escola.ForeignKeyTableName = "D_Escola"
				schema.Columns.Add(colvarFk_Escola)

				' A nullable Boolean, so it has three states: NULL, False and True. The property
				' flattens NULL to False.
				Dim colvarPodeMexerCodMISI As New TableSchema.TableColumn(schema)
				colvarPodeMexerCodMISI.ColumnName = "PodeMexerCodMISI"
				colvarPodeMexerCodMISI.DataType = DbType.Boolean
				colvarPodeMexerCodMISI.MaxLength = 0
				colvarPodeMexerCodMISI.AutoIncrement = False
				colvarPodeMexerCodMISI.IsNullable = True
				colvarPodeMexerCodMISI.IsPrimaryKey = False
				colvarPodeMexerCodMISI.IsForeignKey = False
				colvarPodeMexerCodMISI.IsReadOnly = False
				schema.Columns.Add(colvarPodeMexerCodMISI)

				' Stored as the shared base schema and registered with the provider under
				' "C_Disciplina", so both routes see the same eight columns.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("C_Disciplina", schema)
			End If
		End Sub

		''' <summary>
		''' Built over the lazily created schema, so it works without an instance.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Disciplina")> _
		Public Property Pk_Disciplina() As Integer
			Get
				' This is the auto-increment primary key that LoadByKey and the keyID constructor
				' match against.
				Return GetColumnValue(Of Integer)(Columns.Pk_Disciplina)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Disciplina, value)
			End Set
		End Property

		<XmlAttribute("Cod_Misi")> _
		Public Property Cod_Misi() As Integer
			Get
				' NULL reads as 0. A NULL column gives Cod_Misi 0 with Cod_MisiHasValue False; a
				' stored 0 gives 0 with True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Misi)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Cod_Misi, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Cod_MisiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Misi) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores NULL. Setting True stores 0 only when the column is NULL,
				' so an existing 15 stays 15.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Misi)
				If Not value Then
					SetColumnValue(Columns.Cod_Misi, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Cod_Misi, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeExtenso")> _
		Public Property NomeExtenso() As String
			Get
				' Unlike the Integer and Boolean properties, the string properties make no
				' substitution for NULL.
				Return GetColumnValue(Of String)(Columns.NomeExtenso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeExtenso, value)
			End Set
		End Property

		<XmlAttribute("NomeReduzido")> _
		Public Property NomeReduzido() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeReduzido)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeReduzido, value)
			End Set
		End Property

		<XmlAttribute("ParametroDisciplinaMISI")> _
		Public Property ParametroDisciplinaMISI() As String
			Get
				Return GetColumnValue(Of String)(Columns.ParametroDisciplinaMISI)
			End Get
			Set(ByVal value As String)
				' The schema declares a 255-character limit for this column; the setter does no
				' length check of its own.
				SetColumnValue(Columns.ParametroDisciplinaMISI, value)
			End Set
		End Property

		<XmlAttribute("Sigla")> _
		Public Property Sigla() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sigla)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sigla, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A missing school reads as 0; check Fk_EscolaHasValue before treating 0 as a key.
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
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Turning the flag on for a NULL school stores 0, which then reads as a school key
				' of 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("PodeMexerCodMISI")> _
		Public Property PodeMexerCodMISI() As Boolean
			Get
				' NULL reads as False, so a stored False and a missing value look the same here.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeMexerCodMISI)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PodeMexerCodMISI, value)
			End Set
		End Property

		''' <summary>
		''' The HasValue flags are excluded from XML, so a serialized record carries only the
		''' flattened values; a NULL is written as 0 or False.
		''' </summary>
		<XmlIgnore()> _
		Public Property PodeMexerCodMISIHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeMexerCodMISI) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a NULL column stores False, not True; an existing True or False
				' is left as it is.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeMexerCodMISI)
				If Not value Then
					SetColumnValue(Columns.PodeMexerCodMISI, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PodeMexerCodMISI, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each index follows the Add order in GetTableSchema, from 0 for PK_Disciplina to 7 for
		''' PodeMexerCodMISI.
		''' </summary>
		Public Shared ReadOnly Property Pk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Cod_MisiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NomeExtensoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NomeReduzidoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ParametroDisciplinaMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property SiglaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 is the last of the eight columns; a column added at the end of GetTableSchema
		''' would take index 8.
		''' </summary>
		Public Shared ReadOnly Property PodeMexerCodMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Satisfies the Visual Basic rule that a structure needs at least one instance member.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Each string must match a ColumnName in GetTableSchema exactly; for example, the
			''' property Cod_Misi reads and writes the column "Cod_MISI".
			''' </summary>
			Public Shared Pk_Disciplina As String = "PK_Disciplina"
			Public Shared Cod_Misi As String = "Cod_MISI"
			Public Shared NomeExtenso As String = "NomeExtenso"
			Public Shared NomeReduzido As String = "NomeReduzido"
			Public Shared ParametroDisciplinaMISI As String = "ParametroDisciplinaMISI"
			Public Shared Sigla As String = "Sigla"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared PodeMexerCodMISI As String = "PodeMexerCodMISI"
		End Structure
#End Region
	End Class
End Namespace
