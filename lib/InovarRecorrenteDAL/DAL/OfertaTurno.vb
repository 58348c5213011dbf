Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_OfertaTurno table.
	''' </summary>
	<Serializable()> _
	Public Partial Class OfertaTurno
		Inherits ActiveRecord(Of OfertaTurno)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema is set up before defaults are applied and the record is marked new, so a save
		''' inserts a new M_OfertaTurno row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Only ForceDefaults, when requested, supplies initial values. With False, the three
		''' columns start unset before MarkNew.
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
		''' Loads the row whose key equals keyID over the defaults already set. The record is not
		''' marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must be a database column name, for example Columns.Fk_OfertaCurricular,
		''' which is "FK_OfertaCurricular".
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
		''' Builds the schema on first access, so static members work before any OfertaTurno has
		''' been constructed.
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
		''' Builds and registers the three-column M_OfertaTurno schema once, guarded by
		''' IsSchemaInitialized. The Add order sets the indexes 0 to 2 used by the typed column
		''' properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_OfertaTurno", TableType.Table, DataService.GetInstance("SubSonicProviderInovarRecorrente"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_OfertaTurno As New TableSchema.TableColumn(schema)
				colvarPk_OfertaTurno.ColumnName = "PK_OfertaTurno"
				colvarPk_OfertaTurno.DataType = DbType.Int32
				colvarPk_OfertaTurno.MaxLength = 0
				colvarPk_OfertaTurno.AutoIncrement = True
				colvarPk_OfertaTurno.IsNullable = False
				colvarPk_OfertaTurno.IsPrimaryKey = True
				colvarPk_OfertaTurno.IsForeignKey = False
				colvarPk_OfertaTurno.IsReadOnly = False
				schema.Columns.Add(colvarPk_OfertaTurno)

				Dim colvarFk_OfertaCurricular As New TableSchema.TableColumn(schema)
				colvarFk_OfertaCurricular.ColumnName = "FK_OfertaCurricular"
				colvarFk_OfertaCurricular.DataType = DbType.Int32
				colvarFk_OfertaCurricular.MaxLength = 0
				colvarFk_OfertaCurricular.AutoIncrement = False
				colvarFk_OfertaCurricular.IsNullable = True
				colvarFk_OfertaCurricular.IsPrimaryKey = False
				colvarFk_OfertaCurricular.IsForeignKey = True
				colvarFk_OfertaCurricular.IsReadOnly = False
				' Links each row to an M_OfertaCurricular row, the table wrapped by the
				' OfertaCurricular class. Rows of P_ProfessorCargaHoraria in turn point at this
				' table.
				colvarFk_OfertaCurricular.ForeignKeyTableName = "M_OfertaCurricular"
				schema.Columns.Add(colvarFk_OfertaCurricular)

				Dim colvarNumero As New TableSchema.TableColumn(schema)
				colvarNumero.ColumnName = "Numero"
				colvarNumero.DataType = DbType.Int32
				colvarNumero.MaxLength = 0
				colvarNumero.AutoIncrement = False
				colvarNumero.IsNullable = True
				colvarNumero.IsPrimaryKey = False
				colvarNumero.IsForeignKey = False
				colvarNumero.IsReadOnly = False
				schema.Columns.Add(colvarNumero)

				' BaseSchema must be set here, because the Schema property tests it for Nothing to
				' decide whether to build again.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderInovarRecorrente").AddSchema("M_OfertaTurno", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_OfertaTurno")> _
		Public Property Pk_OfertaTurno() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_OfertaTurno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_OfertaTurno, value)
			End Set
		End Property

		''' <summary>
		''' A NULL FK_OfertaCurricular returns 0, so a turno with no linked offer looks like one
		''' linked to key 0 unless Fk_OfertaCurricularHasValue is checked.
		''' </summary>
		<XmlAttribute("Fk_OfertaCurricular")> _
		Public Property Fk_OfertaCurricular() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaCurricular, value)
			End Set
		End Property

		''' <summary>
		''' This flag is excluded from XML, while the Integer property is written as an attribute. A
		''' NULL foreign key is therefore serialized as 0 and comes back as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_OfertaCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaCurricular, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL Numero reads as 0, the same as a stored 0. NumeroHasValue separates the two
		''' cases.
		''' </summary>
		<XmlAttribute("Numero")> _
		Public Property Numero() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Numero, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Numero) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If Not value Then
					SetColumnValue(Columns.Numero, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Numero, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_OfertaTurnoColumn() As TableSchema.TableColumn
			Get
				' Index 0 is PK_OfertaTurno because it is the first column added in
				' GetTableSchema. Indexes 1 and 2 follow the same order.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each string must match a ColumnName from GetTableSchema, including the "PK_" and "FK_"
		''' prefixes, since the accessors look columns up by these names.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_OfertaTurno As String = "PK_OfertaTurno"
			Public Shared Fk_OfertaCurricular As String = "FK_OfertaCurricular"
			Public Shared Numero As String = "Numero"
		End Structure
#End Region
	End Class
End Namespace
