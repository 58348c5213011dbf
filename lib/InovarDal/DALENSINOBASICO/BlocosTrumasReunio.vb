Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_BlocosTrumasReunioes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class BlocosTrumasReunio
		Inherits ActiveRecord(Of BlocosTrumasReunio)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema first, then applies defaults, then marks the record as new so saving
		''' it inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, the record starts with no defaults applied. With True,
		''' ForceDefaults takes them from the database column definitions.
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
		''' Loads by primary key without calling MarkNew, leaving the new-or-existing state to the
		''' load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Looks the row up by the given column and value. The column name should come from
		''' Columns.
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
		''' Builds the schema on first use, so shared accessors work even when no instance has been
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

		''' <summary>
		''' Runs only while IsSchemaInitialized is False, so the three columns are defined once per
		''' type. Their add order fixes the indexes 0, 1 and 2 read by the typed column properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_BlocosTrumasReunioes", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_BlocosTrumasReunioes As New TableSchema.TableColumn(schema)
				colvarPk_BlocosTrumasReunioes.ColumnName = "PK_BlocosTrumasReunioes"
				colvarPk_BlocosTrumasReunioes.DataType = DbType.Int32
				colvarPk_BlocosTrumasReunioes.MaxLength = 0
				' The database generates this key on insert.
				colvarPk_BlocosTrumasReunioes.AutoIncrement = True
				colvarPk_BlocosTrumasReunioes.IsNullable = False
				colvarPk_BlocosTrumasReunioes.IsPrimaryKey = True
				colvarPk_BlocosTrumasReunioes.IsForeignKey = False
				colvarPk_BlocosTrumasReunioes.IsReadOnly = False
				schema.Columns.Add(colvarPk_BlocosTrumasReunioes)

				Dim colvarFk_Blocos As New TableSchema.TableColumn(schema)
				colvarFk_Blocos.ColumnName = "FK_Blocos"
				colvarFk_Blocos.DataType = DbType.Int32
				colvarFk_Blocos.MaxLength = 0
				colvarFk_Blocos.AutoIncrement = False
				colvarFk_Blocos.IsNullable = True
				colvarFk_Blocos.IsPrimaryKey = False
				colvarFk_Blocos.IsForeignKey = False
				colvarFk_Blocos.IsReadOnly = False
				schema.Columns.Add(colvarFk_Blocos)

				Dim colvarTurma As New TableSchema.TableColumn(schema)
				colvarTurma.ColumnName = "Turma"
				colvarTurma.DataType = DbType.String
				colvarTurma.MaxLength = 0
				colvarTurma.AutoIncrement = False
				colvarTurma.IsNullable = True
				colvarTurma.IsPrimaryKey = False
				colvarTurma.IsForeignKey = False
				colvarTurma.IsReadOnly = False
				schema.Columns.Add(colvarTurma)

				BaseSchema = schema
				' The provider keeps this schema under the table name, which is how queries built
				' from CreateQuery find it.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_BlocosTrumasReunioes", schema)
			End If
		End Sub

		''' <summary>
		''' Going through Schema guarantees the table description exists before the query uses it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_BlocosTrumasReunioes")> _
		Public Property Pk_BlocosTrumasReunioes() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_BlocosTrumasReunioes)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_BlocosTrumasReunioes, value)
			End Set
		End Property

		<XmlAttribute("Fk_Blocos")> _
		Public Property Fk_Blocos() As Integer
			Get
				' A null FK_Blocos is returned as 0, so a stored 0 and a missing value look the
				' same here.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Blocos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Blocos, value)
			End Set
		End Property

		''' <summary>
		''' Marked XmlIgnore, so XML output carries only Fk_Blocos. A null therefore serializes as 0
		''' and comes back as a stored 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_BlocosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Blocos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Blocos)
				' False writes null. True writes 0 only when the column is currently null, keeping
				' any existing number.
				If Not value Then
					SetColumnValue(Columns.Fk_Blocos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Blocos, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Turma")> _
		Public Property Turma() As String
			Get
				Return GetColumnValue(Of String)(Columns.Turma)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Turma, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is valid only while the key stays the first column added in GetTableSchema. The
		''' same holds for indexes 1 and 2 below.
		''' </summary>
		Public Shared ReadOnly Property Pk_BlocosTrumasReunioesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_BlocosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' This member exists because a Visual Basic Structure needs at least one instance
			''' member. Nothing reads it.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Each string must match the ColumnName given in GetTableSchema. These are mutable
			''' shared fields, so reassigning one changes which column every property reads and
			''' writes.
			''' </summary>
			Public Shared Pk_BlocosTrumasReunioes As String = "PK_BlocosTrumasReunioes"
			Public Shared Fk_Blocos As String = "FK_Blocos"
			Public Shared Turma As String = "Turma"
		End Structure
#End Region
	End Class
End Namespace
