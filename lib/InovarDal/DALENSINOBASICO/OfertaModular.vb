Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_OfertaModular table.
	''' </summary>
	<Serializable()> _
	Public Partial Class OfertaModular
		Inherits ActiveRecord(Of OfertaModular)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a record that has not been saved yet. The schema is set up first, so SetDefaults
		''' and MarkNew have column definitions to work against. MarkNew flags the instance so a
		''' later save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' If useDatabaseDefaults is True, ForceDefaults fills the columns in place of SetDefaults.
		''' If it is False, neither runs, so columns stay unset until they are assigned. The record
		''' is marked new in both cases.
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
		''' Loads an existing row by its primary key value, PK_OfertaModular. SetSQLProps must run
		''' before LoadByKey so the key column and the other column definitions are known when the
		''' row is read.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. The name should be one of the Columns constants below, for
		''' example LoadByParam(Columns.Fk_Turma, 12).
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. It only delegates to GetTableSchema, so calls after
		''' the first one do no work.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand when a shared member is used before any instance exists.
		''' This lets CreateQuery and the typed column accessors work without first constructing a
		''' record.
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
		''' Defines the table once, guarded by IsSchemaInitialized. Columns are added in a fixed
		''' order, and the typed column properties below depend on that order by index: 0 is
		''' PK_OfertaModular, then 1 to 4 in turn up to MaximoFaltas. Reordering or inserting an Add
		''' here shifts those indices.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_OfertaModular", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is auto-incremented and not nullable, so the database supplies its value
				' on insert rather than the caller.
				Dim colvarPk_OfertaModular As New TableSchema.TableColumn(schema)
				colvarPk_OfertaModular.ColumnName = "PK_OfertaModular"
				colvarPk_OfertaModular.DataType = DbType.Int32
				colvarPk_OfertaModular.MaxLength = 0
				colvarPk_OfertaModular.AutoIncrement = True
				colvarPk_OfertaModular.IsNullable = False
				colvarPk_OfertaModular.IsPrimaryKey = True
				colvarPk_OfertaModular.IsForeignKey = False
				colvarPk_OfertaModular.IsReadOnly = False
				schema.Columns.Add(colvarPk_OfertaModular)

				Dim colvarCargaHorariaSemanal As New TableSchema.TableColumn(schema)
				colvarCargaHorariaSemanal.ColumnName = "CargaHorariaSemanal"
				colvarCargaHorariaSemanal.DataType = DbType.Int32
				colvarCargaHorariaSemanal.MaxLength = 0
				colvarCargaHorariaSemanal.AutoIncrement = False
				colvarCargaHorariaSemanal.IsNullable = True
				colvarCargaHorariaSemanal.IsPrimaryKey = False
				colvarCargaHorariaSemanal.IsForeignKey = False
				colvarCargaHorariaSemanal.IsReadOnly = False
				schema.Columns.Add(colvarCargaHorariaSemanal)

				Dim colvarFk_MatrizModular As New TableSchema.TableColumn(schema)
				colvarFk_MatrizModular.ColumnName = "FK_MatrizModular"
				colvarFk_MatrizModular.DataType = DbType.Int32
				colvarFk_MatrizModular.MaxLength = 0
				colvarFk_MatrizModular.AutoIncrement = False
				colvarFk_MatrizModular.IsNullable = True
				colvarFk_MatrizModular.IsPrimaryKey = False
				colvarFk_MatrizModular.IsForeignKey = False
				colvarFk_MatrizModular.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatrizModular)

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

				' Declared as a string type, unlike the Int32 columns around it. MaxLength 0 sets
				' no declared length in the schema.
				Dim colvarMaximoFaltas As New TableSchema.TableColumn(schema)
				colvarMaximoFaltas.ColumnName = "MaximoFaltas"
				colvarMaximoFaltas.DataType = DbType.String
				colvarMaximoFaltas.MaxLength = 0
				colvarMaximoFaltas.AutoIncrement = False
				colvarMaximoFaltas.IsNullable = True
				colvarMaximoFaltas.IsPrimaryKey = False
				colvarMaximoFaltas.IsForeignKey = False
				colvarMaximoFaltas.IsReadOnly = False
				schema.Columns.Add(colvarMaximoFaltas)

				' The schema is kept in BaseSchema and registered with the
				' SubSonicProviderEnsinoBasico provider under the table name, so queries sent
				' through that provider can resolve it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_OfertaModular", schema)
			End If
		End Sub

		''' <summary>
		''' Reads through Schema rather than BaseSchema, so the query is always built on a schema
		''' that exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_OfertaModular")> _
		Public Property Pk_OfertaModular() As Integer
			Get
				' Read as a plain Integer, not Nullable, because the key column is declared
				' non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_OfertaModular)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_OfertaModular, value)
			End Set
		End Property

		<XmlAttribute("CargaHorariaSemanal")> _
		Public Property CargaHorariaSemanal() As Integer
			Get
				' A NULL column reads as 0 and cannot be told apart from a stored 0; use
				' CargaHorariaSemanalHasValue for that. This property is an XML attribute while
				' the HasValue flag is ignored, so a NULL serializes as 0 and comes back as a real
				' 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHorariaSemanal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CargaHorariaSemanal, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes NULL. Setting True writes 0 only when the column is currently NULL
		''' and otherwise leaves the value alone. For example, NULL set True becomes 0, while 40 set
		''' True stays 40.
		''' </summary>
		<XmlIgnore()> _
		Public Property CargaHorariaSemanalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHorariaSemanal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHorariaSemanal)
				If Not value Then
					SetColumnValue(Columns.CargaHorariaSemanal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CargaHorariaSemanal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_MatrizModular")> _
		Public Property Fk_MatrizModular() As Integer
			Get
				' Like CargaHorariaSemanal, a NULL reference reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatrizModular, value)
			End Set
		End Property

		''' <summary>
		''' Same rules as CargaHorariaSemanalHasValue: False clears the column to NULL, and True
		''' fills a NULL with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatrizModularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModular)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizModular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizModular, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' A NULL reads as 0; Fk_TurmaHasValue reports whether the column really holds a
				' value.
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
		''' False stores NULL. True stores 0 only if the column was NULL.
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

		<XmlAttribute("MaximoFaltas")> _
		Public Property MaximoFaltas() As String
			Get
				' A string passes straight through, so a NULL column comes back as Nothing rather
				' than a default.
				Return GetColumnValue(Of String)(Columns.MaximoFaltas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MaximoFaltas, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookup. Index 0 is valid only while PK_OfertaModular is the first column
		''' added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_OfertaModularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CargaHorariaSemanalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizModularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property MaximoFaltasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings must equal the ColumnName values set in GetTableSchema, because every
		''' property getter and setter passes them to GetColumnValue and SetColumnValue.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_OfertaModular As String = "PK_OfertaModular"
			Public Shared CargaHorariaSemanal As String = "CargaHorariaSemanal"
			Public Shared Fk_MatrizModular As String = "FK_MatrizModular"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared MaximoFaltas As String = "MaximoFaltas"
		End Structure
#End Region
	End Class
End Namespace
