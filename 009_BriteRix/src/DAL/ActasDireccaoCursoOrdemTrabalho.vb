Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ActasDireccaoCursoOrdemTrabalhos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ActasDireccaoCursoOrdemTrabalho
		Inherits ActiveRecord(Of ActasDireccaoCursoOrdemTrabalho)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema is ensured first, then the column defaults are applied. MarkNew comes last,
		''' so the record is flagged as new after the defaults are in place.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, SetDefaults is never called here. When
		''' useDatabaseDefaults is False, the record is flagged new with no defaults applied at all.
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
		''' The schema is registered before LoadByKey runs, so the load reads through a table
		''' definition that already exists.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Pass a name from the Columns structure as columnName so that it matches a column
		''' registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this. The table definition is still built only once, because
		''' GetTableSchema checks IsSchemaInitialized first.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema lazily when a shared member is used before any instance
				' exists.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Columns are added in a fixed order, and the typed column properties read them
				' back by position 0 to 2. Inserting or reordering a column here shifts those
				' indexes.
				Dim schema As New TableSchema.Table("M_ActasDireccaoCursoOrdemTrabalhos", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ActaDireccaoCursoOrdemTrabalhos As New TableSchema.TableColumn(schema)
				colvarPk_ActaDireccaoCursoOrdemTrabalhos.ColumnName = "PK_ActaDireccaoCursoOrdemTrabalhos"
				colvarPk_ActaDireccaoCursoOrdemTrabalhos.DataType = DbType.Int32
				colvarPk_ActaDireccaoCursoOrdemTrabalhos.MaxLength = 0
				' The key is auto-incremented and non-nullable, so its value comes from the
				' database rather than from this class.
				colvarPk_ActaDireccaoCursoOrdemTrabalhos.AutoIncrement = True
				colvarPk_ActaDireccaoCursoOrdemTrabalhos.IsNullable = False
				colvarPk_ActaDireccaoCursoOrdemTrabalhos.IsPrimaryKey = True
				colvarPk_ActaDireccaoCursoOrdemTrabalhos.IsForeignKey = False
				colvarPk_ActaDireccaoCursoOrdemTrabalhos.IsReadOnly = False
				schema.Columns.Add(colvarPk_ActaDireccaoCursoOrdemTrabalhos)

				Dim colvarFk_ActaDireccaoCurso As New TableSchema.TableColumn(schema)
				colvarFk_ActaDireccaoCurso.ColumnName = "FK_ActaDireccaoCurso"
				colvarFk_ActaDireccaoCurso.DataType = DbType.Int32
				colvarFk_ActaDireccaoCurso.MaxLength = 0
				colvarFk_ActaDireccaoCurso.AutoIncrement = False
				colvarFk_ActaDireccaoCurso.IsNullable = True
				colvarFk_ActaDireccaoCurso.IsPrimaryKey = False
				' FK_ActaDireccaoCurso is nullable and is not marked as a foreign key, so no
				' referenced table is recorded for it.
				colvarFk_ActaDireccaoCurso.IsForeignKey = False
				colvarFk_ActaDireccaoCurso.IsReadOnly = False
				schema.Columns.Add(colvarFk_ActaDireccaoCurso)

				Dim colvarOrdemTrabalhos As New TableSchema.TableColumn(schema)
				colvarOrdemTrabalhos.ColumnName = "OrdemTrabalhos"
				colvarOrdemTrabalhos.DataType = DbType.String
				colvarOrdemTrabalhos.MaxLength = 255
				colvarOrdemTrabalhos.AutoIncrement = False
				colvarOrdemTrabalhos.IsNullable = True
				colvarOrdemTrabalhos.IsPrimaryKey = False
				colvarOrdemTrabalhos.IsForeignKey = False
				colvarOrdemTrabalhos.IsReadOnly = False
				schema.Columns.Add(colvarOrdemTrabalhos)

				BaseSchema = schema
				' The definition is registered with the SubSonicProvider under the table name,
				' which is how the provider finds it later.
				DataService.Providers("SubSonicProvider").AddSchema("M_ActasDireccaoCursoOrdemTrabalhos", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ActaDireccaoCursoOrdemTrabalhos")> _
		Public Property Pk_ActaDireccaoCursoOrdemTrabalhos() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ActaDireccaoCursoOrdemTrabalhos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ActaDireccaoCursoOrdemTrabalhos, value)
			End Set
		End Property

		<XmlAttribute("Fk_ActaDireccaoCurso")> _
		Public Property Fk_ActaDireccaoCurso() As Integer
			Get
				' A NULL column reads as 0, so 0 and NULL look the same here. Use
				' Fk_ActaDireccaoCursoHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ActaDireccaoCurso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ActaDireccaoCurso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ActaDireccaoCursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ActaDireccaoCurso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True on a NULL column writes 0. Setting True
				' on a column that already has a value leaves it unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ActaDireccaoCurso)
				If Not value Then
					SetColumnValue(Columns.Fk_ActaDireccaoCurso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ActaDireccaoCurso, 0)
				End If
			End Set
		End Property

		<XmlAttribute("OrdemTrabalhos")> _
		Public Property OrdemTrabalhos() As String
			Get
				Return GetColumnValue(Of String)(Columns.OrdemTrabalhos)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.OrdemTrabalhos, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ActaDireccaoCursoOrdemTrabalhosColumn() As TableSchema.TableColumn
			Get
				' This depends on the primary key being the first column added in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ActaDireccaoCursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemTrabalhosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A VB Structure needs at least one instance field. The shared strings below hold the
			''' database column names used by the property accessors.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ActaDireccaoCursoOrdemTrabalhos As String = "PK_ActaDireccaoCursoOrdemTrabalhos"
			Public Shared Fk_ActaDireccaoCurso As String = "FK_ActaDireccaoCurso"
			Public Shared OrdemTrabalhos As String = "OrdemTrabalhos"
		End Structure
#End Region
	End Class
End Namespace
