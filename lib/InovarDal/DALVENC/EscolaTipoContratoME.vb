Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the EscolaTipoContratoME table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EscolaTipoContratoME
		Inherits ActiveRecord(Of EscolaTipoContratoME)

#Region ".ctors and Default Settings"
		''' <summary>
		''' SetSQLProps runs first so the shared schema exists before SetDefaults fills in column
		''' defaults. MarkNew then flags the record as one not yet stored in the database.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. Passing False
		''' leaves the columns without defaults. Passing True applies them through ForceDefaults
		''' instead.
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
		''' Loads the row whose primary key (Id) equals keyID. This path does not call MarkNew, so
		''' the record is treated as an existing row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. columnName should be one of the Columns strings so that it
		''' matches a name registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' All four constructors and the Schema property call this, so the table schema is built
		''' before any column is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use if BaseSchema is still empty. This lets shared callers
		''' such as CreateQuery and the typed column properties work before any instance exists.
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
			' The IsSchemaInitialized guard limits the build to one run; later calls reuse what
			' BaseSchema holds.
			If Not IsSchemaInitialized Then
				' Binds the table to the provider named SubSonicProviderVencimentos. AddSchema
				' below registers the schema under the same provider and table name.
				Dim schema As New TableSchema.Table("EscolaTipoContratoME", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarId As New TableSchema.TableColumn(schema)
				colvarId.ColumnName = "Id"
				colvarId.DataType = DbType.Int32
				colvarId.MaxLength = 0
				colvarId.AutoIncrement = True
				colvarId.IsNullable = False
				colvarId.IsPrimaryKey = True
				colvarId.IsForeignKey = False
				colvarId.IsReadOnly = False
				' The order of the Add calls fixes the column indexes: Id is 0 and IDTipoContrato
				' is 1. IdColumn and IDTipoContratoColumn read those indexes.
				schema.Columns.Add(colvarId)

				Dim colvarIDTipoContrato As New TableSchema.TableColumn(schema)
				colvarIDTipoContrato.ColumnName = "IDTipoContrato"
				colvarIDTipoContrato.DataType = DbType.Int32
				colvarIDTipoContrato.MaxLength = 0
				colvarIDTipoContrato.AutoIncrement = False
				colvarIDTipoContrato.IsNullable = True
				colvarIDTipoContrato.IsPrimaryKey = False
				colvarIDTipoContrato.IsForeignKey = False
				colvarIDTipoContrato.IsReadOnly = False
				schema.Columns.Add(colvarIDTipoContrato)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("EscolaTipoContratoME", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Id")> _
		Public Property Id() As Integer
			Get
				' Id is declared non-nullable, so it is read directly as Integer without a null
				' check.
				Return GetColumnValue(Of Integer)(Columns.Id)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id, value)
			End Set
		End Property

		<XmlAttribute("IDTipoContrato")> _
		Public Property IDTipoContrato() As Integer
			Get
				' A database null is reported as 0, which makes a stored 0 indistinguishable from
				' a missing value here. IDTipoContratoHasValue tells the two apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDTipoContrato)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDTipoContrato, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDTipoContratoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDTipoContrato) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDTipoContrato)
				' False clears the column to null. True writes 0 only when the column is null, so
				' a stored 7 stays 7.
				If Not value Then
					SetColumnValue(Columns.IDTipoContrato, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDTipoContrato, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property IdColumn() As TableSchema.TableColumn
			Get
				' Index 0 matches the first column added in GetTableSchema. Reordering those Add
				' calls would make this return a different column.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property IDTipoContratoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and this field
			''' satisfies that rule. The shared strings are the column names passed to
			''' GetColumnValue and SetColumnValue.
			''' </summary>
			Dim x As Integer
			Public Shared Id As String = "Id"
			Public Shared IDTipoContrato As String = "IDTipoContrato"
		End Structure
#End Region
	End Class
End Namespace
