Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_Habilitacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Habilitacao
		Inherits ActiveRecord(Of Habilitacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The standard path for a new M_Habilitacao row: schema first, then SetDefaults, then
		''' MarkNew.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. ForceDefaults is the only default step, and it runs only
		''' when useDatabaseDefaults is True.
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
		''' Loads an existing row by PK_Habilitacao. Unlike the first two constructors, it does not
		''' call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column. Columns.Fk_Matricula with an integer value is a typical pair; the
		''' column string must come from the Columns structure so that it matches a schema name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Delegates to GetTableSchema. Protected Shared, so subclasses and the Schema accessor can
		''' trigger schema building without an instance.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy schema access: if nothing has built the schema yet, this call does, so CreateQuery
		''' and the typed column properties work on a cold start.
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
		''' Builds fifteen column definitions for M_Habilitacao in schema dbo. Their add order fixes
		''' the indexes 0 to 14 that the typed column properties use, so inserting or moving a
		''' column here shifts every index after it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_Habilitacao", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Habilitacao As New TableSchema.TableColumn(schema)
				colvarPk_Habilitacao.ColumnName = "PK_Habilitacao"
				colvarPk_Habilitacao.DataType = DbType.Int32
				colvarPk_Habilitacao.MaxLength = 0
				' The primary key is auto-increment and not nullable, which is why Pk_Habilitacao
				' is read as a plain Integer with no HasValue companion.
				colvarPk_Habilitacao.AutoIncrement = True
				colvarPk_Habilitacao.IsNullable = False
				colvarPk_Habilitacao.IsPrimaryKey = True
				colvarPk_Habilitacao.IsForeignKey = False
				colvarPk_Habilitacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_Habilitacao)

				' The only text column in this table, and the only column given an explicit
				' MaxLength of 50; every other column keeps 0.
				Dim colvarAnoLectivoConclusao As New TableSchema.TableColumn(schema)
				colvarAnoLectivoConclusao.ColumnName = "AnoLectivoConclusao"
				colvarAnoLectivoConclusao.DataType = DbType.String
				colvarAnoLectivoConclusao.MaxLength = 50
				colvarAnoLectivoConclusao.AutoIncrement = False
				colvarAnoLectivoConclusao.IsNullable = True
				colvarAnoLectivoConclusao.IsPrimaryKey = False
				colvarAnoLectivoConclusao.IsForeignKey = False
				colvarAnoLectivoConclusao.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivoConclusao)

				' Fct, Pap, Mcd and the MediaAcessoES and MediaCurso families are all nullable
				' doubles. Their properties map null to 0 and pair with a HasValue property.
				Dim colvarFct As New TableSchema.TableColumn(schema)
				colvarFct.ColumnName = "Fct"
				colvarFct.DataType = DbType.Double
				colvarFct.MaxLength = 0
				colvarFct.AutoIncrement = False
				colvarFct.IsNullable = True
				colvarFct.IsPrimaryKey = False
				colvarFct.IsForeignKey = False
				colvarFct.IsReadOnly = False
				schema.Columns.Add(colvarFct)

				' The only column in this schema flagged as a foreign key, pointing to
				' M_Matricula. It is still nullable, so a habilitacao row can exist with no linked
				' matricula.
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

				' One of two nullable DateTime columns. Their properties use 1 January 1900 as the
				' value shown for null.
				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				Dim colvarPap As New TableSchema.TableColumn(schema)
				colvarPap.ColumnName = "Pap"
				colvarPap.DataType = DbType.Double
				colvarPap.MaxLength = 0
				colvarPap.AutoIncrement = False
				colvarPap.IsNullable = True
				colvarPap.IsPrimaryKey = False
				colvarPap.IsForeignKey = False
				colvarPap.IsReadOnly = False
				schema.Columns.Add(colvarPap)

				' TermoFolha and TermoLivro are nullable integers and follow the same 0-for-null
				' pattern as Fk_Matricula.
				Dim colvarTermoFolha As New TableSchema.TableColumn(schema)
				colvarTermoFolha.ColumnName = "TermoFolha"
				colvarTermoFolha.DataType = DbType.Int32
				colvarTermoFolha.MaxLength = 0
				colvarTermoFolha.AutoIncrement = False
				colvarTermoFolha.IsNullable = True
				colvarTermoFolha.IsPrimaryKey = False
				colvarTermoFolha.IsForeignKey = False
				colvarTermoFolha.IsReadOnly = False
				schema.Columns.Add(colvarTermoFolha)

				Dim colvarTermoLivro As New TableSchema.TableColumn(schema)
				colvarTermoLivro.ColumnName = "TermoLivro"
				colvarTermoLivro.DataType = DbType.Int32
				colvarTermoLivro.MaxLength = 0
				colvarTermoLivro.AutoIncrement = False
				colvarTermoLivro.IsNullable = True
				colvarTermoLivro.IsPrimaryKey = False
				colvarTermoLivro.IsForeignKey = False
				colvarTermoLivro.IsReadOnly = False
				schema.Columns.Add(colvarTermoLivro)

				Dim colvarDataCartaCurso As New TableSchema.TableColumn(schema)
				colvarDataCartaCurso.ColumnName = "DataCartaCurso"
				colvarDataCartaCurso.DataType = DbType.DateTime
				colvarDataCartaCurso.MaxLength = 0
				colvarDataCartaCurso.AutoIncrement = False
				colvarDataCartaCurso.IsNullable = True
				colvarDataCartaCurso.IsPrimaryKey = False
				colvarDataCartaCurso.IsForeignKey = False
				colvarDataCartaCurso.IsReadOnly = False
				schema.Columns.Add(colvarDataCartaCurso)

				Dim colvarMcd As New TableSchema.TableColumn(schema)
				colvarMcd.ColumnName = "Mcd"
				colvarMcd.DataType = DbType.Double
				colvarMcd.MaxLength = 0
				colvarMcd.AutoIncrement = False
				colvarMcd.IsNullable = True
				colvarMcd.IsPrimaryKey = False
				colvarMcd.IsForeignKey = False
				colvarMcd.IsReadOnly = False
				schema.Columns.Add(colvarMcd)

				' The column name here is MCD_DecLei139, upper case, while the property and XML
				' attribute are spelled Mcd_DecLei139. Columns.Mcd_DecLei139 carries the
				' upper-case form that matches this definition.
				Dim colvarMcd_DecLei139 As New TableSchema.TableColumn(schema)
				colvarMcd_DecLei139.ColumnName = "MCD_DecLei139"
				colvarMcd_DecLei139.DataType = DbType.Double
				colvarMcd_DecLei139.MaxLength = 0
				colvarMcd_DecLei139.AutoIncrement = False
				colvarMcd_DecLei139.IsNullable = True
				colvarMcd_DecLei139.IsPrimaryKey = False
				colvarMcd_DecLei139.IsForeignKey = False
				colvarMcd_DecLei139.IsReadOnly = False
				schema.Columns.Add(colvarMcd_DecLei139)

				Dim colvarMediaAcessoES As New TableSchema.TableColumn(schema)
				colvarMediaAcessoES.ColumnName = "MediaAcessoES"
				colvarMediaAcessoES.DataType = DbType.Double
				colvarMediaAcessoES.MaxLength = 0
				colvarMediaAcessoES.AutoIncrement = False
				colvarMediaAcessoES.IsNullable = True
				colvarMediaAcessoES.IsPrimaryKey = False
				colvarMediaAcessoES.IsForeignKey = False
				colvarMediaAcessoES.IsReadOnly = False
				schema.Columns.Add(colvarMediaAcessoES)

				Dim colvarMediaAcessoES_DecLei139 As New TableSchema.TableColumn(schema)
				colvarMediaAcessoES_DecLei139.ColumnName = "MediaAcessoES_DecLei139"
				colvarMediaAcessoES_DecLei139.DataType = DbType.Double
				colvarMediaAcessoES_DecLei139.MaxLength = 0
				colvarMediaAcessoES_DecLei139.AutoIncrement = False
				colvarMediaAcessoES_DecLei139.IsNullable = True
				colvarMediaAcessoES_DecLei139.IsPrimaryKey = False
				colvarMediaAcessoES_DecLei139.IsForeignKey = False
				colvarMediaAcessoES_DecLei139.IsReadOnly = False
				schema.Columns.Add(colvarMediaAcessoES_DecLei139)

				Dim colvarMediaCurso As New TableSchema.TableColumn(schema)
				colvarMediaCurso.ColumnName = "MediaCurso"
				colvarMediaCurso.DataType = DbType.Double
				colvarMediaCurso.MaxLength = 0
				colvarMediaCurso.AutoIncrement = False
				colvarMediaCurso.IsNullable = True
				colvarMediaCurso.IsPrimaryKey = False
				colvarMediaCurso.IsForeignKey = False
				colvarMediaCurso.IsReadOnly = False
				schema.Columns.Add(colvarMediaCurso)

				Dim colvarMediaCurso_DecLei139 As New TableSchema.TableColumn(schema)
				colvarMediaCurso_DecLei139.ColumnName = "MediaCurso_DecLei139"
				colvarMediaCurso_DecLei139.DataType = DbType.Double
				colvarMediaCurso_DecLei139.MaxLength = 0
				colvarMediaCurso_DecLei139.AutoIncrement = False
				colvarMediaCurso_DecLei139.IsNullable = True
				colvarMediaCurso_DecLei139.IsPrimaryKey = False
				colvarMediaCurso_DecLei139.IsForeignKey = False
				colvarMediaCurso_DecLei139.IsReadOnly = False
				schema.Columns.Add(colvarMediaCurso_DecLei139)

				' Stores the finished schema for the Schema accessor and registers it with the
				' SubSonicProvider provider under M_Habilitacao.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("M_Habilitacao", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through the Schema property rather than BaseSchema directly, so a query can be
		''' created even before any instance has built the schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A non-nullable key, read directly as Integer without a null check.
		''' </summary>
		<XmlAttribute("Pk_Habilitacao")> _
		Public Property Pk_Habilitacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Habilitacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Habilitacao, value)
			End Set
		End Property

		''' <summary>
		''' A nullable string column returned as is: a database null reaches the caller as Nothing,
		''' not as an empty string.
		''' </summary>
		<XmlAttribute("AnoLectivoConclusao")> _
		Public Property AnoLectivoConclusao() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLectivoConclusao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLectivoConclusao, value)
			End Set
		End Property

		''' <summary>
		''' Null is reported as 0, so a null Fct and a stored 0.0 look the same here; FctHasValue
		''' distinguishes them.
		''' </summary>
		<XmlAttribute("Fct")> _
		Public Property Fct() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Fct)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Fct, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. Only the Fct attribute is serialized, and it carries 0 for a null
		''' column, so the null state is not part of the XML form. Setting True on a null column
		''' stores 0, and setting False stores Nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property FctHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Fct) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Fct)
				If Not value Then
					SetColumnValue(Columns.Fct, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fct, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null link to M_Matricula reads as 0, and assigning 0 stores 0 as the key value, not a
		''' null.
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

		''' <summary>
		''' To clear the link, set Fk_MatriculaHasValue = False, which writes Nothing. Setting it
		''' True on a null column writes 0, and on a column holding, for example, 42, it keeps 42.
		''' </summary>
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

		''' <summary>
		''' A null ModifiedOn is returned as 1900-01-01 00:00, so callers that compare dates see
		''' that fixed value rather than DateTime.MinValue.
		''' </summary>
		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores the same 1900-01-01 value the getter reports, so
		''' get and set stay consistent. An existing timestamp is never overwritten by setting True.
		''' </summary>
		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same 0-for-null mapping as Fct. Pap is stored as a double, so fractional values
		''' round-trip unchanged.
		''' </summary>
		<XmlAttribute("Pap")> _
		Public Property Pap() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Pap)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Pap, value)
			End Set
		End Property

		''' <summary>
		''' Getting it reads the column as a nullable double and checks it for Nothing. Setting it
		''' only ever writes Nothing or 0, never another value.
		''' </summary>
		<XmlIgnore()> _
		Public Property PapHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Pap) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Pap)
				If Not value Then
					SetColumnValue(Columns.Pap, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pap, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The getter reads a nullable integer and returns 0 when it is null; the setter always
		''' stores the given integer, including 0.
		''' </summary>
		<XmlAttribute("TermoFolha")> _
		Public Property TermoFolha() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TermoFolha)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TermoFolha, value)
			End Set
		End Property

		''' <summary>
		''' Example: TermoFolha null → TermoFolhaHasValue False and TermoFolha 0. Setting TermoFolha
		''' = 7 makes HasValue True. Setting HasValue True afterwards leaves 7 in place.
		''' </summary>
		<XmlIgnore()> _
		Public Property TermoFolhaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TermoFolha) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TermoFolha)
				If Not value Then
					SetColumnValue(Columns.TermoFolha, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TermoFolha, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Paired with TermoFolha and built the same way: an integer column that reads 0 when null.
		''' </summary>
		<XmlAttribute("TermoLivro")> _
		Public Property TermoLivro() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TermoLivro)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TermoLivro, value)
			End Set
		End Property

		''' <summary>
		''' Setting True fills only a missing value, with 0. Setting False clears the column to
		''' Nothing whatever it held before.
		''' </summary>
		<XmlIgnore()> _
		Public Property TermoLivroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TermoLivro) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TermoLivro)
				If Not value Then
					SetColumnValue(Columns.TermoLivro, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TermoLivro, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same 1900-01-01 placeholder as ModifiedOn. A DataCartaCurso of that date cannot be told
		''' apart from a null without DataCartaCursoHasValue.
		''' </summary>
		<XmlAttribute("DataCartaCurso")> _
		Public Property DataCartaCurso() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataCartaCurso)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataCartaCurso, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized. Setting True on a null column stores 1900-01-01, which matches what the
		''' getter already returned for null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataCartaCursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataCartaCurso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataCartaCurso)
				If Not value Then
					SetColumnValue(Columns.DataCartaCurso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataCartaCurso, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Mcd reads 0 when null. It has a separate MCD_DecLei139 counterpart stored in its own
		''' column, and the two are never derived from each other here.
		''' </summary>
		<XmlAttribute("Mcd")> _
		Public Property Mcd() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Mcd)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Mcd, value)
			End Set
		End Property

		''' <summary>
		''' Reads the column as a nullable double and reports whether it is set. The setter only
		''' toggles between null and 0 when the column is empty.
		''' </summary>
		<XmlIgnore()> _
		Public Property McdHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Mcd) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Mcd)
				If Not value Then
					SetColumnValue(Columns.Mcd, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mcd, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Goes through Columns.Mcd_DecLei139, which holds the upper-case MCD_DecLei139 name used
		''' in the schema, even though the property and XML attribute use Mcd_.
		''' </summary>
		<XmlAttribute("Mcd_DecLei139")> _
		Public Property Mcd_DecLei139() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Mcd_DecLei139)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Mcd_DecLei139, value)
			End Set
		End Property

		''' <summary>
		''' Same null handling as the other HasValue properties. Setting False writes Nothing to
		''' MCD_DecLei139.
		''' </summary>
		<XmlIgnore()> _
		Public Property Mcd_DecLei139HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Mcd_DecLei139) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Mcd_DecLei139)
				If Not value Then
					SetColumnValue(Columns.Mcd_DecLei139, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mcd_DecLei139, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable double, 0 when null. Kept in a separate column from MediaAcessoES_DecLei139,
		''' and this class does not compute one from the other.
		''' </summary>
		<XmlAttribute("MediaAcessoES")> _
		Public Property MediaAcessoES() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.MediaAcessoES)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.MediaAcessoES, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML serialization. Setting True on a null column stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property MediaAcessoESHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.MediaAcessoES) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.MediaAcessoES)
				If Not value Then
					SetColumnValue(Columns.MediaAcessoES, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MediaAcessoES, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Read and written through its own column string, MediaAcessoES_DecLei139, whose spelling
		''' matches the schema exactly.
		''' </summary>
		<XmlAttribute("MediaAcessoES_DecLei139")> _
		Public Property MediaAcessoES_DecLei139() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.MediaAcessoES_DecLei139)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.MediaAcessoES_DecLei139, value)
			End Set
		End Property

		''' <summary>
		''' Example: with the column null, setting this True stores 0 and MediaAcessoES_DecLei139
		''' returns 0. Setting it False restores the null.
		''' </summary>
		<XmlIgnore()> _
		Public Property MediaAcessoES_DecLei139HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.MediaAcessoES_DecLei139) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.MediaAcessoES_DecLei139)
				If Not value Then
					SetColumnValue(Columns.MediaAcessoES_DecLei139, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MediaAcessoES_DecLei139, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null MediaCurso returns 0. The setter stores any Double passed, including 0, as a real
		''' value.
		''' </summary>
		<XmlAttribute("MediaCurso")> _
		Public Property MediaCurso() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.MediaCurso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.MediaCurso, value)
			End Set
		End Property

		''' <summary>
		''' Tells a stored 0 apart from null. Setting True never changes an existing value.
		''' </summary>
		<XmlIgnore()> _
		Public Property MediaCursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.MediaCurso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.MediaCurso)
				If Not value Then
					SetColumnValue(Columns.MediaCurso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MediaCurso, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The last column in the schema, index 14, read with the same nullable-to-0 mapping as the
		''' other doubles.
		''' </summary>
		<XmlAttribute("MediaCurso_DecLei139")> _
		Public Property MediaCurso_DecLei139() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.MediaCurso_DecLei139)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.MediaCurso_DecLei139, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes Nothing to MediaCurso_DecLei139. Setting True writes 0 only if it
		''' is currently null.
		''' </summary>
		<XmlIgnore()> _
		Public Property MediaCurso_DecLei139HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.MediaCurso_DecLei139) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.MediaCurso_DecLei139)
				If Not value Then
					SetColumnValue(Columns.MediaCurso_DecLei139, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MediaCurso_DecLei139, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed column accessors return schema entries by position, 0 to 14, in the exact order
		''' GetTableSchema adds them.
		''' </summary>
		Public Shared ReadOnly Property Pk_HabilitacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoConclusaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property FctColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is FK_Matricula, the fourth column added, after PK_Habilitacao,
		''' AnoLectivoConclusao and Fct.
		''' </summary>
		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property PapColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property TermoFolhaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property TermoLivroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property DataCartaCursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property McdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Mcd_DecLei139Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property MediaAcessoESColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property MediaAcessoES_DecLei139Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property MediaCursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Index 14 is the last column added. Adding a column earlier in GetTableSchema would make
		''' this return a different column.
		''' </summary>
		Public Shared ReadOnly Property MediaCurso_DecLei139Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x satisfies the VB rule that a Structure needs an instance member. The shared strings
		''' are the only column names the properties use, so each must equal its ColumnName in
		''' GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Habilitacao As String = "PK_Habilitacao"
			Public Shared AnoLectivoConclusao As String = "AnoLectivoConclusao"
			Public Shared Fct As String = "Fct"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared Pap As String = "Pap"
			Public Shared TermoFolha As String = "TermoFolha"
			Public Shared TermoLivro As String = "TermoLivro"
			Public Shared DataCartaCurso As String = "DataCartaCurso"
			Public Shared Mcd As String = "Mcd"
			''' <summary>
			''' This value is upper-case MCD_, unlike the field name, because it has to match the
			''' ColumnName set in GetTableSchema.
			''' </summary>
			Public Shared Mcd_DecLei139 As String = "MCD_DecLei139"
			Public Shared MediaAcessoES As String = "MediaAcessoES"
			Public Shared MediaAcessoES_DecLei139 As String = "MediaAcessoES_DecLei139"
			Public Shared MediaCurso As String = "MediaCurso"
			Public Shared MediaCurso_DecLei139 As String = "MediaCurso_DecLei139"
		End Structure
#End Region
	End Class
End Namespace
