Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaDecLei357Disciplina table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaDecLei357Disciplina
		Inherits ActiveRecord(Of MatriculaDecLei357Disciplina)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema is built first because SetDefaults and the column lookups need it; MarkNew
		''' then makes the record behave as a new, unsaved row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This skips SetDefaults entirely. Defaults are applied only through ForceDefaults when
		''' useDatabaseDefaults is True; otherwise the columns stay unset, and the Integer
		''' properties read 0.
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
		''' Loads by primary key without MarkNew, so the record does not take the new-record path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must be a database column name from the Columns structure. For example,
		''' Columns.Fk_MatriculaDecLei357 gives "FK_MatriculaDecLei357", whose casing differs from
		''' the property name.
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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Lazy initialization lets the shared accessors work before any instance exists.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' This guard builds and registers the definition once per class; repeated constructor
			' calls skip the whole block.
			If Not IsSchemaInitialized Then
				' The provider name here must match the one used in the AddSchema call at the end
				' of this method.
				Dim schema As New TableSchema.Table("M_MatriculaDecLei357Disciplina", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_MatriculaDecLei357Disciplina As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaDecLei357Disciplina.ColumnName = "PK_MatriculaDecLei357Disciplina"
				colvarPk_MatriculaDecLei357Disciplina.DataType = DbType.Int32
				colvarPk_MatriculaDecLei357Disciplina.MaxLength = 0
				colvarPk_MatriculaDecLei357Disciplina.AutoIncrement = True
				colvarPk_MatriculaDecLei357Disciplina.IsNullable = False
				colvarPk_MatriculaDecLei357Disciplina.IsPrimaryKey = True
				colvarPk_MatriculaDecLei357Disciplina.IsForeignKey = False
				colvarPk_MatriculaDecLei357Disciplina.IsReadOnly = False
				' The add order fixes the typed column indices: the key is 0 and Parametro is 5.
				' Reordering these blocks would make the typed accessors return the wrong columns.
				schema.Columns.Add(colvarPk_MatriculaDecLei357Disciplina)

				Dim colvarAvaliacao As New TableSchema.TableColumn(schema)
				colvarAvaliacao.ColumnName = "Avaliacao"
				colvarAvaliacao.DataType = DbType.String
				' MaxLength is 0 for this string column, as for every column in this table.
				colvarAvaliacao.MaxLength = 0
				colvarAvaliacao.AutoIncrement = False
				colvarAvaliacao.IsNullable = True
				colvarAvaliacao.IsPrimaryKey = False
				colvarAvaliacao.IsForeignKey = False
				colvarAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarAvaliacao)

				Dim colvarCodigoMISI As New TableSchema.TableColumn(schema)
				colvarCodigoMISI.ColumnName = "CodigoMISI"
				colvarCodigoMISI.DataType = DbType.Int32
				colvarCodigoMISI.MaxLength = 0
				colvarCodigoMISI.AutoIncrement = False
				colvarCodigoMISI.IsNullable = True
				colvarCodigoMISI.IsPrimaryKey = False
				colvarCodigoMISI.IsForeignKey = False
				colvarCodigoMISI.IsReadOnly = False
				schema.Columns.Add(colvarCodigoMISI)

				Dim colvarFk_DisciplinaMISI As New TableSchema.TableColumn(schema)
				colvarFk_DisciplinaMISI.ColumnName = "FK_DisciplinaMISI"
				colvarFk_DisciplinaMISI.DataType = DbType.Int32
				colvarFk_DisciplinaMISI.MaxLength = 0
				colvarFk_DisciplinaMISI.AutoIncrement = False
				colvarFk_DisciplinaMISI.IsNullable = True
				colvarFk_DisciplinaMISI.IsPrimaryKey = False
				colvarFk_DisciplinaMISI.IsForeignKey = False
				colvarFk_DisciplinaMISI.IsReadOnly = False
				schema.Columns.Add(colvarFk_DisciplinaMISI)

				Dim colvarFk_MatriculaDecLei357 As New TableSchema.TableColumn(schema)
				colvarFk_MatriculaDecLei357.ColumnName = "FK_MatriculaDecLei357"
				colvarFk_MatriculaDecLei357.DataType = DbType.Int32
				colvarFk_MatriculaDecLei357.MaxLength = 0
				colvarFk_MatriculaDecLei357.AutoIncrement = False
				colvarFk_MatriculaDecLei357.IsNullable = True
				colvarFk_MatriculaDecLei357.IsPrimaryKey = False
				colvarFk_MatriculaDecLei357.IsForeignKey = False
				colvarFk_MatriculaDecLei357.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatriculaDecLei357)

				Dim colvarParametro As New TableSchema.TableColumn(schema)
				colvarParametro.ColumnName = "Parametro"
				colvarParametro.DataType = DbType.String
				colvarParametro.MaxLength = 0
				colvarParametro.AutoIncrement = False
				colvarParametro.IsNullable = True
				colvarParametro.IsPrimaryKey = False
				colvarParametro.IsForeignKey = False
				colvarParametro.IsReadOnly = False
				schema.Columns.Add(colvarParametro)

				' BaseSchema is assigned only once the six columns are in place, and the same
				' object is then registered with the provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_MatriculaDecLei357Disciplina", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' This uses the Schema property so the query can be built even before any record has
			' been created.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatriculaDecLei357Disciplina")> _
		Public Property Pk_MatriculaDecLei357Disciplina() As Integer
			Get
				' The identity key is read as a plain Integer with no null handling; the database
				' supplies its value on insert.
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaDecLei357Disciplina)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaDecLei357Disciplina, value)
			End Set
		End Property

		<XmlAttribute("Avaliacao")> _
		Public Property Avaliacao() As String
			Get
				' Avaliacao is stored as a string and returned as is; a null column comes back as
				' Nothing.
				Return GetColumnValue(Of String)(Columns.Avaliacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Avaliacao, value)
			End Set
		End Property

		<XmlAttribute("CodigoMISI")> _
		Public Property CodigoMISI() As Integer
			Get
				' A null CodigoMISI reads as 0, so 0 cannot be told apart from missing without
				' CodigoMISIHasValue. XML serialization uses this getter and ignores the flag, so
				' a null is written as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoMISI)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CodigoMISI, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CodigoMISIHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoMISI) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting the flag False nulls the column. Setting it True writes 0 only when the
				' column is null: a stored 12 is left as 12.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoMISI)
				If Not value Then
					SetColumnValue(Columns.CodigoMISI, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CodigoMISI, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_DisciplinaMISI")> _
		Public Property Fk_DisciplinaMISI() As Integer
			Get
				' A null FK_DisciplinaMISI reads as 0; Fk_DisciplinaMISIHasValue tells whether a
				' value is really stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaMISI)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DisciplinaMISI, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DisciplinaMISIHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaMISI) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaMISI)
				If Not value Then
					' Only the False branch can erase a stored value; switching on never
					' overwrites one.
					SetColumnValue(Columns.Fk_DisciplinaMISI, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DisciplinaMISI, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_MatriculaDecLei357")> _
		Public Property Fk_MatriculaDecLei357() As Integer
			Get
				' A null FK_MatriculaDecLei357 reads as 0, with the same placeholder behaviour as
				' the other integer columns.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaDecLei357)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatriculaDecLei357, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatriculaDecLei357HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaDecLei357) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read before branching so that switching on keeps an
				' existing key and writes 0 only when it was null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaDecLei357)
				If Not value Then
					SetColumnValue(Columns.Fk_MatriculaDecLei357, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatriculaDecLei357, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Parametro")> _
		Public Property Parametro() As String
			Get
				' Parametro is a plain string column with no placeholder and no HasValue
				' companion.
				Return GetColumnValue(Of String)(Columns.Parametro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Parametro, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_MatriculaDecLei357DisciplinaColumn() As TableSchema.TableColumn
			Get
				' Schema.Columns is indexed by position, so this depends on the key being the
				' first column added in GetTableSchema; reading Schema also triggers the lazy
				' build.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaDecLei357Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ParametroColumn() As TableSchema.TableColumn
			Get
				' Index 5 is the last of the six columns added, so it assumes the column count and
				' order in GetTableSchema are unchanged.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings are the lookup keys used by every property. A Visual Basic structure needs
		''' one instance member, which is why the otherwise unused field x is declared.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_MatriculaDecLei357Disciplina As String = "PK_MatriculaDecLei357Disciplina"
			Public Shared Avaliacao As String = "Avaliacao"
			Public Shared CodigoMISI As String = "CodigoMISI"
			Public Shared Fk_DisciplinaMISI As String = "FK_DisciplinaMISI"
			Public Shared Fk_MatriculaDecLei357 As String = "FK_MatriculaDecLei357"
			Public Shared Parametro As String = "Parametro"
		End Structure
#End Region
	End Class
End Namespace
