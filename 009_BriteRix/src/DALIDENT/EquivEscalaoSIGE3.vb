Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_EquivEscalaoSIGE3 table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EquivEscalaoSIGE3
		Inherits ActiveRecord(Of EquivEscalaoSIGE3)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record: the schema is ensured, SetDefaults runs, and MarkNew makes a
		''' later save insert a row with a database-generated key.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True pulls database defaults through ForceDefaults. False applies no defaults, so
		''' SetDefaults is skipped, unlike the parameterless constructor.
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
		''' Loads the row whose PK_EquivEscalaoSIGE3 equals keyID, after the schema has been built.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column, for example New EquivEscalaoSIGE3(Columns.AnoLectivo, 2) reads a
		''' row with AnoLectivo = 2.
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
		''' Builds the schema lazily when a shared member such as CreateQuery is used before any
		''' instance exists.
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
		''' Builds the table only once, since IsSchemaInitialized skips later calls. The Add order
		''' fixes the indexes the typed column properties use.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Binds the table to the SubSonicProviderIdentificacao provider, shared with
				' DALIDENT.DB and BoletimVacina.
				Dim schema As New TableSchema.Table("D_EquivEscalaoSIGE3", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_EquivEscalaoSIGE3 As New TableSchema.TableColumn(schema)
				colvarPk_EquivEscalaoSIGE3.ColumnName = "PK_EquivEscalaoSIGE3"
				colvarPk_EquivEscalaoSIGE3.DataType = DbType.Int32
				colvarPk_EquivEscalaoSIGE3.MaxLength = 0
				' The database generates the key, so a new record gets its key only on save.
				colvarPk_EquivEscalaoSIGE3.AutoIncrement = True
				colvarPk_EquivEscalaoSIGE3.IsNullable = False
				colvarPk_EquivEscalaoSIGE3.IsPrimaryKey = True
				colvarPk_EquivEscalaoSIGE3.IsForeignKey = False
				colvarPk_EquivEscalaoSIGE3.IsReadOnly = False
				schema.Columns.Add(colvarPk_EquivEscalaoSIGE3)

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

				Dim colvarEscalaoNormalSIGE3 As New TableSchema.TableColumn(schema)
				colvarEscalaoNormalSIGE3.ColumnName = "EscalaoNormalSIGE3"
				colvarEscalaoNormalSIGE3.DataType = DbType.String
				' This is the only text column, limited to 50 characters.
				colvarEscalaoNormalSIGE3.MaxLength = 50
				colvarEscalaoNormalSIGE3.AutoIncrement = False
				colvarEscalaoNormalSIGE3.IsNullable = True
				colvarEscalaoNormalSIGE3.IsPrimaryKey = False
				colvarEscalaoNormalSIGE3.IsForeignKey = False
				colvarEscalaoNormalSIGE3.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoNormalSIGE3)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarIDEscalaoNormalSIGE3 As New TableSchema.TableColumn(schema)
				colvarIDEscalaoNormalSIGE3.ColumnName = "IDEscalaoNormalSIGE3"
				colvarIDEscalaoNormalSIGE3.DataType = DbType.Int32
				colvarIDEscalaoNormalSIGE3.MaxLength = 0
				colvarIDEscalaoNormalSIGE3.AutoIncrement = False
				colvarIDEscalaoNormalSIGE3.IsNullable = True
				colvarIDEscalaoNormalSIGE3.IsPrimaryKey = False
				colvarIDEscalaoNormalSIGE3.IsForeignKey = False
				colvarIDEscalaoNormalSIGE3.IsReadOnly = False
				schema.Columns.Add(colvarIDEscalaoNormalSIGE3)

				' Registering the schema under D_EquivEscalaoSIGE3 lets provider-level queries
				' resolve its five columns.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_EquivEscalaoSIGE3", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a SubSonic Query over this table, built from the lazily created schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EquivEscalaoSIGE3")> _
		Public Property Pk_EquivEscalaoSIGE3() As Integer
			Get
				' The key is not nullable, so it is read straight as Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_EquivEscalaoSIGE3)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EquivEscalaoSIGE3, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A null AnoLectivo reads as 0. AnoLectivoHasValue separates a missing value from
				' a stored 0.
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
				' False clears the column to null, and True writes 0 only when the column is null.
				' Example: AnoLectivo is null, set True, and it then reads 0 with HasValue True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("EscalaoNormalSIGE3")> _
		Public Property EscalaoNormalSIGE3() As String
			Get
				' The string is returned as stored, with no placeholder substitution, so there is
				' no HasValue companion.
				Return GetColumnValue(Of String)(Columns.EscalaoNormalSIGE3)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscalaoNormalSIGE3, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A null FK_Escola reads as 0. Fk_EscolaHasValue tells whether a school is
				' actually set.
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

		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True fills a null FK_Escola with 0, and False clears it.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("IDEscalaoNormalSIGE3")> _
		Public Property IDEscalaoNormalSIGE3() As Integer
			Get
				' A null IDEscalaoNormalSIGE3 reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalaoNormalSIGE3)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDEscalaoNormalSIGE3, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDEscalaoNormalSIGE3HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalaoNormalSIGE3) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the same clear-or-fill-with-0 pattern as the other nullable integers.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalaoNormalSIGE3)
				If Not value Then
					SetColumnValue(Columns.IDEscalaoNormalSIGE3, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDEscalaoNormalSIGE3, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_EquivEscalaoSIGE3Column() As TableSchema.TableColumn
			Get
				' Index 0 matches the first Add call in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoNormalSIGE3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is the last of the five columns, and it shifts if any Add call before it moves.
		''' </summary>
		Public Shared ReadOnly Property IDEscalaoNormalSIGE3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The x member is present because a VB structure needs an instance member. Each shared
		''' string must match its ColumnName, for example "FK_Escola" for the Fk_Escola property.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_EquivEscalaoSIGE3 As String = "PK_EquivEscalaoSIGE3"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared EscalaoNormalSIGE3 As String = "EscalaoNormalSIGE3"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared IDEscalaoNormalSIGE3 As String = "IDEscalaoNormalSIGE3"
		End Structure
#End Region
	End Class
End Namespace
