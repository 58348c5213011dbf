Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_Habilitacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Habilitacao
		Inherits ActiveRecord(Of Habilitacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record for insertion. SetSQLProps runs first so the schema is in place
		''' before SetDefaults and MarkNew act on it. MarkNew flags the instance as new, so a later
		''' save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, no defaults are applied at all, unlike the
		''' parameterless constructor. When it is True, ForceDefaults is called instead of
		''' SetDefaults.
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
		''' Loads an existing row by primary key. MarkNew is not called here, so the record's state
		''' is left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column; columnName should be one of the strings in the Columns structure.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema accessor go through here, so the guarded build in
		''' GetTableSchema runs before any column value is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first use, so CreateQuery and the typed column accessors
		''' work before any record is constructed.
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
		''' The order of the Columns.Add calls fixes each column's index, from PK_Habilitacao at 0
		''' to FK_Matricula at 4. The typed column accessors below read by those positions, so
		''' reordering or inserting a column here shifts every index after it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The same provider name is used when the schema is registered at the end of this
				' method.
				Dim schema As New TableSchema.Table("M_Habilitacao", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Habilitacao As New TableSchema.TableColumn(schema)
				colvarPk_Habilitacao.ColumnName = "PK_Habilitacao"
				colvarPk_Habilitacao.DataType = DbType.Int32
				colvarPk_Habilitacao.MaxLength = 0
				colvarPk_Habilitacao.AutoIncrement = True
				colvarPk_Habilitacao.IsNullable = False
				colvarPk_Habilitacao.IsPrimaryKey = True
				colvarPk_Habilitacao.IsForeignKey = False
				colvarPk_Habilitacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_Habilitacao)

				Dim colvarEct As New TableSchema.TableColumn(schema)
				colvarEct.ColumnName = "Ect"
				colvarEct.DataType = DbType.String
				colvarEct.MaxLength = 0
				colvarEct.AutoIncrement = False
				colvarEct.IsNullable = True
				colvarEct.IsPrimaryKey = False
				colvarEct.IsForeignKey = False
				colvarEct.IsReadOnly = False
				schema.Columns.Add(colvarEct)

				Dim colvarPaf As New TableSchema.TableColumn(schema)
				colvarPaf.ColumnName = "Paf"
				colvarPaf.DataType = DbType.String
				colvarPaf.MaxLength = 0
				colvarPaf.AutoIncrement = False
				colvarPaf.IsNullable = True
				colvarPaf.IsPrimaryKey = False
				colvarPaf.IsForeignKey = False
				colvarPaf.IsReadOnly = False
				schema.Columns.Add(colvarPaf)

				Dim colvarDataConclusao As New TableSchema.TableColumn(schema)
				colvarDataConclusao.ColumnName = "DataConclusao"
				colvarDataConclusao.DataType = DbType.DateTime
				colvarDataConclusao.MaxLength = 0
				colvarDataConclusao.AutoIncrement = False
				colvarDataConclusao.IsNullable = True
				colvarDataConclusao.IsPrimaryKey = False
				colvarDataConclusao.IsForeignKey = False
				colvarDataConclusao.IsReadOnly = False
				schema.Columns.Add(colvarDataConclusao)

				Dim colvarFk_Matricula As New TableSchema.TableColumn(schema)
				colvarFk_Matricula.ColumnName = "FK_Matricula"
				colvarFk_Matricula.DataType = DbType.Int32
				colvarFk_Matricula.MaxLength = 0
				colvarFk_Matricula.AutoIncrement = False
				colvarFk_Matricula.IsNullable = True
				colvarFk_Matricula.IsPrimaryKey = False
				colvarFk_Matricula.IsForeignKey = True
				colvarFk_Matricula.IsReadOnly = False
				' This is the only column flagged as a foreign key, pointing at M_Matricula.
				' Because it is nullable, a row can have no link, and the Fk_Matricula getter
				' reports that case as 0.
				colvarFk_Matricula.ForeignKeyTableName = "M_Matricula"
				schema.Columns.Add(colvarFk_Matricula)

				' The Schema accessor tests BaseSchema, so assigning it here stops later rebuilds.
				' AddSchema registers the table with the provider under its table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_Habilitacao", schema)
			End If
		End Sub

		''' <summary>
		''' Reads Schema rather than BaseSchema, so the table definition is built if it does not
		''' exist yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Habilitacao")> _
		Public Property Pk_Habilitacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Habilitacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Habilitacao, value)
			End Set
		End Property

		<XmlAttribute("Ect")> _
		Public Property Ect() As String
			Get
				Return GetColumnValue(Of String)(Columns.Ect)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Ect, value)
			End Set
		End Property

		<XmlAttribute("Paf")> _
		Public Property Paf() As String
			Get
				Return GetColumnValue(Of String)(Columns.Paf)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Paf, value)
			End Set
		End Property

		<XmlAttribute("DataConclusao")> _
		Public Property DataConclusao() As DateTime
			Get
				' A NULL column reads as 1 January 1900 instead of failing, so use
				' DataConclusaoHasValue to tell a missing date from a stored one.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataConclusao, value)
			End Set
		End Property

		''' <summary>
		''' This flag is excluded from XML serialization, so XML output carries only the
		''' DataConclusao attribute, which shows the 1900 value for a NULL column.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataConclusaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True writes 1 January 1900 only when the column
				' is NULL, and leaves an existing date unchanged.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao)
				If Not value Then
					SetColumnValue(Columns.DataConclusao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataConclusao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				' NULL reads as 0, which cannot be told apart from a stored 0 except through
				' Fk_MatriculaHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as DataConclusaoHasValue: False writes NULL, True on a NULL column
				' writes 0, and True on a non-NULL column changes nothing.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 must match the Add order in GetTableSchema, as must every index in this region.
		''' </summary>
		Public Shared ReadOnly Property Pk_HabilitacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property EctColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property PafColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataConclusaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used as keys for GetColumnValue and SetColumnValue.
		''' PK_Habilitacao and FK_Matricula differ in case from the property names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, so this field
			''' exists only to make the holder of shared names valid.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Habilitacao As String = "PK_Habilitacao"
			Public Shared Ect As String = "Ect"
			Public Shared Paf As String = "Paf"
			Public Shared DataConclusao As String = "DataConclusao"
			Public Shared Fk_Matricula As String = "FK_Matricula"
		End Structure
#End Region
	End Class
End Namespace
