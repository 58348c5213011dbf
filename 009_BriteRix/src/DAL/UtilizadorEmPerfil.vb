Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the RM_UtilizadorEmPerfil table.
	''' </summary>
	<Serializable()> _
	Public Partial Class UtilizadorEmPerfil
		Inherits ActiveRecord(Of UtilizadorEmPerfil)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record. SetSQLProps runs first so the schema exists before SetDefaults
		''' touches columns, and MarkNew makes a later save insert a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With True, ForceDefaults replaces SetDefaults. With False, no defaults are applied at
		''' all, unlike the parameterless constructor. The record is still marked new either way.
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
		''' Defaults are applied before LoadByKey, so the values of the loaded row replace them. The
		''' record is not marked new here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column instead of the key, e.g. New("FK_Perfil", 3) loads a row whose
		''' FK_Perfil is 3.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the shared schema is built once before any
		''' instance reads or writes a column.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use, so shared members such as CreateQuery and the typed
		''' columns work before any instance has been created.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The guard keeps later calls from rebuilding and re-registering the schema.
			If Not IsSchemaInitialized Then
				' The same provider name is used for registration below, so both must match the
				' configured provider.
				Dim schema As New TableSchema.Table("RM_UtilizadorEmPerfil", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order in which columns are added fixes the indexes that the typed column
				' properties read: 0 is the primary key, 1 is FK_Utilizador and 2 is FK_Perfil.
				Dim colvarPk_UtilizadorEmPerfil As New TableSchema.TableColumn(schema)
				colvarPk_UtilizadorEmPerfil.ColumnName = "PK_UtilizadorEmPerfil"
				colvarPk_UtilizadorEmPerfil.DataType = DbType.Int32
				colvarPk_UtilizadorEmPerfil.MaxLength = 0
				' Auto-incremented, so the database supplies the key on insert.
				colvarPk_UtilizadorEmPerfil.AutoIncrement = True
				colvarPk_UtilizadorEmPerfil.IsNullable = False
				colvarPk_UtilizadorEmPerfil.IsPrimaryKey = True
				colvarPk_UtilizadorEmPerfil.IsForeignKey = False
				colvarPk_UtilizadorEmPerfil.IsReadOnly = False
				schema.Columns.Add(colvarPk_UtilizadorEmPerfil)

				Dim colvarFk_Utilizador As New TableSchema.TableColumn(schema)
				colvarFk_Utilizador.ColumnName = "FK_Utilizador"
				colvarFk_Utilizador.DataType = DbType.Int32
				colvarFk_Utilizador.MaxLength = 0
				colvarFk_Utilizador.AutoIncrement = False
				' Nullable, which is why the integer property below has a HasValue companion.
				colvarFk_Utilizador.IsNullable = True
				colvarFk_Utilizador.IsPrimaryKey = False
				colvarFk_Utilizador.IsForeignKey = True
				colvarFk_Utilizador.IsReadOnly = False
				colvarFk_Utilizador.ForeignKeyTableName = "RM_Utilizador"
				schema.Columns.Add(colvarFk_Utilizador)

				Dim colvarFk_Perfil As New TableSchema.TableColumn(schema)
				colvarFk_Perfil.ColumnName = "FK_Perfil"
				colvarFk_Perfil.DataType = DbType.Int32
				colvarFk_Perfil.MaxLength = 0
				colvarFk_Perfil.AutoIncrement = False
				colvarFk_Perfil.IsNullable = True
				colvarFk_Perfil.IsPrimaryKey = False
				colvarFk_Perfil.IsForeignKey = True
				colvarFk_Perfil.IsReadOnly = False
				colvarFk_Perfil.ForeignKeyTableName = "RM_Perfil"
				schema.Columns.Add(colvarFk_Perfil)

				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("RM_UtilizadorEmPerfil", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, so it also builds the schema if it has not been built yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_UtilizadorEmPerfil")> _
		Public Property Pk_UtilizadorEmPerfil() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_UtilizadorEmPerfil)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_UtilizadorEmPerfil, value)
			End Set
		End Property

		<XmlAttribute("Fk_Utilizador")> _
		Public Property Fk_Utilizador() As Integer
			Get
				' A null column reads as 0, so a stored 0 and null look the same here. Only
				' Fk_UtilizadorHasValue tells them apart.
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
				' False writes null. True writes 0 only when the column is null, so an existing
				' value such as 7 stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador)
				If Not value Then
					SetColumnValue(Columns.Fk_Utilizador, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Utilizador, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Perfil")> _
		Public Property Fk_Perfil() As Integer
			Get
				' Null reads as 0, the same as Fk_Utilizador. Use Fk_PerfilHasValue to tell null
				' apart from 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Perfil)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Perfil, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_PerfilHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Perfil) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as Fk_UtilizadorHasValue: True never overwrites an existing value, it
				' only replaces null with 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Perfil)
				If Not value Then
					SetColumnValue(Columns.Fk_Perfil, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Perfil, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_UtilizadorEmPerfilColumn() As TableSchema.TableColumn
			Get
				' Index-based, so reordering the Columns.Add calls in GetTableSchema silently
				' changes which column this returns.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_UtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PerfilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The names passed to GetColumnValue and SetColumnValue. Each must equal a ColumnName
		''' string in GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_UtilizadorEmPerfil As String = "PK_UtilizadorEmPerfil"
			Public Shared Fk_Utilizador As String = "FK_Utilizador"
			Public Shared Fk_Perfil As String = "FK_Perfil"
		End Structure
#End Region
	End Class
End Namespace
