Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_TipoAvaliacaoQualitativa table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TipoAvaliacaoQualitativa
		Inherits ActiveRecord(Of TipoAvaliacaoQualitativa)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record: the schema is built before SetDefaults runs, and MarkNew is
		''' applied last so the record counts as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. Only with True are the inherited ForceDefaults applied.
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
		''' Loads by PK_TipoAvaliacaoQualitativa once the schema is in place, without marking the
		''' record new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Pass Columns.Tipo or Columns.Pk_TipoAvaliacaoQualitativa as the column name so that it
		''' matches the schema.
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
		''' Defines two columns, an identity key and a nullable integer Tipo, and registers the
		''' table with SubSonicProvider under D_TipoAvaliacaoQualitativa. Their Add order sets
		''' positions 0 and 1, which the typed column properties use.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_TipoAvaliacaoQualitativa", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_TipoAvaliacaoQualitativa As New TableSchema.TableColumn(schema)
				colvarPk_TipoAvaliacaoQualitativa.ColumnName = "PK_TipoAvaliacaoQualitativa"
				colvarPk_TipoAvaliacaoQualitativa.DataType = DbType.Int32
				colvarPk_TipoAvaliacaoQualitativa.MaxLength = 0
				colvarPk_TipoAvaliacaoQualitativa.AutoIncrement = True
				colvarPk_TipoAvaliacaoQualitativa.IsNullable = False
				colvarPk_TipoAvaliacaoQualitativa.IsPrimaryKey = True
				colvarPk_TipoAvaliacaoQualitativa.IsForeignKey = False
				colvarPk_TipoAvaliacaoQualitativa.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipoAvaliacaoQualitativa)

				' Tipo holds an integer with no foreign key recorded, so this schema does not link
				' its values to another table.
				Dim colvarTipo As New TableSchema.TableColumn(schema)
				colvarTipo.ColumnName = "Tipo"
				colvarTipo.DataType = DbType.Int32
				colvarTipo.MaxLength = 0
				colvarTipo.AutoIncrement = False
				colvarTipo.IsNullable = True
				colvarTipo.IsPrimaryKey = False
				colvarTipo.IsForeignKey = False
				colvarTipo.IsReadOnly = False
				schema.Columns.Add(colvarTipo)

				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_TipoAvaliacaoQualitativa", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_TipoAvaliacaoQualitativa")> _
		Public Property Pk_TipoAvaliacaoQualitativa() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TipoAvaliacaoQualitativa)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipoAvaliacaoQualitativa, value)
			End Set
		End Property

		''' <summary>
		''' A null value reads as 0, so a stored 0 and a missing value look alike here. TipoHasValue
		''' separates them, and that flag is kept out of XML.
		''' </summary>
		<XmlAttribute("Tipo")> _
		Public Property Tipo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Tipo, value)
			End Set
		End Property

		''' <summary>
		''' False writes null. True writes 0 only when the column is null, and leaves an existing
		''' value unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo)
				If Not value Then
					SetColumnValue(Columns.Tipo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Tipo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 here and position 1 for TipoColumn must stay in step with the Add order in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_TipoAvaliacaoQualitativaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property TipoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names for LoadByParam and GetColumnValue. The field x is the non-shared member
		''' that a Visual Basic structure requires.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_TipoAvaliacaoQualitativa As String = "PK_TipoAvaliacaoQualitativa"
			Public Shared Tipo As String = "Tipo"
		End Structure
#End Region
	End Class
End Namespace
