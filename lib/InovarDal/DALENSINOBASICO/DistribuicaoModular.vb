Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_DistribuicaoModular table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DistribuicaoModular
		Inherits ActiveRecord(Of DistribuicaoModular)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record for insertion. The shared schema is ensured first so that column
		''' lookups work. SetDefaults then fills column defaults, and MarkNew flags the instance as
		''' new rather than loaded.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one skips SetDefaults. With True it calls
		''' ForceDefaults instead, and with False the columns are left as they start. Either way the
		''' record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' This is the single call site for SetDefaults. The parameterless, key and column/value
		''' constructors share it, so those three start from the same defaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are set first and LoadByKey runs last, so loaded values overwrite them. MarkNew
		''' is not called here, unlike the constructors that build a fresh record.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose named column matches the given value. columnName should be one of
		''' the strings in the Columns structure, which equal the schema's ColumnName values.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property go through here, so the table schema is built
		''' before any column is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand while BaseSchema is still Nothing. Because of this, the
		''' typed column properties and CreateQuery work before any instance has been constructed.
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
		''' Describes the C_DistribuicaoModular table in dbo through the
		''' SubSonicProviderEnsinoBasico provider, and runs only while IsSchemaInitialized is False.
		''' The order of the Columns.Add calls matters: the typed column properties fetch columns by
		''' position, so PK_DistribuicaoModulos must stay at 0 and Ordem at 6. Inserting a column in
		''' the middle would shift every later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("C_DistribuicaoModular", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The primary key is auto-incremented and not nullable. The six other columns are
				' all nullable Int32, which is why their properties read them as Nullable(Of
				' Integer).
				Dim colvarPk_DistribuicaoModulos As New TableSchema.TableColumn(schema)
				colvarPk_DistribuicaoModulos.ColumnName = "PK_DistribuicaoModulos"
				colvarPk_DistribuicaoModulos.DataType = DbType.Int32
				colvarPk_DistribuicaoModulos.MaxLength = 0
				colvarPk_DistribuicaoModulos.AutoIncrement = True
				colvarPk_DistribuicaoModulos.IsNullable = False
				colvarPk_DistribuicaoModulos.IsPrimaryKey = True
				colvarPk_DistribuicaoModulos.IsForeignKey = False
				colvarPk_DistribuicaoModulos.IsReadOnly = False
				schema.Columns.Add(colvarPk_DistribuicaoModulos)

				Dim colvarCargaHoraria As New TableSchema.TableColumn(schema)
				colvarCargaHoraria.ColumnName = "CargaHoraria"
				colvarCargaHoraria.DataType = DbType.Int32
				colvarCargaHoraria.MaxLength = 0
				colvarCargaHoraria.AutoIncrement = False
				colvarCargaHoraria.IsNullable = True
				colvarCargaHoraria.IsPrimaryKey = False
				colvarCargaHoraria.IsForeignKey = False
				colvarCargaHoraria.IsReadOnly = False
				schema.Columns.Add(colvarCargaHoraria)

				' Although it is named FK_, this column, like the other FK_ columns, is declared
				' with IsForeignKey False, so the schema itself records no relation for them.
				Dim colvarFk_Ano As New TableSchema.TableColumn(schema)
				colvarFk_Ano.ColumnName = "FK_Ano"
				colvarFk_Ano.DataType = DbType.Int32
				colvarFk_Ano.MaxLength = 0
				colvarFk_Ano.AutoIncrement = False
				colvarFk_Ano.IsNullable = True
				colvarFk_Ano.IsPrimaryKey = False
				colvarFk_Ano.IsForeignKey = False
				colvarFk_Ano.IsReadOnly = False
				schema.Columns.Add(colvarFk_Ano)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarFk_MatrizModular As New TableSchema.TableColumn(schema)
				colvarFk_MatrizModular.ColumnName = "FK_MatrizModular"
				colvarFk_MatrizModular.DataType = DbType.Int32
				colvarFk_MatrizModular.MaxLength = 0
				colvarFk_MatrizModular.AutoIncrement = False
				colvarFk_MatrizModular.IsNullable = True
				colvarFk_MatrizModular.IsPrimaryKey = False
				colvarFk_MatrizModular.IsForeignKey = False
				colvarFk_MatrizModular.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatrizModular)

				Dim colvarFk_TipoAvaliacao As New TableSchema.TableColumn(schema)
				colvarFk_TipoAvaliacao.ColumnName = "FK_TipoAvaliacao"
				colvarFk_TipoAvaliacao.DataType = DbType.Int32
				colvarFk_TipoAvaliacao.MaxLength = 0
				colvarFk_TipoAvaliacao.AutoIncrement = False
				colvarFk_TipoAvaliacao.IsNullable = True
				colvarFk_TipoAvaliacao.IsPrimaryKey = False
				colvarFk_TipoAvaliacao.IsForeignKey = False
				colvarFk_TipoAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoAvaliacao)

				Dim colvarOrdem As New TableSchema.TableColumn(schema)
				colvarOrdem.ColumnName = "Ordem"
				colvarOrdem.DataType = DbType.Int32
				colvarOrdem.MaxLength = 0
				colvarOrdem.AutoIncrement = False
				colvarOrdem.IsNullable = True
				colvarOrdem.IsPrimaryKey = False
				colvarOrdem.IsForeignKey = False
				colvarOrdem.IsReadOnly = False
				schema.Columns.Add(colvarOrdem)

				' BaseSchema is set first. The same table object is then registered with the
				' provider under the table name, so both lookups see one schema.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("C_DistribuicaoModular", schema)
			End If
		End Sub

		''' <summary>
		''' Each call builds a fresh Query over Schema, so conditions added to one query do not
		''' carry into the next.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read directly as Integer with no NULL branch, matching the non-nullable key column.
		''' </summary>
		<XmlAttribute("Pk_DistribuicaoModulos")> _
		Public Property Pk_DistribuicaoModulos() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_DistribuicaoModulos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DistribuicaoModulos, value)
			End Set
		End Property

		''' <summary>
		''' A NULL CargaHoraria reads as 0, so this getter cannot tell 0 apart from NULL; use
		''' CargaHorariaHasValue for that. XML serialization goes through this getter, so a NULL is
		''' written out as 0.
		''' </summary>
		<XmlAttribute("CargaHoraria")> _
		Public Property CargaHoraria() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHoraria)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CargaHoraria, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. Getting it tests the stored value for NULL. Setting False writes
		''' NULL, while setting True writes 0 only when the column is NULL, so an existing value
		''' such as 40 is kept rather than reset.
		''' </summary>
		<XmlIgnore()> _
		Public Property CargaHorariaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHoraria) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHoraria)
				If Not value Then
					SetColumnValue(Columns.CargaHoraria, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CargaHoraria, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Follows the same NULL-to-0 rule as CargaHoraria: with FK_Ano NULL this returns 0.
		''' Assigning any Integer, 0 included, stores that value and makes Fk_AnoHasValue True.
		''' </summary>
		<XmlAttribute("Fk_Ano")> _
		Public Property Fk_Ano() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Ano, value)
			End Set
		End Property

		''' <summary>
		''' Example: if FK_Ano is NULL and this is set True, it becomes 0. If FK_Ano is 7 and this
		''' is set True, it stays 7. Setting False makes it NULL whatever it held.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If Not value Then
					SetColumnValue(Columns.Fk_Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Ano, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads and writes through the key string in Columns, as every property here does.
		''' Renaming the database column therefore needs the Columns entry and the schema entry
		''' changed together.
		''' </summary>
		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		''' <summary>
		''' Pair this with Fk_Escola: read it before trusting a 0 from that getter.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns 0 when FK_MatrizModular is NULL. The setter never writes NULL, so clearing the
		''' column goes through Fk_MatrizModularHasValue = False.
		''' </summary>
		<XmlAttribute("Fk_MatrizModular")> _
		Public Property Fk_MatrizModular() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatrizModular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatrizModularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModular)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizModular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizModular, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL FK_TipoAvaliacao and a stored 0 both come back as 0 here.
		''' </summary>
		<XmlAttribute("Fk_TipoAvaliacao")> _
		Public Property Fk_TipoAvaliacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoAvaliacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoAvaliacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacao)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoAvaliacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoAvaliacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Follows the same nullable pattern. A NULL and an explicit 0 both read as 0, so code that
		''' sorts by this property places them together.
		''' </summary>
		<XmlAttribute("Ordem")> _
		Public Property Ordem() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ordem, value)
			End Set
		End Property

		''' <summary>
		''' Only this property can make Ordem NULL again once a value has been assigned.
		''' </summary>
		<XmlIgnore()> _
		Public Property OrdemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If Not value Then
					SetColumnValue(Columns.Ordem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ordem, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 relies on GetTableSchema adding PK_DistribuicaoModulos first. Each typed column
		''' property below is tied to its position in the same way.
		''' </summary>
		Public Shared ReadOnly Property Pk_DistribuicaoModulosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CargaHorariaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizModularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 is the last of the seven columns added. A column appended in GetTableSchema
		''' would need a new property at index 7.
		''' </summary>
		Public Shared ReadOnly Property OrdemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column-name strings passed to GetColumnValue and SetColumnValue. The values
		''' must match the ColumnName strings in GetTableSchema exactly, including the PK_ and FK_
		''' casing, even though the field names use Pk_ and Fk_.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure must declare at least one instance member, and shared fields do not
			''' count. This field satisfies that rule; nothing here reads it.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_DistribuicaoModulos As String = "PK_DistribuicaoModulos"
			Public Shared CargaHoraria As String = "CargaHoraria"
			Public Shared Fk_Ano As String = "FK_Ano"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_MatrizModular As String = "FK_MatrizModular"
			Public Shared Fk_TipoAvaliacao As String = "FK_TipoAvaliacao"
			Public Shared Ordem As String = "Ordem"
		End Structure
#End Region
	End Class
End Namespace
