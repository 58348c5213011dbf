Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_CronogramaPAP table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CronogramaPAP
		Inherits ActiveRecord(Of CronogramaPAP)

#Region ".ctors and Default Settings"
		''' <summary>
		''' A new, unsaved record: the table description is built first, then column defaults are
		''' applied, and MarkNew flags the record so that a save inserts a row instead of updating
		''' one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' InitSetDefaults is not called here. Defaults come only from ForceDefaults, and only when
		''' useDatabaseDefaults is True. With False the record is marked new with no defaults
		''' applied.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by three constructors so they all apply defaults in one place before loading or
		''' marking new.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are applied before LoadByKey, which matches keyID against PK_CronogramaPAP, the
		''' one column flagged IsPrimaryKey below.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is expected to be one of the Columns strings, for example Columns.Fase, so it
		''' matches a ColumnName in the schema exactly.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before touching columns; it only delegates to
		''' GetTableSchema, whose guard keeps the build to one pass.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand when BaseSchema is still Nothing, so CreateQuery and the
		''' typed column accessors work before any CronogramaPAP has been constructed.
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
		''' Describes D_CronogramaPAP column by column and registers it with the "SubSonicProvider"
		''' provider. The order of the Add calls fixes the indexes used by the typed column
		''' accessors: 0 for the key through 6 for Fase.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_CronogramaPAP", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is auto-increment and not nullable; it is the only column with
				' IsPrimaryKey set.
				Dim colvarPk_CronogramaPAP As New TableSchema.TableColumn(schema)
				colvarPk_CronogramaPAP.ColumnName = "PK_CronogramaPAP"
				colvarPk_CronogramaPAP.DataType = DbType.Int32
				colvarPk_CronogramaPAP.MaxLength = 0
				colvarPk_CronogramaPAP.AutoIncrement = True
				colvarPk_CronogramaPAP.IsNullable = False
				colvarPk_CronogramaPAP.IsPrimaryKey = True
				colvarPk_CronogramaPAP.IsForeignKey = False
				colvarPk_CronogramaPAP.IsReadOnly = False
				schema.Columns.Add(colvarPk_CronogramaPAP)

				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				' Foreign key to C_Curso, the table the Curso class wraps. It is nullable, so an
				' entry may name no course.
				Dim colvarFk_Curso As New TableSchema.TableColumn(schema)
				colvarFk_Curso.ColumnName = "FK_Curso"
				colvarFk_Curso.DataType = DbType.Int32
				colvarFk_Curso.MaxLength = 0
				colvarFk_Curso.AutoIncrement = False
				colvarFk_Curso.IsNullable = True
				colvarFk_Curso.IsPrimaryKey = False
				colvarFk_Curso.IsForeignKey = True
				colvarFk_Curso.IsReadOnly = False
				colvarFk_Curso.ForeignKeyTableName = "C_Curso"
				schema.Columns.Add(colvarFk_Curso)

				' Foreign key to D_Escola; nullable like FK_Curso.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "D_Escola"
				schema.Columns.Add(colvarFk_Escola)

				' Text capped at 255 characters in this schema, the same cap given to Fase.
				Dim colvarActividade As New TableSchema.TableColumn(schema)
				colvarActividade.ColumnName = "Actividade"
				colvarActividade.DataType = DbType.String
				colvarActividade.MaxLength = 255
				colvarActividade.AutoIncrement = False
				colvarActividade.IsNullable = True
				colvarActividade.IsPrimaryKey = False
				colvarActividade.IsForeignKey = False
				colvarActividade.IsReadOnly = False
				schema.Columns.Add(colvarActividade)

				' A nullable date; the DataLimite property turns a null into 1 January 1900.
				Dim colvarDataLimite As New TableSchema.TableColumn(schema)
				colvarDataLimite.ColumnName = "DataLimite"
				colvarDataLimite.DataType = DbType.DateTime
				colvarDataLimite.MaxLength = 0
				colvarDataLimite.AutoIncrement = False
				colvarDataLimite.IsNullable = True
				colvarDataLimite.IsPrimaryKey = False
				colvarDataLimite.IsForeignKey = False
				colvarDataLimite.IsReadOnly = False
				schema.Columns.Add(colvarDataLimite)

				Dim colvarFase As New TableSchema.TableColumn(schema)
				colvarFase.ColumnName = "Fase"
				colvarFase.DataType = DbType.String
				colvarFase.MaxLength = 255
				colvarFase.AutoIncrement = False
				colvarFase.IsNullable = True
				colvarFase.IsPrimaryKey = False
				colvarFase.IsForeignKey = False
				colvarFase.IsReadOnly = False
				schema.Columns.Add(colvarFase)

				' Kept in BaseSchema, which the Schema property checks. It is also added to the
				' provider under the table name, the same name passed to the Table constructor.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_CronogramaPAP", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema rather than BaseSchema, so a query can be started with no instance
		''' created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer with no null check, since the column is declared not nullable.
		''' </summary>
		<XmlAttribute("Pk_CronogramaPAP")> _
		Public Property Pk_CronogramaPAP() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_CronogramaPAP)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CronogramaPAP, value)
			End Set
		End Property

		''' <summary>
		''' A null AnoLectivo reads as 0, the same as a stored 0; AnoLectivoHasValue is what tells
		''' them apart.
		''' </summary>
		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes a database null. Setting True writes 0 only when the column is
		''' null, so a year already stored, say 2, is kept. After True on a null column, AnoLectivo
		''' reads 0 and HasValue reads True.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_Curso reads as 0; check Fk_CursoHasValue before treating 0 as a course key.
		''' </summary>
		<XmlAttribute("Fk_Curso")> _
		Public Property Fk_Curso() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Curso, value)
			End Set
		End Property

		''' <summary>
		''' Same rule as AnoLectivoHasValue: False clears the column to null, and True fills in 0
		''' only when it is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_CursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
				If Not value Then
					SetColumnValue(Columns.Fk_Curso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Curso, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null reads as 0, as with Fk_Curso.
		''' </summary>
		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		''' <summary>
		''' False clears FK_Escola to null; True writes 0 only if nothing is stored yet.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Actividade")> _
		Public Property Actividade() As String
			Get
				Return GetColumnValue(Of String)(Columns.Actividade)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Actividade, value)
			End Set
		End Property

		''' <summary>
		''' A null deadline reads as 1 January 1900; DataLimiteHasValue separates that from a stored
		''' date.
		''' </summary>
		<XmlAttribute("DataLimite")> _
		Public Property DataLimite() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataLimite)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataLimite, value)
			End Set
		End Property

		''' <summary>
		''' True on a null column writes 1 January 1900, the same date the getter substitutes for
		''' null. DataLimite therefore reads the same before and after; only HasValue changes.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataLimiteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataLimite) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataLimite)
				If Not value Then
					SetColumnValue(Columns.DataLimite, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataLimite, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fase")> _
		Public Property Fase() As String
			Get
				Return GetColumnValue(Of String)(Columns.Fase)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Fase, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional: Columns(0) is correct only while PK_CronogramaPAP is added first in
		''' GetTableSchema. Reordering those Add calls shifts what every accessor here returns.
		''' </summary>
		Public Shared ReadOnly Property Pk_CronogramaPAPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ActividadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DataLimiteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6, the seventh and last column added.
		''' </summary>
		Public Shared ReadOnly Property FaseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings passed to GetColumnValue, SetColumnValue and LoadByParam. Each must
		''' match a ColumnName in GetTableSchema; the property Fk_Curso, for instance, maps to
		''' "FK_Curso".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member; x fills
			''' that role, and callers only use the shared names.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_CronogramaPAP As String = "PK_CronogramaPAP"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_Curso As String = "FK_Curso"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Actividade As String = "Actividade"
			Public Shared DataLimite As String = "DataLimite"
			Public Shared Fase As String = "Fase"
		End Structure
#End Region
	End Class
End Namespace
