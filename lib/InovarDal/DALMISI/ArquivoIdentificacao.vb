Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_ArquivoIdentificacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ArquivoIdentificacao
		Inherits ActiveRecord(Of ArquivoIdentificacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps the D_ArquivoIdentificacao table in the SubSonicProviderMISI data provider onto a
		''' SubSonic active record with an auto-numbered key and a nullable Descr text column.
		''' SetSQLProps runs at the start of every constructor, so the schema exists once per type
		''' before defaults are applied and the object is either marked new or loaded by key or by
		''' column and value. Property access goes through GetColumnValue and SetColumnValue keyed
		''' by the Columns names, and the typed column accessors depend on the column order fixed in
		''' GetTableSchema.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Only this constructor skips SetDefaults: True applies ForceDefaults and False leaves
		''' defaults unapplied before MarkNew.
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
		''' Triggers the schema build lazily when BaseSchema is still Nothing, so CreateQuery works
		''' before any instance exists.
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
		''' Runs its body only while IsSchemaInitialized is false. The key is added at position 0
		''' and Descr at position 1, the indexes read by Pk_ArquivoIdentificacaoColumn and
		''' DescrColumn.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_ArquivoIdentificacao", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ArquivoIdentificacao As New TableSchema.TableColumn(schema)
				colvarPk_ArquivoIdentificacao.ColumnName = "PK_ArquivoIdentificacao"
				colvarPk_ArquivoIdentificacao.DataType = DbType.Int32
				colvarPk_ArquivoIdentificacao.MaxLength = 0
				colvarPk_ArquivoIdentificacao.AutoIncrement = True
				colvarPk_ArquivoIdentificacao.IsNullable = False
				colvarPk_ArquivoIdentificacao.IsPrimaryKey = True
				colvarPk_ArquivoIdentificacao.IsForeignKey = False
				colvarPk_ArquivoIdentificacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_ArquivoIdentificacao)

				Dim colvarDescr As New TableSchema.TableColumn(schema)
				colvarDescr.ColumnName = "Descr"
				colvarDescr.DataType = DbType.String
				colvarDescr.MaxLength = 0
				colvarDescr.AutoIncrement = False
				colvarDescr.IsNullable = True
				colvarDescr.IsPrimaryKey = False
				colvarDescr.IsForeignKey = False
				colvarDescr.IsReadOnly = False
				schema.Columns.Add(colvarDescr)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("D_ArquivoIdentificacao", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ArquivoIdentificacao")> _
		Public Property Pk_ArquivoIdentificacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ArquivoIdentificacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ArquivoIdentificacao, value)
			End Set
		End Property

		<XmlAttribute("Descr")> _
		Public Property Descr() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descr)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descr, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ArquivoIdentificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescrColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Names here must equal the ColumnName strings in GetTableSchema. Dim x exists because
		''' Visual Basic does not allow a structure without an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ArquivoIdentificacao As String = "PK_ArquivoIdentificacao"
			Public Shared Descr As String = "Descr"
		End Structure
#End Region
	End Class
End Namespace
