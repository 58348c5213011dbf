Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_PropostaDeApoio table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PropostaDeApoio
		Inherits ActiveRecord(Of PropostaDeApoio)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds and registers the shared table schema first, then applies SetDefaults, then calls
		''' MarkNew so this instance counts as a new record rather than one read from the database.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. With True, ForceDefaults fills the column defaults instead. With
		''' False, no defaults are applied before MarkNew.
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
		''' Loads the row whose primary key equals keyID. This path never calls MarkNew, so the
		''' record reflects the loaded row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching the named column against columnValue instead of the key.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Each constructor calls this first, because reading and writing columns relies on the
		''' schema being built and registered.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' A shared caller such as CreateQuery can reach this before any instance exists,
				' so the schema is built lazily here.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' This guard makes the schema build and the provider registration happen once per
			' class, not on every construction.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_PropostaDeApoio", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_PropostaDeApoio As New TableSchema.TableColumn(schema)
				colvarPk_PropostaDeApoio.ColumnName = "PK_PropostaDeApoio"
				colvarPk_PropostaDeApoio.DataType = DbType.Int32
				colvarPk_PropostaDeApoio.MaxLength = 0
				' This is an identity column, so the database supplies the key when a new record
				' is inserted.
				colvarPk_PropostaDeApoio.AutoIncrement = True
				colvarPk_PropostaDeApoio.IsNullable = False
				colvarPk_PropostaDeApoio.IsPrimaryKey = True
				colvarPk_PropostaDeApoio.IsForeignKey = False
				colvarPk_PropostaDeApoio.IsReadOnly = False
				schema.Columns.Add(colvarPk_PropostaDeApoio)

				BaseSchema = schema
				' Registering under the table name lets the named provider look this schema up by
				' name.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_PropostaDeApoio", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_PropostaDeApoio")> _
		Public Property Pk_PropostaDeApoio() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PropostaDeApoio)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PropostaDeApoio, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_PropostaDeApoioColumn() As TableSchema.TableColumn
			Get
				' Index 0 depends on the primary key being the first column added in
				' GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A VB structure must declare at least one instance member. The shared string below is
			''' the column name that the property accessors pass to GetColumnValue and
			''' SetColumnValue.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_PropostaDeApoio As String = "PK_PropostaDeApoio"
		End Structure
#End Region
	End Class
End Namespace
