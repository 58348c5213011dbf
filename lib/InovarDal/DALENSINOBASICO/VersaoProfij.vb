Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_VersaoProfij table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VersaoProfij
		Inherits ActiveRecord(Of VersaoProfij)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank D_VersaoProfij record. The schema is built, SetDefaults runs, and
		''' MarkNew makes a later save insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is skipped here. ForceDefaults runs only when useDatabaseDefaults is True,
		''' and the record is always marked new.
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
		''' Loads the D_VersaoProfij row whose key equals keyID. Defaults are set before the loaded
		''' values are written.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column and value. Columns.Versao or Columns.Pk_VersaoProfij give the
		''' registered names.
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
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Describes two columns: the auto-incremented key at position 0 and the nullable string
		''' Versao at position 1. The typed column properties depend on this add order. The schema
		''' is built while IsSchemaInitialized is false and registered on
		''' SubSonicProviderEnsinoBasico under "D_VersaoProfij".
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_VersaoProfij", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_VersaoProfij As New TableSchema.TableColumn(schema)
				colvarPk_VersaoProfij.ColumnName = "PK_VersaoProfij"
				colvarPk_VersaoProfij.DataType = DbType.Int32
				colvarPk_VersaoProfij.MaxLength = 0
				colvarPk_VersaoProfij.AutoIncrement = True
				colvarPk_VersaoProfij.IsNullable = False
				colvarPk_VersaoProfij.IsPrimaryKey = True
				colvarPk_VersaoProfij.IsForeignKey = False
				colvarPk_VersaoProfij.IsReadOnly = False
				schema.Columns.Add(colvarPk_VersaoProfij)

				Dim colvarVersao As New TableSchema.TableColumn(schema)
				colvarVersao.ColumnName = "Versao"
				colvarVersao.DataType = DbType.String
				colvarVersao.MaxLength = 0
				colvarVersao.AutoIncrement = False
				colvarVersao.IsNullable = True
				colvarVersao.IsPrimaryKey = False
				colvarVersao.IsForeignKey = False
				colvarVersao.IsReadOnly = False
				schema.Columns.Add(colvarVersao)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_VersaoProfij", schema)
			End If
		End Sub

		''' <summary>
		''' Creates a query over D_VersaoProfij. Schema builds the table metadata first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_VersaoProfij")> _
		Public Property Pk_VersaoProfij() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VersaoProfij)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VersaoProfij, value)
			End Set
		End Property

		''' <summary>
		''' Versao is a nullable string, so a null column comes back as Nothing, not a default, and
		''' there is no HasValue property.
		''' </summary>
		<XmlAttribute("Versao")> _
		Public Property Versao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Versao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Versao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_VersaoProfijColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Position 1 is Versao because it is added second in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property VersaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These names must match the ColumnName values in GetTableSchema, "PK_VersaoProfij" and
		''' "Versao". The instance field satisfies the rule that a structure has a non-shared
		''' member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_VersaoProfij As String = "PK_VersaoProfij"
			Public Shared Versao As String = "Versao"
		End Structure
#End Region
	End Class
End Namespace
