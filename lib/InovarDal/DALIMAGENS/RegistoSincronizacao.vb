Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the RegistoSincronizacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RegistoSincronizacao
		Inherits ActiveRecord(Of RegistoSincronizacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps rows of the RegistoSincronizacao table, reached through the SubSonicProviderImagens
		''' data provider, onto a SubSonic active record with an auto-numbered integer key, a
		''' nullable date and a text column. Each constructor first calls SetSQLProps, which builds
		''' the table schema once for the type and registers it with the provider. It then either
		''' marks the object as a new row or loads an existing one by key or by a column and value
		''' pair. Properties read and write through GetColumnValue and SetColumnValue using the
		''' names in the Columns structure, and the typed column accessors return schema columns by
		''' the position GetTableSchema gave them.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never runs SetDefaults: True applies
		''' ForceDefaults and False applies no defaults at all. Either way, MarkNew leaves the
		''' object marked as a new row.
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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' The build runs only while IsSchemaInitialized is false, so later constructors reuse the
		''' first schema. The Add order fixes positions 0, 1 and 2 (key, Data, Descricao), which the
		''' typed column accessors read, so reordering or inserting an Add here shifts what they
		''' return.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("RegistoSincronizacao", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_RegistoSincronizacao As New TableSchema.TableColumn(schema)
				colvarPk_RegistoSincronizacao.ColumnName = "PK_RegistoSincronizacao"
				colvarPk_RegistoSincronizacao.DataType = DbType.Int32
				colvarPk_RegistoSincronizacao.MaxLength = 0
				colvarPk_RegistoSincronizacao.AutoIncrement = True
				colvarPk_RegistoSincronizacao.IsNullable = False
				colvarPk_RegistoSincronizacao.IsPrimaryKey = True
				colvarPk_RegistoSincronizacao.IsForeignKey = False
				colvarPk_RegistoSincronizacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_RegistoSincronizacao)

				Dim colvarData As New TableSchema.TableColumn(schema)
				colvarData.ColumnName = "Data"
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = False
				colvarData.IsNullable = True
				colvarData.IsPrimaryKey = False
				colvarData.IsForeignKey = False
				colvarData.IsReadOnly = False
				schema.Columns.Add(colvarData)

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("RegistoSincronizacao", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_RegistoSincronizacao")> _
		Public Property Pk_RegistoSincronizacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_RegistoSincronizacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RegistoSincronizacao, value)
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' A null Data reads as 1 January 1900, so a stored 1900-01-01 and a missing date
				' look alike here; DataHasValue tells them apart.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores Nothing in Data; True stores 1900-01-01 only when Data is null and
				' otherwise keeps the existing date. Example: Data is null and DataHasValue is set
				' to True, after which Data reads 1900-01-01 and DataHasValue reads True.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_RegistoSincronizacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings must equal the ColumnName values in GetTableSchema, including the PK_
		''' capitals that differ from the property name. Dim x is there because a Visual Basic
		''' structure needs at least one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_RegistoSincronizacao As String = "PK_RegistoSincronizacao"
			Public Shared Data As String = "Data"
			Public Shared Descricao As String = "Descricao"
		End Structure
#End Region
	End Class
End Namespace
