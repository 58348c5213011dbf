Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_EquipaPedagogicaActasOutrosElementos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EquipaPedagogicaActasOutrosElemento
		Inherits ActiveRecord(Of EquipaPedagogicaActasOutrosElemento)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Ensures the shared schema exists before any column is touched, applies the base
		''' defaults, and marks the record new so that saving it inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, the record is only marked new and no default values are applied; with True,
		''' ForceDefaults fills them before MarkNew.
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
		''' There is no MarkNew call here, since the row is read from the database through its
		''' primary key.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be one of the Columns structure strings, so that it names a column of
		''' the registered schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first; it delegates to GetTableSchema, which does nothing
		''' once the schema is initialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand while BaseSchema is still Nothing, so static callers always
		''' get a complete table definition.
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
		''' Guarded by IsSchemaInitialized, so the definition is built and registered with the
		''' SubSonicProvider provider only while it is not yet initialized; the six columns are
		''' added in the order the typed column properties index them.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_EquipaPedagogicaActasOutrosElementos", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity key: it is AutoIncrement and not nullable, so a new record leaves its
				' value to the database on insert.
				Dim colvarPk_EquipaPedagogicaActasOutrosElementos As New TableSchema.TableColumn(schema)
				colvarPk_EquipaPedagogicaActasOutrosElementos.ColumnName = "PK_EquipaPedagogicaActasOutrosElementos"
				colvarPk_EquipaPedagogicaActasOutrosElementos.DataType = DbType.Int32
				colvarPk_EquipaPedagogicaActasOutrosElementos.MaxLength = 0
				colvarPk_EquipaPedagogicaActasOutrosElementos.AutoIncrement = True
				colvarPk_EquipaPedagogicaActasOutrosElementos.IsNullable = False
				colvarPk_EquipaPedagogicaActasOutrosElementos.IsPrimaryKey = True
				colvarPk_EquipaPedagogicaActasOutrosElementos.IsForeignKey = False
				colvarPk_EquipaPedagogicaActasOutrosElementos.IsReadOnly = False
				schema.Columns.Add(colvarPk_EquipaPedagogicaActasOutrosElementos)

				Dim colvarDisciplina As New TableSchema.TableColumn(schema)
				colvarDisciplina.ColumnName = "Disciplina"
				colvarDisciplina.DataType = DbType.String
				colvarDisciplina.MaxLength = 255
				colvarDisciplina.AutoIncrement = False
				colvarDisciplina.IsNullable = True
				colvarDisciplina.IsPrimaryKey = False
				colvarDisciplina.IsForeignKey = False
				colvarDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarDisciplina)

				Dim colvarEMail As New TableSchema.TableColumn(schema)
				colvarEMail.ColumnName = "EMail"
				colvarEMail.DataType = DbType.String
				colvarEMail.MaxLength = 0
				colvarEMail.AutoIncrement = False
				colvarEMail.IsNullable = True
				colvarEMail.IsPrimaryKey = False
				colvarEMail.IsForeignKey = False
				colvarEMail.IsReadOnly = False
				schema.Columns.Add(colvarEMail)

				' Unlike FK_Utilizador, this column is not declared a foreign key in the schema,
				' so no related table name is recorded for it.
				Dim colvarFk_EquipaPedagogicaActas As New TableSchema.TableColumn(schema)
				colvarFk_EquipaPedagogicaActas.ColumnName = "FK_EquipaPedagogicaActas"
				colvarFk_EquipaPedagogicaActas.DataType = DbType.Int32
				colvarFk_EquipaPedagogicaActas.MaxLength = 0
				colvarFk_EquipaPedagogicaActas.AutoIncrement = False
				colvarFk_EquipaPedagogicaActas.IsNullable = True
				colvarFk_EquipaPedagogicaActas.IsPrimaryKey = False
				colvarFk_EquipaPedagogicaActas.IsForeignKey = False
				colvarFk_EquipaPedagogicaActas.IsReadOnly = False
				schema.Columns.Add(colvarFk_EquipaPedagogicaActas)

				Dim colvarFk_Utilizador As New TableSchema.TableColumn(schema)
				colvarFk_Utilizador.ColumnName = "FK_Utilizador"
				colvarFk_Utilizador.DataType = DbType.Int32
				colvarFk_Utilizador.MaxLength = 0
				colvarFk_Utilizador.AutoIncrement = False
				colvarFk_Utilizador.IsNullable = True
				colvarFk_Utilizador.IsPrimaryKey = False
				colvarFk_Utilizador.IsForeignKey = True
				colvarFk_Utilizador.IsReadOnly = False
				' Records in the column metadata the table that FK_Utilizador refers to.
				colvarFk_Utilizador.ForeignKeyTableName = "RM_Utilizador"
				schema.Columns.Add(colvarFk_Utilizador)

				Dim colvarProfessor As New TableSchema.TableColumn(schema)
				colvarProfessor.ColumnName = "Professor"
				colvarProfessor.DataType = DbType.String
				colvarProfessor.MaxLength = 255
				colvarProfessor.AutoIncrement = False
				colvarProfessor.IsNullable = True
				colvarProfessor.IsPrimaryKey = False
				colvarProfessor.IsForeignKey = False
				colvarProfessor.IsReadOnly = False
				schema.Columns.Add(colvarProfessor)

				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("M_EquipaPedagogicaActasOutrosElementos", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EquipaPedagogicaActasOutrosElementos")> _
		Public Property Pk_EquipaPedagogicaActasOutrosElementos() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EquipaPedagogicaActasOutrosElementos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EquipaPedagogicaActasOutrosElementos, value)
			End Set
		End Property

		<XmlAttribute("Disciplina")> _
		Public Property Disciplina() As String
			Get
				Return GetColumnValue(Of String)(Columns.Disciplina)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Disciplina, value)
			End Set
		End Property

		<XmlAttribute("EMail")> _
		Public Property EMail() As String
			Get
				Return GetColumnValue(Of String)(Columns.EMail)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EMail, value)
			End Set
		End Property

		<XmlAttribute("Fk_EquipaPedagogicaActas")> _
		Public Property Fk_EquipaPedagogicaActas() As Integer
			Get
				' A null in the database comes back as 0; use Fk_EquipaPedagogicaActasHasValue to
				' tell a missing link from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaActas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Any assigned integer, 0 included, leaves the column non-null afterwards.
				SetColumnValue(Columns.Fk_EquipaPedagogicaActas, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML; setting False writes null, and setting True writes 0 only if the
		''' column is null, so an existing value such as 12 survives.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EquipaPedagogicaActasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaActas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaActas)
				If Not value Then
					SetColumnValue(Columns.Fk_EquipaPedagogicaActas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EquipaPedagogicaActas, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Utilizador")> _
		Public Property Fk_Utilizador() As Integer
			Get
				' Uses the same null-to-0 mapping as the acta link: a row without a user reads as
				' Fk_Utilizador = 0 with Fk_UtilizadorHasValue False.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Utilizador, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_UtilizadorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read first, so that setting True can leave an existing user
				' id untouched and only replace a null with 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador)
				If Not value Then
					SetColumnValue(Columns.Fk_Utilizador, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Utilizador, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Professor")> _
		Public Property Professor() As String
			Get
				Return GetColumnValue(Of String)(Columns.Professor)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Professor, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These read Schema.Columns by position, matching the Add order in GetTableSchema: 0 is
		''' the key, 1 Disciplina, 2 EMail, 3 the acta link, 4 the user and 5 Professor.
		''' </summary>
		Public Shared ReadOnly Property Pk_EquipaPedagogicaActasOutrosElementosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property EMailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EquipaPedagogicaActasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_UtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name strings passed to GetColumnValue, SetColumnValue and LoadByParam; each must
		''' equal the ColumnName given in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Needed because a Visual Basic structure must have at least one instance member, and
			''' the shared names are not instance members.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_EquipaPedagogicaActasOutrosElementos As String = "PK_EquipaPedagogicaActasOutrosElementos"
			Public Shared Disciplina As String = "Disciplina"
			Public Shared EMail As String = "EMail"
			Public Shared Fk_EquipaPedagogicaActas As String = "FK_EquipaPedagogicaActas"
			Public Shared Fk_Utilizador As String = "FK_Utilizador"
			Public Shared Professor As String = "Professor"
		End Structure
#End Region
	End Class
End Namespace
