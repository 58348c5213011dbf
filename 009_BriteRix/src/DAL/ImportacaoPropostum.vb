Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ImportacaoProposta table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ImportacaoPropostum
		Inherits ActiveRecord(Of ImportacaoPropostum)

#Region ".ctors and Default Settings"
		''' <summary>
		''' A blank record with the class defaults applied and marked new, so Save inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults the column defaults are forced. Without it no defaults are set
		''' at all, since InitSetDefaults is not called here.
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
		''' Loads the row whose primary key PK_ImportacaoProposta equals keyID, after the defaults
		''' are applied.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a column and value instead of the key. columnName takes the stored names held
		''' in the Columns structure.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the schema exists before any column is read or
		''' set.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use when no constructor has run yet.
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
		''' Built once, guarded by IsSchemaInitialized, and registered with the provider under the
		''' name M_ImportacaoProposta so that queries against it resolve. The order in which columns
		''' are added here is the order the typed column properties index into.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_ImportacaoProposta", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity primary key, not nullable and filled by the database on insert.
				Dim colvarPk_ImportacaoProposta As New TableSchema.TableColumn(schema)
				colvarPk_ImportacaoProposta.ColumnName = "PK_ImportacaoProposta"
				colvarPk_ImportacaoProposta.DataType = DbType.Int32
				colvarPk_ImportacaoProposta.MaxLength = 0
				colvarPk_ImportacaoProposta.AutoIncrement = True
				colvarPk_ImportacaoProposta.IsNullable = False
				colvarPk_ImportacaoProposta.IsPrimaryKey = True
				colvarPk_ImportacaoProposta.IsForeignKey = False
				colvarPk_ImportacaoProposta.IsReadOnly = False
				schema.Columns.Add(colvarPk_ImportacaoProposta)

				' Both foreign-key columns are nullable and not flagged IsForeignKey, so the
				' schema declares no relation for SubSonic to follow.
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

				Dim colvarFk_MomentoProposta As New TableSchema.TableColumn(schema)
				colvarFk_MomentoProposta.ColumnName = "FK_MomentoProposta"
				colvarFk_MomentoProposta.DataType = DbType.Int32
				colvarFk_MomentoProposta.MaxLength = 0
				colvarFk_MomentoProposta.AutoIncrement = False
				colvarFk_MomentoProposta.IsNullable = True
				colvarFk_MomentoProposta.IsPrimaryKey = False
				colvarFk_MomentoProposta.IsForeignKey = False
				colvarFk_MomentoProposta.IsReadOnly = False
				schema.Columns.Add(colvarFk_MomentoProposta)

				' Nullable bit column. The property below reads a null as False.
				Dim colvarPropostaIntercalar As New TableSchema.TableColumn(schema)
				colvarPropostaIntercalar.ColumnName = "PropostaIntercalar"
				colvarPropostaIntercalar.DataType = DbType.Boolean
				colvarPropostaIntercalar.MaxLength = 0
				colvarPropostaIntercalar.AutoIncrement = False
				colvarPropostaIntercalar.IsNullable = True
				colvarPropostaIntercalar.IsPrimaryKey = False
				colvarPropostaIntercalar.IsForeignKey = False
				colvarPropostaIntercalar.IsReadOnly = False
				schema.Columns.Add(colvarPropostaIntercalar)

				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("M_ImportacaoProposta", schema)
			End If
		End Sub

		''' <summary>
		''' A SubSonic Query over M_ImportacaoProposta that uses the lazily built schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read without a null check because the key column is not nullable.
		''' </summary>
		<XmlAttribute("Pk_ImportacaoProposta")> _
		Public Property Pk_ImportacaoProposta() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ImportacaoProposta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ImportacaoProposta, value)
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' A null column reads as 0, so 0 and null look the same here, and Fk_TurmaHasValue
				' tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Always stores a value. NULL can only be written through Fk_TurmaHasValue.
				SetColumnValue(Columns.Fk_Turma, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL, and True writes 0 only when the column is null, keeping any
				' existing value. For example, with FK_Turma 12, setting True leaves 12, while
				' setting False and then True gives 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_MomentoProposta")> _
		Public Property Fk_MomentoProposta() As Integer
			Get
				' Same null-as-0 rule as Fk_Turma. Use Fk_MomentoPropostaHasValue to see a NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MomentoProposta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MomentoProposta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MomentoPropostaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MomentoProposta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rules as Fk_TurmaHasValue, with 0 written when True meets a null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MomentoProposta)
				If Not value Then
					SetColumnValue(Columns.Fk_MomentoProposta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MomentoProposta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("PropostaIntercalar")> _
		Public Property PropostaIntercalar() As Boolean
			Get
				' A null column reads as False, the same as a stored False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PropostaIntercalar)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PropostaIntercalar, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PropostaIntercalarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PropostaIntercalar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL, and True writes False only when the column is null, keeping a
				' stored True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PropostaIntercalar)
				If Not value Then
					SetColumnValue(Columns.PropostaIntercalar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PropostaIntercalar, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column properties index the schema by position, with 0 to 3 following the
		''' order GetTableSchema adds the columns, so reordering them there changes what each
		''' property returns.
		''' </summary>
		Public Shared ReadOnly Property Pk_ImportacaoPropostaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MomentoPropostaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property PropostaIntercalarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names as stored in the table. They are the keys GetColumnValue and SetColumnValue
		''' use, and Pk_ImportacaoProposta maps to PK_ImportacaoProposta, which differs only in
		''' letter case.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ImportacaoProposta As String = "PK_ImportacaoProposta"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Fk_MomentoProposta As String = "FK_MomentoProposta"
			Public Shared PropostaIntercalar As String = "PropostaIntercalar"
		End Structure
#End Region
	End Class
End Namespace
