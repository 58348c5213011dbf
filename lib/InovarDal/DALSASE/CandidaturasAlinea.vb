Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_CandidaturasAlinea table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CandidaturasAlinea
		Inherits ActiveRecord(Of CandidaturasAlinea)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Follows the same construction order as CandidaturasAgregado: schema first, then
		''' defaults, then MarkNew so that the row is treated as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False skips defaults entirely, leaving every column unset; True applies them through
		''' ForceDefaults instead.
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
		''' Loads by the primary key, PK_CandidaturasAlinea; MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be a value from the Columns structure, e.g. Columns.Fk_Alinea, so that
		''' it matches a registered ColumnName.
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
		''' Builds the schema lazily on first use, so shared members work without an instance.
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
		''' Registers dbo.S_CandidaturasAlinea with the SubSonicProviderSase provider, once only,
		''' guarded by IsSchemaInitialized. The Add order of its four columns fixes the indices used
		''' by the typed column properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_CandidaturasAlinea", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The identity primary key, whose name has the plural "Candidaturas"; it is a
				' different column from PK_CandidaturaAlinea, which is added last.
				Dim colvarPk_CandidaturasAlinea As New TableSchema.TableColumn(schema)
				colvarPk_CandidaturasAlinea.ColumnName = "PK_CandidaturasAlinea"
				colvarPk_CandidaturasAlinea.DataType = DbType.Int32
				colvarPk_CandidaturasAlinea.MaxLength = 0
				colvarPk_CandidaturasAlinea.AutoIncrement = True
				colvarPk_CandidaturasAlinea.IsNullable = False
				colvarPk_CandidaturasAlinea.IsPrimaryKey = True
				colvarPk_CandidaturasAlinea.IsForeignKey = False
				colvarPk_CandidaturasAlinea.IsReadOnly = False
				schema.Columns.Add(colvarPk_CandidaturasAlinea)

				' A nullable foreign key to S_Alinea.
				Dim colvarFk_Alinea As New TableSchema.TableColumn(schema)
				colvarFk_Alinea.ColumnName = "FK_Alinea"
				colvarFk_Alinea.DataType = DbType.Int32
				colvarFk_Alinea.MaxLength = 0
				colvarFk_Alinea.AutoIncrement = False
				colvarFk_Alinea.IsNullable = True
				colvarFk_Alinea.IsPrimaryKey = False
				colvarFk_Alinea.IsForeignKey = True
				colvarFk_Alinea.IsReadOnly = False
				colvarFk_Alinea.ForeignKeyTableName = "S_Alinea"
				schema.Columns.Add(colvarFk_Alinea)

				' A nullable foreign key to S_Candidaturas, the same target as FK_Candidatura in
				' CandidaturasAgregado.
				Dim colvarFk_Candidatura As New TableSchema.TableColumn(schema)
				colvarFk_Candidatura.ColumnName = "FK_Candidatura"
				colvarFk_Candidatura.DataType = DbType.Int32
				colvarFk_Candidatura.MaxLength = 0
				colvarFk_Candidatura.AutoIncrement = False
				colvarFk_Candidatura.IsNullable = True
				colvarFk_Candidatura.IsPrimaryKey = False
				colvarFk_Candidatura.IsForeignKey = True
				colvarFk_Candidatura.IsReadOnly = False
				colvarFk_Candidatura.ForeignKeyTableName = "S_Candidaturas"
				schema.Columns.Add(colvarFk_Candidatura)

				' Despite its prefix, this column is declared as an ordinary nullable Int32 with
				' IsPrimaryKey False and no foreign key, so LoadByKey does not use it.
				Dim colvarPk_CandidaturaAlinea As New TableSchema.TableColumn(schema)
				colvarPk_CandidaturaAlinea.ColumnName = "PK_CandidaturaAlinea"
				colvarPk_CandidaturaAlinea.DataType = DbType.Int32
				colvarPk_CandidaturaAlinea.MaxLength = 0
				colvarPk_CandidaturaAlinea.AutoIncrement = False
				colvarPk_CandidaturaAlinea.IsNullable = True
				colvarPk_CandidaturaAlinea.IsPrimaryKey = False
				colvarPk_CandidaturaAlinea.IsForeignKey = False
				colvarPk_CandidaturaAlinea.IsReadOnly = False
				schema.Columns.Add(colvarPk_CandidaturaAlinea)

				' BaseSchema is set only after all four columns are in the list.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_CandidaturasAlinea", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_CandidaturasAlinea")> _
		Public Property Pk_CandidaturasAlinea() As Integer
			Get
				' The primary key is read as a plain Integer, with no NULL handling.
				Return GetColumnValue(Of Integer)(Columns.Pk_CandidaturasAlinea)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CandidaturasAlinea, value)
			End Set
		End Property

		<XmlAttribute("Fk_Alinea")> _
		Public Property Fk_Alinea() As Integer
			Get
				' NULL reads as 0; Fk_AlineaHasValue tells NULL from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Alinea, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AlineaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL, and True writes 0 only when the column is NULL. Example:
				' stored 7, set True, the value stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea)
				If Not value Then
					SetColumnValue(Columns.Fk_Alinea, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Alinea, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Candidatura")> _
		Public Property Fk_Candidatura() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Candidatura)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Candidatura, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_CandidaturaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Candidatura) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Candidatura)
				If Not value Then
					SetColumnValue(Columns.Fk_Candidatura, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Candidatura, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_CandidaturaAlinea")> _
		Public Property Pk_CandidaturaAlinea() As Integer
			Get
				' Same NULL-to-0 rule. Because this column is nullable and is not the key, a
				' loaded row can report 0 here while Pk_CandidaturaAlineaHasValue is False.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_CandidaturaAlinea)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CandidaturaAlinea, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Pk_CandidaturaAlineaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_CandidaturaAlinea) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_CandidaturaAlinea)
				If Not value Then
					SetColumnValue(Columns.Pk_CandidaturaAlinea, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_CandidaturaAlinea, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positions 0 to 3 follow the Add order in GetTableSchema, so reordering the Add calls
		''' changes what each accessor returns.
		''' </summary>
		Public Shared ReadOnly Property Pk_CandidaturasAlineaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlineaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CandidaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_CandidaturaAlineaColumn() As TableSchema.TableColumn
			Get
				' Index 3 is PK_CandidaturaAlinea, the column added last, not the primary key at
				' index 0.
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The names must match the ColumnName values exactly. Pk_CandidaturasAlinea and
		''' Pk_CandidaturaAlinea differ by a single "s" and map to different columns.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' This instance field is present because a Visual Basic structure needs at least one
			''' instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_CandidaturasAlinea As String = "PK_CandidaturasAlinea"
			Public Shared Fk_Alinea As String = "FK_Alinea"
			Public Shared Fk_Candidatura As String = "FK_Candidatura"
			Public Shared Pk_CandidaturaAlinea As String = "PK_CandidaturaAlinea"
		End Structure
#End Region
	End Class
End Namespace
