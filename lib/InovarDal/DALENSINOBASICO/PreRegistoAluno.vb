Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_PreRegistoAluno table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PreRegistoAluno
		Inherits ActiveRecord(Of PreRegistoAluno)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank M_PreRegistoAluno row marked as new. Defaults are applied only after
		''' SetSQLProps has made the 17-column schema available.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, the record starts with no defaults. With True, ForceDefaults applies them in
		''' place of SetDefaults before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Called by three of the four constructors; the useDatabaseDefaults constructor is the one
		''' that skips it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' keyID is matched against PK_PreRegistoAluno, the only primary-key column, after the
		''' schema and defaults are in place.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName can be any of the 17 names in Columns, for example Columns.NProcesso, since
		''' LoadByParam receives the name as written.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point that makes sure GetTableSchema has run. Constructors and the Schema
		''' getter both go through it.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Returns the cached BaseSchema, building it on first use when no instance has been
		''' created yet.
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
		''' Seventeen columns are added in the fixed order that the typed accessors index from 0 to
		''' 16. That order is the key, AnoAnterior, AnoLectivo, seven string columns, Transita at
		''' 11, Distrito, Concelho, Id_TipoDocID at 14, then CodMisiEscolaOrigem and
		''' NomeEscolaOrigem at 15 and 16.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_PreRegistoAluno", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is auto-incremented and not nullable, so its value comes from the
				' database rather than from the caller.
				Dim colvarPk_PreRegistoAluno As New TableSchema.TableColumn(schema)
				colvarPk_PreRegistoAluno.ColumnName = "PK_PreRegistoAluno"
				colvarPk_PreRegistoAluno.DataType = DbType.Int32
				colvarPk_PreRegistoAluno.MaxLength = 0
				colvarPk_PreRegistoAluno.AutoIncrement = True
				colvarPk_PreRegistoAluno.IsNullable = False
				colvarPk_PreRegistoAluno.IsPrimaryKey = True
				colvarPk_PreRegistoAluno.IsForeignKey = False
				colvarPk_PreRegistoAluno.IsReadOnly = False
				schema.Columns.Add(colvarPk_PreRegistoAluno)

				' AnoAnterior and AnoLectivo are nullable Int32 columns. Their properties read
				' NULL as 0 and each has a HasValue companion.
				Dim colvarAnoAnterior As New TableSchema.TableColumn(schema)
				colvarAnoAnterior.ColumnName = "AnoAnterior"
				colvarAnoAnterior.DataType = DbType.Int32
				colvarAnoAnterior.MaxLength = 0
				colvarAnoAnterior.AutoIncrement = False
				colvarAnoAnterior.IsNullable = True
				colvarAnoAnterior.IsPrimaryKey = False
				colvarAnoAnterior.IsForeignKey = False
				colvarAnoAnterior.IsReadOnly = False
				schema.Columns.Add(colvarAnoAnterior)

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

				' The string columns are declared with MaxLength 0 and IsNullable True. Their
				' properties pass values straight through GetColumnValue(Of String), with none of
				' the NULL substitution the integer and Boolean properties apply.
				Dim colvarDocID As New TableSchema.TableColumn(schema)
				colvarDocID.ColumnName = "DocID"
				colvarDocID.DataType = DbType.String
				colvarDocID.MaxLength = 0
				colvarDocID.AutoIncrement = False
				colvarDocID.IsNullable = True
				colvarDocID.IsPrimaryKey = False
				colvarDocID.IsForeignKey = False
				colvarDocID.IsReadOnly = False
				schema.Columns.Add(colvarDocID)

				Dim colvarFreguesia As New TableSchema.TableColumn(schema)
				colvarFreguesia.ColumnName = "Freguesia"
				colvarFreguesia.DataType = DbType.String
				colvarFreguesia.MaxLength = 0
				colvarFreguesia.AutoIncrement = False
				colvarFreguesia.IsNullable = True
				colvarFreguesia.IsPrimaryKey = False
				colvarFreguesia.IsForeignKey = False
				colvarFreguesia.IsReadOnly = False
				schema.Columns.Add(colvarFreguesia)

				Dim colvarLei As New TableSchema.TableColumn(schema)
				colvarLei.ColumnName = "Lei"
				colvarLei.DataType = DbType.String
				colvarLei.MaxLength = 0
				colvarLei.AutoIncrement = False
				colvarLei.IsNullable = True
				colvarLei.IsPrimaryKey = False
				colvarLei.IsForeignKey = False
				colvarLei.IsReadOnly = False
				schema.Columns.Add(colvarLei)

				' Leii is a separate column from Lei, and the two sit at indexes 5 and 6.
				Dim colvarLeii As New TableSchema.TableColumn(schema)
				colvarLeii.ColumnName = "Leii"
				colvarLeii.DataType = DbType.String
				colvarLeii.MaxLength = 0
				colvarLeii.AutoIncrement = False
				colvarLeii.IsNullable = True
				colvarLeii.IsPrimaryKey = False
				colvarLeii.IsForeignKey = False
				colvarLeii.IsReadOnly = False
				schema.Columns.Add(colvarLeii)

				Dim colvarNProcesso As New TableSchema.TableColumn(schema)
				colvarNProcesso.ColumnName = "NProcesso"
				colvarNProcesso.DataType = DbType.String
				colvarNProcesso.MaxLength = 0
				colvarNProcesso.AutoIncrement = False
				colvarNProcesso.IsNullable = True
				colvarNProcesso.IsPrimaryKey = False
				colvarNProcesso.IsForeignKey = False
				colvarNProcesso.IsReadOnly = False
				schema.Columns.Add(colvarNProcesso)

				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 0
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				' RMDesc and Rm below are two distinct string columns at indexes 9 and 10.
				Dim colvarRMDesc As New TableSchema.TableColumn(schema)
				colvarRMDesc.ColumnName = "RMDesc"
				colvarRMDesc.DataType = DbType.String
				colvarRMDesc.MaxLength = 0
				colvarRMDesc.AutoIncrement = False
				colvarRMDesc.IsNullable = True
				colvarRMDesc.IsPrimaryKey = False
				colvarRMDesc.IsForeignKey = False
				colvarRMDesc.IsReadOnly = False
				schema.Columns.Add(colvarRMDesc)

				Dim colvarRm As New TableSchema.TableColumn(schema)
				colvarRm.ColumnName = "Rm"
				colvarRm.DataType = DbType.String
				colvarRm.MaxLength = 0
				colvarRm.AutoIncrement = False
				colvarRm.IsNullable = True
				colvarRm.IsPrimaryKey = False
				colvarRm.IsForeignKey = False
				colvarRm.IsReadOnly = False
				schema.Columns.Add(colvarRm)

				' Transita is the only Boolean column in the table. Its property reads NULL as
				' False.
				Dim colvarTransita As New TableSchema.TableColumn(schema)
				colvarTransita.ColumnName = "Transita"
				colvarTransita.DataType = DbType.Boolean
				colvarTransita.MaxLength = 0
				colvarTransita.AutoIncrement = False
				colvarTransita.IsNullable = True
				colvarTransita.IsPrimaryKey = False
				colvarTransita.IsForeignKey = False
				colvarTransita.IsReadOnly = False
				schema.Columns.Add(colvarTransita)

				Dim colvarDistrito As New TableSchema.TableColumn(schema)
				colvarDistrito.ColumnName = "Distrito"
				colvarDistrito.DataType = DbType.String
				colvarDistrito.MaxLength = 0
				colvarDistrito.AutoIncrement = False
				colvarDistrito.IsNullable = True
				colvarDistrito.IsPrimaryKey = False
				colvarDistrito.IsForeignKey = False
				colvarDistrito.IsReadOnly = False
				schema.Columns.Add(colvarDistrito)

				Dim colvarConcelho As New TableSchema.TableColumn(schema)
				colvarConcelho.ColumnName = "Concelho"
				colvarConcelho.DataType = DbType.String
				colvarConcelho.MaxLength = 0
				colvarConcelho.AutoIncrement = False
				colvarConcelho.IsNullable = True
				colvarConcelho.IsPrimaryKey = False
				colvarConcelho.IsForeignKey = False
				colvarConcelho.IsReadOnly = False
				schema.Columns.Add(colvarConcelho)

				' Id_TipoDocID is an Int32 among the string columns, so unlike its neighbours it
				' gets a HasValue companion property.
				Dim colvarId_TipoDocID As New TableSchema.TableColumn(schema)
				colvarId_TipoDocID.ColumnName = "Id_TipoDocID"
				colvarId_TipoDocID.DataType = DbType.Int32
				colvarId_TipoDocID.MaxLength = 0
				colvarId_TipoDocID.AutoIncrement = False
				colvarId_TipoDocID.IsNullable = True
				colvarId_TipoDocID.IsPrimaryKey = False
				colvarId_TipoDocID.IsForeignKey = False
				colvarId_TipoDocID.IsReadOnly = False
				schema.Columns.Add(colvarId_TipoDocID)

				Dim colvarCodMisiEscolaOrigem As New TableSchema.TableColumn(schema)
				colvarCodMisiEscolaOrigem.ColumnName = "CodMisiEscolaOrigem"
				colvarCodMisiEscolaOrigem.DataType = DbType.String
				colvarCodMisiEscolaOrigem.MaxLength = 0
				colvarCodMisiEscolaOrigem.AutoIncrement = False
				colvarCodMisiEscolaOrigem.IsNullable = True
				colvarCodMisiEscolaOrigem.IsPrimaryKey = False
				colvarCodMisiEscolaOrigem.IsForeignKey = False
				colvarCodMisiEscolaOrigem.IsReadOnly = False
				schema.Columns.Add(colvarCodMisiEscolaOrigem)

				Dim colvarNomeEscolaOrigem As New TableSchema.TableColumn(schema)
				colvarNomeEscolaOrigem.ColumnName = "NomeEscolaOrigem"
				colvarNomeEscolaOrigem.DataType = DbType.String
				colvarNomeEscolaOrigem.MaxLength = 0
				colvarNomeEscolaOrigem.AutoIncrement = False
				colvarNomeEscolaOrigem.IsNullable = True
				colvarNomeEscolaOrigem.IsPrimaryKey = False
				colvarNomeEscolaOrigem.IsForeignKey = False
				colvarNomeEscolaOrigem.IsReadOnly = False
				schema.Columns.Add(colvarNomeEscolaOrigem)

				' Once BaseSchema is set, later calls to Schema return this instance without
				' rebuilding it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_PreRegistoAluno", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a Query over M_PreRegistoAluno, creating the schema first if nothing has done so
		''' yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer because the key column is declared non-nullable.
		''' </summary>
		<XmlAttribute("Pk_PreRegistoAluno")> _
		Public Property Pk_PreRegistoAluno() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PreRegistoAluno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PreRegistoAluno, value)
			End Set
		End Property

		''' <summary>
		''' Example: a NULL AnoAnterior reads 0, and AnoAnteriorHasValue reads False. A stored 2
		''' reads 2 and True.
		''' </summary>
		<XmlAttribute("AnoAnterior")> _
		Public Property AnoAnterior() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoAnterior)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoAnterior, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes NULL. Setting True writes 0 only when the column is NULL and leaves
		''' any existing year untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoAnteriorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoAnterior) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoAnterior)
				If Not value Then
					SetColumnValue(Columns.AnoAnterior, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoAnterior, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL AnoLectivo is indistinguishable from 0 through this getter; AnoLectivoHasValue
		''' separates the two cases.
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
		''' DocID is held as text, while Id_TipoDocID is a separate integer column. The two are set
		''' independently.
		''' </summary>
		<XmlAttribute("DocID")> _
		Public Property DocID() As String
			Get
				Return GetColumnValue(Of String)(Columns.DocID)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DocID, value)
			End Set
		End Property

		<XmlAttribute("Freguesia")> _
		Public Property Freguesia() As String
			Get
				Return GetColumnValue(Of String)(Columns.Freguesia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Freguesia, value)
			End Set
		End Property

		<XmlAttribute("Lei")> _
		Public Property Lei() As String
			Get
				Return GetColumnValue(Of String)(Columns.Lei)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Lei, value)
			End Set
		End Property

		''' <summary>
		''' Lei and Leii map to different columns, so keep their Columns names distinct when
		''' editing.
		''' </summary>
		<XmlAttribute("Leii")> _
		Public Property Leii() As String
			Get
				Return GetColumnValue(Of String)(Columns.Leii)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Leii, value)
			End Set
		End Property

		<XmlAttribute("NProcesso")> _
		Public Property NProcesso() As String
			Get
				Return GetColumnValue(Of String)(Columns.NProcesso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NProcesso, value)
			End Set
		End Property

		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property

		<XmlAttribute("RMDesc")> _
		Public Property RMDesc() As String
			Get
				Return GetColumnValue(Of String)(Columns.RMDesc)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.RMDesc, value)
			End Set
		End Property

		''' <summary>
		''' Rm and RMDesc map to different columns, and each must match its schema spelling exactly.
		''' </summary>
		<XmlAttribute("Rm")> _
		Public Property Rm() As String
			Get
				Return GetColumnValue(Of String)(Columns.Rm)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Rm, value)
			End Set
		End Property

		''' <summary>
		''' A NULL Transita reads False, the same as a stored False. TransitaHasValue is the way to
		''' tell them apart.
		''' </summary>
		<XmlAttribute("Transita")> _
		Public Property Transita() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Transita)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Transita, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column writes False, so the column becomes non-NULL while
		''' Transita still reads False. Setting False clears it back to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property TransitaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Transita) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Transita)
				If Not value Then
					SetColumnValue(Columns.Transita, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Transita, False)
				End If
			End Set
		End Property

		<XmlAttribute("Distrito")> _
		Public Property Distrito() As String
			Get
				Return GetColumnValue(Of String)(Columns.Distrito)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Distrito, value)
			End Set
		End Property

		<XmlAttribute("Concelho")> _
		Public Property Concelho() As String
			Get
				Return GetColumnValue(Of String)(Columns.Concelho)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Concelho, value)
			End Set
		End Property

		''' <summary>
		''' A NULL Id_TipoDocID reads as 0 here, so check Id_TipoDocIDHasValue before treating 0 as
		''' a stored type.
		''' </summary>
		<XmlAttribute("Id_TipoDocID")> _
		Public Property Id_TipoDocID() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_TipoDocID)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_TipoDocID, value)
			End Set
		End Property

		''' <summary>
		''' This follows the same two-case setter as the other HasValue properties: False clears to
		''' NULL, and True fills 0 only over NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_TipoDocIDHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_TipoDocID) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_TipoDocID)
				If Not value Then
					SetColumnValue(Columns.Id_TipoDocID, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_TipoDocID, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Passed through unchanged as a string. It has no length limit in the schema because
		''' MaxLength is 0.
		''' </summary>
		<XmlAttribute("CodMisiEscolaOrigem")> _
		Public Property CodMisiEscolaOrigem() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodMisiEscolaOrigem)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodMisiEscolaOrigem, value)
			End Set
		End Property

		<XmlAttribute("NomeEscolaOrigem")> _
		Public Property NomeEscolaOrigem() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeEscolaOrigem)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeEscolaOrigem, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The lookup is by position. Index 0 is the key only because GetTableSchema adds that
		''' column first.
		''' </summary>
		Public Shared ReadOnly Property Pk_PreRegistoAlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoAnteriorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DocIDColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property FreguesiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property LeiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property LeiiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NProcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property RMDescColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property RmColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Columns(11) is Transita. Inserting a column before it in GetTableSchema would make this
		''' accessor return a different column.
		''' </summary>
		Public Shared ReadOnly Property TransitaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property DistritoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property ConcelhoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Index 14 follows Concelho at 13 in the schema order.
		''' </summary>
		Public Shared ReadOnly Property Id_TipoDocIDColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property CodMisiEscolaOrigemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		''' <summary>
		''' This is the final index, 16, of the 17 columns.
		''' </summary>
		Public Shared ReadOnly Property NomeEscolaOrigemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x is the instance member a Visual Basic structure requires. The column names are all
		''' shared strings.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' Each string must equal the ColumnName set in GetTableSchema, because GetColumnValue
			''' and SetColumnValue look columns up by these names.
			''' </summary>
			Public Shared Pk_PreRegistoAluno As String = "PK_PreRegistoAluno"
			Public Shared AnoAnterior As String = "AnoAnterior"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared DocID As String = "DocID"
			Public Shared Freguesia As String = "Freguesia"
			Public Shared Lei As String = "Lei"
			Public Shared Leii As String = "Leii"
			Public Shared NProcesso As String = "NProcesso"
			Public Shared Nome As String = "Nome"
			Public Shared RMDesc As String = "RMDesc"
			''' <summary>
			''' Rm and RMDesc differ only by case and suffix, and each must keep the exact schema
			''' spelling.
			''' </summary>
			Public Shared Rm As String = "Rm"
			Public Shared Transita As String = "Transita"
			Public Shared Distrito As String = "Distrito"
			Public Shared Concelho As String = "Concelho"
			Public Shared Id_TipoDocID As String = "Id_TipoDocID"
			Public Shared CodMisiEscolaOrigem As String = "CodMisiEscolaOrigem"
			Public Shared NomeEscolaOrigem As String = "NomeEscolaOrigem"
		End Structure
#End Region
	End Class
End Namespace
