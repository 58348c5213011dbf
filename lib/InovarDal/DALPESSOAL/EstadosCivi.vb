Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the EstadosCivis table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EstadosCivi
		Inherits ActiveRecord(Of EstadosCivi)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a brand-new record. The schema is set up first so that SetDefaults has a column
		''' list to work on. MarkNew flags the instance so that a later save treats it as a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. Passing True
		''' runs ForceDefaults instead, and passing False leaves the record with neither step
		''' applied before MarkNew.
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
		''' Loads an existing row by its primary key value. MarkNew is not called here, so the
		''' record's state comes from LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by an arbitrary column. columnName is matched against database column names,
		''' such as the values held in Columns.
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
		''' Lazily builds the shared schema on first access, so CreateQuery and the typed column
		''' properties work before any instance has been constructed.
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
			' The IsSchemaInitialized guard means the table definition is built and registered
			' with the "SubSonicProviderPessoal" provider only while that flag is false, not on
			' every constructor call.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("EstadosCivis", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_EstadoCivil As New TableSchema.TableColumn(schema)
				colvarPk_EstadoCivil.ColumnName = "PK_EstadoCivil"
				colvarPk_EstadoCivil.DataType = DbType.Int32
				colvarPk_EstadoCivil.MaxLength = 0
				colvarPk_EstadoCivil.AutoIncrement = True
				colvarPk_EstadoCivil.IsNullable = False
				colvarPk_EstadoCivil.IsPrimaryKey = True
				colvarPk_EstadoCivil.IsForeignKey = False
				colvarPk_EstadoCivil.IsReadOnly = False
				' Add order fixes the positions read by the typed column properties:
				' Pk_EstadoCivilColumn reads index 0 and EstadoCivilColumn reads index 1.
				' Reordering these calls changes what those properties return.
				schema.Columns.Add(colvarPk_EstadoCivil)

				Dim colvarEstadoCivil As New TableSchema.TableColumn(schema)
				colvarEstadoCivil.ColumnName = "EstadoCivil"
				colvarEstadoCivil.DataType = DbType.String
				colvarEstadoCivil.MaxLength = 0
				colvarEstadoCivil.AutoIncrement = False
				colvarEstadoCivil.IsNullable = True
				colvarEstadoCivil.IsPrimaryKey = False
				colvarEstadoCivil.IsForeignKey = False
				colvarEstadoCivil.IsReadOnly = False
				schema.Columns.Add(colvarEstadoCivil)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("EstadosCivis", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EstadoCivil")> _
		Public Property Pk_EstadoCivil() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EstadoCivil)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EstadoCivil, value)
			End Set
		End Property

		<XmlAttribute("EstadoCivil")> _
		Public Property EstadoCivil() As String
			Get
				Return GetColumnValue(Of String)(Columns.EstadoCivil)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EstadoCivil, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_EstadoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property EstadoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used by the property getters and setters. They must
		''' match the ColumnName values in GetTableSchema; for example, the property Pk_EstadoCivil
		''' maps to "PK_EstadoCivil" with a capital K.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_EstadoCivil As String = "PK_EstadoCivil"
			Public Shared EstadoCivil As String = "EstadoCivil"
		End Structure
#End Region
	End Class
End Namespace
