Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_MotivoNaoSujeitoAvaliacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MotivoNaoSujeitoAvaliacao
		Inherits ActiveRecord(Of MotivoNaoSujeitoAvaliacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved D_MotivoNaoSujeitoAvaliacao row with SetDefaults applied and MarkNew
		''' set, so a save inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False the record gets no defaults at all. With True, ForceDefaults is used in place
		''' of SetDefaults. MarkNew runs in both cases.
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
		''' Loads a stored reason by its primary key value. Without MarkNew, the loaded state is
		''' left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' For example, passing Columns.Motivo and a text value loads a row whose Motivo column
		''' equals that text.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Runs the schema build before any column access, whichever constructor or shared member
		''' comes first.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' The lazy build lets shared callers use Schema, CreateQuery and the typed column
				' properties with no instance.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' After the first successful build, later calls neither rebuild nor re-register the
			' table.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_MotivoNaoSujeitoAvaliacao", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Only two columns are defined, the identity key at index 0 and Motivo at index 1,
				' and the typed column properties depend on that order.
				Dim colvarPk_MotivoNaoSujeitoAvaliacao As New TableSchema.TableColumn(schema)
				colvarPk_MotivoNaoSujeitoAvaliacao.ColumnName = "PK_MotivoNaoSujeitoAvaliacao"
				colvarPk_MotivoNaoSujeitoAvaliacao.DataType = DbType.Int32
				colvarPk_MotivoNaoSujeitoAvaliacao.MaxLength = 0
				colvarPk_MotivoNaoSujeitoAvaliacao.AutoIncrement = True
				colvarPk_MotivoNaoSujeitoAvaliacao.IsNullable = False
				colvarPk_MotivoNaoSujeitoAvaliacao.IsPrimaryKey = True
				colvarPk_MotivoNaoSujeitoAvaliacao.IsForeignKey = False
				colvarPk_MotivoNaoSujeitoAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_MotivoNaoSujeitoAvaliacao)

				Dim colvarMotivo As New TableSchema.TableColumn(schema)
				colvarMotivo.ColumnName = "Motivo"
				colvarMotivo.DataType = DbType.String
				' MaxLength 0 means no length limit is recorded for Motivo in this schema.
				colvarMotivo.MaxLength = 0
				colvarMotivo.AutoIncrement = False
				colvarMotivo.IsNullable = True
				colvarMotivo.IsPrimaryKey = False
				colvarMotivo.IsForeignKey = False
				colvarMotivo.IsReadOnly = False
				schema.Columns.Add(colvarMotivo)

				' BaseSchema is stored before the table is registered with the provider under its
				' table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_MotivoNaoSujeitoAvaliacao", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MotivoNaoSujeitoAvaliacao")> _
		Public Property Pk_MotivoNaoSujeitoAvaliacao() As Integer
			Get
				' The key is read as a plain Integer, with no substitution for Nothing.
				Return GetColumnValue(Of Integer)(Columns.Pk_MotivoNaoSujeitoAvaliacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MotivoNaoSujeitoAvaliacao, value)
			End Set
		End Property

		<XmlAttribute("Motivo")> _
		Public Property Motivo() As String
			Get
				' Motivo is nullable and returned as stored, so a missing reason comes back as
				' Nothing.
				Return GetColumnValue(Of String)(Columns.Motivo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Motivo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_MotivoNaoSujeitoAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property MotivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names as they appear in the database. The key string uses "PK_" casing, unlike
		''' the Pk_ member name.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure must have an instance member, and the two name fields are Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_MotivoNaoSujeitoAvaliacao As String = "PK_MotivoNaoSujeitoAvaliacao"
			Public Shared Motivo As String = "Motivo"
		End Structure
#End Region
	End Class
End Namespace
