Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the TabelaIRSVersao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TabelaIRSVersao
		Inherits ActiveRecord(Of TabelaIRSVersao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Schema setup, then SetDefaults, then MarkNew, giving a new unsaved record.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is skipped here, and ForceDefaults runs only when useDatabaseDefaults is
		''' True.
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
		''' Loads by primary key without calling MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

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
		''' Builds the schema on demand when BaseSchema is Nothing, so CreateQuery and the typed
		''' column accessors work from shared code.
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
		''' Runs only while IsSchemaInitialized is false. Columns are added in the order Ano,
		''' Versao, PK_TabelaIRSVersao, which the typed column properties read as indexes 0, 1 and
		''' 2.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("TabelaIRSVersao", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarAno As New TableSchema.TableColumn(schema)
				colvarAno.ColumnName = "Ano"
				colvarAno.DataType = DbType.Int32
				colvarAno.MaxLength = 0
				colvarAno.AutoIncrement = False
				colvarAno.IsNullable = True
				colvarAno.IsPrimaryKey = False
				colvarAno.IsForeignKey = False
				colvarAno.IsReadOnly = False
				schema.Columns.Add(colvarAno)

				' The only reference-typed column, so it has no HasValue companion, and its
				' property returns whatever GetColumnValue yields for NULL instead of mapping it
				' to a default.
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

				' The primary key is added last, at position 2, which is the index
				' Pk_TabelaIRSVersaoColumn reads.
				Dim colvarPk_TabelaIRSVersao As New TableSchema.TableColumn(schema)
				colvarPk_TabelaIRSVersao.ColumnName = "PK_TabelaIRSVersao"
				colvarPk_TabelaIRSVersao.DataType = DbType.Int32
				colvarPk_TabelaIRSVersao.MaxLength = 0
				colvarPk_TabelaIRSVersao.AutoIncrement = True
				colvarPk_TabelaIRSVersao.IsNullable = False
				colvarPk_TabelaIRSVersao.IsPrimaryKey = True
				colvarPk_TabelaIRSVersao.IsForeignKey = False
				colvarPk_TabelaIRSVersao.IsReadOnly = False
				schema.Columns.Add(colvarPk_TabelaIRSVersao)

				' The same table object is stored as BaseSchema and registered with the provider
				' under "TabelaIRSVersao".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("TabelaIRSVersao", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Ano")> _
		Public Property Ano() As Integer
			Get
				' NULL reads as 0; AnoHasValue tells a missing Ano from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True writes 0 only when it is currently NULL,
				' so an existing Ano of 7 stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If Not value Then
					SetColumnValue(Columns.Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Versao")> _
		Public Property Versao() As String
			Get
				' No default mapping: a NULL column comes back as whatever GetColumnValue returns
				' for String.
				Return GetColumnValue(Of String)(Columns.Versao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Versao, value)
			End Set
		End Property

		<XmlAttribute("Pk_TabelaIRSVersao")> _
		Public Property Pk_TabelaIRSVersao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TabelaIRSVersao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TabelaIRSVersao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' This index must track the order of the Add calls in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property VersaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_TabelaIRSVersaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the names passed to GetColumnValue and SetColumnValue. The Pk field's value
		''' "PK_TabelaIRSVersao" differs in casing from the property name.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure needs at least one non-shared member, and this field
			''' provides it.
			''' </summary>
			Dim x As Integer
			Public Shared Ano As String = "Ano"
			Public Shared Versao As String = "Versao"
			Public Shared Pk_TabelaIRSVersao As String = "PK_TabelaIRSVersao"
		End Structure
#End Region
	End Class
End Namespace
