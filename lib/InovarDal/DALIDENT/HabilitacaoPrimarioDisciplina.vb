Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_HabilitacaoPrimarioDisciplina table.
	''' </summary>
	<Serializable()> _
	Public Partial Class HabilitacaoPrimarioDisciplina
		Inherits ActiveRecord(Of HabilitacaoPrimarioDisciplina)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Schema comes first because the defaults step and every column access rely on it; MarkNew
		''' then marks the empty record so a later save is an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False skips defaults entirely, which the parameterless constructor never does;
		''' True applies ForceDefaults instead of SetDefaults.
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
		''' Loads the row whose key equals keyID; MarkNew is not called, so new or existing state is
		''' left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column match; pass a name from Columns, whose values are the database
		''' column names such as "PK_HabilitacaoPrimarioDisciplina".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Safe to call from every constructor: the schema is built only once per type because of
		''' the IsSchemaInitialized guard.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Triggers the one-time build when BaseSchema is still empty, so shared members can be
		''' used with no instance created.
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
		''' Declares D_HabilitacaoPrimarioDisciplina in schema dbo on the
		''' SubSonicProviderIdentificacao provider with one identity key, then stores it in
		''' BaseSchema and registers it with the provider.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_HabilitacaoPrimarioDisciplina", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_HabilitacaoPrimarioDisciplina As New TableSchema.TableColumn(schema)
				colvarPk_HabilitacaoPrimarioDisciplina.ColumnName = "PK_HabilitacaoPrimarioDisciplina"
				colvarPk_HabilitacaoPrimarioDisciplina.DataType = DbType.Int32
				colvarPk_HabilitacaoPrimarioDisciplina.MaxLength = 0
				' Identity column: its value comes from the database on insert.
				colvarPk_HabilitacaoPrimarioDisciplina.AutoIncrement = True
				colvarPk_HabilitacaoPrimarioDisciplina.IsNullable = False
				colvarPk_HabilitacaoPrimarioDisciplina.IsPrimaryKey = True
				colvarPk_HabilitacaoPrimarioDisciplina.IsForeignKey = False
				colvarPk_HabilitacaoPrimarioDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarPk_HabilitacaoPrimarioDisciplina)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_HabilitacaoPrimarioDisciplina", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' Reads Schema, not BaseSchema, so the query always has a built table description.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_HabilitacaoPrimarioDisciplina")> _
		Public Property Pk_HabilitacaoPrimarioDisciplina() As Integer
			Get
				' Non-nullable column, so the value is read directly as Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_HabilitacaoPrimarioDisciplina)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_HabilitacaoPrimarioDisciplina, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_HabilitacaoPrimarioDisciplinaColumn() As TableSchema.TableColumn
			Get
				' Position 0 matches only because this key is the first and only column added to
				' the schema.
				Return Schema.Columns(0)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' x satisfies the VB rule that a structure needs an instance member; the shared fields
			''' are the column names used by the accessors.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_HabilitacaoPrimarioDisciplina As String = "PK_HabilitacaoPrimarioDisciplina"
		End Structure
#End Region
	End Class
End Namespace
