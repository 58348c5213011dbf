Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_LigacaoUtilizadorProfessor table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LigacaoUtilizadorProfessor
		Inherits ActiveRecord(Of LigacaoUtilizadorProfessor)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Prepares the shared schema, applies SetDefaults, and marks the record new so that Save
		''' inserts a row linking a user to a professor.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True applies the database column defaults through ForceDefaults. False leaves the
		''' columns without any defaults because SetDefaults is not called. MarkNew runs in both
		''' cases.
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
		''' Loads the row whose PK_LigacaoUtilizadorProfessor equals keyID, after making sure the
		''' schema exists.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row matching a column and value. For example, passing Columns.Fk_Utilizador
		''' and a user id finds a link by its user column.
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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema on first access, so static callers do not depend on a record
				' having been constructed.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The guard keeps the three columns from being rebuilt and registered again on later
			' calls.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_LigacaoUtilizadorProfessor", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The three Add calls fix positions 0 to 2, which the typed column properties read
				' by index.
				Dim colvarPk_LigacaoUtilizadorProfessor As New TableSchema.TableColumn(schema)
				colvarPk_LigacaoUtilizadorProfessor.ColumnName = "PK_LigacaoUtilizadorProfessor"
				colvarPk_LigacaoUtilizadorProfessor.DataType = DbType.Int32
				colvarPk_LigacaoUtilizadorProfessor.MaxLength = 0
				' The key is generated by the database, so it only holds a real value once the
				' record has been inserted.
				colvarPk_LigacaoUtilizadorProfessor.AutoIncrement = True
				colvarPk_LigacaoUtilizadorProfessor.IsNullable = False
				colvarPk_LigacaoUtilizadorProfessor.IsPrimaryKey = True
				colvarPk_LigacaoUtilizadorProfessor.IsForeignKey = False
				colvarPk_LigacaoUtilizadorProfessor.IsReadOnly = False
				schema.Columns.Add(colvarPk_LigacaoUtilizadorProfessor)

				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = False
				colvarFk_Professor.IsReadOnly = False
				schema.Columns.Add(colvarFk_Professor)

				Dim colvarFk_Utilizador As New TableSchema.TableColumn(schema)
				colvarFk_Utilizador.ColumnName = "FK_Utilizador"
				colvarFk_Utilizador.DataType = DbType.Int32
				colvarFk_Utilizador.MaxLength = 0
				colvarFk_Utilizador.AutoIncrement = False
				colvarFk_Utilizador.IsNullable = True
				colvarFk_Utilizador.IsPrimaryKey = False
				colvarFk_Utilizador.IsForeignKey = False
				colvarFk_Utilizador.IsReadOnly = False
				schema.Columns.Add(colvarFk_Utilizador)

				' Assigning BaseSchema and registering the schema with the
				' SubSonicProviderIdentificacao provider makes the table available to queries run
				' through that provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_LigacaoUtilizadorProfessor", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' Uses Schema so that the schema is built lazily if needed.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_LigacaoUtilizadorProfessor")> _
		Public Property Pk_LigacaoUtilizadorProfessor() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LigacaoUtilizadorProfessor)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LigacaoUtilizadorProfessor, value)
			End Set
		End Property

		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				' A null FK_Professor reads as 0. Fk_ProfessorHasValue tells that apart from a
				' stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Professor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes 0 only when the column is null, so an existing
				' professor id is never overwritten.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Not value Then
					SetColumnValue(Columns.Fk_Professor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Professor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Utilizador")> _
		Public Property Fk_Utilizador() As Integer
			Get
				' Applies the same null-to-0 rule to FK_Utilizador.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Utilizador, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_UtilizadorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Only False, which writes null, or True on a null column, which writes 0, changes
				' the stored value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador)
				If Not value Then
					SetColumnValue(Columns.Fk_Utilizador, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Utilizador, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_LigacaoUtilizadorProfessorColumn() As TableSchema.TableColumn
			Get
				' Positions 0, 1 and 2 mirror the order in which GetTableSchema adds the key,
				' FK_Professor and FK_Utilizador.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_UtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A structure needs an instance member to compile, and the column-name fields are all
			''' Shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These strings are the database column names, with "PK_" and "FK_" in upper case.
			''' They are the keys for GetColumnValue and SetColumnValue.
			''' </summary>
			Public Shared Pk_LigacaoUtilizadorProfessor As String = "PK_LigacaoUtilizadorProfessor"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fk_Utilizador As String = "FK_Utilizador"
		End Structure
#End Region
	End Class
End Namespace
