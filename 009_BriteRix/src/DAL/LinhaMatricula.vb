Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_LinhaMatricula table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LinhaMatricula
		Inherits ActiveRecord(Of LinhaMatricula)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds an unsaved record. The schema is set up first so SetDefaults has column
		''' definitions to fill. MarkNew comes last and flags the record as new for the base class.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. With True the
		''' base class's ForceDefaults is applied; with False the columns stay as the base class
		''' initialises them. Either way the record is marked new.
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
		''' Loads the row whose primary key PK_LinhaMatricula equals keyID. Defaults are set before
		''' the load, and this record is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Works like the key constructor but loads by the value of the named column. columnName
		''' should be one of the strings in Columns, e.g. Columns.Fk_Matricula, which holds
		''' "FK_Matricula".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. It only delegates to GetTableSchema, which builds
		''' the schema once.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' If no instance has built the schema yet, reading this property builds it. That lets
		''' shared members such as CreateQuery and the typed column properties work before any
		''' record exists.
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
		''' Builds the table definition once, guarded by IsSchemaInitialized; later calls do
		''' nothing. Columns are added in a fixed order: PK_LinhaMatricula, ClassificacaoFinal,
		''' DataSituacao, FK_Matricula, FK_OfertaTurno, FK_SituacaoMatricula. The typed column
		''' properties read them back by that index, so reordering or inserting a column here shifts
		''' what those properties return.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named "SubSonicProvider", and the same name
				' is used when the schema is registered at the end.
				Dim schema As New TableSchema.Table("M_LinhaMatricula", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The primary key is auto-increment and not nullable, which is why its property
				' reads it as a plain Integer with no null handling.
				Dim colvarPk_LinhaMatricula As New TableSchema.TableColumn(schema)
				colvarPk_LinhaMatricula.ColumnName = "PK_LinhaMatricula"
				colvarPk_LinhaMatricula.DataType = DbType.Int32
				colvarPk_LinhaMatricula.MaxLength = 0
				colvarPk_LinhaMatricula.AutoIncrement = True
				colvarPk_LinhaMatricula.IsNullable = False
				colvarPk_LinhaMatricula.IsPrimaryKey = True
				colvarPk_LinhaMatricula.IsForeignKey = False
				colvarPk_LinhaMatricula.IsReadOnly = False
				schema.Columns.Add(colvarPk_LinhaMatricula)

				Dim colvarClassificacaoFinal As New TableSchema.TableColumn(schema)
				colvarClassificacaoFinal.ColumnName = "ClassificacaoFinal"
				colvarClassificacaoFinal.DataType = DbType.Int32
				colvarClassificacaoFinal.MaxLength = 0
				colvarClassificacaoFinal.AutoIncrement = False
				colvarClassificacaoFinal.IsNullable = True
				colvarClassificacaoFinal.IsPrimaryKey = False
				colvarClassificacaoFinal.IsForeignKey = False
				colvarClassificacaoFinal.IsReadOnly = False
				schema.Columns.Add(colvarClassificacaoFinal)

				Dim colvarDataSituacao As New TableSchema.TableColumn(schema)
				colvarDataSituacao.ColumnName = "DataSituacao"
				colvarDataSituacao.DataType = DbType.DateTime
				colvarDataSituacao.MaxLength = 0
				colvarDataSituacao.AutoIncrement = False
				colvarDataSituacao.IsNullable = True
				colvarDataSituacao.IsPrimaryKey = False
				colvarDataSituacao.IsForeignKey = False
				colvarDataSituacao.IsReadOnly = False
				schema.Columns.Add(colvarDataSituacao)

				' The three FK_ columns are nullable foreign keys to M_Matricula, M_OfertaTurno
				' and D_SituacaoMatricula. The schema records only the target table name, not its
				' key column.
				Dim colvarFk_Matricula As New TableSchema.TableColumn(schema)
				colvarFk_Matricula.ColumnName = "FK_Matricula"
				colvarFk_Matricula.DataType = DbType.Int32
				colvarFk_Matricula.MaxLength = 0
				colvarFk_Matricula.AutoIncrement = False
				colvarFk_Matricula.IsNullable = True
				colvarFk_Matricula.IsPrimaryKey = False
				colvarFk_Matricula.IsForeignKey = True
				colvarFk_Matricula.IsReadOnly = False
				colvarFk_Matricula.ForeignKeyTableName = "M_Matricula"
				schema.Columns.Add(colvarFk_Matricula)

				Dim colvarFk_OfertaTurno As New TableSchema.TableColumn(schema)
				colvarFk_OfertaTurno.ColumnName = "FK_OfertaTurno"
				colvarFk_OfertaTurno.DataType = DbType.Int32
				colvarFk_OfertaTurno.MaxLength = 0
				colvarFk_OfertaTurno.AutoIncrement = False
				colvarFk_OfertaTurno.IsNullable = True
				colvarFk_OfertaTurno.IsPrimaryKey = False
				colvarFk_OfertaTurno.IsForeignKey = True
				colvarFk_OfertaTurno.IsReadOnly = False
				colvarFk_OfertaTurno.ForeignKeyTableName = "M_OfertaTurno"
				schema.Columns.Add(colvarFk_OfertaTurno)

				Dim colvarFk_SituacaoMatricula As New TableSchema.TableColumn(schema)
				colvarFk_SituacaoMatricula.ColumnName = "FK_SituacaoMatricula"
				colvarFk_SituacaoMatricula.DataType = DbType.Int32
				colvarFk_SituacaoMatricula.MaxLength = 0
				colvarFk_SituacaoMatricula.AutoIncrement = False
				colvarFk_SituacaoMatricula.IsNullable = True
				colvarFk_SituacaoMatricula.IsPrimaryKey = False
				colvarFk_SituacaoMatricula.IsForeignKey = True
				colvarFk_SituacaoMatricula.IsReadOnly = False
				colvarFk_SituacaoMatricula.ForeignKeyTableName = "D_SituacaoMatricula"
				schema.Columns.Add(colvarFk_SituacaoMatricula)

				' BaseSchema is assigned before the provider registration, so the Schema accessor
				' returns the built table. Registering under "M_LinhaMatricula" lets the provider
				' resolve this table by name.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("M_LinhaMatricula", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table on each call. Going through Schema builds the schema
		''' first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_LinhaMatricula")> _
		Public Property Pk_LinhaMatricula() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LinhaMatricula)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LinhaMatricula, value)
			End Set
		End Property

		''' <summary>
		''' Reads a nullable column as a plain Integer, so NULL comes back as 0 and a stored 0 looks
		''' the same as a missing value; ClassificacaoFinalHasValue tells them apart. The XML
		''' attribute is written from this getter, so a NULL serialises as 0.
		''' </summary>
		<XmlAttribute("ClassificacaoFinal")> _
		Public Property ClassificacaoFinal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ClassificacaoFinal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ClassificacaoFinal, value)
			End Set
		End Property

		''' <summary>
		''' This property is not serialised. Reading it reports whether the column is non-NULL.
		''' Setting False stores NULL, setting True on a NULL column stores 0, and setting True when
		''' a value exists leaves it unchanged (14 stays 14).
		''' </summary>
		<XmlIgnore()> _
		Public Property ClassificacaoFinalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ClassificacaoFinal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ClassificacaoFinal)
				If Not value Then
					SetColumnValue(Columns.ClassificacaoFinal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ClassificacaoFinal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is reported as 1 January 1900, the same placeholder DataSituacaoHasValue writes
		''' when switched on. To detect a missing value, check DataSituacaoHasValue rather than
		''' comparing the date.
		''' </summary>
		<XmlAttribute("DataSituacao")> _
		Public Property DataSituacao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSituacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataSituacao, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same rule as ClassificacaoFinalHasValue, except that a NULL column switched
		''' on becomes 1900-01-01.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataSituacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSituacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSituacao)
				If Not value Then
					SetColumnValue(Columns.DataSituacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSituacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL foreign key reads as 0, so Fk_Matricula = 0 does not show whether a row with key
		''' 0 is referenced; check Fk_MatriculaHasValue. Assigning 0 stores 0, not NULL.
		''' </summary>
		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_OfertaTurno")> _
		Public Property Fk_OfertaTurno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaTurno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_OfertaTurnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaTurno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaTurno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_SituacaoMatricula")> _
		Public Property Fk_SituacaoMatricula() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoMatricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_SituacaoMatricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_SituacaoMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoMatricula)
				If Not value Then
					SetColumnValue(Columns.Fk_SituacaoMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_SituacaoMatricula, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property returns the schema column at its position from
		''' GetTableSchema; for example, index 3 is FK_Matricula.
		''' </summary>
		Public Shared ReadOnly Property Pk_LinhaMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ClassificacaoFinalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataSituacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaTurnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SituacaoMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column names as stored in the schema, used as keys for GetColumnValue and
		''' SetColumnValue. Each must match a ColumnName in GetTableSchema exactly, including the
		''' upper-case PK_ and FK_ prefixes that the property names do not use.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and this field
			''' fills that need; nothing here reads it.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_LinhaMatricula As String = "PK_LinhaMatricula"
			Public Shared ClassificacaoFinal As String = "ClassificacaoFinal"
			Public Shared DataSituacao As String = "DataSituacao"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Fk_OfertaTurno As String = "FK_OfertaTurno"
			Public Shared Fk_SituacaoMatricula As String = "FK_SituacaoMatricula"
		End Structure
#End Region
	End Class
End Namespace
