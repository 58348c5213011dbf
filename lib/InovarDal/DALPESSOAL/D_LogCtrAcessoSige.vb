Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_LogCtrAcessoSiges table.
	''' </summary>
	<Serializable()> _
	Public Partial Class D_LogCtrAcessoSige
		Inherits ActiveRecord(Of D_LogCtrAcessoSige)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record. The shared table definition is built or reused first, so the
		''' steps after it have the registered columns to work with. SetDefaults then fills the
		''' starting values, and MarkNew flags the instance as not yet stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. Passing True
		''' applies ForceDefaults instead, passing False leaves the columns unset, and both paths
		''' end with MarkNew.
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
		''' Loads the row whose PK_LogCtrAcessoSige equals keyID. Defaults are applied before the
		''' load, and MarkNew is not called, so this instance is not flagged as new the way the
		''' blank-record constructors flag theirs.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row matched on one column, which is named with a string from the Columns
		''' structure, for example New D_LogCtrAcessoSige(Columns.TipoUtilizadores, value).
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema getter go through here, so all of them reach
		''' GetTableSchema before any column value is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the definition on demand when BaseSchema is still Nothing. This lets static
		''' callers such as CreateQuery and the typed column properties work before any instance
		''' exists.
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
			' Everything inside runs only while the schema is not yet initialized, so later calls
			' do not rebuild or register the column list again.
			If Not IsSchemaInitialized Then
				' Binds the table to the "SubSonicProviderPessoal" provider under dbo. The same
				' provider name and table name are used in the registration at the end, so both
				' places must change together.
				Dim schema As New TableSchema.Table("D_LogCtrAcessoSiges", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and the typed column properties fetch them
				' by position. PK_LogCtrAcessoSige must stay at index 0 and DeletedBy at index 4,
				' and inserting a column here shifts every index after it.
				Dim colvarPk_LogCtrAcessoSige As New TableSchema.TableColumn(schema)
				colvarPk_LogCtrAcessoSige.ColumnName = "PK_LogCtrAcessoSige"
				colvarPk_LogCtrAcessoSige.DataType = DbType.Int32
				colvarPk_LogCtrAcessoSige.MaxLength = 0
				' Identity key filled by the database. It is the one column in this table declared
				' non-nullable.
				colvarPk_LogCtrAcessoSige.AutoIncrement = True
				colvarPk_LogCtrAcessoSige.IsNullable = False
				colvarPk_LogCtrAcessoSige.IsPrimaryKey = True
				colvarPk_LogCtrAcessoSige.IsForeignKey = False
				colvarPk_LogCtrAcessoSige.IsReadOnly = False
				schema.Columns.Add(colvarPk_LogCtrAcessoSige)

				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

				Dim colvarDia As New TableSchema.TableColumn(schema)
				colvarDia.ColumnName = "Dia"
				colvarDia.DataType = DbType.DateTime
				colvarDia.MaxLength = 0
				colvarDia.AutoIncrement = False
				colvarDia.IsNullable = True
				colvarDia.IsPrimaryKey = False
				colvarDia.IsForeignKey = False
				colvarDia.IsReadOnly = False
				schema.Columns.Add(colvarDia)

				Dim colvarTipoUtilizadores As New TableSchema.TableColumn(schema)
				colvarTipoUtilizadores.ColumnName = "TipoUtilizadores"
				colvarTipoUtilizadores.DataType = DbType.String
				colvarTipoUtilizadores.MaxLength = 0
				colvarTipoUtilizadores.AutoIncrement = False
				colvarTipoUtilizadores.IsNullable = True
				colvarTipoUtilizadores.IsPrimaryKey = False
				colvarTipoUtilizadores.IsForeignKey = False
				colvarTipoUtilizadores.IsReadOnly = False
				schema.Columns.Add(colvarTipoUtilizadores)

				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 0
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				' BaseSchema is assigned here, and it is what the Schema getter tests for Nothing
				' when deciding whether to call SetSQLProps again.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("D_LogCtrAcessoSiges", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute uses Pk casing while the database column is PK_LogCtrAcessoSige. The
		''' getter reads a plain Integer with no null substitute, matching the column's non-nullable
		''' declaration.
		''' </summary>
		<XmlAttribute("Pk_LogCtrAcessoSige")> _
		Public Property Pk_LogCtrAcessoSige() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LogCtrAcessoSige)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LogCtrAcessoSige, value)
			End Set
		End Property

		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				' A database null comes back as 1 January 1900 rather than Nothing. A stored
				' 1900-01-01 and a missing date therefore look the same here unless
				' DeletedOnHasValue is checked.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. Setting it False writes Nothing to DeletedOn. Setting it True on
		''' a null column writes 1900-01-01, and setting it True when a date is already present
		''' leaves that date unchanged. For example, on a null column, DeletedOnHasValue = True
		''' makes DeletedOn read 1900-01-01 and the flag read True.
		''' </summary>
		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same null substitution as DeletedOn: a null Dia reads as 1900-01-01, and
		''' DiaHasValue tells whether a date is really stored.
		''' </summary>
		<XmlAttribute("Dia")> _
		Public Property Dia() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Dia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia)
				If Not value Then
					SetColumnValue(Columns.Dia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dia, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' String columns pass straight through GetColumnValue and SetColumnValue, with no
		''' substitute value for null, unlike the date columns above.
		''' </summary>
		<XmlAttribute("TipoUtilizadores")> _
		Public Property TipoUtilizadores() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoUtilizadores)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoUtilizadores, value)
			End Set
		End Property

		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each index here must equal the column's position in GetTableSchema, because the lookup
		''' is by position and not by name.
		''' </summary>
		Public Shared ReadOnly Property Pk_LogCtrAcessoSigeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property TipoUtilizadoresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance variable or event. The
			''' column names below are Shared, so callers read them without creating an instance.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These strings carry the exact database casing, for example "PK_LogCtrAcessoSige"
			''' against the property Pk_LogCtrAcessoSige, and every getter and setter uses them.
			''' </summary>
			Public Shared Pk_LogCtrAcessoSige As String = "PK_LogCtrAcessoSige"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared Dia As String = "Dia"
			Public Shared TipoUtilizadores As String = "TipoUtilizadores"
			Public Shared DeletedBy As String = "DeletedBy"
		End Structure
#End Region
	End Class
End Namespace
