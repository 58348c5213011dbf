Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_SumariosSalaDeEstudos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SumariosSalaDeEstudo
		Inherits ActiveRecord(Of SumariosSalaDeEstudo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new unsaved record. The schema is ensured first, SetDefaults then fills the
		''' starting values, and MarkNew flags the record so that saving it inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' useDatabaseDefaults True applies ForceDefaults. False applies no defaults, so every
		''' column is unset until assigned. MarkNew is called in both cases.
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
		''' Fetches the row whose PK_SumariosSalaDeEstudo equals keyID, after defaults have been
		''' applied.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fetches by a single column test. Pass one of the Columns strings as columnName so that
		''' it names a column in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared and called by every constructor, so the first instance of the type builds the
		''' schema for all later ones.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily while BaseSchema is still Nothing, so the typed column
		''' properties and CreateQuery work before any instance exists.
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
		''' Runs its body only once per type, guarded by IsSchemaInitialized. The ten columns are
		''' added in a fixed order that the index-based typed column properties rely on: the key,
		''' three foreign keys, HoraFim, HoraInicio, Texto, the two dates, then Observacoes.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("P_SumariosSalaDeEstudos", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is auto-incrementing and non-nullable. Every other column in this table
				' is nullable.
				Dim colvarPk_SumariosSalaDeEstudo As New TableSchema.TableColumn(schema)
				colvarPk_SumariosSalaDeEstudo.ColumnName = "PK_SumariosSalaDeEstudo"
				colvarPk_SumariosSalaDeEstudo.DataType = DbType.Int32
				colvarPk_SumariosSalaDeEstudo.MaxLength = 0
				colvarPk_SumariosSalaDeEstudo.AutoIncrement = True
				colvarPk_SumariosSalaDeEstudo.IsNullable = False
				colvarPk_SumariosSalaDeEstudo.IsPrimaryKey = True
				colvarPk_SumariosSalaDeEstudo.IsForeignKey = False
				colvarPk_SumariosSalaDeEstudo.IsReadOnly = False
				schema.Columns.Add(colvarPk_SumariosSalaDeEstudo)

				' Each of the three FK_ columns is a nullable Int32, read back through an Integer
				' property paired with a HasValue flag.
				Dim colvarFk_DisciplinaSalaDeEstudo As New TableSchema.TableColumn(schema)
				colvarFk_DisciplinaSalaDeEstudo.ColumnName = "FK_DisciplinaSalaDeEstudo"
				colvarFk_DisciplinaSalaDeEstudo.DataType = DbType.Int32
				colvarFk_DisciplinaSalaDeEstudo.MaxLength = 0
				colvarFk_DisciplinaSalaDeEstudo.AutoIncrement = False
				colvarFk_DisciplinaSalaDeEstudo.IsNullable = True
				colvarFk_DisciplinaSalaDeEstudo.IsPrimaryKey = False
				colvarFk_DisciplinaSalaDeEstudo.IsForeignKey = False
				colvarFk_DisciplinaSalaDeEstudo.IsReadOnly = False
				schema.Columns.Add(colvarFk_DisciplinaSalaDeEstudo)

				Dim colvarFk_ProfessorDisciplinasSalaDeEstudo As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorDisciplinasSalaDeEstudo.ColumnName = "FK_ProfessorDisciplinasSalaDeEstudo"
				colvarFk_ProfessorDisciplinasSalaDeEstudo.DataType = DbType.Int32
				colvarFk_ProfessorDisciplinasSalaDeEstudo.MaxLength = 0
				colvarFk_ProfessorDisciplinasSalaDeEstudo.AutoIncrement = False
				colvarFk_ProfessorDisciplinasSalaDeEstudo.IsNullable = True
				colvarFk_ProfessorDisciplinasSalaDeEstudo.IsPrimaryKey = False
				colvarFk_ProfessorDisciplinasSalaDeEstudo.IsForeignKey = False
				colvarFk_ProfessorDisciplinasSalaDeEstudo.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorDisciplinasSalaDeEstudo)

				Dim colvarFk_SalaDeEstudo As New TableSchema.TableColumn(schema)
				colvarFk_SalaDeEstudo.ColumnName = "FK_SalaDeEstudo"
				colvarFk_SalaDeEstudo.DataType = DbType.Int32
				colvarFk_SalaDeEstudo.MaxLength = 0
				colvarFk_SalaDeEstudo.AutoIncrement = False
				colvarFk_SalaDeEstudo.IsNullable = True
				colvarFk_SalaDeEstudo.IsPrimaryKey = False
				colvarFk_SalaDeEstudo.IsForeignKey = False
				colvarFk_SalaDeEstudo.IsReadOnly = False
				schema.Columns.Add(colvarFk_SalaDeEstudo)

				' HoraFim and HoraInicio are typed DbType.String, so times travel as text and are
				' neither parsed nor compared at this layer.
				Dim colvarHoraFim As New TableSchema.TableColumn(schema)
				colvarHoraFim.ColumnName = "HoraFim"
				colvarHoraFim.DataType = DbType.String
				colvarHoraFim.MaxLength = 0
				colvarHoraFim.AutoIncrement = False
				colvarHoraFim.IsNullable = True
				colvarHoraFim.IsPrimaryKey = False
				colvarHoraFim.IsForeignKey = False
				colvarHoraFim.IsReadOnly = False
				schema.Columns.Add(colvarHoraFim)

				Dim colvarHoraInicio As New TableSchema.TableColumn(schema)
				colvarHoraInicio.ColumnName = "HoraInicio"
				colvarHoraInicio.DataType = DbType.String
				colvarHoraInicio.MaxLength = 0
				colvarHoraInicio.AutoIncrement = False
				colvarHoraInicio.IsNullable = True
				colvarHoraInicio.IsPrimaryKey = False
				colvarHoraInicio.IsForeignKey = False
				colvarHoraInicio.IsReadOnly = False
				schema.Columns.Add(colvarHoraInicio)

				' Texto and Observacoes are also String columns. Like the hour columns, they have
				' no HasValue companion.
				Dim colvarTexto As New TableSchema.TableColumn(schema)
				colvarTexto.ColumnName = "Texto"
				colvarTexto.DataType = DbType.String
				colvarTexto.MaxLength = 0
				colvarTexto.AutoIncrement = False
				colvarTexto.IsNullable = True
				colvarTexto.IsPrimaryKey = False
				colvarTexto.IsForeignKey = False
				colvarTexto.IsReadOnly = False
				schema.Columns.Add(colvarTexto)

				' DataSumario and DataGravacao are nullable DateTime columns. Their properties
				' report NULL as 1 January 1900.
				Dim colvarDataSumario As New TableSchema.TableColumn(schema)
				colvarDataSumario.ColumnName = "DataSumario"
				colvarDataSumario.DataType = DbType.DateTime
				colvarDataSumario.MaxLength = 0
				colvarDataSumario.AutoIncrement = False
				colvarDataSumario.IsNullable = True
				colvarDataSumario.IsPrimaryKey = False
				colvarDataSumario.IsForeignKey = False
				colvarDataSumario.IsReadOnly = False
				schema.Columns.Add(colvarDataSumario)

				Dim colvarDataGravacao As New TableSchema.TableColumn(schema)
				colvarDataGravacao.ColumnName = "DataGravacao"
				colvarDataGravacao.DataType = DbType.DateTime
				colvarDataGravacao.MaxLength = 0
				colvarDataGravacao.AutoIncrement = False
				colvarDataGravacao.IsNullable = True
				colvarDataGravacao.IsPrimaryKey = False
				colvarDataGravacao.IsForeignKey = False
				colvarDataGravacao.IsReadOnly = False
				schema.Columns.Add(colvarDataGravacao)

				Dim colvarObservacoes As New TableSchema.TableColumn(schema)
				colvarObservacoes.ColumnName = "Observacoes"
				colvarObservacoes.DataType = DbType.String
				colvarObservacoes.MaxLength = 0
				colvarObservacoes.AutoIncrement = False
				colvarObservacoes.IsNullable = True
				colvarObservacoes.IsPrimaryKey = False
				colvarObservacoes.IsForeignKey = False
				colvarObservacoes.IsReadOnly = False
				schema.Columns.Add(colvarObservacoes)

				' Storing the schema in BaseSchema ends the lazy build. Registering it under
				' P_SumariosSalaDeEstudos lets queries against that provider find the description.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_SumariosSalaDeEstudos", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a query over this table. Using Schema makes sure the description exists first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_SumariosSalaDeEstudo")> _
		Public Property Pk_SumariosSalaDeEstudo() As Integer
			Get
				' The key column is non-nullable, so it is read directly as an Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_SumariosSalaDeEstudo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SumariosSalaDeEstudo, value)
			End Set
		End Property

		<XmlAttribute("Fk_DisciplinaSalaDeEstudo")> _
		Public Property Fk_DisciplinaSalaDeEstudo() As Integer
			Get
				' NULL maps to 0. Check Fk_DisciplinaSalaDeEstudoHasValue whenever 0 could also be
				' a stored value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaSalaDeEstudo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DisciplinaSalaDeEstudo, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. False stores NULL. True turns a NULL into 0 but keeps an existing
		''' value, so 7 stays 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DisciplinaSalaDeEstudoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaSalaDeEstudo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaSalaDeEstudo)
				If Not value Then
					SetColumnValue(Columns.Fk_DisciplinaSalaDeEstudo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DisciplinaSalaDeEstudo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorDisciplinasSalaDeEstudo")> _
		Public Property Fk_ProfessorDisciplinasSalaDeEstudo() As Integer
			Get
				' Reads NULL as 0, like the other foreign keys.
				' Fk_ProfessorDisciplinasSalaDeEstudoHasValue separates NULL from 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDisciplinasSalaDeEstudo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorDisciplinasSalaDeEstudo, value)
			End Set
		End Property

		''' <summary>
		''' Setting True only fills a NULL with 0, so it never overwrites a stored key. Setting
		''' False clears the column to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorDisciplinasSalaDeEstudoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDisciplinasSalaDeEstudo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDisciplinasSalaDeEstudo)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorDisciplinasSalaDeEstudo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorDisciplinasSalaDeEstudo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_SalaDeEstudo")> _
		Public Property Fk_SalaDeEstudo() As Integer
			Get
				' Returns 0 when the column is NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SalaDeEstudo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_SalaDeEstudo, value)
			End Set
		End Property

		''' <summary>
		''' Pairs with Fk_SalaDeEstudo. Read it to learn whether a 0 is real, or write False to
		''' store NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SalaDeEstudoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SalaDeEstudo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SalaDeEstudo)
				If Not value Then
					SetColumnValue(Columns.Fk_SalaDeEstudo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_SalaDeEstudo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("HoraFim")> _
		Public Property HoraFim() As String
			Get
				' String columns pass through GetColumnValue and SetColumnValue unchanged. Unlike
				' the numeric and date properties, they get no default substituted for NULL.
				Return GetColumnValue(Of String)(Columns.HoraFim)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraFim, value)
			End Set
		End Property

		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraInicio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraInicio, value)
			End Set
		End Property

		<XmlAttribute("Texto")> _
		Public Property Texto() As String
			Get
				Return GetColumnValue(Of String)(Columns.Texto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Texto, value)
			End Set
		End Property

		<XmlAttribute("DataSumario")> _
		Public Property DataSumario() As DateTime
			Get
				' A NULL date returns 1900-01-01 instead of failing, which makes that date
				' ambiguous. DataSumarioHasValue reports whether the column really holds a value.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataSumario, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized. True on a NULL column writes 1900-01-01, the same value the getter
		''' already reports for NULL, so DataSumario reads the same before and after. A date that is
		''' already set is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If Not value Then
					SetColumnValue(Columns.DataSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSumario, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataGravacao")> _
		Public Property DataGravacao() As DateTime
			Get
				' NULL is reported as 1900-01-01, the same substitution DataSumario uses.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataGravacao, value)
			End Set
		End Property

		''' <summary>
		''' False stores NULL. True writes 1900-01-01 only when the column is NULL, so a recorded
		''' date stays in place.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataGravacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao)
				If Not value Then
					SetColumnValue(Columns.DataGravacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataGravacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				' Observacoes is the last column added and sits at index 9 for the typed column
				' properties.
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property returns the column at a fixed index, 0 through 9, in the
		''' order GetTableSchema adds them. Inserting or moving a column there shifts every index
		''' after it.
		''' </summary>
		Public Shared ReadOnly Property Pk_SumariosSalaDeEstudoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaSalaDeEstudoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorDisciplinasSalaDeEstudoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SalaDeEstudoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property HoraFimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property TextoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property DataSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property DataGravacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' x exists because a Visual Basic Structure needs at least one instance field. The
			''' shared strings are the exact ColumnName values passed to GetColumnValue and
			''' SetColumnValue.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_SumariosSalaDeEstudo As String = "PK_SumariosSalaDeEstudo"
			Public Shared Fk_DisciplinaSalaDeEstudo As String = "FK_DisciplinaSalaDeEstudo"
			Public Shared Fk_ProfessorDisciplinasSalaDeEstudo As String = "FK_ProfessorDisciplinasSalaDeEstudo"
			Public Shared Fk_SalaDeEstudo As String = "FK_SalaDeEstudo"
			Public Shared HoraFim As String = "HoraFim"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared Texto As String = "Texto"
			Public Shared DataSumario As String = "DataSumario"
			Public Shared DataGravacao As String = "DataGravacao"
			Public Shared Observacoes As String = "Observacoes"
		End Structure
#End Region
	End Class
End Namespace
