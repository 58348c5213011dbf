Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_ProtocoloEmpresa table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProtocoloEmpresa
		Inherits ActiveRecord(Of ProtocoloEmpresa)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The shared schema is built or reused first, because SetDefaults and MarkNew rely on it.
		''' The column defaults are then applied and the record is flagged as new, so a later Save
		''' inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is True, ForceDefaults takes the place of the SetDefaults step.
		''' When it is False, no defaults are applied at all. In both cases the schema is prepared
		''' first and the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Single call point for SetDefaults, shared by the parameterless constructor and the two
		''' loading constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose primary key PK_ProtocoloEmpresa equals keyID. Defaults are applied
		''' before the load runs.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the first row where columnName equals columnValue. columnName is expected to be
		''' one of the names in the Columns structure below.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before anything else. It only delegates to GetTableSchema,
		''' which builds the schema once per type.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access, so shared members such as CreateQuery and the typed
		''' column properties work before any instance has been created.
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
		''' Runs its body only while IsSchemaInitialized is False. The order of the Adds below fixes
		''' the positions that the typed column properties read, so reordering them would make those
		''' properties return the wrong columns.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_ProtocoloEmpresa", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ProtocoloEmpresa As New TableSchema.TableColumn(schema)
				colvarPk_ProtocoloEmpresa.ColumnName = "PK_ProtocoloEmpresa"
				colvarPk_ProtocoloEmpresa.DataType = DbType.Int32
				colvarPk_ProtocoloEmpresa.MaxLength = 0
				' The database assigns this key on insert, so callers do not set it for a new
				' record.
				colvarPk_ProtocoloEmpresa.AutoIncrement = True
				colvarPk_ProtocoloEmpresa.IsNullable = False
				colvarPk_ProtocoloEmpresa.IsPrimaryKey = True
				colvarPk_ProtocoloEmpresa.IsForeignKey = False
				colvarPk_ProtocoloEmpresa.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProtocoloEmpresa)

				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				Dim colvarFk_Empresa As New TableSchema.TableColumn(schema)
				colvarFk_Empresa.ColumnName = "FK_Empresa"
				colvarFk_Empresa.DataType = DbType.Int32
				colvarFk_Empresa.MaxLength = 0
				colvarFk_Empresa.AutoIncrement = False
				colvarFk_Empresa.IsNullable = True
				colvarFk_Empresa.IsPrimaryKey = False
				' FK_Empresa references D_Empresas. It is nullable, which is why the wrapper pairs
				' it with Fk_EmpresaHasValue.
				colvarFk_Empresa.IsForeignKey = True
				colvarFk_Empresa.IsReadOnly = False
				colvarFk_Empresa.ForeignKeyTableName = "D_Empresas"
				schema.Columns.Add(colvarFk_Empresa)

				Dim colvarFk_Protocolo As New TableSchema.TableColumn(schema)
				colvarFk_Protocolo.ColumnName = "FK_Protocolo"
				colvarFk_Protocolo.DataType = DbType.Int32
				colvarFk_Protocolo.MaxLength = 0
				colvarFk_Protocolo.AutoIncrement = False
				colvarFk_Protocolo.IsNullable = True
				colvarFk_Protocolo.IsPrimaryKey = False
				' FK_Protocolo references D_Protocolos and is also nullable.
				colvarFk_Protocolo.IsForeignKey = True
				colvarFk_Protocolo.IsReadOnly = False
				colvarFk_Protocolo.ForeignKeyTableName = "D_Protocolos"
				schema.Columns.Add(colvarFk_Protocolo)

				Dim colvarClausula As New TableSchema.TableColumn(schema)
				colvarClausula.ColumnName = "Clausula"
				colvarClausula.DataType = DbType.String
				' Clausula and TituloClausula are declared with a maximum length of 255, while
				' Contrato is declared with MaxLength 0.
				colvarClausula.MaxLength = 255
				colvarClausula.AutoIncrement = False
				colvarClausula.IsNullable = True
				colvarClausula.IsPrimaryKey = False
				colvarClausula.IsForeignKey = False
				colvarClausula.IsReadOnly = False
				schema.Columns.Add(colvarClausula)

				Dim colvarContrato As New TableSchema.TableColumn(schema)
				colvarContrato.ColumnName = "Contrato"
				colvarContrato.DataType = DbType.String
				colvarContrato.MaxLength = 0
				colvarContrato.AutoIncrement = False
				colvarContrato.IsNullable = True
				colvarContrato.IsPrimaryKey = False
				colvarContrato.IsForeignKey = False
				colvarContrato.IsReadOnly = False
				schema.Columns.Add(colvarContrato)

				Dim colvarTituloClausula As New TableSchema.TableColumn(schema)
				colvarTituloClausula.ColumnName = "TituloClausula"
				colvarTituloClausula.DataType = DbType.String
				colvarTituloClausula.MaxLength = 255
				colvarTituloClausula.AutoIncrement = False
				colvarTituloClausula.IsNullable = True
				colvarTituloClausula.IsPrimaryKey = False
				colvarTituloClausula.IsForeignKey = False
				colvarTituloClausula.IsReadOnly = False
				schema.Columns.Add(colvarTituloClausula)

				' Stores the finished schema in the base class and registers it with the
				' SubSonicProvider provider under the table name. Lookups by that name then find
				' this description.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_ProtocoloEmpresa", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a legacy Query over D_ProtocoloEmpresa. It reads through Schema, so the schema
		''' is built first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ProtocoloEmpresa")> _
		Public Property Pk_ProtocoloEmpresa() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProtocoloEmpresa)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProtocoloEmpresa, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' The nullable column is read and NULL is turned into 0. A missing year and a
				' stored 0 therefore look the same here. AnoLectivoHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True writes 0 only when the column is NULL.
				' An existing value such as 5 is left untouched, so True never overwrites data.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Empresa")> _
		Public Property Fk_Empresa() As Integer
			Get
				' Same NULL-to-0 mapping as AnoLectivo: a record with no company reads Fk_Empresa
				' = 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Empresa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Empresa, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EmpresaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Empresa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rules as AnoLectivoHasValue. False clears the link, and True fills in 0
				' only when the column is NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Empresa)
				If Not value Then
					SetColumnValue(Columns.Fk_Empresa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Empresa, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Protocolo")> _
		Public Property Fk_Protocolo() As Integer
			Get
				' A record with no protocol reads 0. Fk_ProtocoloHasValue distinguishes that case
				' from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Protocolo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Protocolo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProtocoloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Protocolo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL, and True writes 0 only if the column is currently NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Protocolo)
				If Not value Then
					SetColumnValue(Columns.Fk_Protocolo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Protocolo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Clausula")> _
		Public Property Clausula() As String
			Get
				' String columns have no HasValue companion. The getter returns whatever
				' GetColumnValue yields for the column.
				Return GetColumnValue(Of String)(Columns.Clausula)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Clausula, value)
			End Set
		End Property

		<XmlAttribute("Contrato")> _
		Public Property Contrato() As String
			Get
				Return GetColumnValue(Of String)(Columns.Contrato)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Contrato, value)
			End Set
		End Property

		<XmlAttribute("TituloClausula")> _
		Public Property TituloClausula() As String
			Get
				Return GetColumnValue(Of String)(Columns.TituloClausula)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TituloClausula, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor returns Schema.Columns by position. Position 0 is
		''' PK_ProtocoloEmpresa, the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProtocoloEmpresaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EmpresaColumn() As TableSchema.TableColumn
			Get
				' Position 2 is FK_Empresa, following the Add order: PK, AnoLectivo, FK_Empresa.
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProtocoloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ClausulaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ContratoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property TituloClausulaColumn() As TableSchema.TableColumn
			Get
				' Position 6 is TituloClausula, the last column added. A new column would need its
				' own accessor with the next position.
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names spelled as in the database, for example "PK_ProtocoloEmpresa" with a
		''' capital PK. The properties pass these names to GetColumnValue and SetColumnValue, and
		''' queries use them as well.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ProtocoloEmpresa As String = "PK_ProtocoloEmpresa"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_Empresa As String = "FK_Empresa"
			Public Shared Fk_Protocolo As String = "FK_Protocolo"
			Public Shared Clausula As String = "Clausula"
			Public Shared Contrato As String = "Contrato"
			Public Shared TituloClausula As String = "TituloClausula"
		End Structure
#End Region
	End Class
End Namespace
