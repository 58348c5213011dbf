Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the PessoalAvalDesempenhoMobilizaEsc table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PessoalAvalDesempenhoMobilizaEsc
		Inherits ActiveRecord(Of PessoalAvalDesempenhoMobilizaEsc)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record for insertion. The schema is registered first, then column
		''' defaults are applied, and MarkNew flags the instance as not yet stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one skips SetDefaults. With
		''' useDatabaseDefaults False the columns get no defaults at all, and with True
		''' ForceDefaults fills them instead.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Private wrapper that lets the parameterless and loading constructors apply defaults the
		''' same way before any data is read over them.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are set before LoadByKey, so the loaded row writes over them. keyID is matched
		''' against PK_PessoalAvalDesempenhoMobilizaEsc, the only primary key column in the schema.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be one of the strings in the Columns structure, so that it names a
		''' column added in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called at the start of every constructor and by Schema. It only delegates to
		''' GetTableSchema, whose guard makes repeat calls skip the build.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the table description on first access when BaseSchema is still Nothing. This lets
		''' shared members such as CreateQuery and the typed column properties work before any
		''' instance has been constructed.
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
		''' Builds the column list and publishes it both as BaseSchema and in the provider's schema
		''' table. The order of the Columns.Add calls fixes the indexes 0 to 6 read by the typed
		''' column properties. Adding, removing or reordering a column here therefore requires
		''' renumbering those properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' Skips the whole build on later calls, so the provider registration below is not
			' repeated.
			If Not IsSchemaInitialized Then
				' The provider name must match the one used in the AddSchema call at the end;
				' otherwise the schema would be registered with a different provider than the one
				' the table is created against.
				Dim schema As New TableSchema.Table("PessoalAvalDesempenhoMobilizaEsc", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Index 0. It is nullable and not flagged as a foreign key, so the schema itself
				' imposes no link to another table.
				Dim colvarFk_PessoalAvalDesempenho As New TableSchema.TableColumn(schema)
				colvarFk_PessoalAvalDesempenho.ColumnName = "FK_PessoalAvalDesempenho"
				colvarFk_PessoalAvalDesempenho.DataType = DbType.Int32
				colvarFk_PessoalAvalDesempenho.MaxLength = 0
				colvarFk_PessoalAvalDesempenho.AutoIncrement = False
				colvarFk_PessoalAvalDesempenho.IsNullable = True
				colvarFk_PessoalAvalDesempenho.IsPrimaryKey = False
				colvarFk_PessoalAvalDesempenho.IsForeignKey = False
				colvarFk_PessoalAvalDesempenho.IsReadOnly = False
				schema.Columns.Add(colvarFk_PessoalAvalDesempenho)

				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

				' Index 2, the only primary key. It is auto-increment and not nullable, so its
				' value is expected to come from the database rather than from the caller.
				Dim colvarPk_PessoalAvalDesempenhoMobilizaEsc As New TableSchema.TableColumn(schema)
				colvarPk_PessoalAvalDesempenhoMobilizaEsc.ColumnName = "PK_PessoalAvalDesempenhoMobilizaEsc"
				colvarPk_PessoalAvalDesempenhoMobilizaEsc.DataType = DbType.Int32
				colvarPk_PessoalAvalDesempenhoMobilizaEsc.MaxLength = 0
				colvarPk_PessoalAvalDesempenhoMobilizaEsc.AutoIncrement = True
				colvarPk_PessoalAvalDesempenhoMobilizaEsc.IsNullable = False
				colvarPk_PessoalAvalDesempenhoMobilizaEsc.IsPrimaryKey = True
				colvarPk_PessoalAvalDesempenhoMobilizaEsc.IsForeignKey = False
				colvarPk_PessoalAvalDesempenhoMobilizaEsc.IsReadOnly = False
				schema.Columns.Add(colvarPk_PessoalAvalDesempenhoMobilizaEsc)

				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 0
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				' Index 4, a nullable Int32 read through MobilizaEscalao with NULL mapped to 0.
				Dim colvarMobilizaEscalao As New TableSchema.TableColumn(schema)
				colvarMobilizaEscalao.ColumnName = "MobilizaEscalao"
				colvarMobilizaEscalao.DataType = DbType.Int32
				colvarMobilizaEscalao.MaxLength = 0
				colvarMobilizaEscalao.AutoIncrement = False
				colvarMobilizaEscalao.IsNullable = True
				colvarMobilizaEscalao.IsPrimaryKey = False
				colvarMobilizaEscalao.IsForeignKey = False
				colvarMobilizaEscalao.IsReadOnly = False
				schema.Columns.Add(colvarMobilizaEscalao)

				Dim colvarDataMobilizacao As New TableSchema.TableColumn(schema)
				colvarDataMobilizacao.ColumnName = "DataMobilizacao"
				colvarDataMobilizacao.DataType = DbType.DateTime
				colvarDataMobilizacao.MaxLength = 0
				colvarDataMobilizacao.AutoIncrement = False
				colvarDataMobilizacao.IsNullable = True
				colvarDataMobilizacao.IsPrimaryKey = False
				colvarDataMobilizacao.IsForeignKey = False
				colvarDataMobilizacao.IsReadOnly = False
				schema.Columns.Add(colvarDataMobilizacao)

				' Index 6, the last column added; ObservacoesColumn reads it by that position.
				Dim colvarObservacoes As New TableSchema.TableColumn(schema)
				colvarObservacoes.ColumnName = "Observacoes"
				colvarObservacoes.DataType = DbType.String
				colvarObservacoes.MaxLength = 0
				colvarObservacoes.AutoIncrement = False
				colvarObservacoes.IsNullable = True
				colvarObservacoes.IsPrimaryKey = False
				colvarObservacoes.IsForeignKey = False
				colvarObservacoes.IsReadOnly = False
				schema.Columns.Add(colvarObservacoes)

				' BaseSchema is what Schema returns. The same object is also registered with the
				' provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("PessoalAvalDesempenhoMobilizaEsc", schema)
			End If
		End Sub

		''' <summary>
		''' Going through Schema rather than BaseSchema ensures the table description exists even if
		''' no instance was ever created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Exposed as a plain Integer, so a database NULL reads as 0. A stored 0 cannot be told
		''' apart from a missing value without Fk_PessoalAvalDesempenhoHasValue.
		''' </summary>
		<XmlAttribute("Fk_PessoalAvalDesempenho")> _
		Public Property Fk_PessoalAvalDesempenho() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalAvalDesempenho)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Always stores the given number; the only way to store NULL is to set
				' Fk_PessoalAvalDesempenhoHasValue to False.
				SetColumnValue(Columns.Fk_PessoalAvalDesempenho, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML output because it only mirrors whether the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalAvalDesempenhoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalAvalDesempenho) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True writes 0 only if the column is currently
				' NULL, so an existing value survives. Example: a stored 15 stays 15 after setting
				' True, while NULL becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalAvalDesempenho)
				If Not value Then
					SetColumnValue(Columns.Fk_PessoalAvalDesempenho, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_PessoalAvalDesempenho, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads NULL as 1 January 1900, so that date is indistinguishable from a missing deletion
		''' date unless DeletedOnHasValue is checked.
		''' </summary>
		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					' Same rule as the integer flags, with 1 January 1900 as the placeholder. True
					' on a NULL column stores that date, while True on a column that already holds
					' a date leaves it unchanged.
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Read directly as Integer with no NULL branch, because the column is declared
		''' non-nullable; there is no HasValue companion for the key.
		''' </summary>
		<XmlAttribute("Pk_PessoalAvalDesempenhoMobilizaEsc")> _
		Public Property Pk_PessoalAvalDesempenhoMobilizaEsc() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PessoalAvalDesempenhoMobilizaEsc)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PessoalAvalDesempenhoMobilizaEsc, value)
			End Set
		End Property

		''' <summary>
		''' Passed straight through in both directions, with no placeholder and no HasValue
		''' companion.
		''' </summary>
		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 mapping as Fk_PessoalAvalDesempenho; check MobilizaEscalaoHasValue before
		''' treating 0 as a stored value.
		''' </summary>
		<XmlAttribute("MobilizaEscalao")> _
		Public Property MobilizaEscalao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MobilizaEscalao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.MobilizaEscalao, value)
			End Set
		End Property

		''' <summary>
		''' Example: with MobilizaEscalao NULL, setting this True stores 0, after which the getter
		''' returns 0 and this flag reads True. Setting it False afterwards returns the column to
		''' NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property MobilizaEscalaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.MobilizaEscalao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MobilizaEscalao)
				If Not value Then
					SetColumnValue(Columns.MobilizaEscalao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MobilizaEscalao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 1 January 1900. Writing that exact date through the setter stores a real
		''' value, after which DataMobilizacaoHasValue reports True.
		''' </summary>
		<XmlAttribute("DataMobilizacao")> _
		Public Property DataMobilizacao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataMobilizacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataMobilizacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataMobilizacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataMobilizacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataMobilizacao)
				If Not value Then
					SetColumnValue(Columns.DataMobilizacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataMobilizacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Like DeletedBy, the text is passed through unchanged, with no placeholder for NULL.
		''' </summary>
		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Reads by position, so it depends on FK_PessoalAvalDesempenho staying the first
		''' Columns.Add in GetTableSchema; a reorder there would silently return another column.
		''' </summary>
		Public Shared ReadOnly Property Fk_PessoalAvalDesempenhoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 is the primary key, the third column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_PessoalAvalDesempenhoMobilizaEscColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property MobilizaEscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DataMobilizacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names used by every property. Each must equal the ColumnName set in
		''' GetTableSchema, including the upper-case FK_ and PK_ prefixes that differ from the
		''' property names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member, which this field
			''' provides; the names themselves are Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_PessoalAvalDesempenho As String = "FK_PessoalAvalDesempenho"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared Pk_PessoalAvalDesempenhoMobilizaEsc As String = "PK_PessoalAvalDesempenhoMobilizaEsc"
			Public Shared DeletedBy As String = "DeletedBy"
			Public Shared MobilizaEscalao As String = "MobilizaEscalao"
			Public Shared DataMobilizacao As String = "DataMobilizacao"
			Public Shared Observacoes As String = "Observacoes"
		End Structure
#End Region
	End Class
End Namespace
