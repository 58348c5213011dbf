Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_ProfessorSintesesDominiosAvaliacaoModulos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorSintesesDominiosAvaliacaoModulo
		Inherits ActiveRecord(Of ProfessorSintesesDominiosAvaliacaoModulo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record for a new row. The schema is set up first, then column defaults,
		''' then MarkNew, so a save inserts instead of updating.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. Database defaults come in through ForceDefaults only when
		''' the flag is True; otherwise all seven columns start unset.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The single call site for SetDefaults, used by three of the four constructors. The
		''' Boolean constructor is the one that bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches one row by the value of PK_ProfessorSinteseDominioAvaliacaoModulos through the
		''' base LoadByKey, after the schema and defaults are in place.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fetches a row by any single column, for example Columns.Fk_LinhaMatriculaNotaModulo with
		''' a numeric id. The name must be one of the seven columns registered below.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared so that the Schema getter can reach it. Every constructor calls it before
		''' touching any column.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor. The first read while BaseSchema is Nothing builds and stores the schema;
		''' later reads return the stored object.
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
		''' Registers P_ProfessorSintesesDominiosAvaliacaoModulos with seven columns, indexed 0 to 6
		''' in the order they are added. Unlike the intercalar table, it has no AppItem or Sintese
		''' column. The IsSchemaInitialized check keeps the build from repeating once the base holds
		''' a schema.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("P_ProfessorSintesesDominiosAvaliacaoModulos", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity key at index 0, not nullable. It is the only column here whose property
				' is read without a Nullable wrapper.
				Dim colvarPk_ProfessorSinteseDominioAvaliacaoModulos As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorSinteseDominioAvaliacaoModulos.ColumnName = "PK_ProfessorSinteseDominioAvaliacaoModulos"
				colvarPk_ProfessorSinteseDominioAvaliacaoModulos.DataType = DbType.Int32
				colvarPk_ProfessorSinteseDominioAvaliacaoModulos.MaxLength = 0
				colvarPk_ProfessorSinteseDominioAvaliacaoModulos.AutoIncrement = True
				colvarPk_ProfessorSinteseDominioAvaliacaoModulos.IsNullable = False
				colvarPk_ProfessorSinteseDominioAvaliacaoModulos.IsPrimaryKey = True
				colvarPk_ProfessorSinteseDominioAvaliacaoModulos.IsForeignKey = False
				colvarPk_ProfessorSinteseDominioAvaliacaoModulos.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorSinteseDominioAvaliacaoModulos)

				' This column and the FK_LinhaMatriculaNotaModulo column after it are both
				' nullable Int32. Each maps to an Integer property with a HasValue flag.
				Dim colvarFk_AreaParametroCurriculoModulo As New TableSchema.TableColumn(schema)
				colvarFk_AreaParametroCurriculoModulo.ColumnName = "FK_AreaParametroCurriculoModulo"
				colvarFk_AreaParametroCurriculoModulo.DataType = DbType.Int32
				colvarFk_AreaParametroCurriculoModulo.MaxLength = 0
				colvarFk_AreaParametroCurriculoModulo.AutoIncrement = False
				colvarFk_AreaParametroCurriculoModulo.IsNullable = True
				colvarFk_AreaParametroCurriculoModulo.IsPrimaryKey = False
				colvarFk_AreaParametroCurriculoModulo.IsForeignKey = False
				colvarFk_AreaParametroCurriculoModulo.IsReadOnly = False
				schema.Columns.Add(colvarFk_AreaParametroCurriculoModulo)

				Dim colvarFk_LinhaMatriculaNotaModulo As New TableSchema.TableColumn(schema)
				colvarFk_LinhaMatriculaNotaModulo.ColumnName = "FK_LinhaMatriculaNotaModulo"
				colvarFk_LinhaMatriculaNotaModulo.DataType = DbType.Int32
				colvarFk_LinhaMatriculaNotaModulo.MaxLength = 0
				colvarFk_LinhaMatriculaNotaModulo.AutoIncrement = False
				colvarFk_LinhaMatriculaNotaModulo.IsNullable = True
				colvarFk_LinhaMatriculaNotaModulo.IsPrimaryKey = False
				colvarFk_LinhaMatriculaNotaModulo.IsForeignKey = False
				colvarFk_LinhaMatriculaNotaModulo.IsReadOnly = False
				schema.Columns.Add(colvarFk_LinhaMatriculaNotaModulo)

				Dim colvarNota As New TableSchema.TableColumn(schema)
				colvarNota.ColumnName = "Nota"
				colvarNota.DataType = DbType.String
				colvarNota.MaxLength = 0
				colvarNota.AutoIncrement = False
				colvarNota.IsNullable = True
				colvarNota.IsPrimaryKey = False
				colvarNota.IsForeignKey = False
				colvarNota.IsReadOnly = False
				schema.Columns.Add(colvarNota)

				Dim colvarNotaDescricao As New TableSchema.TableColumn(schema)
				colvarNotaDescricao.ColumnName = "NotaDescricao"
				colvarNotaDescricao.DataType = DbType.String
				colvarNotaDescricao.MaxLength = 0
				colvarNotaDescricao.AutoIncrement = False
				colvarNotaDescricao.IsNullable = True
				colvarNotaDescricao.IsPrimaryKey = False
				colvarNotaDescricao.IsForeignKey = False
				colvarNotaDescricao.IsReadOnly = False
				schema.Columns.Add(colvarNotaDescricao)

				' Index 5. It is exposed as a Boolean that reads null as False.
				Dim colvarNotaPositiva As New TableSchema.TableColumn(schema)
				colvarNotaPositiva.ColumnName = "NotaPositiva"
				colvarNotaPositiva.DataType = DbType.Boolean
				colvarNotaPositiva.MaxLength = 0
				colvarNotaPositiva.AutoIncrement = False
				colvarNotaPositiva.IsNullable = True
				colvarNotaPositiva.IsPrimaryKey = False
				colvarNotaPositiva.IsForeignKey = False
				colvarNotaPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNotaPositiva)

				Dim colvarPeriodo As New TableSchema.TableColumn(schema)
				colvarPeriodo.ColumnName = "Periodo"
				colvarPeriodo.DataType = DbType.Int32
				colvarPeriodo.MaxLength = 0
				colvarPeriodo.AutoIncrement = False
				colvarPeriodo.IsNullable = True
				colvarPeriodo.IsPrimaryKey = False
				colvarPeriodo.IsForeignKey = False
				colvarPeriodo.IsReadOnly = False
				schema.Columns.Add(colvarPeriodo)

				' Stores the schema where Schema looks for it and hands it to the provider under
				' the table name, which completes the one-time build.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_ProfessorSintesesDominiosAvaliacaoModulos", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a Query over this table from Schema, so calling it before any record exists still
		''' builds the column list.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Plain Integer key. Nothing maps a null here because the column is not nullable.
		''' </summary>
		<XmlAttribute("Pk_ProfessorSinteseDominioAvaliacaoModulos")> _
		Public Property Pk_ProfessorSinteseDominioAvaliacaoModulos() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorSinteseDominioAvaliacaoModulos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorSinteseDominioAvaliacaoModulos, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, so an unset link and a link stored as 0 look the same here. Check
		''' Fk_AreaParametroCurriculoModuloHasValue to tell them apart.
		''' </summary>
		<XmlAttribute("Fk_AreaParametroCurriculoModulo")> _
		Public Property Fk_AreaParametroCurriculoModulo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AreaParametroCurriculoModulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AreaParametroCurriculoModulo, value)
			End Set
		End Property

		''' <summary>
		''' False writes null. True writes 0 only if the column was null, and otherwise leaves the
		''' current number alone.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AreaParametroCurriculoModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AreaParametroCurriculoModulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AreaParametroCurriculoModulo)
				If Not value Then
					SetColumnValue(Columns.Fk_AreaParametroCurriculoModulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AreaParametroCurriculoModulo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Follows the same rule: null reads as 0, and assigning a value always stores it as
		''' non-null.
		''' </summary>
		<XmlAttribute("Fk_LinhaMatriculaNotaModulo")> _
		Public Property Fk_LinhaMatriculaNotaModulo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaNotaModulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LinhaMatriculaNotaModulo, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML, so after an XML round trip a null link arrives as 0 through the
		''' value attribute.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaNotaModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaNotaModulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaNotaModulo)
				If Not value Then
					SetColumnValue(Columns.Fk_LinhaMatriculaNotaModulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LinhaMatriculaNotaModulo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Text passed through unchanged; no substitute is applied for null.
		''' </summary>
		<XmlAttribute("Nota")> _
		Public Property Nota() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota, value)
			End Set
		End Property

		<XmlAttribute("NotaDescricao")> _
		Public Property NotaDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NotaDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaDescricao, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as False, so a stored False and a missing value look alike here.
		''' </summary>
		<XmlAttribute("NotaPositiva")> _
		Public Property NotaPositiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NotaPositiva, value)
			End Set
		End Property

		''' <summary>
		''' Turning the flag on over a null column stores False. NotaPositiva keeps returning False,
		''' but the column is no longer null.
		''' </summary>
		<XmlIgnore()> _
		Public Property NotaPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPositiva)
				If Not value Then
					SetColumnValue(Columns.NotaPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NotaPositiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0: Periodo null and Periodo 0 both return 0.
		''' </summary>
		<XmlAttribute("Periodo")> _
		Public Property Periodo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Periodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Periodo, value)
			End Set
		End Property

		''' <summary>
		''' With Periodo stored as 2, setting this to False makes Periodo read 0 and leaves the
		''' column null. Setting it True again stores 0, not 2.
		''' </summary>
		<XmlIgnore()> _
		Public Property PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Periodo)
				If Not value Then
					SetColumnValue(Columns.Periodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Periodo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positions follow the Add order in GetTableSchema, 0 through 6, with Periodo last at 6.
		''' Changing that order means renumbering every accessor from the point of change onward.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorSinteseDominioAvaliacaoModulosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AreaParametroCurriculoModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaNotaModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NotaDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NotaPositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name constants read by every accessor. Only these string values reach the data
		''' layer; for example, Fk_AreaParametroCurriculoModulo holds
		''' "FK_AreaParametroCurriculoModulo".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Required instance field, because a VB Structure needs at least one non-Shared
			''' member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ProfessorSinteseDominioAvaliacaoModulos As String = "PK_ProfessorSinteseDominioAvaliacaoModulos"
			Public Shared Fk_AreaParametroCurriculoModulo As String = "FK_AreaParametroCurriculoModulo"
			Public Shared Fk_LinhaMatriculaNotaModulo As String = "FK_LinhaMatriculaNotaModulo"
			Public Shared Nota As String = "Nota"
			Public Shared NotaDescricao As String = "NotaDescricao"
			Public Shared NotaPositiva As String = "NotaPositiva"
			Public Shared Periodo As String = "Periodo"
		End Structure
#End Region
	End Class
End Namespace
