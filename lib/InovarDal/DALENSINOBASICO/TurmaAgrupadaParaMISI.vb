Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_TurmaAgrupadaParaMISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TurmaAgrupadaParaMISI
		Inherits ActiveRecord(Of TurmaAgrupadaParaMISI)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record meant for insertion. The shared schema is made ready first, then
		''' SetDefaults fills column defaults, and MarkNew flags the instance so that a later save
		''' inserts instead of updating.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. With True it
		''' calls ForceDefaults instead; with False no defaulting step runs at all. In both cases
		''' the record is still marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps the base SetDefaults so that the parameterless constructor and both loading
		''' constructors share the same defaulting step.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row whose primary key equals keyID. Defaults are applied before
		''' LoadByKey, so the values it loads are written over them.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by matching one column to a value. columnName should be one of the strings
		''' in Columns, such as Columns.Fk_Turma, because those are the names the schema registers.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the table schema exists before any column value
		''' is read, set or loaded.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor used by CreateQuery and the typed column properties. If BaseSchema has not
		''' been built yet, it builds it, so static callers do not need to construct an instance
		''' first.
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
		''' Builds the column metadata for M_TurmaAgrupadaParaMISI only while IsSchemaInitialized is
		''' false. It uses the dbo schema on the SubSonicProviderEnsinoBasico provider. The order of
		''' the Columns.Add calls fixes the positions that the typed column properties read by
		''' index, so adding or reordering a column here means changing those indexes too.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_TurmaAgrupadaParaMISI", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is the only auto-incremented, non-nullable column in this table.
				Dim colvarPk_TurmaAgrupadaParaMISI As New TableSchema.TableColumn(schema)
				colvarPk_TurmaAgrupadaParaMISI.ColumnName = "PK_TurmaAgrupadaParaMISI"
				colvarPk_TurmaAgrupadaParaMISI.DataType = DbType.Int32
				colvarPk_TurmaAgrupadaParaMISI.MaxLength = 0
				colvarPk_TurmaAgrupadaParaMISI.AutoIncrement = True
				colvarPk_TurmaAgrupadaParaMISI.IsNullable = False
				colvarPk_TurmaAgrupadaParaMISI.IsPrimaryKey = True
				colvarPk_TurmaAgrupadaParaMISI.IsForeignKey = False
				colvarPk_TurmaAgrupadaParaMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_TurmaAgrupadaParaMISI)

				' Despite the name, this column, FK_Turma and FK_TurmaEFA are declared with
				' IsForeignKey False and no ForeignKeyTableName. The schema therefore records no
				' related table for any of them.
				Dim colvarFk_TurmaAgrupada As New TableSchema.TableColumn(schema)
				colvarFk_TurmaAgrupada.ColumnName = "FK_TurmaAgrupada"
				colvarFk_TurmaAgrupada.DataType = DbType.Int32
				colvarFk_TurmaAgrupada.MaxLength = 0
				colvarFk_TurmaAgrupada.AutoIncrement = False
				colvarFk_TurmaAgrupada.IsNullable = True
				colvarFk_TurmaAgrupada.IsPrimaryKey = False
				colvarFk_TurmaAgrupada.IsForeignKey = False
				colvarFk_TurmaAgrupada.IsReadOnly = False
				schema.Columns.Add(colvarFk_TurmaAgrupada)

				Dim colvarProfissional As New TableSchema.TableColumn(schema)
				colvarProfissional.ColumnName = "Profissional"
				colvarProfissional.DataType = DbType.Boolean
				colvarProfissional.MaxLength = 0
				colvarProfissional.AutoIncrement = False
				colvarProfissional.IsNullable = True
				colvarProfissional.IsPrimaryKey = False
				colvarProfissional.IsForeignKey = False
				colvarProfissional.IsReadOnly = False
				schema.Columns.Add(colvarProfissional)

				' Recorrente is a nullable string, unlike the two Boolean columns beside it. Its
				' property has no HasValue companion and returns whatever is stored, Nothing
				' included.
				Dim colvarRecorrente As New TableSchema.TableColumn(schema)
				colvarRecorrente.ColumnName = "Recorrente"
				colvarRecorrente.DataType = DbType.String
				colvarRecorrente.MaxLength = 0
				colvarRecorrente.AutoIncrement = False
				colvarRecorrente.IsNullable = True
				colvarRecorrente.IsPrimaryKey = False
				colvarRecorrente.IsForeignKey = False
				colvarRecorrente.IsReadOnly = False
				schema.Columns.Add(colvarRecorrente)

				Dim colvarRegular As New TableSchema.TableColumn(schema)
				colvarRegular.ColumnName = "Regular"
				colvarRegular.DataType = DbType.Boolean
				colvarRegular.MaxLength = 0
				colvarRegular.AutoIncrement = False
				colvarRegular.IsNullable = True
				colvarRegular.IsPrimaryKey = False
				colvarRegular.IsForeignKey = False
				colvarRegular.IsReadOnly = False
				schema.Columns.Add(colvarRegular)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = False
				colvarFk_Turma.IsReadOnly = False
				schema.Columns.Add(colvarFk_Turma)

				Dim colvarFk_TurmaEFA As New TableSchema.TableColumn(schema)
				colvarFk_TurmaEFA.ColumnName = "FK_TurmaEFA"
				colvarFk_TurmaEFA.DataType = DbType.Int32
				colvarFk_TurmaEFA.MaxLength = 0
				colvarFk_TurmaEFA.AutoIncrement = False
				colvarFk_TurmaEFA.IsNullable = True
				colvarFk_TurmaEFA.IsPrimaryKey = False
				colvarFk_TurmaEFA.IsForeignKey = False
				colvarFk_TurmaEFA.IsReadOnly = False
				schema.Columns.Add(colvarFk_TurmaEFA)

				' The schema is published to BaseSchema and registered with the provider under the
				' table name only after all seven columns have been added.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_TurmaAgrupadaParaMISI", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query bound to this table. Going through Schema ensures the metadata is
		''' built first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Reads the key straight as an Integer with no null check, since the column is declared
		''' non-nullable.
		''' </summary>
		<XmlAttribute("Pk_TurmaAgrupadaParaMISI")> _
		Public Property Pk_TurmaAgrupadaParaMISI() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TurmaAgrupadaParaMISI)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TurmaAgrupadaParaMISI, value)
			End Set
		End Property

		''' <summary>
		''' A null FK_TurmaAgrupada reads as 0, so here a stored 0 cannot be told apart from no
		''' value. Fk_TurmaAgrupadaHasValue makes that distinction.
		''' </summary>
		<XmlAttribute("Fk_TurmaAgrupada")> _
		Public Property Fk_TurmaAgrupada() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TurmaAgrupada)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TurmaAgrupada, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes Nothing to the column. Setting True writes 0 only when the column
		''' is currently null and otherwise keeps the stored value. For example, with the column at
		''' 12, True leaves 12. With it null, True makes Fk_TurmaAgrupada read 0 and this property
		''' read True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TurmaAgrupadaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TurmaAgrupada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TurmaAgrupada)
				If Not value Then
					SetColumnValue(Columns.Fk_TurmaAgrupada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TurmaAgrupada, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null Profissional reads as False, the same as a stored False. ProfissionalHasValue
		''' separates the two cases.
		''' </summary>
		<XmlAttribute("Profissional")> _
		Public Property Profissional() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Profissional)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Profissional, value)
			End Set
		End Property

		''' <summary>
		''' False clears Profissional to Nothing. True sets it to False only if it was null, so an
		''' existing True is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property ProfissionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Profissional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Profissional)
				If Not value Then
					SetColumnValue(Columns.Profissional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Profissional, False)
				End If
			End Set
		End Property

		<XmlAttribute("Recorrente")> _
		Public Property Recorrente() As String
			Get
				Return GetColumnValue(Of String)(Columns.Recorrente)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Recorrente, value)
			End Set
		End Property

		''' <summary>
		''' A null Regular reads as False. Use RegularHasValue to tell null apart from a stored
		''' False.
		''' </summary>
		<XmlAttribute("Regular")> _
		Public Property Regular() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Regular)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Regular, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same rule as the other HasValue setters: clear on False, and on True fill in
		''' False only when the column is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property RegularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Regular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Regular)
				If Not value Then
					SetColumnValue(Columns.Regular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Regular, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_Turma reads as 0. Fk_TurmaHasValue reports whether a value is actually stored.
		''' </summary>
		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma, value)
			End Set
		End Property

		''' <summary>
		''' On True, writes 0 only if FK_Turma is null. On False, clears it to Nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_TurmaEFA reads as 0, indistinguishable here from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_TurmaEFA")> _
		Public Property Fk_TurmaEFA() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TurmaEFA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TurmaEFA, value)
			End Set
		End Property

		''' <summary>
		''' On True, keeps any stored FK_TurmaEFA value and fills 0 only when null. On False, sets
		''' the column to Nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TurmaEFAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TurmaEFA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TurmaEFA)
				If Not value Then
					SetColumnValue(Columns.Fk_TurmaEFA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TurmaEFA, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property reads the schema by position. Index 0 is the key because it
		''' is added first in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_TurmaAgrupadaParaMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaAgrupadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property RecorrenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property RegularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 is FK_TurmaEFA, the seventh and last column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_TurmaEFAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column names that every property getter and setter passes to the base class.
		''' Each string must equal the ColumnName given in GetTableSchema, for example "FK_TurmaEFA"
		''' for Fk_TurmaEFA.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one non-shared member. This field is
			''' that member; all the names are Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_TurmaAgrupadaParaMISI As String = "PK_TurmaAgrupadaParaMISI"
			Public Shared Fk_TurmaAgrupada As String = "FK_TurmaAgrupada"
			Public Shared Profissional As String = "Profissional"
			Public Shared Recorrente As String = "Recorrente"
			Public Shared Regular As String = "Regular"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Fk_TurmaEFA As String = "FK_TurmaEFA"
		End Structure
#End Region
	End Class
End Namespace
